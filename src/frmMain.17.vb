' Two routines drive the form's two guided tours, which share one wizard tab
' (tabFirst_run_wizard), its text box txtFRW and its group box grpFRW. Financial_plan_wizard_set
' works out which Financial Plan wizard step the current plan has reached from the saved plan
' values and the amount boxes. It then writes that step's guidance, highlights and focuses the
' matching control, and finishes by calling the plan's total, button, activation-status and
' recommendation routines. First_run_wizard_set shows or hides the first-run tour and switches the
' main tab to the one each step describes. Whichever routine ran last leaves its own title in
' grpFRW, and that title decides whether the first-run routine may remove the tab when hiding it.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Financial planning -------------------------------------------------------------------------------------------------------"
    Public Sub Financial_plan_wizard_set(Optional ByVal tSpecify_step As Boolean = False)
        Dim iL As New udtLocals
        With iL
            .Subr = "Financial plan wizard"
            ' Both uOp fields name this routine, so any routine called below, including the
            ' tab-change handlers, can tell where it was reached from.
            uOp.Subr = .Subr : uOp.Called_from = .Subr : .Error_count = 0
            .Step_ = "Main start"
            'Range checking: set the next first run wizard step if not specified
            If uUser.First_run_wizard Then 'Start the first run financial plan wizard: it's the first time in and every time in until the user turns it off
                ' While the first-run tour is on, the sample plan is shown read-only and none of
                ' the step logic below runs. Control passes straight to the shared calls after the
                ' step block.
                txtFp_bank_account_balance.ReadOnly = True
                txtFp_income.ReadOnly = True
                txtFp_accrec.ReadOnly = True
                txtFp_accpay.ReadOnly = True
                BindingNavigator_FP_AddNewItem.Available = False
                BindingNavigator_FP_DeleteItem.Available = False
                dgvFP.ReadOnly = True
                dgvFP.AllowUserToAddRows = False
                dgvFP.AllowUserToDeleteRows = False
                dgvFP.TabStop = False
                lblFp_save_status.Text = ""
                lblFp_activation_status.Text = ""
            Else
                ' From here on, the step is only ever raised by the checks below, apart from the
                ' jumps to S7. A step the user has already moved past is kept.
                btnFirst_run_next.Enabled = False
                ' An activated plan can't be changed, so the wizard always resumes at the last
                ' step, with the week-ending list focused to pick another week.
                If gFp.Fp_activated Then 'Resume at step 7
                    gFp.Wizard_step = enumFinancial_planning_wizard_steps.S7_Activate
                    cboFp_week_ending.Focus()
                Else 'Resume or start at the first incomplete step: A field could be set by the user, or just loaded. These values are saved;
                    ' When the caller has just set the step, for example when the user forces a
                    ' move, the saved step is left as it is.
                    If Not tSpecify_step Then 'Didn't just now set the step, as when user forces move to certain step
                        ' Both dates are treated as meaning no plan date has been chosen yet. The
                        ' step is S0 until the date picker is visible, and S1 once it is.
                        If gFp.Fp_date = #1/1/1904# Or gFp.Fp_date = #1/1/0001# Then
                            If Not DateTimePicker_FP.Visible Then
                                If gFp.Wizard_step < enumFinancial_planning_wizard_steps.S0_Zero Then _
gFp.Wizard_step = enumFinancial_planning_wizard_steps.S0_Zero
                            Else
                                If gFp.Wizard_step < enumFinancial_planning_wizard_steps.S1_Date Then _
gFp.Wizard_step = enumFinancial_planning_wizard_steps.S1_Date
                            End If
                        ElseIf gFp.Fp_bank_balance = -1 Or gFp.Fp_bank_balance = 0 Or _
txtFp_bank_account_balance.Text = "" Or txtFp_bank_account_balance.Text = Format(0, uActive.Currency_format) Then
                            If gFp.Wizard_step < enumFinancial_planning_wizard_steps.S2_Bank_account_balance Then
                                gFp.Wizard_step = enumFinancial_planning_wizard_steps.S2_Bank_account_balance
                            End If
                        ElseIf gFp.Fp_income = -1 Or gFp.Fp_income = 0 Or _
txtFp_income.Text = "" Or txtFp_income.Text = Format(0, uActive.Currency_format) Then
                            If gFp.Wizard_step < enumFinancial_planning_wizard_steps.S3_Income Then
                                gFp.Wizard_step = enumFinancial_planning_wizard_steps.S3_Income
                            End If
                        ElseIf gFp.Fp_accrec = -1 Or gFp.Fp_accrec = 0 Or _
txtFp_accrec.Text = "" Or txtFp_accrec.Text = Format(0, uActive.Currency_format) Then
                            If gFp.Wizard_step < enumFinancial_planning_wizard_steps.S4_Accounts_receivable Then
                                gFp.Wizard_step = enumFinancial_planning_wizard_steps.S4_Accounts_receivable
                            End If
                        ElseIf gFp.Fp_accpay = -1 Or gFp.Fp_accpay = 0 Or _
txtFp_accpay.Text = "" Or txtFp_accpay.Text = Format(0, uActive.Currency_format) Then
                            If gFp.Wizard_step < enumFinancial_planning_wizard_steps.S5_Accounts_payable Then
                                gFp.Wizard_step = enumFinancial_planning_wizard_steps.S5_Accounts_payable
                            End If
                        Else
                            ' All four amounts are entered, so the plan lines come next. If the
                            ' plan has no unsaved changes, the wizard jumps straight to S7 to
                            ' activate.
                            If gFp.Wizard_step < enumFinancial_planning_wizard_steps.S6_Financial_planning_lines Then _
gFp.Wizard_step = enumFinancial_planning_wizard_steps.S6_Financial_planning_lines
                            If Not gFp.Fp_changed Then
                                gFp.Wizard_step = enumFinancial_planning_wizard_steps.S7_Activate
                            End If
                        End If
                    End If

                    ' The Then branch is empty on purpose: the plan's input controls are enabled
                    ' and given normal colours only once a date exists.
                    If gFp.Fp_date = #1/1/0001# Or gFp.Fp_date = #1/1/1904# Then
                    Else
                        cboFP_bank_accounts.Enabled = True
                        cboFP_bank_accounts.BackColor = SystemColors.Window
                        cboFp_week_ending.Enabled = True
                        cboFp_week_ending.BackColor = SystemColors.Window
                        txtFp_bank_account_balance.Enabled = True
                        txtFp_bank_account_balance.BackColor = SystemColors.Window
                        txtFp_income.Enabled = True
                        txtFp_income.BackColor = SystemColors.Window
                        txtFp_accrec.Enabled = True
                        txtFp_accrec.BackColor = SystemColors.Window
                        txtFp_accpay.Enabled = True
                        txtFp_accpay.BackColor = SystemColors.Window
                        dgvFP.BackgroundColor = SystemColors.Window
                    End If

                    ' The wizard tab is appended at the end and selected only for a dated plan
                    ' that is not yet activated.
                    If gFp.Fp_date = #1/1/0001# Or gFp.Fp_date = #1/1/1904# Or gFp.Fp_activated Then
                    Else 'Just means populate the FP; not activate it
                        If Not tabControl_top.TabPages.Contains(tabFirst_run_wizard) Then _
                            tabControl_top.TabPages.Insert(tabControl_top.TabCount, tabFirst_run_wizard)
                        tabControl_top.SelectedTab = tabFirst_run_wizard
                    End If

                    grpFRW.Text = "Financial Plan Wizard:"
                    If gFp.Fp_date = #1/1/0001# Or gFp.Fp_date = #1/1/1904# Or gFp.Fp_activated Then
                    Else 'Showing FRW by opening it; otherwise show it because it is freshly embarked
                        ' Both panels are opened and the first is given two thirds of the width.
                        ' For example, a width of 900 gives a splitter distance of 600, and CInt
                        ' rounds any fraction.
                        top_split_container.Panel1Collapsed = False
                        top_split_container.Panel2Collapsed = False
                        top_split_container.SplitterDistance = CInt(top_split_container.Width * 2 / 3)
                    End If
                    txtFRW.Text = _
        "Create a new financial plan wizard: Financier will guide you through the steps of the process." & vbNewLine
                    ' Str puts a leading space before a non-negative number, so step 3 reads
                    ' "Financial Plan wizard step 3 of 7."
                    txtFRW.Text = txtFRW.Text & _
"Financial Plan wizard step" & Str(gFp.Wizard_step) & " of" & Str(7) & "." & vbNewLine

                    .Step_ = "Set defaults"
                    ' Escape on the form now presses btnFp_cancel.
                    CancelButton = btnFp_cancel

                    'Set up components and text
                    If gFp.Wizard_step <= 0 Then
                        ' S0 and any negative step both ask for a new plan. There is nothing to go
                        ' back to, so Back is hidden.
                        .Step_ = "Click the new financial plan button"
                        btnFirst_run_back.Visible = False
                        txtFRW.Text = txtFRW.Text & _
    "Click the New Financial Plan button to begin."
                        btnFp_new_fp.Focus()
                    ElseIf gFp.Wizard_step = enumFinancial_planning_wizard_steps.S1_Date Then
                        .Step_ = "Date"
                        ' The main splitter is only ever widened to fit the longer text, never
                        ' narrowed.
                        If frmMain_splitcontainer.SplitterDistance < 150 Then frmMain_splitcontainer.SplitterDistance = 150
                        txtFRW.Text = txtFRW.Text & _
"Choose the financial plan week ending. This is the end of the week when you are going to spend " & _
"or save your money; the week after the income was earned." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Navigate to the date desired. You can navigate with the arrow keys." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Click Start when you are ready."
                        DateTimePicker_FP.CalendarTitleBackColor = uApp.Colours.Highlight
                        BindingNavigator_FP.Enabled = False
                        DateTimePicker_FP.Focus()
                    ElseIf gFp.Wizard_step = enumFinancial_planning_wizard_steps.S2_Bank_account_balance Then
                        .Step_ = "Bank account balance"
                        txtFRW.Text = txtFRW.Text & _
"Enter the bank account balance." & vbNewLine
                        txtFp_bank_account_balance.BackColor = uApp.Colours.Highlight
                        txtFp_bank_account_balance.Focus()
                    ElseIf gFp.Wizard_step = enumFinancial_planning_wizard_steps.S3_Income Then
                        .Step_ = "Income"
                        txtFRW.Text = txtFRW.Text & _
"Enter the total amount of money received last week." & vbNewLine
                        txtFp_income.BackColor = uApp.Colours.Highlight
                        txtFp_income.Focus()
                    ElseIf gFp.Wizard_step = enumFinancial_planning_wizard_steps.S4_Accounts_receivable Then
                        .Step_ = "Accounts receivable"
                        txtFRW.Text = txtFRW.Text & _
"Enter the total amount of money owed to you." & vbNewLine
                        txtFp_accrec.BackColor = uApp.Colours.Highlight
                        txtFp_accrec.Focus()
                    ElseIf gFp.Wizard_step = enumFinancial_planning_wizard_steps.S5_Accounts_payable Then
                        .Step_ = "Accounts payable"
                        txtFRW.Text = txtFRW.Text & _
"Enter the total amount of money you owe." & vbNewLine
                        txtFp_accpay.BackColor = uApp.Colours.Highlight
                        txtFp_accpay.Focus()
                    ElseIf gFp.Wizard_step = enumFinancial_planning_wizard_steps.S6_Financial_planning_lines Then
                        .Step_ = "Financial planning lines"
                        If frmMain_splitcontainer.SplitterDistance < 200 Then frmMain_splitcontainer.SplitterDistance = 200
                        txtFRW.Text = txtFRW.Text & _
"Enter the details of your financial plan; how much you want to spend on what items, and how much you want to save (set-aside) on what items." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Once you have allocated all of your income and the remainder is zero, you can finalise and activate your plan by clicking the Activate button." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"This will save your financial plan, and record how you have distributed your money." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Money allocated to set-asides will appear there." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Money to be used from a set-aside will be removed from it." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"" & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Now, review your financial plan for a moment. Will it improve solvency or viability?"
                        ' The navigator is enabled again at the line steps so rows can be added
                        ' and removed. It was disabled at the date step.
                        BindingNavigator_FP.Enabled = True
                        dgvFP.BackgroundColor = uApp.Colours.Highlight
                        dgvFP.Focus()
                    ElseIf gFp.Wizard_step = enumFinancial_planning_wizard_steps.S7_Activate Then
                        .Step_ = "Activate it"
                        If frmMain_splitcontainer.SplitterDistance < 200 Then frmMain_splitcontainer.SplitterDistance = 200
                        txtFRW.Text = txtFRW.Text & _
"Enter the details of your financial plan; how much you want to spend on what items, and how much you want to save (set-aside) on what items." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Once you have allocated all of your income and the remainder is zero, you can finalise and activate your plan by clicking the Activate button." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"This will record how you have distributed your money." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Money allocated to set-asides will appear there." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Money to be used from a set-aside will be removed from it." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"" & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Now, review your financial plan for a moment. Will it improve solvency or viability?" & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Once you activate your financial plan, it can't be changed." & vbNewLine
                        txtFRW.Text = txtFRW.Text & _
"Click the Activate button when you are happy with your financial plan."
                        BindingNavigator_FP.Enabled = True
                        dgvFP.BackgroundColor = uApp.Colours.Highlight
                        dgvFP.Focus()
                    Else
                        ' Any step value outside S0 to S7 counts as an error and jumps to
                        ' proc_exit, skipping the total, button, status and recommendation calls.
                        Stop : .Error_count = .Error_count + 1 : .Success = enumBoolean_extended.False_
                        GoTo proc_exit
                    End If
                End If
            End If

            ' Long guidance, such as that written for S6 and S7, needs more room, so the main
            ' splitter is widened to at least 225.
            If Len(txtFRW.Text) > 700 Then
                If frmMain_splitcontainer.SplitterDistance < 225 Then frmMain_splitcontainer.SplitterDistance = 225
            End If

            If gFp.Fp_activated Then
                btnFp_new_fp.Focus()
            Else
                ' A plan whose date is still 1/1/1904 is new, so its state is not checked.
                If Not gFp.Fp_activated And Not gFp.Fp_date = #1/1/1904# Then 'Don't check the state of a new plan
                    .Step_ = "Call Financial plan state check"
                    Financial_plan_state_check(False)
                End If
                ' uOp.Subr is set back to this routine after each call, so that later steps and
                ' Error_process see this routine's name.
                uOp.Subr = .Subr
            End If

            .Step_ = "Call Financial plan total set"
            ' These calls always run, including during the first-run tour and for an activated
            ' plan, so totals, buttons, activation status and recommendations match the step just
            ' set.
            Financial_plan_total_set()
            uOp.Subr = .Subr
            .Step_ = "Call Financial plan button status set"
            Financial_plan_button_status_set()
            uOp.Subr = .Subr

            .Step_ = "Call Financial plan activated status set"
            Financial_plan_activated_status_set()
            uOp.Subr = .Subr

            .Step_ = "Call Financial plan set recommendations"
            Financial_plan_recommendations_set()
            uOp.Subr = .Subr

            Statuslabel2_set("", Nothing)
            uOp.Subr = .Subr

proc_exit:
            ' Error_process and Success_check settle .Success from the error count, and
            ' uOp.Success copies the result for the caller.
            Error_process(iL) : Success_check(iL, True)
            uOp.Subr = "" : If .Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
        End With 'iL
    End Sub

    ''' <summary>
    ''' Shows the first-run wizard in the top panel for the step in uUser.First_run_wizard_step, on
    ''' the tab that step is about, or hides it (tOn False, or the wizard neither on nor pending).
    ''' Step 1 is on Home, 2 to 5 on the sample Financial Plan, 6 to 9 on Set-Asides, and the last
    ''' step, First_run_wizard_max, back on the Financial Plan, where Start begins the user's plan.
    ''' Tab changes made here carry Called_from "First run wizard set", so the tab handlers do not
    ''' call back in.
    ''' </summary>
    Public Sub First_run_wizard_set(ByVal tOn As Boolean)
        ' tTab starts as tabHome, which is the tab for step 1. Every other step sets it in the
        ' Select Case below.
        Dim iL As New udtLocals
        Dim tTab As TabPage = tabHome
        With iL
            .Subr = "First run wizard set"
            uOp.Subr = .Subr : uOp.Called_from = .Subr
            .Step_ = "Main start"

            ' The tour is shown when asked for and it is either already on or has never been
            ' completed. Any other call hides it.
            If tOn And (uUser.First_run_wizard Or Not uUser.First_run_wizard_completed) Then
                ' In a one-line If, both statements after Then depend on the test, so preferences
                ' are marked changed only when the tour is switched on here.
                If Not uUser.First_run_wizard Then uUser.First_run_wizard = True : uUser.Preferences_changed = True
                ' The step is clamped to the range 1 to max. For example, with max 10, a step of 0
                ' becomes 1 and a step of 12 becomes 10.
                If uUser.First_run_wizard_max < 1 Then uUser.First_run_wizard_max = 10
                If uUser.First_run_wizard_step < 1 Then uUser.First_run_wizard_step = 1
                If uUser.First_run_wizard_step > uUser.First_run_wizard_max Then uUser.First_run_wizard_step = uUser.First_run_wizard_max

                .Step_ = "Show the wizard"
                If Not tabControl_top.TabPages.Contains(tabFirst_run_wizard) Then tabControl_top.TabPages.Insert(tabControl_top.TabCount, tabFirst_run_wizard)
                ' While a dialogue is active, the wizard tab is added but not brought forward, so
                ' the dialogue keeps focus.
                If Not uDialogue.Active Then
                    tabControl_top.SelectedTab = tabFirst_run_wizard
                    top_split_container.Panel1Collapsed = False
                End If
                grpFRW.Text = "First Run Wizard:"
                ' Back is available from step 2 onwards. Next is always shown and re-enabled here,
                ' because the Financial Plan wizard disables it.
                btnFirst_run_back.Visible = uUser.First_run_wizard_step > 1
                btnFirst_run_next.Visible = True
                btnFirst_run_next.Enabled = True
                btnFirst_run_cancel.Visible = True
                btnFirst_run_next.Text = "&Next"
                txtFRW.Text = "Welcome to " & uApp.App_name & ": this wizard shows you round it." & vbNewLine &
                    "First run wizard step" & Str(uUser.First_run_wizard_step) & " of" & Str(uUser.First_run_wizard_max) & "." & vbNewLine

                .Step_ = "Step " & uUser.First_run_wizard_step
                ' The steps are matched by number. Case Else handles step 10 and any higher step,
                ' since the clamp above stops at First_run_wizard_max.
                Select Case uUser.First_run_wizard_step
                    Case 1
                        txtFRW.Text &= uApp.Name_short & " helps you plan each week's money for each of your bank accounts: what comes in, what goes out, and what you set aside for later." & vbNewLine &
                            "Click Next to look at a sample financial plan."
                    Case 2
                        tTab = tabFinPlan
                        txtFRW.Text &= "This is the Financial Plan tab, showing the sample bank account's plan. A plan covers one week, and is named by the Sunday the week ends on." & vbNewLine &
                            "Choose the bank account and the week ending at the top."
                    Case 3
                        tTab = tabFinPlan
                        txtFRW.Text &= "Each plan starts from the bank account balance and last week's income, with the money owed to you (receivables) and what you owe (payables)."
                    Case 4
                        tTab = tabFinPlan
                        txtFRW.Text &= "The lines say what the income is spent on: the item, the creditor, a description, the payment type and the amount, beside last plan's amount." & vbNewLine &
                            "A line paid ""Set-aside"" saves money into the set-aside of that name; ""From set-aside"" spends it from there."
                    Case 5
                        tTab = tabFinPlan
                        txtFRW.Text &= "When the lines add up to the income, the remainder is zero and the plan can be activated: the set-asides are then updated and the plan can no longer be changed."
                    Case 6
                        tTab = tabSas
                        txtFRW.Text &= "This is the Set-Asides tab: the money in a bank account kept for particular purposes. The Reserve takes up whatever of the balance is not set aside elsewhere."
                    Case 7
                        tTab = tabSas
                        txtFRW.Text &= "Now add your own bank account: choose ""Add bank account"" in the bank account list and give it a name."
                    Case 8
                        tTab = tabSas
                        txtFRW.Text &= "Enter your bank account's balance, then click Next."
                    Case 9
                        tTab = tabSas
                        txtFRW.Text &= "Add the set-asides you keep in this account with the navigator's + button, and save them." & vbNewLine &
                            "Then click Show me to go to your Financial Plan."
                        btnFirst_run_next.Text = "&Show me"
                    Case Else
                        tTab = tabFinPlan
                        txtFRW.Text &= "You are ready to make your first financial plan." & vbNewLine &
                            "Click Start: the Financial Plan wizard takes you through it step by step."
                        btnFirst_run_next.Text = "&Start"
                End Select

                .Step_ = "Show " & tTab.Name
                ' The step's tab is added back to the main tab control if it has been removed,
                ' before any attempt to select it.
                If Not tabControl_main.TabPages.Contains(tTab) Then tabControl_main.TabPages.Insert(tabControl_main.TabCount, tTab)
                ' Selecting a different tab raises the tab-change handlers, so uOp is set back to
                ' this routine afterwards.
                If Not uDialogue.Active And tabControl_main.SelectedTab IsNot tTab Then
                    tabControl_main.SelectedTab = tTab
                    uOp.Subr = .Subr : uOp.Called_from = .Subr
                ElseIf tTab Is tabSas Then
                    ' The Set-Asides controls and account list open up step by step, so the tab is prepared again for each step on it.
                    tabControl_main_SelectedIndexChanged(Nothing, Nothing)
                    uOp.Subr = .Subr : uOp.Called_from = .Subr
                End If
                Statuslabel2_set("", Nothing)
            Else
                .Step_ = "Hide the wizard"
                ' Only the first-run tour's own tab is removed. When the Financial Plan wizard has
                ' retitled the group box, the tab and panel are left for it.
                If grpFRW.Text = "First Run Wizard:" Then
                    tabControl_top.TabPages.Remove(tabFirst_run_wizard)
                    If Not uDialogue.Active Then top_split_container.Panel1Collapsed = True
                End If
            End If

            ' The callers' preparation reserves 44 progress-bar steps for the wizard.
            If uApp.Progressbar_show And uApp.Progressbar_steps_difference >= 44 Then
                ' The bar is moved forward 43 steps only when at least 44 remain in the
                ' difference, and it is then updated through ToolStripProgressBar1_set(False).
                uApp.Progressbar_step += 43
                ToolStripProgressBar1_set(False)
            End If

            ' Success is settled from the error count and handed to the caller through
            ' uOp.Success.
            Error_process(iL) : Success_check(iL, True)
            uOp.Subr = "" : If .Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
        End With
    End Sub
#End Region
End Class
