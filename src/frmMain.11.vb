' Reads SystemInformation properties by name through reflection, loads the bank-account list from
' a database table into a shared dataset, picks the current account and fills the financial-plan
' or set-aside combo box, prepares the financial-plan tab's controls, and swaps context help on
' hover. The two longer routines share state through module-level objects: gBas holds the chosen
' account and the database command, adapter, dataset and row count, while uOp carries the running
' routine's name, the triggering event and the last call's success. Those routines set uOp.Subr on
' entry, restore it after each call they make, and reset uOp.Success to False once they have
' checked it. At the end each one publishes its own result through uOp.Success for its caller to
' test.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "System information, Get Property value Fn"

    ''' <summary>
    ''' Finds the SystemInformation property whose Name exactly matches tProperty_name by linear
    ''' search, and returns its current value. It returns Nothing for a Nothing name or an unknown
    ''' name. "PowerStatus" is special-cased and yields only a fixed placeholder string, so no power
    ''' value is read here.
    ''' </summary>
    Private Function System_information_get_property_value_fn(ByVal tProperty_name As String) As Object

        Dim oValue As Object = Nothing

        If tProperty_name Is Nothing Then GoTo Finished

        If tProperty_name = "PowerStatus" Then
            ' This property must be handled differently.

            Dim oType = GetType(System.Windows.Forms.PowerStatus)
            Dim oProps = oType.GetProperties
            Dim oProp As System.Reflection.PropertyInfo
            ' The loop only writes the placeholder text, so for PowerStatus the result is that
            ' string and no property value is read.
            For i = 0 To oProps.Length - 1
                oProp = oProps(i)
                oValue = "(See text box for details.)"
            Next

        Else ' Handle all other properties of the SystemInformation class.

            Dim oType = GetType(System.Windows.Forms.SystemInformation)
            Dim oProps = oType.GetProperties
            Dim oSysInfoProp As System.Reflection.PropertyInfo = Nothing
            For i = 0 To oProps.Length - 1
                ' The first exact name match wins, and the loop stops there.
                If oProps(i).Name = tProperty_name Then
                    oSysInfoProp = oProps(i)
                    Exit For
                End If
            Next

            ' An unknown name stops in the debugger and returns Nothing without reading anything.
            If oSysInfoProp Is Nothing Then System.Diagnostics.Debugger.Break() : GoTo Finished
            ' The target is Nothing because SystemInformation properties are Shared, and the
            ' second Nothing means no index arguments.
            oValue = oSysInfoProp.GetValue(Nothing, Nothing)

        End If

Finished:

        Return oValue

    End Function

#End Region

#Region "Bank accounts list, Load"

    ''' <summary>
    ''' Selects the current bank account into gBas and fills the combo box of the tab named by tTab,
    ''' either tabFinPlan or tabSas. tAccount is the name to select, and "" means keep the cached
    ''' account. The table is re-read only when the cached dataset is empty. The routine calls
    ''' itself to recover from an empty table and from some errors.
    ''' </summary>
    Sub Bank_accounts_list_load(ByVal tTab As String, Optional ByVal tAccount As String = "")

        Dim oLocals As New udtLocals
        Dim oFile As New udtFile
        Dim i As Integer = 0

        oLocals.Subr = "Bank accounts list load"

        ' From here on, any runtime error jumps to Error_handler, which may retry, skip or reload.
        On Error GoTo Error_handler
        uOp.Subr = oLocals.Subr

        oLocals.Step_ = "Main start"

        ' Before wizard step 7 the sample account is forced. The set-aside combo box is cleared so
        ' the rebuild below shows only that entry.
        If uUser.First_run_wizard And uUser.First_run_wizard_step < 7 Then
            tAccount = "Sample bank account"
            gBas.Account_id = 0
            gBas.Account_name = "Sample bank account"
            cboSas_bank_accounts.Items.Clear()
        End If

        ' Reselection runs when no name was given, nothing is cached, the cached name differs, the
        ' id is 0 or the dataset is empty. It also runs for the sample account outside the wizard.
        ' Not binds only to First_run_wizard, and And binds tighter than Or.
        If tAccount = "" _
        Or gBas.Account_name = "" _
        Or gBas.Account_name <> tAccount _
        Or gBas.Account_id = 0 _
        Or gBas.Db.Rows_affected = 0 _
        Or Not uUser.First_run_wizard And tAccount = "Sample bank account" Then

            ' An unsaved plan is saved before the account changes. The save call overwrites
            ' uOp.Subr, so it is restored here.
            If gFp.Fp_changed Then
                oLocals.Step_ = "Call Financial plan save"
                Financial_plan_save(True)
                uOp.Subr = oLocals.Subr
                uOp.Success = False
            End If

            oLocals.Step_ = "Clear gBAS"
            gBas.Accounts_changed = False
            gBas.Account_id = 0
            ' The old cached name becomes the target before it is cleared. For example, cached
            ' "Cheque" with tAccount "" reloads and searches for "Cheque" again.
            If tAccount = "" Then
                tAccount = gBas.Account_name
            End If
            gBas.Account_name = ""
            gBas.Account_balance = 0
            gBas.Accounts_updated = Nothing

            ' The database is queried only when the dataset holds no rows. Otherwise the already
            ' filled dataset is reused.
            If gBas.Db.Rows_affected <= 0 Then

                oLocals.Step_ = "Load bank accounts list from database"

                gBas.Db.Table_name = gBas.Default_table_name
                gBas.Db.Cmd_str = "SELECT * FROM " & gBas.Db.Table_name & " ORDER BY Id"
                Sql_write(gBas.Db.Cmd_str)

                uOp.Success = False
                gBas.Db.Data_adapter = New System.Data.OleDb.OleDbDataAdapter(gBas.Db.Cmd_str, gBas.Db.Conn)

                oLocals.Step_ = "Dataset clear"
                gBas.Db.Dataset.Clear()

                oLocals.Step_ = "Dataset fill"
                oFile.Open_file = gBas.Db.Table_name
                ' Fill returns the number of rows added, which becomes the row count that every
                ' later loop relies on. oFile.Open_file names the table only while the fill runs.
                gBas.Db.Rows_affected = gBas.Db.Data_adapter.Fill(gBas.Db.Dataset, gBas.Db.Table_name)
                oFile.Open_file = ""

            End If

            oLocals.Step_ = "Dataset read"
            ' With zero rows, the diagnostics run and this routine is re-entered with a reset
            ' count, then the code jumps to Wrap_up. With exactly one row the user is put in
            ' first-run mode, and Preferences_changed is set only if that flag actually flips.
            Select Case gBas.Db.Rows_affected
                Case 0

                    oLocals.Step_ = "Call btnDiagnostic_check_all_Click"
                    Call btnDiagnostic_check_all_Click(Nothing, Nothing)
                    ' This status test follows each call: an empty event name, a failure, a set
                    ' error number or a terminating app all count as failure and jump to Finished.
                    If uOp.Event_ = "" _
                    Or Not uOp.Success _
                    Or uError.Number <> 0 _
                    Or uApp.Terminating > 0 Then
                        System.Diagnostics.Debugger.Break()
                        oLocals.Error_count += 1
                        oLocals.Status = enumStatus.Failed
                        oLocals.Success = enumBoolean_extended.False_
                        GoTo Finished
                    End If
                    uOp.Success = False

                    ' The count is reset so the re-entered call re-reads the table.
                    gBas.Db.Rows_affected = 0
                    oLocals.Step_ = "Call Bank accounts list load"
                    Call Bank_accounts_list_load(tTab, tAccount)
                    If uOp.Event_ = "" _
                    Or Not uOp.Success _
                    Or uError.Number <> 0 _
                    Or uApp.Terminating > 0 Then
                        System.Diagnostics.Debugger.Break()
                        oLocals.Error_count += 1
                        oLocals.Status = enumStatus.Failed
                        oLocals.Success = enumBoolean_extended.False_
                        GoTo Finished
                    End If
                    uOp.Success = False

                    GoTo Wrap_up

                Case 1
                    If Not uUser.First_run_wizard Then
                        uUser.Preferences_changed = True
                    End If
                    uUser.First_run_wizard = True
            End Select

            oLocals.Step_ = "Fill gBas.Account_*"

            If gBas.Db.Rows_affected = 0 Then System.Diagnostics.Debugger.Break()
            ' Takes the first row whose Name equals tAccount, or any row when tAccount is "".
            ' Sample rows are accepted only when the wizard asked for the sample. For example,
            ' rows Sample, Cheque and Savings with tAccount "" outside the wizard skip Sample and
            ' pick Cheque.
            For i = 0 To gBas.Db.Rows_affected - 1
                If uApp.Debug Then oLocals.Msg = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name")
                If tAccount = "" _
                Or CStr(gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name")) = tAccount Then
                    If uUser.First_run_wizard And tAccount = "Sample bank account" _
                    Or CStr(gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name")) <> "Sample bank account" Then
                        gBas.Account_id = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Id")
                        gBas.Account_name = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name")
                        ' A DBNull balance leaves the 0 that was set while clearing. Updated is
                        ' copied without that check.
                        If Not IsDBNull(gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Balance")) Then
                            gBas.Account_balance = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Balance")
                        End If
                        gBas.Accounts_updated = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Updated")
                        Exit For
                    End If
                End If
            Next

            ' When nothing matched, the first non-sample row is taken. Preferences_changed is set
            ' because the selection differs from the one requested.
            If gBas.Account_id = 0 Or gBas.Account_name = "" Then

                For i = 0 To gBas.Db.Rows_affected - 1
                    If CStr(gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name")) <> "Sample bank account" Then
                        gBas.Account_id = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Id")
                        gBas.Account_name = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name")
                        If Not IsDBNull(gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Balance")) Then gBas.Account_balance = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Balance")
                        uUser.Preferences_changed = True
                        Exit For
                    End If
                Next

                ' This is reached only when every row is a sample row. The loop has then run to
                ' completion, so i equals the row count and i - 1 is the last row. For example, a
                ' single Sample row gives i = 1 and uses Rows(0).
                If gBas.Account_id = 0 Or gBas.Account_name = "" Then
                    gBas.Account_id = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i - 1)("Id")
                    gBas.Account_name = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i - 1)("Name")
                    If Not IsDBNull(gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i - 1)("Balance")) Then gBas.Account_balance = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i - 1)("Balance")
                End If
            End If

            oLocals.Step_ = "Dispose of data adaptor"
            ' The adapter is released once its rows are in the dataset. The dataset itself stays
            ' for the combo box fills below.
            If Not gBas.Db.Data_adapter Is Nothing Then
                gBas.Db.Data_adapter.Dispose()
            End If
            gBas.Db.Data_adapter = Nothing
        End If

        ' tTab is compared with the tab controls' Name values, and any other value fails.
        Select Case tTab

            Case tabFinPlan.Name

                oLocals.Step_ = "Check if need to re-populate cboFP_bank_accounts"

                If gBas.Db.Rows_affected = 0 Then System.Diagnostics.Debugger.Break()
                ' i still holds the index left by the search loops (one past the last row when the
                ' fallback ran to the end), or 0 when the reload block was skipped.
                If IsDBNull(gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(Math.Min(i, gBas.Db.Rows_affected - 1))("Name")) Then System.Diagnostics.Debugger.Break()

                oLocals.Msg = cboFP_bank_accounts.Items.Count
                ' The list is expected to hold every row except one sample row. For example, three
                ' rows including Sample expect two items, and a mismatch or an empty list rebuilds
                ' it.
                If cboFP_bank_accounts.Items.Count = 0 _
                Or cboFP_bank_accounts.Items.Count <> gBas.Db.Rows_affected - 1 Then

                    oLocals.Step_ = "Re-populate cboFP_bank_accounts"

                    cboFP_bank_accounts.Items.Clear()
                    ' In the wizard the sample entry goes first. Every row whose name is not the
                    ' sample name is then appended in Id order.
                    If uUser.First_run_wizard Then
                        cboFP_bank_accounts.Items.Add("Sample bank account")
                    End If
                    For i = 0 To gBas.Db.Rows_affected - 1
                        If uApp.Debug Then oLocals.Msg = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name")
                        If CStr(gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name")) <> "Sample bank account" Then
                            cboFP_bank_accounts.Items.Add(gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name"))
                        End If
                    Next

                End If

                ' The list is never left empty, which keeps the later SelectedIndex = 0 in range.
                If cboFP_bank_accounts.Items.Count = 0 Then
                    cboFP_bank_accounts.Items.Add("Sample bank account")
                End If

                oLocals.Step_ = "Set cboFP_bank_accounts"
                ' The selection order is: sample in the wizard, then the explicit tAccount, then
                ' the cached name, then the first item. If the text ends up empty, the first item
                ' is selected.
                If uUser.First_run_wizard Then
                    cboFP_bank_accounts.Text = "Sample bank account"
                Else
                    If tAccount = "" Then
                        If gBas.Account_name = "" Then
                            cboFP_bank_accounts.SelectedIndex = 0
                        Else
                            cboFP_bank_accounts.Text = gBas.Account_name
                        End If
                    Else
                        cboFP_bank_accounts.Text = tAccount
                    End If
                End If
                If cboFP_bank_accounts.Text = "" Then cboFP_bank_accounts.SelectedIndex = 0

                ' The week-ending box is refilled when uOp.Subr still names this routine after the
                ' selection, or when that box is empty. The fill overwrites uOp.Subr, so it is
                ' restored.
                If uOp.Subr = oLocals.Subr _
                Or cboFp_week_ending.Text = "" Then

                    oLocals.Step_ = "Set cboFp_week_ending"
                    cboFp_week_ending_fill(False)
                    uOp.Subr = oLocals.Subr
                End If

                If uOp.Event_ = "" _
                Or Not uOp.Success _
                Or uError.Number <> 0 _
                Or uApp.Terminating > 0 Then
                    System.Diagnostics.Debugger.Break()
                    oLocals.Error_count += 1
                    oLocals.Status = enumStatus.Failed
                    oLocals.Success = enumBoolean_extended.False_
                    GoTo Finished
                End If
                uOp.Success = False

                ' A Called_from that names the current routine is cleared.
                If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""

            Case tabSas.Name

                ' Set drop down choices
                oLocals.Step_ = "Check if need to re-populate cboSas_bank_accounts"

                oLocals.Msg = cboSas_bank_accounts.Items.Count
                ' The list is rebuilt when it is empty or when its count differs from the row
                ' count, and in the wizard it is also rebuilt when the count minus one differs
                ' from the row count. From wizard step 7 it holds the non-sample rows plus an "Add
                ' bank account" entry. Before step 7 it holds only the sample.
                If cboSas_bank_accounts.Items.Count = 0 _
                Or uUser.First_run_wizard And cboSas_bank_accounts.Items.Count - 1 <> gBas.Db.Rows_affected _
                Or cboSas_bank_accounts.Items.Count <> gBas.Db.Rows_affected Then

                    oLocals.Step_ = "Re-populate cboSas_bank_accounts"

                    cboSas_bank_accounts.Items.Clear()
                    If uUser.First_run_wizard Then
                        cboSas_bank_accounts.Items.Add("Sample bank account")
                    End If
                    If uUser.First_run_wizard_step >= 7 Then
                        For i = 0 To gBas.Db.Rows_affected - 1
                            If uApp.Debug Then oLocals.Msg = gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name")
                            If CStr(gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name")) <> "Sample bank account" Then
                                cboSas_bank_accounts.Items.Add(gBas.Db.Dataset.Tables(gBas.Db.Table_name).Rows(i)("Name"))
                            End If
                        Next
                    End If
                    If uUser.First_run_wizard_step >= 7 Then
                        cboSas_bank_accounts.Items.Add("Add bank account")
                    End If

                End If

                oLocals.Step_ = "Set cboSas_bank_accounts"

                ' Both fields are set to this routine just before the selection changes, and the
                ' test after the selection reads uOp.Subr to decide whether set-asides are loaded.
                uOp.Subr = oLocals.Subr
                uOp.Called_from = oLocals.Subr
                ' Up to wizard step 7 the sample is shown, unless the call comes from the combo
                ' box's own SelectedIndexChanged event. In that case the requested or cached name
                ' is kept.
                If uUser.First_run_wizard_step <= 7 _
                And uOp.Event_ <> "cboSas_bank_accounts_SelectedIndexChanged" Then
                    cboSas_bank_accounts.Text = "Sample bank account"
                Else
                    If tAccount = "" Then
                        If gBas.Account_name = "" Then
                            cboSas_bank_accounts.SelectedIndex = 0
                        Else
                            cboSas_bank_accounts.Text = gBas.Account_name
                        End If
                    Else
                        cboSas_bank_accounts.Text = tAccount
                    End If
                End If
                If cboSas_bank_accounts.Text = "" Then cboSas_bank_accounts.SelectedIndex = 0

                ' Set-asides are loaded only if uOp.Subr still names this routine. Otherwise the
                ' status test decides between failure and carrying on.
                If uOp.Subr = oLocals.Subr Then
                    oLocals.Step_ = "Call Set asides load"
                    Call Set_asides_load()
                    uOp.Success = False

                ElseIf Not uOp.Success _
                Or uError.Number <> 0 _
                Or uApp.Terminating > 0 Then
                    System.Diagnostics.Debugger.Break()
                    oLocals.Error_count += 1
                    oLocals.Status = enumStatus.Failed
                    oLocals.Success = enumBoolean_extended.False_
                    GoTo Finished
                Else
                    uOp.Success = False
                End If

            ' An unrecognised tab name is recorded in Msg and treated as a failure.
            Case Else
                oLocals.Msg = tTab
                System.Diagnostics.Debugger.Break()
                oLocals.Error_count += 1
                oLocals.Status = enumStatus.Failed
                oLocals.Success = enumBoolean_extended.False_
                GoTo Finished

        End Select

' Control falls through from Finished into Error_handler. With no pending error, Err.Number is 0
' and execution reaches Wrap_up.
Finished:

        Call Error_process(oLocals)

Error_handler:

        If Err.Number Then
            Call Error_captured(oLocals, False)
            If uApp.Terminating = 0 Then

                ' Branches on the error number that Error_captured left in oLocals.
                Select Case oLocals.Error_number

                    ' After clearing, Resume retries the failing statement, and the Resume Next
                    ' after it is never reached.
                    Case 0
                        Call Error_clear(oLocals, False)
                        Resume
                        Resume Next

                    ' A missing Jet table runs the diagnostic for this table and then retries. An
                    ' uncommitted-row delete is skipped. Missing parameters or a foreign column
                    ' run the financial-plan diagnostic and then reload; any other message is
                    ' displayed.
                    Case 5 ' Invalid procedure call or argument
                        System.Diagnostics.Debugger.Break()
                        If InStr(uError.Description, "The Microsoft Jet database engine cannot find the input table or query") > 0 Then
                            uMemory.Upgrade_table_name = gBas.Db.Table_name
                            Call Database_diagnostic_00(uMemory)
                            uOp.Subr = oLocals.Subr
                            Resume
                        End If
                        If InStr(uError.Description, "Uncommitted new row cannot be deleted.") > 0 Then
                            Resume Next
                        End If
                        If InStr(uError.Description, "No value given for one or more required parameters.") > 0 Then
                            uMemory.Upgrade_table_name = gTables.Financial_plan
                            Call Database_diagnostic_00(uMemory)
                            Call Bank_accounts_list_load(tTab, tAccount)
                            uOp.Subr = oLocals.Subr
                        ElseIf InStr(uError.Description, "does not belong to table") > 0 Then
                            System.Diagnostics.Debugger.Break()
                            uMemory.Upgrade_table_name = gTables.Financial_plan
                            Call Database_diagnostic_00(uMemory)
                            Call Bank_accounts_list_load(tTab, tAccount)
                            uOp.Subr = oLocals.Subr
                        Else
                            Call Error_captured(oLocals, True)
                            Call Error_display(oLocals)
                        End If

                    ' A subscript error resets the row count and re-enters the routine, which
                    ' re-reads the table from the database.
                    Case 9 ' Subscript out of range
                        Call Error_clear(oLocals, False)
                        gBas.Db.Rows_affected = 0
                        Call Bank_accounts_list_load(tTab, tAccount)

                    Case Else
                        Call Error_captured(oLocals, True)
                        Call Error_display(oLocals)

                End Select
            End If
        End If

' The command text is cleared on every exit path. Success_check settles oLocals.Success, which is
' then copied to uOp.Success for the caller.
Wrap_up:

        gBas.Db.Cmd_str = ""
        gBas.Db.Cmd.CommandText = ""

        If uOp.Called_from = oLocals.Subr Then uOp.Called_from = ""
        Call Success_check(oLocals, True)
        uOp.Subr = ""
        If oLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

#End Region

#Region "Financial plan preparation"

    ''' <summary>
    ''' Prepares the financial-plan tab before it is shown. It builds the recommendation texts once,
    ''' styles the grid and buttons, fills the payment-type column once, and enables or disables
    ''' controls depending on first-run mode. Its result is reported through uOp.Success.
    ''' </summary>
    Sub tabFinancial_plan_preparation()

        Dim oLocals As New udtLocals
        oLocals.Subr = "tabFinancial plan preparation"
        oLocals.Status = enumStatus.Initiation

        Call Statuslabel1_set("Loading...", False)
        Call Form_minimum_size()

        uOp.Subr = oLocals.Subr

        oLocals.Step_ = "Main start"

#Region "Set variables and constants"

        oLocals.Step_ = "Set variables"

        ' The texts are built only on the first call, while the array is still Nothing.
        If IsNothing(mRecommendations) Then

            ' ReDim(5) gives indices 0 to 5; index 0 stays empty and the messages use 1 to 5.
            ReDim mRecommendations(5)
            mRecommendations(1) = uApp.Name_short + " recommends only one allocation to Reserve."
            mRecommendations(2) = "Transfers to set-asides do not need a creditor."
            mRecommendations(3) = uApp.Name_short + " recommends that every line not to or from a set-aside have a creditor." + vbCrLf
            mRecommendations(4) = uApp.Name_short + " recommends that every line have a description." + vbCrLf
            mRecommendations(5) = uApp.Name_short + " recommends that every line should have a payment type." + vbCrLf

        End If

#End Region

#Region "Set form elements"

        oLocals.Step_ = "Set form elements"

        Me.btnFp_new_fp.BackColor = uApp.Colours.Okay
        Me.Financier_Fp_lineTableAdapter.ClearBeforeFill = True
        Me.DateTimePicker_FP.Visible = False
        Me.btnFp_start.Visible = False
        Me.dgvFP.Columns(Me.FP_AmountDataGridViewTextBoxColumn.Name).HeaderCell.Style.Alignment = DataGridViewContentAlignment.TopRight

        oLocals.Step_ = "Populate FP_PaymentTypeDataGridViewTextBoxColumn.Items"

        If uApp.Debug Then oLocals.Msg = Me.FP_PaymentTypeDataGridViewTextBoxColumn.Items.Count
        ' The column is filled once from the public fields of udtPayment_types, and Int32 fields
        ' are skipped. A list that already holds 9 items is accepted as filled, and any other
        ' non-zero count fails.
        If Me.FP_PaymentTypeDataGridViewTextBoxColumn.Items.Count = 0 Then
            Dim oType As Type = GetType(udtPayment_types)
            Dim oFields() As Reflection.FieldInfo = oType.GetFields()
            Dim oField As Reflection.FieldInfo
            Dim i As Integer = 0

            Dim o_payment_type As New udtPayment_types
            For i = 0 To oFields.Length - 1
                oField = oFields(i)
                If oField.FieldType.ToString = "System.Int32" Then Continue For
                ' Values are read from a fresh instance, so each item is that field's initial
                ' value.
                Me.FP_PaymentTypeDataGridViewTextBoxColumn.Items.Add(oField.GetValue(o_payment_type))
            Next

        ElseIf Me.FP_PaymentTypeDataGridViewTextBoxColumn.Items.Count = 9 Then
        Else
            System.Diagnostics.Debugger.Break()
            oLocals.Error_count += 1
            oLocals.Status = enumStatus.Failed
            oLocals.Success = enumBoolean_extended.False_
            GoTo Finished
        End If

        oLocals.Step_ = "Set form elements"

        ' A plan id of 0 means no plan is loaded yet, so the totals show a placeholder.
        If gFp.Fp_id = 0 Then
            Me.txtFp_total_value.Text = "Loading..."
            Me.txtFp_remainder_value.Text = "Loading..."
        End If

        oLocals.Step_ = "Call Financial plan set recommendations"

        Call Financial_plan_recommendations_set()
        uOp.Subr = oLocals.Subr
        ' The recommendations call overwrites the shared status, so the routine name is restored
        ' and Success is reset.
        uOp.Success = False

        oLocals.Step_ = "Set form elements"

        ' In the wizard, save, activate and cancel are disabled. Otherwise Enter triggers save
        ' through AcceptButton and Esc triggers cancel through CancelButton.
        If uUser.First_run_wizard Then
            Me.btnFp_save.Enabled = False
            Me.btnFp_save.BackColor = Drawing.Color.Transparent
            Me.btnFp_activate.Enabled = False
            Me.btnFp_activate.BackColor = Drawing.Color.Transparent
            Me.btnFp_cancel.Enabled = False
            Me.btnFp_cancel.BackColor = Drawing.Color.Transparent
        Else
            Me.cboFP_bank_accounts.Enabled = True
            Me.cboFp_week_ending.Enabled = True
            Me.AcceptButton = Me.btnFp_save
            Me.btnFp_activate.BackColor = uApp.Colours.Okay
            Me.CancelButton = Me.btnFp_cancel
            Me.btnFp_cancel.BackColor = uApp.Colours.Cancel
        End If

#End Region

' Reached both normally and from a failed payment-type check. Errors are processed before success
' is settled.
Finished:

        Call Error_process(oLocals)
        Call Success_check(oLocals, True)

        uOp.Subr = ""
        If oLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

#End Region

#Region "Tab Financial plan, lost focus"

    ''' <summary>
    ''' Leaving the tab only stops in the debugger.
    ''' </summary>
    Private Sub tabFinPlan_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabFinPlan.LostFocus

        System.Diagnostics.Debugger.Break()

    End Sub

#End Region

#Region "Tab Financial plan, Account events"

    ''' <summary>
    ''' Hovering shows bank-account help, and leaving restores the help for the current context.
    ''' </summary>
    Private Sub lblFp_bank_account_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFP_bank_account.MouseHover

The_main_event:

        Me.txtCon_help.Text = "A financial plan is done for a particular bank account. Click to choose another bank account."

    End Sub

    Private Sub lblFp_bank_account_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFP_bank_account.MouseLeave

The_main_event:

        Call Context_sensitive_help_set()

    End Sub

    ''' <summary>
    ''' The combo box uses the same help text as its label.
    ''' </summary>
    Private Sub cboFp_bank_accounts_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFP_bank_accounts.MouseHover

The_main_event:

        Me.txtCon_help.Text = "A financial plan is done for a particular bank account. Click to choose another bank account."

    End Sub

    Private Sub cboFp_bank_accounts_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFP_bank_accounts.MouseLeave

The_main_event:

        Call Context_sensitive_help_set()

    End Sub

#End Region

End Class
