''' <summary>
''' Sets up this program's own globals and runs the local hooks of a shared start-up and shutdown
''' framework: naming, table names, help texts, run-count prompts, data upgrades, first-run sample
''' data and saving on exit. Most routines follow one pattern. A udtLocals record l tracks the
''' routine name, step and outcome. Each helper reports back through the shared uOp.Success and
''' uOp.Subr. A failure increments l.Error_count and jumps to the routine's exit label, where
''' Success_check settles l.Success and copies it into uOp.Success for the caller. Dialogues opened
''' by Run_count_check_local are answered later in Run_count_check_local_after_dialogue_tab, which
''' matches them by prompt text.
''' </summary>
Module Kernel
    
    Public Const cKernel_version As Date = #2/20/2022#
    
    ''' <summary>
    ''' Runs the setup in a fixed order because later steps read earlier results. Name_short is
    ''' embedded in the standard texts, table names and help texts, and gBas, gFp and gSas copy
    ''' names out of gTables. The outcome is reported through uOp.Success.
    ''' </summary>
    Public Sub Kernel_local_pre()
        
        Dim l As udtLocals
        l.Subr = "Kernel local pre"
        
        l.Step_ = "Set uApp"
        uApp.App_name = "Financier Personal Edition"
        ' Turns every space into an underscore, so "Alpha Beta Gamma" becomes "Alpha_Beta_Gamma".
        uApp.Internal_name = Replace(uApp.App_name, " ", "_")
        ' Name_short is the first word of the name, or the whole name when it has no space. For
        ' "Alpha Beta", InStr returns 6 and Left takes 5 characters, giving "Alpha".
        If InStr(uApp.App_name, " ") = 0 Then
            uApp.Name_short = uApp.App_name
        Else
            uApp.Name_short = Left(uApp.App_name, InStr(uApp.App_name, " ") - 1)
        End If
        ' The log and preferences names reuse the short name, so they change whenever App_name's
        ' first word changes.
        uApp.Name_for_log = uApp.Name_short
        uApp.Name_for_preferences = uApp.Name_short
        uApp.English_name = uApp.App_name
        
        uApp.App_build_number = 28.0
        uApp.App_revision_date = #2/21/2022#
        
        ' Debug mode needs both an attached debugger and a machine flagged as development or
        ' testing. A debugger on an ordinary machine does not turn it on.
        If Debugger.IsAttached And (uMachine.Development_machine Or uMachine.Testing_machine) Then
            uApp.Debug = True
        End If
        
        ' Baseline for the progress bar. Later routines add to this total: 8 for an upgrade, 3 for
        ' first run, and 1 for each prompt or save.
        uApp.Progressbar_steps_total = 45
        
        l.Step_ = "Set gStandard_texts"
        gStandard_texts_populate()
        
        l.Step_ = "Set uApp.Run_count.Iteration_message(x)"
        ' ReDim Preserve keeps any entries already held below index 3. Only slots 3 and 4 are
        ' filled here, and the arrays get an upper bound of 4.
        ReDim Preserve uApp.Run_count.Iteration(4)
        ReDim Preserve uApp.Run_count.Iteration_message(4)
        ' Run-count threshold for message 3. Run_count_check_local offers it once Run_count.Count
        ' >= 2.
        uApp.Run_count.Iteration(3) = 2
        uApp.Run_count.Iteration_message(3) = "Looks like you've run " & uApp.App_name & " before." & vbNewLine
        uApp.Run_count.Iteration_message(3) = uApp.Run_count.Iteration_message(3) & "When you create a new financial plan, do you want to copy the previous one (recommended), or else start with a blank one?" & vbNewLine
        ' Reading tabSettings.Text goes through My.Forms, so it uses or creates the default
        ' frmMain instance. The message shows the tab's current caption.
        uApp.Run_count.Iteration_message(3) = uApp.Run_count.Iteration_message(3) & "You can set this in Edit menu: " & My.Forms.frmMain.tabSettings.Text & "."
        
        ' Threshold for message 4: it is offered once Run_count.Count >= 5.
        uApp.Run_count.Iteration(4) = 5
        uApp.Run_count.Iteration_message(4) = "Looks like you've run " & uApp.App_name & " a few times." & vbNewLine
        uApp.Run_count.Iteration_message(4) = uApp.Run_count.Iteration_message(4) & uApp.Name_short & " can be used for personal use, or for a small business; and the suggestions for each are slightly different. "
        uApp.Run_count.Iteration_message(4) = uApp.Run_count.Iteration_message(4) & "If you want to do both; pick one option for now, and you can change it later." & vbNewLine
        uApp.Run_count.Iteration_message(4) = uApp.Run_count.Iteration_message(4) & "Do you use " & uApp.Name_short & " for personal use?" & vbNewLine
        uApp.Run_count.Iteration_message(4) = uApp.Run_count.Iteration_message(4) & "You can set this in Edit menu: " & My.Forms.frmMain.tabSettings.Text & "."
        
        l.Step_ = "Set uUser"
        Dim tVerbose_level As Short = 10
        uUser_populate(tVerbose_level)
        
        l.Step_ = "Set local table names"
        ' Must precede gBas_populate, gFp_populate and gSas_populate, which copy their
        ' Default_table_name from gTables.
        gTables_populate()
        
        l.Step_ = "Set per application, as desired"
        gBas_populate()
        gFp_populate()
        gSas_populate()
        
        l.Step_ = "Set context sensitive help"
        uCon_help.Brought = uApp.App_name & ", the Financial Planning programme, has been brought to you by Brightfield Software." & vbNewLine
        uCon_help.Brought = uCon_help.Brought & "www.brightfieldsoftware.example."
        l.Step_ = "Set help uncommon"
        gCon_help_populate()
        
        uEmail_connection.Smtp_working = True
        
        ' Success_check settles l.Success from the state in l. Only True_ is turned into
        ' uOp.Success = True below; any other value is treated as failure.
        Success_check(l, True)
        
        uOp.Subr = ""
        If l.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            ' On failure the main form's status label is set to show the failed routine's name.
            uOp.Success = False
            Stop
            My.Forms.frmMain.Statuslabel1_failed(l.Subr)
        End If
        
    End Sub
    
    ''' <summary>
    ''' Filled only once, guarded by Initialised. Because the text embeds Name_short, this must run
    ''' after Name_short is set, and later calls keep the first value.
    ''' </summary>
    Public Sub gStandard_texts_populate()
        Dim l As New udtLocals
        l.Subr = "Set udtStandard_texts"
        
        If Not Declarations.gStandard_texts.Initialised Then
            Declarations.gStandard_texts.Automatically_added = "Automatically added by " & uApp.Name_short & "."
            
            Declarations.gStandard_texts.Initialised = True
        End If
        
    End Sub
    
    ''' <summary>
    ''' Builds the table names by prefixing the short name. A short name of "Alpha" gives
    ''' "Alpha_Bank_account", "Alpha_Fp", "Alpha_Fp_line" and "Alpha_Setaside". The Initialised
    ''' guard keeps the first set even if Name_short changes later.
    ''' </summary>
    Public Sub gTables_populate()
        
        If Not Declarations.gTables.Initialised Then
            Declarations.gTables.Bank_account = uApp.Name_short & "_Bank_account"
            Declarations.gTables.Financial_plan = uApp.Name_short & "_Fp"
            Declarations.gTables.Financial_plan_line = uApp.Name_short & "_Fp_line"
            Declarations.gTables.Setaside = uApp.Name_short & "_Setaside"
            Declarations.gTables.Initialised = True
        End If
        
    End Sub
    
    ''' <summary>
    ''' Builds the context help texts once, guarded by Initialised. Other routines read these
    ''' fields, and Run_count_check_local writes slot 4 of Sas_default.
    ''' </summary>
    Public Sub gCon_help_populate()
        
        If Not gCon_help.Initialised Then
            gCon_help.Fp_default = "This tab shows the details of your financial plan for this week." & vbNewLine
            gCon_help.Fp_default = gCon_help.Fp_default & "A financial plan is taking the money that you earned last week, and working out of how much you're going to spend on what, this week." & vbNewLine
            gCon_help.Fp_default = gCon_help.Fp_default & "Once the you have allocated all of your income, you can finalise and activate your plan by clicking the Activate button." & vbNewLine
            
            ' Creates slots 0 to 4. Slots 1 to 3 are filled here, slot 0 stays unset, and slot 4
            ' is written by Run_count_check_local once the run count reaches 3. Slot 2 ends
            ' mid-sentence with "or" and continues in slot 3, so the slots read as one text in
            ' index order.
            ReDim gCon_help.Sas_default(4)
            gCon_help.Sas_default(1) = "This tab shows the details of how much you have set-aside (saved up) for what items; in each bank account." & vbNewLine
            gCon_help.Sas_default(2) = "When you activate a financial plan, " & uApp.Name_short & " adds amounts to set-asides, or uses money from set-asides." & vbNewLine
            gCon_help.Sas_default(2) = gCon_help.Sas_default(2) & "You can update any set-aside at any time." & vbNewLine
            gCon_help.Sas_default(2) = gCon_help.Sas_default(2) & "The Reserves set-aside will automatically balance the total set-aside compared to your bank account."
            gCon_help.Sas_default(2) = gCon_help.Sas_default(2) & vbNewLine
            gCon_help.Sas_default(2) = gCon_help.Sas_default(2) & "You can also rename any bank account by pressing the Edit button, or" & vbNewLine
            gCon_help.Sas_default(3) = "Add a new bank account by selecting Add bank account from the bank accounts drop down menu." & vbNewLine
            
            gCon_help.Sas_edit_account_name = "Please enter the new name for this bank account."
            
            gCon_help.Initialised = True
        End If
        
    End Sub
    
    ''' <summary>
    ''' Has no Initialised guard, so each call copies the current gTables.Bank_account again.
    ''' gTables_populate must therefore have run first.
    ''' </summary>
    Public Sub gBas_populate()
        Dim l As New udtLocals
        l.Subr = "Set gBas"
        
        gBas.Default_table_name = gTables.Bank_account
        
    End Sub
    
    ''' <summary>
    ''' Resets the current financial plan to empty defaults with no Initialised guard. Each call
    ''' discards any plan held in gFp, including its lines and the Fp_changed flag that
    ''' End_game_local uses to decide whether to save.
    ''' </summary>
    Public Sub gFp_populate()
        Dim l As New udtLocals
        l.Subr = "Set gFp"
        
        gFp.Fp_id = 0
        ' A fixed placeholder date marks the plan as not yet dated.
        gFp.Fp_date = #1/1/1904#
        gFp.Fp_bank_balance = 0
        gFp.Fp_income = 0
        gFp.Fp_accrec = 0
        gFp.Fp_accpay = 0
        gFp.Fp_total = 0
        gFp.Fp_activated = False
        gFp.Fp_changed = False
        gFp.Fp_line = Nothing
        
        gFp.Default_table_name = gTables.Financial_plan
        ' Puts the planning wizard back at its first step.
        gFp.Wizard_step = enumFinancial_planning_wizard_steps.S0_Zero
        gFp.Initialised = True
        
    End Sub
    
    ''' <summary>
    ''' Runs once, guarded by Initialised. gSas_redim(0) leaves one element, index 0, in each
    ''' set-aside array.
    ''' </summary>
    Public Sub gSas_populate()
        
        If Not gSas.Initialised Then
            gSas_redim(0)
            gSas.Default_table_name = gTables.Setaside
            ' -1 is outside every array index, so no row is pending deletion.
            gSas.Row_being_deleted = -1
            
            gSas.Initialised = True
        End If
        
    End Sub
    
    ''' <summary>
    ''' Keeps the four parallel set-aside arrays at the same upper bound, so index i in each array
    ''' describes the same set-aside. tSize is an upper bound: gSas_redim(3) gives elements 0 to 3.
    ''' With tPreserve, existing values up to the new bound are kept and anything past it is
    ''' dropped. Without it, every array is cleared.
    ''' </summary>
    Public Sub gSas_redim(ByVal tSize As Integer, Optional ByVal tPreserve As Boolean = False)
        
        If tPreserve Then
            ReDim Preserve gSas.Sas_id(tSize)
            ReDim Preserve gSas.Sas_name(tSize)
            ReDim Preserve gSas.Sas_balance(tSize)
            ReDim Preserve gSas.Sas_note(tSize)
        Else
            ReDim gSas.Sas_id(tSize)
            ReDim gSas.Sas_name(tSize)
            ReDim gSas.Sas_balance(tSize)
            ReDim gSas.Sas_note(tSize)
        End If
        
    End Sub
    
    ''' <summary>
    ''' Shutdown hook. Any runtime error after the On Error line jumps to myEnd. There it is
    ''' captured, and also displayed unless the app is already terminating. The result is then
    ''' reported through uOp.Success as elsewhere.
    ''' </summary>
    Public Sub Kernel_local_post()
        Dim l As New udtLocals
        l.Subr = "Kernel local post"
        l.Status = enumStatus.Initiation
        On Error GoTo myEnd
        Log_write(l, 0, False)
        
        uOp.Subr = l.Subr
        uOp.Success = False
        l.Success = enumBoolean_extended.Null_
        l.Status = enumStatus.Null_
        
        l.Step_ = "Main start"
        
        Error_process(l)
        
myEnd:
        
        ' Err.Number is non-zero only when control arrived through the error jump. Normal
        ' fall-through skips the capture.
        If Err.Number <> 0 Then
            ' The first capture passes False. The second one, made only when Terminating is 0,
            ' passes True and is followed by a visible error display, so no dialogue appears
            ' during termination.
            Error_captured(l, False)
            
            If uApp.Terminating = 0 Then
                Dim eNumber As Decimal = l.Error_number
                
                Error_captured(l, True)
                Call Error_display(l)
            End If
        End If
        
        Success_check(l, True)
        Log_write(l, 0, False)
        uOp.Success = False
        uOp.Subr = l.Subr
        
        ' Clears the main form's status label once shutdown work is logged.
        My.Forms.frmMain.Statuslabel1_set("", False)
        
        uOp.Subr = ""
        If l.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
        
    End Sub
    
    ''' <summary>
    ''' Brings stored data up to the current revision. tApp_revision_last is the revision the data
    ''' was last used with. Each fix runs only when that revision is older than the fix's own
    ''' cutoff, and the cutoffs are checked in ascending order. Data several revisions behind
    ''' therefore gets every missing fix in sequence, while data between two cutoffs skips the
    ''' earlier fix and gets the later ones. tUpgraded is passed by reference to every fix.
    ''' </summary>
    Public Sub App_revision_upgrade_local(ByRef tApp_revision_last As Date, _
        ByVal tDb As udtDatabase_oledb, _
        ByRef tUpgraded As Boolean)
        
        Dim l As New udtLocals
        l.Subr = "App_revision upgrade local"
        l.Status = enumStatus.Initiation
        Log_write(l, 0, False)
        uOp.Success = False
        l.Success = enumBoolean_extended.Null_
        
        ' Adds 8 to the progress total for the upgrade work.
        uApp.Progressbar_steps_total = uApp.Progressbar_steps_total + 8
        My.Forms.frmMain.Statuslabel1_set("", False)
        l.Status = enumStatus.Null_
        
        l.Step_ = "Main start"
        
        ' Perform the necessary fixes from the last revision date, to the current.
        
        l.Step_ = "Check versions"
        ' The revision date is stored in l.Msg through VB's implicit Date-to-String conversion.
        l.Msg = uApp.App_revision_date
        Select Case uApp.App_build_number
            Case Is >= 1.21
                
        End Select
        
        ' When the stored revision is not older than this build's revision date, every
        ' revision-gated fix is skipped.
        If tApp_revision_last < uApp.App_revision_date Then
            ' An upgrade is needed.
            
            l.Step_ = "Upgrade data"
            ' A tDb that does not point at the memory database is redirected first. A failure here
            ' aborts only when l.Continue_ is not True_, while a failure in any later revision fix
            ' always aborts.
            If tDb.Database_loc <> uMemory.Database_loc Then
                l.Step_ = "Call tDb point to uMemory"
                tDb_point_to_uMemory_fn(tDb)
                uOp.Subr = l.Subr
                ' A helper counts as failed if it left uOp.Event_ empty, did not set uOp.Success,
                ' or the app began terminating.
                If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then
                    Stop
                    l.Error_count += 1
                    l.Status = enumStatus.Failed
                    l.Success = enumBoolean_extended.False_
                    If l.Continue_ <> enumBoolean_extended.True_ Then
                        GoTo GoExit0
                    End If
                End If
                ' Resetting uOp.Success means the next helper must set it to True itself, so a
                ' stale success cannot pass its check.
                uOp.Success = False
            End If
            
            l.Step_ = "Application specific"
            
            If tApp_revision_last < #10/14/2018# Then
                ' Stores how many progress steps remain, total minus current step, just before the
                ' fix runs.
                uApp.Progressbar_steps_difference = uApp.Progressbar_steps_total - uApp.Progressbar_step
                l.Step_ = "Call Data fix Financier_tabDisb to Financier_tabExpenses"
                Database_.Data_fix_Financier_tabDisb_to_Financier_tabExpenses(tDb, tUpgraded)
                uOp.Subr = l.Subr
                ' Unlike the redirect step, this check also fails on a non-zero uError.Number.
                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Stop
                    l.Error_count += 1
                    l.Status = enumStatus.Failed
                    l.Success = enumBoolean_extended.False_
                    GoTo GoExit0
                End If
                uOp.Success = False
            End If
            
            If tApp_revision_last < #12/23/2018# Then ' Implement the change from Fp_line_Item to Fp_line_Item_
                uApp.Progressbar_steps_difference = uApp.Progressbar_steps_total - uApp.Progressbar_step
                l.Step_ = "Call Data fix Fp_line_Item to Fp_line_Item_"
                Database_.Data_fix_Fp_line_Item_to_Fp_line_Item_(tDb, tUpgraded)
                uOp.Subr = l.Subr
                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Stop
                    l.Error_count += 1
                    l.Status = enumStatus.Failed
                    l.Success = enumBoolean_extended.False_
                    GoTo GoExit0
                End If
                uOp.Success = False
            End If
            If tApp_revision_last < #11/4/2020# Then ' Implement the change from My bank account to Sample bank account
                uApp.Progressbar_steps_difference = uApp.Progressbar_steps_total - uApp.Progressbar_step
                l.Step_ = "Call Data fix My bank account to Sample bank account"
                Database_.Data_fix_my_bank_account_to_sample_bank_account(tDb, tUpgraded)
                uOp.Subr = l.Subr
                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Stop
                    l.Error_count += 1
                    l.Status = enumStatus.Failed
                    l.Success = enumBoolean_extended.False_
                    GoTo GoExit0
                End If
                uOp.Success = False
            End If
            
        End If
        
        ' Runs only on a development machine when tDb has an Upgrade_table_name. It ignores
        ' revision dates, points tDb at two resource databases in turn, and applies all three
        ' fixes to each one. Every failure here honours l.Continue_.
        If uMachine.Development_machine And tDb.Upgrade_table_name <> "" Then
            Stop
            
            tDb.Database_loc = uOBTELIO.Prog_file_path & "\Resources\OBTELIO_memory_populated_password.mdb"
            
            l.Step_ = "Call Database instantiate"
            Database_instantiate(tDb)
            uOp.Subr = l.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                l.Error_count += 1
                l.Status = enumStatus.Failed
                l.Success = enumBoolean_extended.False_
                If l.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo GoExit0
                End If
            End If
            uOp.Success = False
            
            l.Step_ = "Call Data fix Financier_tabDisb to Financier_tabExpenses"
            Database_.Data_fix_Financier_tabDisb_to_Financier_tabExpenses(tDb, tUpgraded)
            uOp.Subr = l.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                l.Error_count += 1
                l.Status = enumStatus.Failed
                l.Success = enumBoolean_extended.False_
                If l.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo GoExit0
                End If
            End If
            uOp.Success = False
            
            l.Step_ = "Call Data fix Fp_line_Item to Fp_line_Item_"
            Database_.Data_fix_Fp_line_Item_to_Fp_line_Item_(tDb, tUpgraded)
            uOp.Subr = l.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                l.Error_count += 1
                l.Status = enumStatus.Failed
                l.Success = enumBoolean_extended.False_
                If l.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo GoExit0
                End If
            End If
            uOp.Success = False
            
            l.Step_ = "Call Data fix My bank account to Sample bank account"
            Database_.Data_fix_my_bank_account_to_sample_bank_account(tDb, tUpgraded)
            uOp.Subr = l.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                l.Error_count += 1
                l.Status = enumStatus.Failed
                l.Success = enumBoolean_extended.False_
                If l.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo GoExit0
                End If
            End If
            uOp.Success = False
            
            ' Switches tDb to the second resource database and instantiates it before the same
            ' three fixes are repeated.
            tDb.Database_loc = uOBTELIO.Prog_file_path & "\Resources\OBTELIO_memory_populated_no_password.mdb"
            Database_instantiate(tDb)
            uOp.Subr = l.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                l.Error_count += 1
                l.Status = enumStatus.Failed
                l.Success = enumBoolean_extended.False_
                If l.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo GoExit0
                End If
            End If
            uOp.Success = False
            
            Database_.Data_fix_Financier_tabDisb_to_Financier_tabExpenses(tDb, tUpgraded)
            uOp.Subr = l.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                l.Error_count += 1
                l.Status = enumStatus.Failed
                l.Success = enumBoolean_extended.False_
                If l.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo GoExit0
                End If
            End If
            uOp.Success = False
            
            Database_.Data_fix_Fp_line_Item_to_Fp_line_Item_(tDb, tUpgraded)
            uOp.Subr = l.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                l.Error_count += 1
                l.Status = enumStatus.Failed
                l.Success = enumBoolean_extended.False_
                If l.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo GoExit0
                End If
            End If
            uOp.Success = False
            
            Database_.Data_fix_my_bank_account_to_sample_bank_account(tDb, tUpgraded)
            uOp.Subr = l.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                l.Error_count += 1
                l.Status = enumStatus.Failed
                l.Success = enumBoolean_extended.False_
                If l.Continue_ <> enumBoolean_extended.True_ Then
                    GoTo GoExit0
                End If
            End If
            uOp.Success = False
        End If
        
' Reached both after normal completion and from every aborting failure, so error processing, the
' log entry and the progress bookkeeping always run.
GoExit0:
        
        Error_process(l)
        
        Success_check(l, True)
        Log_write(l, 0, False)
        uOp.Success = False
        
        ' Recomputes the remaining progress steps after the upgrade.
        uApp.Progressbar_steps_difference = uApp.Progressbar_steps_total - uApp.Progressbar_step
        
        uOp.Subr = ""
        If l.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
        
    End Sub
    
    Public Sub Country_detect_from_uMemory_ProgFiles( _
            ByRef tCountry As String, _
            ByRef tName_two_letter As String, _
            ByRef tISOCurrencySymbol As String, _
            ByRef tCurrency_format As String, _
            ByRef tCurrencySymbol As String, _
            ByRef tTelephone_code As String, _
            ByRef tNote As String)
        
    End Sub
    
    ''' <summary>
    ''' First-run hook. It inserts sample data in order: a bank account, then a financial plan, then
    ''' a set-aside. Each success counts one completed step and advances the progress bar, and the
    ''' first failure skips the remaining inserts. tChanged is passed by reference through to each
    ''' insert.
    ''' </summary>
    Public Sub First_run_local(ByRef tChanged As Boolean)
        Dim l As New udtLocals
        l.Subr = "First run local"
        l.Status = enumStatus.Initiation
        Log_write(l, 0, False)
        uOp.Success = False
        ' 3 matches the three sample inserts and the 3 steps added to the progress total.
        l.Steps_to_complete = 3
        
        uApp.Progressbar_steps_total = uApp.Progressbar_steps_total + 3
        My.Forms.frmMain.Statuslabel1_set(l.Subr, False)
        l.Status = enumStatus.Null_
        
        l.Step_ = "Main start"
        l.Step_ = "Check any databases specific to this programme"
        ' Adds a diagnostic line such as "First run local: check any databases specific to this
        ' programme...".
        My.Forms.frmMain.txtDiagnostic_result_append(l.Subr & ": " & LCase(l.Step_) & "..." & vbNewLine)
        
        l.Step_ = "Call Insert sample data"
        
        l.Step_ = "Check sample bank account"
        Database_.Insert_sample_bank_account(tChanged)
        uOp.Subr = l.Subr
        ' Only uOp.Success is checked here, unlike the upgrade steps, which also test uOp.Event_,
        ' uError.Number and termination.
        If uOp.Success = False Then
            Stop
            l.Error_count += 1
            l.Status = enumStatus.Failed
            l.Success = enumBoolean_extended.False_
            GoTo GoExit0_First_run
        End If
        uOp.Success = False
        l.Steps_completed += 1
        My.Forms.frmMain.ToolStripProgressBar1_set(True)
        
        l.Step_ = "Check sample financial plan"
        Database_.Insert_sample_financial_plan(tChanged)
        uOp.Subr = l.Subr
        If uOp.Success = False Then
            Stop
            l.Error_count += 1
            l.Status = enumStatus.Failed
            l.Success = enumBoolean_extended.False_
            GoTo GoExit0_First_run
        End If
        uOp.Success = False
        l.Steps_completed += 1
        My.Forms.frmMain.ToolStripProgressBar1_set(True)
        
        l.Step_ = "Check sample set-aside"
        Database_.Insert_sample_set_aside(tChanged)
        uOp.Subr = l.Subr
        If uOp.Success = False Then
            Stop
            l.Error_count += 1
            l.Status = enumStatus.Failed
            l.Success = enumBoolean_extended.False_
            GoTo GoExit0_First_run
        End If
        uOp.Success = False
        l.Steps_completed += 1
        My.Forms.frmMain.ToolStripProgressBar1_set(True)
        
GoExit0_First_run:
        
        Error_process(l)
        
        Success_check(l, True)
        Log_write(l, 0, False)
        uOp.Success = False
        
        uOp.Subr = l.Subr
        My.Forms.frmMain.Statuslabel1_set("", False)
        
        uOp.Subr = ""
        If l.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
        
    End Sub
    
    Public Sub Log_write_local(ByRef tLocals As udtLocals, ByVal tFree_file As Short)
        Dim tSubr As String = tLocals.Subr
        
    End Sub
    
    ''' <summary>
    ''' Acts on the run count. From the third run it adds an extra set-aside help paragraph. It then
    ''' offers at most one unanswered preference question per call. With Count = 3 and both
    ''' preferences unset, the copy-plan question is eligible (3 &gt;= 2) but the personal-use
    ''' question is not (3 &lt; 5).
    ''' </summary>
    Public Sub Run_count_check_local()
        Dim l As New udtLocals
        l.Subr = "Check run count local"
        uOp.Subr = l.Subr
        l.Step_ = "Main start"
        
        ' Needs Sas_default already sized by gCon_help_populate, because slot 4 is written
        ' directly.
        If uApp.Run_count.Count >= 3 Then
            gCon_help.Sas_default(4) = "A small business, especially a sole trader, might use only one bank account. If so, " & uApp.Name_short & " suggests that you also have a set-aside for "
            gCon_help.Sas_default(4) = gCon_help.Sas_default(4) & """This week's income,"" to keep that money separate from this week's expenses and set-asides; and update the bank account balance in " & uApp.Name_short
            gCon_help.Sas_default(4) = gCon_help.Sas_default(4) & ", each time you check your bank account or statement."
        End If
        
        ' Null_ means the user has not answered yet. Once Run_count_check_local_after_dialogue_tab
        ' stores True_ or False_, the question is not asked again.
        If gUser.New_fp_copy_from_previous = enumBoolean_extended.Null_ And uApp.Run_count.Count >= uApp.Run_count.Iteration(3) Then
            uApp.Progressbar_steps_total += 1
            
            l.Step_ = "Check gUser.New_fp_copy_from_previous"
            uDialogue.Called_from = uOp.Subr
            l.Step_ = "Call Msgbox OBTELIO top"
            Msgbox_OBTELIO_top(uApp.Run_count.Iteration_message(3), enumAlert_types.Information, enumDialogue_types.Yes_no, l.Subr)
            uOp.Subr = l.Subr
            uOp.Success = False
            
            ' If the dialogue is still open after the call, the routine leaves at once, so a
            ' second prompt is not raised while one is pending. The answer is handled by
            ' Run_count_check_local_after_dialogue_tab.
            If uDialogue.Active Then
                GoTo GoExit0_Run_count_check
            End If
        End If
        
        ' With Count = 5 and both preferences unset, the first question opens a dialogue and exits
        ' early, so this one is asked only after that answer is stored.
        If gUser.Personal = enumBoolean_extended.Null_ And uApp.Run_count.Count >= uApp.Run_count.Iteration(4) Then
            uApp.Progressbar_steps_total += 1
            
            l.Step_ = "Check personal or small business"
            uDialogue.Called_from = uOp.Subr
            l.Step_ = "Call Msgbox OBTELIO top"
            Msgbox_OBTELIO_top(uApp.Run_count.Iteration_message(4), enumAlert_types.Information, enumDialogue_types.Yes_no, l.Subr)
            uOp.Subr = l.Subr
            uOp.Success = False
            
            If uDialogue.Active Then
                GoTo GoExit0_Run_count_check
            End If
        End If
        
GoExit0_Run_count_check:
        
        Success_check(l, True)
        uOp.Subr = ""
        If l.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Stop
        End If
        
    End Sub
    
    ''' <summary>
    ''' Applies the answer to the dialogue raised by Run_count_check_local. It identifies which
    ''' question was asked by comparing uDialogue.Prompt with the exact message strings, so those
    ''' strings must stay the same between building and answering. Only DialogResult.OK stores
    ''' True_; any other result stores False_. Either answer marks the preferences as changed. An
    ''' unrecognised prompt counts as a failure.
    ''' </summary>
    Public Sub Run_count_check_local_after_dialogue_tab()
        Dim l As New udtLocals
        l.Subr = "Check run count local after dialogue tab"
        
        l.Step_ = "Main start"
        
        Select Case uDialogue.Prompt
            Case uApp.Run_count.Iteration_message(3)
                If uDialogue.Dialogue_result = DialogResult.OK Then
                    gUser.New_fp_copy_from_previous = enumBoolean_extended.True_
                Else
                    gUser.New_fp_copy_from_previous = enumBoolean_extended.False_
                End If
                ' Marks the preferences as changed so the new answer is persisted.
                uUser.Preferences_changed = True
            Case uApp.Run_count.Iteration_message(4)
                
                If uDialogue.Dialogue_result = DialogResult.OK Then
                    gUser.Personal = enumBoolean_extended.True_
                Else
                    gUser.Personal = enumBoolean_extended.False_
                End If
                uUser.Preferences_changed = True
                
            Case Else
                Stop
                l.Error_count += 1
                l.Status = enumStatus.Failed
                l.Success = enumBoolean_extended.False_
        End Select
        
        Success_check(l, True)
        uOp.Subr = ""
        If l.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Stop
        End If
        
    End Sub
    
    Public Sub Version_check_sub_01_local(ByRef tChanged As Boolean)
        Dim l As New udtLocals
        l.Subr = "Version check sub 01 local"
        
        
        uOp.Subr = ""
        
    End Sub
    
    ''' <summary>
    ''' Exit hook that saves pending changes. Set-asides are saved first if the accounts or
    ''' set-asides changed. The plan is saved next if it changed and the first-run wizard is not
    ''' active. Each save may open a dialogue, and if one is still active the routine stops at that
    ''' point.
    ''' </summary>
    Public Sub End_game_local()
        Dim l As New udtLocals
        l.Subr = "End game local"
        
        ' One step for this routine, plus one for each save that runs.
        uApp.Progressbar_steps_total += 1
        If gBas.Accounts_changed Or gSas.Sas_changed Then
            uApp.Progressbar_steps_total += 1
            
            My.Forms.frmMain.Set_asides_save(True)
            uOp.Subr = l.Subr
            uOp.Success = False
            
            If uDialogue.Active Then
                GoTo GoExit0_End_game
            End If
        End If
        
        ' The plan is not saved while the first-run wizard is active, even if Fp_changed is set.
        If uUser.First_run_wizard = False And gFp.Fp_changed Then
            uApp.Progressbar_steps_total += 1
            
            My.Forms.frmMain.Financial_plan_save(True)
            uOp.Subr = l.Subr
            uOp.Success = False
            
            If uDialogue.Active Then
                GoTo GoExit0_End_game
            End If
        End If
        
GoExit0_End_game:
        
        ' The progress bar is advanced on every path, including an early exit for an open
        ' dialogue.
        My.Forms.frmMain.ToolStripProgressBar1_set(True)
        ' Called_from is cleared only when it names this routine, so a value set by another
        ' routine is left intact.
        If uOp.Called_from = l.Subr Then
            uOp.Called_from = ""
        End If
        uOp.Subr = ""
        
    End Sub
    
End Module
