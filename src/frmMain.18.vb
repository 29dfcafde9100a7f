Imports System.Data.OleDb
Imports System.Globalization.CultureInfo

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Financial plan"
    ''' <summary>
    ''' The ByRef tReserve tells the caller whether a reserve line was found. It is left as passed
    ''' when the check is skipped by the date or wizard tests.
    ''' </summary>
    Private Sub Financial_plan_state_check(Optional ByRef tReserve As Boolean = False)
        'DESCRIPTION:
        'The checking of the individual lines of the financial plan are treated here.
        'If not called from Database check, then a basic check of each line is made. This catches deficiencies as the
        'user goes about his/her input. But the definitive check is called from Database_data check.

        'The return values of relevance regarding the activation process are:
        'Success indicates that the NEXT process can be run.
        'Fp_okay_to_activate indicates that the plan can be activated

        'Steps
        '1. If the plan date has not yet been set, no checking is required.
        '2. If first run wizard, then don't process any recommendations.
        '3. The data of the first line is analysed and recommendations made.
        '4. The recommendations of the second and subsequent lines are analysed and recommendations made.
        Dim tLocals As udtLocals
        tLocals.Subr = "Financial plan state check"
        tLocals.Status = enumStatus.Initiation

        '1. If the plan date has not been set, no checking is required.
        If gFp.Fp_date = #1/1/1904# Or gFp.Fp_date = Nothing Then
            GoTo Finish
        End If

        '2.  If first_run_wizard, then don't process any recommendations.
        '    However just hope that the first line and reserve (if applicable) has been registered.
        '    Note that these are also disabled in Database_data, DataError
        If uUser.First_run_wizard Then GoTo Finish
        '    Don't process the recommendations again if this procedure is already underway.
        If uOp.Called_from = "" Then uOp.Called_from = tLocals.Subr Else If uOp.Called_from = tLocals.Subr Then Exit Sub

        'For simplicity as there is no automatic indentation in Word
        'Check for blank here throughout everything in .Rows(x)

        tReserve = False


        tLocals.Status = enumStatus.Null_

        '3.  The data of the first line is analysed and recommendations made.
        If gFp.Fp_date <> #1/1/1904# And Not gFp.Fp_activated Then
            If dgvFP.RowCount >= 1 Then

                'The default position is the financial plan can be activated, and this is turned off
                'if a non-negative condition is met.
                gFp.Fp_okay_to_activate = True
                For i As Integer = 0 To dgvFP.RowCount - 1
                    ' These fields are reset for each row so the previous row's values do not
                    ' carry over. First_recommendation is not reset, so it keeps the earliest
                    ' recommendation held.
                    gFp.Fp_line.Amount = Nothing
                    gFp.Fp_line.Creditor = Nothing
                    gFp.Fp_line.Description = Nothing
                    gFp.Fp_line.Note = Nothing
                    gFp.Fp_line.Payment_type = Nothing
                    gFp.Fp_line.Recommendation = Nothing

                    If Not IsNothing(dgvFP(FP_CreditorDataGridViewTextBoxColumn.Index, i).Value) And Not IsDBNull(dgvFP(FP_CreditorDataGridViewTextBoxColumn.Index, i).Value) Then gFp.Fp_line.Creditor = dgvFP(FP_CreditorDataGridViewTextBoxColumn.Index, i).Value
                    If Not IsNothing(dgvFP(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value) And Not IsDBNull(dgvFP(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value) Then gFp.Fp_line.Description = dgvFP(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value
                    If Not IsNothing(dgvFP(FP_PaymentTypeDataGridViewTextBoxColumn.Index, i).Value) And Not IsDBNull(dgvFP(FP_PaymentTypeDataGridViewTextBoxColumn.Index, i).Value) Then gFp.Fp_line.Payment_type = dgvFP(FP_PaymentTypeDataGridViewTextBoxColumn.Index, i).Value
                    If Not IsNothing(dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value) And Not IsDBNull(dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value) Then gFp.Fp_line.Note = dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value
                    If Not IsNothing(dgvFP(FP_AmountDataGridViewTextBoxColumn.Index, i).Value) And Not IsDBNull(dgvFP(FP_AmountDataGridViewTextBoxColumn.Index, i).Value) Then gFp.Fp_line.Amount = CDec(dgvFP(FP_AmountDataGridViewTextBoxColumn.Index, i).Value)

                    ' And binds tighter than Or, so "staff" and "pay" must both occur in the same
                    ' field, while "payroll", "wage", "salary" or "sarlies" alone is enough.
                    ' Fp_staff_pay is only ever set True here, never cleared, so it stays set once
                    ' any line matches.
                    If InStr(LCase(gFp.Fp_line.Creditor), "staff") > 0 And InStr(LCase(gFp.Fp_line.Creditor), "pay") > 0 Or InStr(LCase(gFp.Fp_line.Creditor), "payroll") > 0 Or InStr(LCase(gFp.Fp_line.Description), "staff") > 0 And InStr(LCase(gFp.Fp_line.Description), "pay") > 0 Or InStr(LCase(gFp.Fp_line.Description), "payroll") > 0 Or
                        InStr(LCase(gFp.Fp_line.Creditor), "wage") > 0 Or InStr(LCase(gFp.Fp_line.Creditor), "salary") > 0 Or InStr(LCase(gFp.Fp_line.Creditor), "sarlies") > 0 Or
                        InStr(LCase(gFp.Fp_line.Description), "wage") > 0 Or InStr(LCase(gFp.Fp_line.Description), "salary") > 0 Or InStr(LCase(gFp.Fp_line.Description), "sarlies") > 0 Then
                        gFp.Fp_staff_pay = True
                    End If

                    'Check the reserve value
                    tLocals.Step_ = "Check reserve"
                    ' The description is forced to exactly "Reserve" because
                    ' Financial_plan_line_reserve_check looks for Description='Reserve' by exact
                    ' match. Without this, a line described as "reserve fund" would not be found
                    ' by that query.
                    If InStr(LCase(gFp.Fp_line.Description), "reserve") > 0 Then

                        If gFp.Fp_line.Description <> "Reserve" Then
                            gFp.Fp_changed = True
                            dgvFP(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value = "Reserve"
                        End If

                        ' tReserve is already True only when an earlier row was a reserve line, so
                        ' this flags a second reserve line.
                        If tReserve Then
                            gFp.Fp_line.Recommendation = mRecommendations(1)
                            If gFp.Fp_line.First_recommendation = "" Then gFp.Fp_line.First_recommendation = gFp.Fp_line.Recommendation
                        End If

                        tReserve = True

                        'Check the reserve condition. Issue a message if there is a creditor but the Description is Reserve.
                        If gFp.Fp_line.Creditor <> "" And gFp.Fp_line.Recommendation = "" Then
                            gFp.Fp_line.Recommendation = mRecommendations(2)
                        End If
                        If gFp.Fp_line.First_recommendation = "" Then gFp.Fp_line.First_recommendation = gFp.Fp_line.Recommendation

                        'Check the note for any recommendation and if there is one, eliminate it.
                        If InStr(gFp.Fp_line.Note, " recommends") > 0 Then
                            gFp.Fp_changed = True
                            dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value = ""
                        End If
                    Else
                        tLocals.Step_ = "Not reserve"
                        ' Lines without an amount, such as a blank row, skip every check and keep
                        ' their note.
                        If gFp.Fp_line.Amount = Nothing Then GoTo Exit_line
                        tLocals.Step_ = "Check creditor"
                        If gFp.Fp_line.Creditor = "" Then
                            'if Payment Type = Set-aside then Set-aside <name> needed
                            'For note if note <> "" then should be blank in some circumstances
                            If gFp.Fp_line.Payment_type = "Set-aside" Or gFp.Fp_line.Payment_type = "From set-aside" Then
                                If gFp.Fp_line.Note = mRecommendations(3) Then gFp.Fp_line.Recommendation = ""
                            Else
                                gFp.Fp_line.Recommendation = mRecommendations(3)
                                If gFp.Fp_line.First_recommendation = "" Then gFp.Fp_line.First_recommendation = gFp.Fp_line.Recommendation
                            End If
                        Else
                            ' The first letter is upper-cased, and Mid from 2 gives "" for a
                            ' one-character name. The result is written back to the grid at the
                            ' end of this branch.
                            gFp.Fp_line.Creditor = UCase(Strings.Left(gFp.Fp_line.Creditor, 1)) & Mid(gFp.Fp_line.Creditor, 2)
                            If gFp.Fp_line.Payment_type = "Set-aside" Then
                                gFp.Fp_line.Recommendation = mRecommendations(2)
                                If gFp.Fp_line.First_recommendation = "" Then gFp.Fp_line.First_recommendation = gFp.Fp_line.Recommendation
                            End If
                            If gFp.Fp_line.Note = mRecommendations(3) Then
                                gFp.Fp_line.Recommendation = ""
                                dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value = ""
                            End If
                            dgvFP(FP_CreditorDataGridViewTextBoxColumn.Index, i).Value = gFp.Fp_line.Creditor
                        End If

                        ' Only the first problem on a line is recorded, because description and
                        ' payment type are checked only while no earlier recommendation exists.
                        ' Only a missing description or payment type blocks activation. A missing
                        ' creditor or a reserve problem gives advice but leaves
                        ' Fp_okay_to_activate True.
                        If gFp.Fp_line.Recommendation = "" Then
                            tLocals.Step_ = "Check description"
                            If gFp.Fp_line.Description = "" Then
                                gFp.Fp_line.Recommendation = mRecommendations(4)
                                If gFp.Fp_line.First_recommendation = "" Then gFp.Fp_line.First_recommendation = gFp.Fp_line.Recommendation
                                gFp.Fp_okay_to_activate = False
                            Else
                                gFp.Fp_line.Description = UCase(Strings.Left(gFp.Fp_line.Description, 1)) & Mid(gFp.Fp_line.Description, 2)

                                'Make it easy for the user by changing these to Backbills
                                If InStr(LCase(gFp.Fp_line.Description), "backbill") > 0 Or InStr(LCase(gFp.Fp_line.Description), "back-bill") > 0 Or InStr(LCase(gFp.Fp_line.Description), "back bill") > 0 Then
                                    If gFp.Fp_line.Description <> "Backbills" Then gFp.Fp_line.Description = "Backbills"
                                End If

                                If gFp.Fp_line.Description <> CStr(dgvFP(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value) Then
                                    gFp.Fp_changed = True
                                    dgvFP(FP_DescriptionDataGridViewTextBoxColumn.Index, i).Value = gFp.Fp_line.Description
                                End If
                            End If

                            If gFp.Fp_line.Recommendation = "" Then
                                tLocals.Step_ = "Check payment type"
                                If gFp.Fp_line.Payment_type = "" Then
                                    gFp.Fp_line.Recommendation = mRecommendations(5)
                                    If gFp.Fp_line.First_recommendation = "" Then gFp.Fp_line.First_recommendation = gFp.Fp_line.Recommendation
                                    gFp.Fp_okay_to_activate = False
                                End If
                            End If
                        End If

                        ' And binds tighter than Or, so a note holding mRecommendations(2) is
                        ' cleared even when this line has a recommendation. That recommendation is
                        ' then written back into the now empty note below.
                        If gFp.Fp_line.Recommendation = "" And InStr(gFp.Fp_line.Note, " recommends") > 0 Or gFp.Fp_line.Note = mRecommendations(2) Then
                            gFp.Fp_line.Note = ""
                            gFp.Fp_changed = True
                            dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value = ""
                        End If
                    End If

                    If gFp.Fp_line.Recommendation = "" Then
                        If gFp.Fp_line.Note = mRecommendations(2) And gFp.Fp_line.Payment_type = "Cash" Then
                            gFp.Fp_changed = True
                            dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value = ""
                        End If
                    Else
                        'If no note is present then put the recommendation in.
                        'Otherwise nothing to be done as the user must remove this, if he/she doesn't like the recommendation.
                        If dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value Is Nothing Or dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value Is DBNull.Value Then
                            dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value = gFp.Fp_line.Recommendation
                            gFp.Fp_changed = True
                        ElseIf CStr(dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value) = "" Then
                            dgvFP(FP_NoteDataGridViewTextBoxColumn.Index, i).Value = gFp.Fp_line.Recommendation
                            gFp.Fp_changed = True
                        End If
                    End If
Exit_line:
                Next i
            End If

            '4.  The recommendation of the second and subsequent lines are analysed and recommendations made.
            If dgvFP.RowCount = 0 Or tReserve = False Then 'Because the reserve line must always come last, if a reserve is present
                '                                                                This also acts as a simple check that there is a line (the grid keeps no new-row placeholder)
                gFp.Fp_line.Recommendation = uApp.Name_short & " recommends having an allocation to reserve."
                If gFp.Fp_line.First_recommendation = "" Then gFp.Fp_line.First_recommendation = gFp.Fp_line.Recommendation
                ' During save the status bar is left alone.
                If uOp.Called_from <> "Financial plan save" Then Statuslabel1_set(gFp.Fp_line.Recommendation, uApp.Colours.Alert)
            End If
            ' This shows the earliest recommendation held, or the reserve advice above if no row
            ' gave one.
            If gFp.Fp_line.First_recommendation <> "" And uOp.Called_from <> "Financial plan save" Then Statuslabel1_set(gFp.Fp_line.First_recommendation, True)
        End If

' Every path except a nested call reaches this point, so Called_from and Subr are cleared when the
' outermost call ends and the next call is not taken for a nested one.
Finish:
        uOp.Called_from = ""
        uOp.Subr = ""

    End Sub

    ''' <summary>
    ''' Inserts a Reserve line when this plan has none in the database, and leaves the outcome in
    ''' uOp.Success for the caller.
    ''' </summary>
    Private Sub Financial_plan_line_reserve_check()
        'DESCRIPTION:
        'Ensure that a reserve exists in the financial plan line.
        'This only needs to be done if the Financial plan has NOT been activated.

        'For simplicity for Word, do all indentation
        'Change the prefix to tLocals, because Db.Dataset.<whatever will wipe out gLocals.>

        Dim tLocals As udtLocals
        tLocals.Subr = "Reserve check"

        tLocals.Step_ = "Validity testing"

        'If the first line of a new financial plan has been copied from a previous one, then
        'there will already be a reserve line with the appropriate figures. Don't do anything
        If gUser.New_fp_copy_from_previous = enumBoolean_extended.True_ And gFp.Fp_new_fp Then
            If Debugger.IsAttached Then Debugger.Break()
            tLocals.Action = enumActions.Skip
            GoTo Skip_proc
        End If

        tLocals.Step_ = "SELECT"
        gFp.Db.Table_name = gTables.Financial_plan_line

        gFp.Db.Cmd_str = "SELECT Description FROM " & gFp.Db.Table_name & vbCrLf
        gFp.Db.Cmd_str = gFp.Db.Cmd_str & "WHERE FP_Id=" & gFp.Fp_id & vbCrLf
        gFp.Db.Cmd_str = gFp.Db.Cmd_str & "AND   Description='Reserve'" & vbCrLf
        Database_general(gFp.Db)
        If Not uOp.Success Then
            Debugger.Break()
            tLocals.Error_count += 1
            tLocals.Status = enumStatus.Failed
            tLocals.Success = enumBoolean_extended.False_
            GoTo Exit_proc
        End If
        ' uOp.Success is cleared after each checked call, so the next test reflects only the next
        ' Database_general call.
        uOp.Success = False

        ' There is no row with Description exactly 'Reserve' for this plan, so one is added.
        If gFp.Db.Rows_affected = 0 Then
            tLocals.Step_ = "Insert a financial plan line for Reserve"

            'Need to get the next item, in order to be able to put the line into the last position
            gFp.Db.Table_name = gTables.Financial_plan_line

            ' The highest Item_ plus one places the reserve line last. For example, items 1 to 4
            ' give 5, and a plan with no lines gives 1.
            gFp.Db.Cmd_str = "SELECT TOP 1 Item_ FROM " & gFp.Db.Table_name & vbCrLf
            gFp.Db.Cmd_str = gFp.Db.Cmd_str & "WHERE FP_Id=" & gFp.Fp_id & vbCrLf
            gFp.Db.Cmd_str = gFp.Db.Cmd_str & "ORDER BY Item_ DESC"
            Database_general(gFp.Db)
            uOp.Subr = tLocals.Subr
            If Not uOp.Success Then
                Debugger.Break()
                tLocals.Error_count += 1
                tLocals.Status = enumStatus.Failed
                tLocals.Success = enumBoolean_extended.False_
                GoTo Exit_proc
            End If
            uOp.Success = False

            Dim tItem As Integer = 1
            If gFp.Db.Rows_affected <> 0 Then
                tItem = CInt(gFp.Db.Dataset.Tables(gFp.Db.Table_name).Rows(0).Item("Item_")) + 1
            End If

            tLocals.Step_ = "Insert a financial plan line for Reserve"
            tLocals.Step_ = "Sql build insert"
            gFp.Db.Table_name = gTables.Financial_plan_line

            ' No Creditor is inserted, which matches the state check, since it advises against a
            ' creditor on a reserve line.
            gFp.Db.Cmd_str = "INSERT INTO " & gFp.Db.Table_name & " (FP_Id, [Item_], [Description], Payment_Type, Actual_Amount, Note_)" & vbCrLf
            gFp.Db.Cmd_str = gFp.Db.Cmd_str & "VALUES (" & vbCrLf
            gFp.Db.Cmd_str = gFp.Db.Cmd_str & gFp.Db.Indent & gFp.Fp_id & ", " & vbCrLf
            gFp.Db.Cmd_str = gFp.Db.Cmd_str & gFp.Db.Indent & tItem & ", " & vbCrLf
            gFp.Db.Cmd_str = gFp.Db.Cmd_str & gFp.Db.Indent & "'Reserve', " & vbCrLf
            gFp.Db.Cmd_str = gFp.Db.Cmd_str & gFp.Db.Indent & "'Set-aside', " & vbCrLf
            ' An income of -1 means not entered and counts as 0. The reserve takes the unallocated
            ' remainder: income 5000 and total 4200 give 800, while income -1 and total 300 give
            ' -300.
            If gFp.Fp_income = -1 Then
                gFp.Db.Cmd_str = gFp.Db.Cmd_str & gFp.Db.Indent & (-If(gFp.Fp_total = -1, 0, gFp.Fp_total)).ToString(InvariantCulture) & "," & vbCrLf
            Else
                gFp.Db.Cmd_str = gFp.Db.Cmd_str & gFp.Db.Indent & (gFp.Fp_income - If(gFp.Fp_total = -1, 0, gFp.Fp_total)).ToString(InvariantCulture) & "," & vbCrLf
            End If
            gFp.Db.Cmd_str = gFp.Db.Cmd_str & gFp.Db.Indent & "'" & gStandard_texts.Automatically_added & "'" & vbCrLf
            gFp.Db.Cmd_str = gFp.Db.Cmd_str & ")"

            Database_general(gFp.Db)
            If Not uOp.Success Then
                Debugger.Break()
                tLocals.Error_count += 1
                tLocals.Status = enumStatus.Failed
                tLocals.Success = enumBoolean_extended.False_
                GoTo Exit_proc
            End If
            uOp.Success = False
            tLocals.Step_ = "Call dgvFP load refresh"
            ' The grid is reloaded so the new line appears in dgvFP.
            dgvFP_load_refresh()
        End If

' Failures fall through Error_process into Success_check, and uOp.Success then mirrors
' tLocals.Success.
Exit_proc:
        Error_process(tLocals)
Skip_proc:
        Success_check(tLocals, True)
        uOp.Subr = ""

        If tLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Statuslabel1_failed(tLocals.Subr)
        End If
    End Sub

    Private Sub Financial_plan_activated_status_set()
        'DESCRIPTION:
        'Handles the various cases of the activation status of the financial plan.

        'STEPS
        'When the plan hasn't been activated.
        '1. All fields are editable with the cursor being an I Beam.
        'When the plan has been activated.
        '2. Users can only view the plan, having no control of height adjustment.
        '3. Cursors are arrows.

        Dim tActivatable As Boolean = True
        Dim tLocals As udtLocals
        tLocals.Subr = "Financial plan activated status set"
        tLocals.Step_ = "Main start"

        ' Editing is allowed only for a dated plan that is not yet activated.
        If gFp.Fp_activated Or gFp.Fp_date = #1/1/1904# Then tActivatable = False
        txtFp_bank_account_balance.ReadOnly = Not tActivatable
        txtFp_income.ReadOnly = Not tActivatable
        txtFp_accrec.ReadOnly = Not tActivatable
        txtFp_accpay.ReadOnly = Not tActivatable
        ' Available hides the buttons rather than only disabling them.
        BindingNavigator_FP_AddNewItem.Available = tActivatable
        BindingNavigator_FP_DeleteItem.Available = tActivatable
        dgvFP.ReadOnly = Not tActivatable
        dgvFP.AllowUserToDeleteRows = tActivatable
        dgvFP.TabStop = tActivatable

        ' The date test comes first, so an undated plan shows the date prompt even when
        ' Fp_activated is set.
        If gFp.Fp_date = #1/1/1904# Then
            If gFp.Fp_new_fp Then
                lblFp_save_status.Text = "Please choose a date for the new Financial Plan. After that it can be saved."
            Else
                lblFp_save_status.Text = "Click the New Financial Plan button to begin the process of a new financial plan."
            End If
            lblFp_activation_status.Text = ""
            btnFp_activate.BackColor = Color.Transparent
        ElseIf gFp.Fp_activated Then
            txtFp_bank_account_balance.Cursor = Cursors.Arrow
            txtFp_income.Cursor = Cursors.Arrow
            txtFp_accrec.Cursor = Cursors.Arrow
            txtFp_accpay.Cursor = Cursors.Arrow
            dgvFP.Cursor = Cursors.Arrow

            btnFp_save.Enabled = False
            btnFp_save.BackColor = Color.Transparent
            lblFp_save_status.Text = "This Financial Plan is activated, so cannot be changed."
            btnFp_activate.Enabled = False
            btnFp_activate.BackColor = Color.Transparent
            lblFp_activation_status.Text = ""
            btnFp_cancel.Enabled = False
            btnFp_cancel.BackColor = Color.Transparent
            ' No status-bar text is shown while the form is still initialising.
            If Not uOp.Form_initialising Then Statuslabel2_set("This financial plan cannot be changed.", Nothing)
            btnFp_new_fp.BackColor = uApp.Colours.Okay
        Else
            txtFp_bank_account_balance.Cursor = Cursors.IBeam
            txtFp_income.Cursor = Cursors.IBeam
            txtFp_accrec.Cursor = Cursors.IBeam
            txtFp_accpay.Cursor = Cursors.IBeam
            dgvFP.Cursor = Cursors.IBeam

            lblFp_save_status.Text = "This Financial Plan is not activated, so can be changed."
            Dim tIncome, tTotal As Double
            tIncome = gFp.Fp_income
            tTotal = gFp.Fp_total
            ' -1 means not entered, and counting it as 0 lets an empty plan (income -1, total -1)
            ' show as balanced.
            If tIncome = -1 Then tIncome = 0
            If tTotal = -1 Then tTotal = 0
            ' This is an exact comparison, so income 5000 against total 4999.99 does not balance.
            If tIncome = tTotal Then
                lblFp_activation_status.Text = "This Financial Plan balances, so can be activated."
                btnFp_activate.BackColor = uApp.Colours.Okay
            Else
                lblFp_activation_status.Text = "This Financial Plan does not balance, so can not be activated."
                btnFp_activate.BackColor = Color.Transparent
            End If
            btnFp_cancel.Enabled = True
            btnFp_cancel.BackColor = uApp.Colours.Cancel
        End If

        uOp.Subr = ""
    End Sub

#End Region

End Class
