' Each procedure logs its start, records its progress in uL.Step_, and then falls through a shared
' error label into cleanup. That cleanup logs the outcome and copies uL.Success into the global
' uOp.Success, which is what callers read. One procedure stamps the current revision date into an
' application's Kernel.vb by streaming it through a temporary file. Another replays every data fix
' whose cutoff is later than the last recorded revision, then runs optional diagnostics, a local
' upgrade hook and a preferences write. After every call the code checks the shared globals
' uOp.Event_, uOp.Success, uError.Number and uApp.Terminating, and resets uOp.Success so the next
' check reflects only the next call.
Partial Module Kernel_common
    Public Sub Extract_transform_load_Kernel_vb(ByVal tUpgrade As Boolean)
        Dim uL As udtLocals = Nothing
        Dim uF As New udtFile
        ' Every source and temporary path below is built under this development folder, so the
        ' application name picked in the Select decides which project's Kernel.vb is rewritten.
        Dim uFrom_path As String = uOBTELIO.Development_path & "\Dept 11A-2, Application development"
        Dim uTo As String = ""


        uL.Subr = "Extract transform load Kernel_vb"
        uL.Status = enumStatus.Initiation
        Log_write(uL, 0, False)
        uOp.Success = False

        On Error GoTo Error_handler

        ' An empty name means no file was chosen; the Case Else branch leaves it empty, so the
        ' rewrite and the temp cleanup below are both skipped.
        uF.File_full_name = ""

        uL.Status = enumStatus.Null_
        uL.Step_ = "Main start"

        Select Case uApp.App_name
            Case "Template"
                uF.File_full_name = uFrom_path & "\Template\Template\Kernel.vb"
                uTo = uFrom_path & "\Template\Template\Kernel.tmp"

            Case "Contacts Merge"
                uF.File_full_name = uFrom_path & "\Contacts merge\Contacts_merge\Kernel.vb"
                uTo = uFrom_path & "\Contacts merge\Contacts_merge\Kernel.tmp"

            Case "Financier Personal Edition"
                uF.File_full_name = uFrom_path & "\Financier\Financier\Financier\Kernel.vb"
                uTo = uFrom_path & "\Financier\Financier\Financier\Kernel.tmp"

            Case "GalnoTor Systems Server"
                uF.File_full_name = uFrom_path & "\OBTELIO server\OBTELIO server\OBTELIO server\Kernel.vb"
                uTo = uFrom_path & "\OBTELIO server\OBTELIO server\OBTELIO server\Kernel.tmp"

            Case "Seer"
                uF.File_full_name = uFrom_path & "\Seer\Windows application\Seer\Seer\Kernel.vb"
                uTo = uFrom_path & "\Seer\Windows application\Seer\Seer\Kernel.tmp"

            Case "Financier Commercial Edition"
                uF.File_full_name = uFrom_path & "\Financier Commercial Edition\Financier Commercial Edition\Financier Commercial Edition\Kernel.vb"
                uTo = uFrom_path & "\Financier Commercial Edition\Financier Commercial Edition\Financier Commercial Edition\Kernel.tmp"

            Case Else
                ' An unknown application name stops in the debugger and marks the run Failed
                ' instead of guessing a path.
                System.Diagnostics.Debugger.Break()
                uL.Status = enumStatus.Failed
        End Select

        ' With tUpgrade False nothing is rewritten; only a temporary file left over from an
        ' earlier interrupted run is deleted.
        If tUpgrade Then
            If uF.File_full_name <> "" And uTo <> "" Then
                ' A non-empty Open_file is the flag the cleanup after Error_handler uses to close
                ' channels 1 and 2 if an error interrupts the copy.
                uF.Open_file = uF.File_full_name
                FileOpen(1, uF.File_full_name, OpenMode.Input)
                FileOpen(2, uTo, OpenMode.Output)

                ' Copies lines unchanged until the first line containing ".App_revision_date = "
                ' has been read or the input ends; that matching line is read but not copied, so
                ' it can be replaced next.
                Do
                    uF.Text_read_line = LineInput(1)
                    If InStr(uF.Text_read_line, ".App_revision_date = ") = 0 Then
                        PrintLine(2, uF.Text_read_line)
                    End If
                Loop Until InStr(uF.Text_read_line, ".App_revision_date = ") > 0 Or EOF(1)

                ' Keeps the old line up to and including its first "#", then appends the current
                ' revision date and the closing "# ' M/d/y." comment. In Format the "/" stands for
                ' the culture's date separator, so dots are replaced to keep the M/d/y literal
                ' form. Print adds no newline of its own, hence the explicit vbCrLf.
                uL.Msg = Left(uF.Text_read_line, InStr(uF.Text_read_line, "#")) & _
                         Replace(Format(uApp.App_revision_date, "MM/dd/yyyy"), ".", "/") & "# ' M/d/y." & vbCrLf
                Print(2, uL.Msg)

                ' Copies the remainder of the file unchanged after the replaced line.
                Do
                    uF.Text_read_line = LineInput(1)
                    PrintLine(2, uF.Text_read_line)
                Loop Until EOF(1)

                ' Both channels must be closed before the copy, so Open_file is cleared to stop
                ' the cleanup from closing them again.
                FileClose(1, 2)
                uF.Open_file = ""

                ' The temporary file overwrites the original and is then deleted, so on success
                ' only the rewritten Kernel.vb remains.
                FileCopy(uTo, uF.File_full_name)
                Kill(uTo)

            End If
        Else
            If uTo <> "" Then
                If Dir$(uTo, FileAttribute.Normal) <> "" Then
                    Kill(uTo)
                End If
            End If
        End If

' Also reached by normal fall-through; Err.Number is then 0 and only the cleanup below runs.
Error_handler:
        If Err.Number <> 0 Then
            Error_captured(uL, False)

            If uApp.Terminating = 0 Then
                Select Case uL.Error_number
                    ' These numbers are the standard runtime file errors: file not found, file
                    ' already open, path/file access error and path not found. After the text-file
                    ' handler runs, the statement that failed is retried only if the step now
                    ' reads "Resume"; any other error is captured and displayed.
                    Case 53, 55, 75, 76
                        Error_handler_for_text_file(uL)
                        Error_clear(uL, False)

                        System.Diagnostics.Debugger.Break()

                        If uL.Step_ = "Resume" Then
                            uL.Step_ = "Try again"
                            Resume
                        End If

                    Case Else
                        Error_captured(uL, True)
                        Error_display(uL)
                End Select
            End If
        End If
        ' Closes channels 1 and 2 only when an error left them open mid-copy.
        If uF.Open_file <> "" Then
            FileClose(1, 2)
            uF.Open_file = ""
        End If
        Success_check(uL, True)

        Log_write(uL, 0, False)

        uF.File_full_name = ""
        ' Clears the caller marker only if this routine set it, so a marker owned by an outer
        ' routine survives.
        If uOp.Called_from = uL.Subr Then uOp.Called_from = ""

        frmMain.Statuslabel1_set("", False)

        ' Only an explicit True_ in uL.Success reports success to the caller; Null_ and False_
        ' both give False.
        If uL.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' tApp_revision_last is the revision date recorded before this run; tUpgraded is ByRef and is
    ''' set True by any fix or diagnostic that changes data, and the caller reads it back.
    ''' </summary>
    Public Sub App_revision_upgrade(ByRef tApp_revision_last As Date,
                                    ByVal tDb As udtDatabase_oledb,
                                    ByRef tUpgraded As Boolean)

        Dim uL As udtLocals = Nothing

        uL.Subr = "App_revision upgrade"
        uL.Status = enumStatus.Initiation
        Log_write(uL, 0, False)
        uOp.Success = False

        ' Reserves 7 progress-bar steps for this routine; the difference stored at the end lets
        ' the caller see how many were left unused.
        uApp.Progressbar_steps_total += 7

        frmMain.Statuslabel1_set("", False)

        uL.Status = enumStatus.Null_
        uL.Step_ = "Check versions"
        ' The appdata email is sent only once; uOp.Called_from tells the callee who invoked it,
        ' and uOp.Subr is restored afterwards because callees overwrite it.
        If Not uApp.Appdata_emailed Then
            uOp.Called_from = uL.Subr
            uL.Step_ = "Call Email the appdata zip file"
            Appdata_email()
            uOp.Subr = uL.Subr
            uOp.Success = False
        End If

        Dim uApp_build_number As Double = uApp.App_build_number
        If uApp_build_number > 1 Then
            #Enable Warning BC42016 ' Conversion from 'Double' to 'Single' may lose precision.
        End If

        ' Data fixes run only when the stored revision is older than the current one. Each block
        ' below tests its own cutoff, and the blocks are in date order, so an install several
        ' revisions behind receives every later fix in sequence.
        If tApp_revision_last < uApp.App_revision_date Then

            uL.Step_ = "Upgrade data"
            ' This earliest cutoff uses <= while the later ones use <, so a stored revision
            ' exactly on this date still gets the fix. The saved tab is moved to the home tab only
            ' when it was the dialogue tab.
            If tApp_revision_last <= #1/3/2012# Then
                uL.Step_ = "Set uUser.Tab_last = frmMain.tabHome.Name"
                If uUser.Tab_last = frmMain.tabDialogue.Name Then
                    uUser.Tab_last = frmMain.tabHome.Name
                    tUpgraded = True
                End If
            End If

            If tApp_revision_last < #10/14/2018# Then
                ' Diagnostics are flagged as in progress before the first data fix and cleared
                ' only after the last block, so a jump to Error_handler or Dialogue_active leaves
                ' the flag set.
                uOp.Diagnostics.In_progress = True

                uL.Step_ = "Call Data fix currency_sign to currency_symbol"
                Data_fix_currency_sign_to_currency_symbol(tUpgraded)
                uOp.Subr = uL.Subr
                ' Same guard as after every call here: a cleared event, a failed call, a recorded
                ' error or a shutdown counts as failure and jumps straight to Error_handler,
                ' skipping any later fixes.
                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    System.Diagnostics.Debugger.Break()
                    uL.Error_count += 1
                    uL.Success = enumBoolean_extended.False_
                    GoTo Error_handler
                End If
                uOp.Success = False
                ' An open dialogue suspends the upgrade: control jumps past Error_process to
                ' Dialogue_active, which also skips the final logging.
                If uDialogue.Active Then
                    GoTo Dialogue_active
                End If
            End If

            If tApp_revision_last < #10/15/2019# Then
                uL.Step_ = "Call Data fix Currency to Currency_"
                Data_fix_currency_to_currency_(tUpgraded)
                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    System.Diagnostics.Debugger.Break()
                    uL.Error_count += 1
                    uL.Success = enumBoolean_extended.False_
                    GoTo Error_handler
                End If
                uOp.Success = False
                If uDialogue.Active Then
                    GoTo Dialogue_active
                End If
            End If

            If tApp_revision_last < #1/14/2021# Then
                uL.Step_ = "Call Data fix Log.Status"
                Data_fix_status(tUpgraded)
                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    System.Diagnostics.Debugger.Break()
                    uL.Error_count += 1
                    uL.Success = enumBoolean_extended.False_
                    GoTo Error_handler
                End If
                uOp.Success = False
                If uDialogue.Active Then
                    GoTo Dialogue_active
                End If
            End If

            If tApp_revision_last < #3/2/2021# Then
                uL.Step_ = "Call Data fix date to date_"
                Data_fix_date_to_date_(tUpgraded)
                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    System.Diagnostics.Debugger.Break()
                    uL.Error_count += 1
                    uL.Success = enumBoolean_extended.False_
                    GoTo Error_handler
                End If
                uOp.Success = False
                If uDialogue.Active Then
                    GoTo Dialogue_active
                End If

                ' Both the date and the time fixes share this one cutoff and run back to back.
                uL.Step_ = "Call Data fix time to time_"
                Data_fix_time_to_time_(tUpgraded)
                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    System.Diagnostics.Debugger.Break()
                    uL.Error_count += 1
                    uL.Success = enumBoolean_extended.False_
                    GoTo Error_handler
                End If
                uOp.Success = False
                If uDialogue.Active Then
                    GoTo Dialogue_active
                End If
            End If

            If tApp_revision_last < #11/15/2021# Then
                uL.Step_ = "Call Data fix action to step_"
                Data_fix_action_to_step_(tUpgraded)
                If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    System.Diagnostics.Debugger.Break()
                    uL.Error_count += 1
                    uL.Success = enumBoolean_extended.False_
                    GoTo Error_handler
                End If
                uOp.Success = False
                If uDialogue.Active Then
                    GoTo Dialogue_active
                End If
            End If

            uOp.Diagnostics.In_progress = False
        End If

        ' "All" runs the full-table diagnostic and records today as the memory-check date.
        ' Preferences are flagged as changed, but the preferences write below requires an empty
        ' table name, so with "All" it is skipped.
        If tDb.Upgrade_table_name = "All" Then
            uL.Step_ = "Call Diagnostic all tables"
            Diagnostic_all_tables("")
            uOp.Subr = uL.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                System.Diagnostics.Debugger.Break()
                uL.Error_count += 1
                uL.Status = enumStatus.Failed
                uL.Success = enumBoolean_extended.False_
                GoTo Error_handler
            End If
            uOp.Success = False
            uApp.Memory_check_completed_date = Today
            uUser.Preferences_changed = True
        ElseIf tDb.Upgrade_table_name <> "" Then
            System.Diagnostics.Debugger.Break()
            uL.Step_ = "Call Database diagnostic level 05"
            Database_diagnostic_level_05(tDb)
            uOp.Subr = uL.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                System.Diagnostics.Debugger.Break()
                uL.Error_count += 1
                uL.Status = enumStatus.Failed
                uL.Success = enumBoolean_extended.False_
                GoTo Error_handler
            Else
                tUpgraded = True
            End If
            uOp.Success = False
        End If

        uL.Step_ = "Call App_revision upgrade local"
        ' The local upgrade hook runs on every path that reaches here, even when no revision-based
        ' fix was needed.
        App_revision_upgrade_local(tApp_revision_last, tDb, tUpgraded)
        uOp.Subr = uL.Subr
        If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
            System.Diagnostics.Debugger.Break()
            uL.Error_count += 1
            uL.Status = enumStatus.Failed
            uL.Success = enumBoolean_extended.False_
        Else
            uOp.Success = False
            ' When anything was upgraded, uL.Success is set True_ only long enough to log the new
            ' build and revision, then reset to Null_ so Success_check decides the final result.
            If tUpgraded Or uApp.Upgraded Then
                uL.Success = enumBoolean_extended.True_
                uApp.Upgraded = True
                uL.Step_ = "Updated to build " & CStr(uApp.App_build_number) & ", revision " & CStr(uApp.App_revision_date) & "."
                Log_write(uL, 0, False)
                uOp.Subr = uL.Subr
                uOp.Success = False
                uL.Success = enumBoolean_extended.Null_
            End If

            If uUser.Preferences_changed And tDb.Upgrade_table_name = "" Then
                uL.Step_ = "Call Preferences write"
                ' With preferences loaded, the whole set is written; otherwise only build and
                ' revision are written one by one, with the changed flag set True before each
                ' single write.
                If uUser.Preferences_loaded Then
                    Preferences_write()
                Else
                    uUser.Preferences_changed = True
                    Preferences_write_one("App_build", uApp.App_build_number)
                    uUser.Preferences_changed = True
                    Preferences_write_one("App_revision", uApp.App_revision_date)
                End If
                uOp.Subr = uL.Subr
            End If

            uOp.Success = False
        End If

' Reached both by the GoTo jumps and by fall-through from the normal path; execution then
' continues into Dialogue_active.
Error_handler:
        Error_process(uL)

Dialogue_active:
        ' While a dialogue is open the outcome is neither checked nor logged; it is handled on a
        ' later pass.
        If Not uDialogue.Active Then
            Success_check(uL, True)
            Log_write(uL, 0, False)
            uOp.Subr = uL.Subr
            uOp.Success = False
        End If

        uApp.Progressbar_steps_difference = uApp.Progressbar_steps_total - uApp.Progressbar_step

        uOp.Subr = ""

        ' A Null_ result also lands here and stops in the debugger, so a run with no upgrade and
        ' no explicit success reports False.
        If uL.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            System.Diagnostics.Debugger.Break()
        End If
    End Sub

    Public Sub Sub_new()
        Dim uScript As String = ""
        Dim uD As New udtDate
        Dim uDb As New udtDatabase_oledb
        Dim uEmail As New udtEmail_message
        Dim uErr As New udtError
        Dim uF As New udtFile
        Dim uL As udtLocals = Nothing
        Dim uSr As New udtSearch

        ' Execution stops in the debugger as soon as this routine is entered.
        System.Diagnostics.Debugger.Break()

        uL.Subr = "New sub-routine"
        ' Overwrites the literal name with the runtime method name, so the logs show "Sub_new".
        uL.Subr = System.Reflection.MethodBase.GetCurrentMethod().Name
        ' Claims the global event only if none is active; the last line releases it only when this
        ' routine still owns it.
        If uOp.Event_ = "" Then uOp.Event_ = uL.Subr
        uL.Status = enumStatus.Initiation

        On Error GoTo Error_handler

        uL.Step_ = "Validity testing"

        ' The step text becomes the status name, so the opening log line records Initiation.
        uL.Step_ = uL.Status.ToString
        Log_write(uL, 0, False)
        uOp.Subr = uL.Subr
        uOp.Success = False
        uL.Success = enumBoolean_extended.Null_
        ' With Continue_ True, a failed instantiation is logged and counted but does not jump to
        ' Lxit, so the remaining steps still run.
        uL.Continue_ = enumBoolean_extended.True_

        uApp.Progressbar_show = True
        ' Replaces the progress total with 10 rather than adding to it, then advances one step.
        uApp.Progressbar_steps_total = 10
        uApp.Progressbar_step += 1
        frmMain.Statuslabel1_set("", False)

        uL.Status = enumStatus.Null_
        uL.Step_ = "Main start"

        uDb.Database_loc = uMemory.Database_loc

        uL.Step_ = "Call Database instantiate"
        Database_instantiate(uDb)
        uOp.Subr = uL.Subr
        ' The dialogue check comes before the success check, so an open dialogue is never counted
        ' as a failure.
        If uDialogue.Active Then
            GoTo Dialogue_active
        End If
        If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then
            System.Diagnostics.Debugger.Break()
            uL.Error_count += 1
            uL.Error_description = uL.Step_ & " failed."
            uL.Status = enumStatus.Failed
            uL.Success = enumBoolean_extended.False_
            If uL.Continue_ <> enumBoolean_extended.True_ Then
                GoTo Lxit
            End If
        Else
            uL.Steps_completed += 1
        End If

        uOp.Result = ""
        uOp.Success = False

        uL.Step_ = "Upgrade"
        ' Branch point on uL.Action; both cases are currently empty.
        Select Case uL.Action
            Case enumActions.Upgrade
            Case Else
        End Select

' Shared exit: Error_process runs, then control falls through Error_handler, where Err.Number is 0
' on a normal exit, into Dialogue_active.
Lxit:
        Error_process(uL)

Error_handler:

        If Err.Number <> 0 Then
            Error_captured(uL, False)
            If uApp.Terminating = 0 Then
                Select Case uL.Error_number
                    Case 0
                        Error_clear(uL, False)
                        Resume
                        Resume Next

                    ' Standard file errors: after the text-file handler runs, uL.Action decides
                    ' whether to stop quietly, retry the failing statement, or capture and display
                    ' the error.
                    Case 53, 55, 75, 76
                        Error_handler_for_text_file(uL)
                        System.Diagnostics.Debugger.Break()
                        Error_clear(uL, False)
                        System.Diagnostics.Debugger.Break()

                        Select Case uL.Action
                            Case enumActions.Exit_
                                uL.Step_ = "Exit gracefully"

                            Case enumActions.Resume_
                                Resume

                            Case Else
                                Error_captured(uL, True)
                                Error_display(uL)
                        End Select

                    Case Else
                        ' Without a command string the error is not a database error and is only
                        ' displayed. With one, the connection is closed if open and diagnostic 00
                        ' runs, then Resume retries the failing statement whenever the step or the
                        ' upgrade table name is non-empty.
                        If uDb.Cmd_str = "" Then
                            System.Diagnostics.Debugger.Break()
                            Error_captured(uL, True)
                            Error_display(uL)
                        Else
                            Database_error_handler(uL, uDb)
                            System.Diagnostics.Debugger.Break()
                            If uL.Step_ <> "" Or uDb.Upgrade_table_name <> "" Then
                                If uDb.Conn.State = ConnectionState.Open Then
                                    uDb.Conn.Close()
                                End If
                                Database_diagnostic_00(uDb)
                                uOp.Success = False
                                uL.Msg = ""

                                Resume
                            End If
                        End If
                End Select
            End If
        End If

Dialogue_active:
        ' Unlike App_revision_upgrade, this label always runs Success_check and logs, whether or
        ' not a dialogue is open.
        Success_check(uL, True)
        Log_write(uL, 0, False)

        If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
            System.Diagnostics.Debugger.Break()
            uL.Success = enumBoolean_extended.False_
        End If
        uOp.Success = False

        uL.Step_ = "Ender partial"

        ' Drops the local structure references before exit; uF and uL are not cleared.
        uSr = Nothing
        uErr = Nothing
        uDb = Nothing
        uD = Nothing
        uEmail = Nothing

        uOp.Subr = uL.Subr
        ' Clears the caller marker only if this routine set it.
        If uOp.Called_from = uL.Subr Then uOp.Called_from = ""

        frmMain.Statuslabel1_set("", False)

        uOp.Subr = ""
        frmMain.Statuslabel1_set("", False)

        If uL.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            System.Diagnostics.Debugger.Break()
            ' A failed run is also shown as failed in the main status label under this routine's
            ' name.
            frmMain.Statuslabel1_failed(uL.Subr)
        End If

        If uOp.Event_ = uL.Subr Then uOp.Event_ = ""
    End Sub

End Module
