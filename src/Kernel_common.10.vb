' Checks registration codes and provides the shared error bookkeeping that the routines here end
' with. Each routine fills a udtLocals record with its sub name, step, status, error count and
' success, and on the way out passes it through Error_process, Success_check and Log_write. Called
' routines report through the global uOp.Success flag, which the caller reads and then resets to
' False, so the next call must set it again. Errors build up in the global uError record:
' Error_captured and Error_process count them and write the first through Error_write_mega,
' Error_display shows and speaks it, and Error_clear resets both records.
Imports System.Speech.Synthesis
Partial Module Kernel_common

#Region "Used locally in Kernel"
#End Region

#Region "Blocks"
    ''' <summary>
    ''' Takes either the word "request", which asks for a code, or a submitted code, which is
    ''' compared against a response computed from this machine and user. Every failure path jumps to
    ''' Finally_ unless uLocals.Continue_ is True_.
    ''' </summary>
    Public Sub Register(ByVal tSubmission As String)
        Dim uLocals As udtLocals
        Dim tRegistration_response As String = Nothing

        uLocals.Subr = "Register"
        uLocals.Error_count = 0
        uLocals.Step_ = "Test request"

        ' The test ignores case, so "Request" and "REQUEST" both ask for a code; any other text is
        ' treated as a submitted code.
        If LCase(tSubmission) = "request" Then
            uReg.Code_sent = False
            uLocals.Step_ = "Call Registration request"
            Registration_request()
            ' A call counts as failed if it set no event, left uOp.Success False, or started
            ' termination.
            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                Stop
                uLocals.Error_count = uLocals.Error_count + 1
                uLocals.Status = enumStatus.Failed
                uLocals.Success = enumBoolean_extended.False_
                If uLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Finally_
            End If
            ' uOp.Success is reset after each check so the next callee must set it True again; a
            ' stale True would hide its failure.
            uOp.Success = False
        Else
            uLocals.Step_ = "Get expected registration response"
            ' The motherboard id is read only once, when it is still empty, because the expected
            ' response depends on it.
            If uMachine.Motherboard_id = "" Then
                uLocals.Step_ = "Call Motherboard id"
                Motherboard_id_determine()
                If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                    Stop
                    uLocals.Error_count = uLocals.Error_count + 1
                    uLocals.Status = enumStatus.Failed
                    uLocals.Success = enumBoolean_extended.False_
                    If uLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Finally_
                End If
                uOp.Success = False
            End If
            ' Removes a single trailing period, so "ABC." becomes "ABC" but "AB.." becomes "AB.";
            ' an empty submission is left unchanged.
            If Right(tSubmission, 1) = "." Then tSubmission = Left(tSubmission, Len(tSubmission) - 1)

            uLocals.Step_ = "Populate tRegistration_response"
            ' The expected response is built from machine name, motherboard id, Windows user name,
            ' registration email and app name, so a change in any of them gives a different code.
            tRegistration_response = Registration_code_submission_fn(uMachine.Name, uMachine.Motherboard_id, Environment.UserName, uReg.Email_address, uApp.App_name)

            If Not uOp.Success Then
                Stop
                uLocals.Error_count = uLocals.Error_count + 1
                uLocals.Status = enumStatus.Failed
                uLocals.Success = enumBoolean_extended.False_
                If uLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Finally_
            End If
            uOp.Success = False

            uLocals.Step_ = "Test registration response"
            ' The submission is accepted if it equals the computed response or the value
            ' Crypt_rc4_fn returns for the fixed string with uCrypt.Private_key.
            If tSubmission = tRegistration_response Or tSubmission = Crypt_rc4_fn("129BADF878AF178664C2E6AD", uCrypt.Private_key, False) Then
                uReg.Registered = True
                uUser.Preferences_changed = True

                ' The registered flag is saved to preferences so it survives a restart.
                Preferences_write_one("Registered", True)
                If Not uOp.Success Then
                    Stop
                    uLocals.Error_count = uLocals.Error_count + 1
                    uLocals.Status = enumStatus.Failed
                    uLocals.Success = enumBoolean_extended.False_
                    If uLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Finally_
                End If
                uOp.Success = False

                ' The registration menu entry is hidden once registration succeeds.
                frmMain.Enter_registration_code_tool_strip_menu_item_visibility(False)
                uLocals.Msg = uApp.App_name & " is now registered."

                uLocals.Step_ = "Announce it"
                Speak_it(uOp.Subr, uLocals.Msg, 2)

                Log_write(uLocals, 0, False)
                If Not uOp.Success Then
                    Stop
                    uLocals.Error_count = uLocals.Error_count + 1
                    uLocals.Status = enumStatus.Failed
                    uLocals.Success = enumBoolean_extended.False_
                    If uLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Finally_
                End If
                uOp.Success = False

                frmMain.Statuslabel1_set(uLocals.Msg, False)
            Else
                ' The day count is DateDiff in days from uReg.Trial_30_day_from_date to today. Up
                ' to 30 only sets the status label, 31 to 40 shows a critical box, and above 40
                ' also raises termination. For example, 35 days gives "ended 35 days ago" with the
                ' request hint, while a future date gives a negative count and the first branch.
                uLocals.Step_ = "Submitted registration code does not match the expected code"
                Sound_alert(False)

                'Allow 10 days after 30 day trial before stopping application outright
                If DateDiff(DateInterval.Day, uReg.Trial_30_day_from_date, Today) <= 30 Then
                    frmMain.Statuslabel1_set("Your registration submission failed. This application will stop working at the end of the 30 trial.", uApp.Colours.Alert)
                ElseIf DateDiff(DateInterval.Day, uReg.Trial_30_day_from_date, Today) <= 40 Then
                    uLocals.Msg = "Registration submission failed. Your 30 day trial ended " & DateDiff(DateInterval.Day, uReg.Trial_30_day_from_date, Today) & " days ago." & vbNewLine
                    uLocals.Msg &= "You may request a new registration code by clicking the Request Registration button in " & frmMain.tabSettings.Name & "."
                    uLocals.Step_ = "Call Msgbox OBTELIO top"
                    Msgbox_OBTELIO_top(uLocals.Msg, enumAlert_types.Critical, enumDialogue_types.Okay_only, uLocals.Subr)
                    If Not uOp.Success Then
                        Stop
                        uLocals.Error_count = uLocals.Error_count + 1
                        uLocals.Status = enumStatus.Failed
                        uLocals.Success = enumBoolean_extended.False_
                        If uLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Finally_
                    End If
                    uOp.Success = False
                Else
                    uLocals.Msg = "Registration submission failed. Your 30 day trial ended " & DateDiff(DateInterval.Day, uReg.Trial_30_day_from_date, Today) & " days ago." & vbNewLine
                    uLocals.Msg &= uApp.App_name & " will now quit."
                    uLocals.Step_ = "Call Msgbox OBTELIO top"
                    Msgbox_OBTELIO_top(uLocals.Msg, enumAlert_types.Critical, enumDialogue_types.Okay_only, uLocals.Subr)
                    If Not uOp.Success Then
                        Stop
                        uLocals.Error_count = uLocals.Error_count + 1
                        uLocals.Status = enumStatus.Failed
                        uLocals.Success = enumBoolean_extended.False_
                        If uLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Finally_
                    End If
                    uOp.Success = False
                    ' A nonzero Terminating flag makes Error_captured mark later results as
                    ' failed; Error_clear resets it only when called with tInitialise.
                    uApp.Terminating += 1
                End If
                ' Puts back this sub's name after the message box.
                uOp.Subr = uLocals.Subr
            End If
        End If

' Both normal completion and every GoTo end here, so the error, success and log steps run once per
' call.
Finally_:
        Error_process(uLocals)
        Success_check(uLocals, True)
        Log_write(uLocals, 0, False)
        uOp.Subr = ""

    End Sub

#End Region

#Region "Error handling"
    ''' <summary>
    ''' Turns the caller's locals into a final success verdict and records the failure in the global
    ''' uError.
    ''' </summary>
    Public Sub Error_process(ByRef tLocals As udtLocals)

        ' With no event set, the call is treated as failed whatever else happened.
        If uOp.Event_ = "" Then tLocals.Success = enumBoolean_extended.False_

        ' These checks run only when Continue_ is False_; Null_ or True_ skip them.
        If tLocals.Continue_ = enumBoolean_extended.False_ Then
            If tLocals.Error_count <> 0 Then
                tLocals.Success = enumBoolean_extended.False_
                Stop
            End If
            If tLocals.Status = enumStatus.Cancelled Then
                If tLocals.Error_description = "" Then tLocals.Error_description = tLocals.Step_ & " failed."
                tLocals.Success = enumBoolean_extended.False_
                Stop
                frmMain.txtDiagnostic_result_append(tLocals.Subr & " check cancelled." & vbNewLine)
            End If
            If tLocals.Status = enumStatus.Failed Then
                tLocals.Success = enumBoolean_extended.False_
                Stop
            End If
            ' A sub that declared steps but finished fewer, say 3 of 5, is marked failed.
            If tLocals.Steps_to_complete > 0 And tLocals.Steps_completed < tLocals.Steps_to_complete Then
                tLocals.Success = enumBoolean_extended.False_
                Stop
            End If
        End If

        If tLocals.Success = enumBoolean_extended.False_ Then
            tLocals.Success = enumBoolean_extended.False_
            ' The global count rises only when the failing sub differs from the last one recorded,
            ' so repeats from the same sub do not add to it.
            If uError.Last_error_sub <> tLocals.Subr Then uError.Count = uError.Count + 1
            ' Only the first error is written to the log until Error_clear empties Last_error_sub.
            If uError.Last_error_sub = "" Then
                uError.Last_error_sub = tLocals.Subr
                Error_write_mega(tLocals, "", "")
            End If
            ' Reaching Infinite_loop_limit on either the local or the global count hands control
            ' to Infinite_loop.
            If tLocals.Error_count >= udtError.Infinite_loop_limit Or uError.Count >= udtError.Infinite_loop_limit Then Infinite_loop(tLocals)
        End If

    End Sub

    ''' <summary>
    ''' Copies the current Err state into the caller's locals and the global uError, and marks the
    ''' call failed if any error is pending.
    ''' </summary>
    Public Sub Error_captured(ByRef tLocals As udtLocals, Optional ByVal tStop As Boolean = False)

        ' The copy runs even when Err.Number is 0, which empties the caller's description so the
        ' fallback on the step name applies below.
        tLocals.Error_number = Err.Number
        tLocals.Error_description = Err.Description
        uError.Source = Err.Source

        If Err.Number <> 0 Then
            uError.Description = Err.Description
            tLocals.Success = enumBoolean_extended.False_
            uError.Count = uError.Count + 1
            If tStop = True Then Stop
        End If

        If uApp.Terminating > 0 Then
            tLocals.Success = enumBoolean_extended.False_
            If tStop = True Then Stop
        End If

        If uError.Count <> 0 Then
            tLocals.Success = enumBoolean_extended.False_
            If tStop = True Then Stop
        End If

        ' A number still held in uError from an earlier error also fails this call, until
        ' Error_clear resets it.
        If uError.Number <> 0 Then
            tLocals.Success = enumBoolean_extended.False_
            If tStop = True Then Stop
        End If

        If tLocals.Success = enumBoolean_extended.False_ Then
            tLocals.Error_count += 1
            ' With no description, the current step name is used, e.g. "Write it failed.".
            If tLocals.Error_description = "" Then tLocals.Error_description = tLocals.Step_ & " failed."
            tLocals.Status = enumStatus.Failed
            tLocals.Success = enumBoolean_extended.False_

            ' The first error is written only when no diagnostics run is in progress. Err is
            ' cleared first, so later Err.Number checks read 0.
            If uError.Last_error_sub = "" And Not uOp.Diagnostics.In_progress Then
                uError.Last_error_sub = tLocals.Subr
                Err.Clear()
                Error_write_mega(tLocals, "", "")
                uOp.Success = False
            End If

            If tLocals.Error_count >= udtError.Infinite_loop_limit Or uError.Count >= udtError.Infinite_loop_limit Then Infinite_loop(tLocals)
        End If

    End Sub

    ''' <summary>
    ''' Resets the caller's error fields and the global uError. Only Failed status and False_
    ''' success go back to Null_; other values stay.
    ''' </summary>
    Public Sub Error_clear(ByRef tLocals_external As udtLocals, Optional ByVal tInitialise As Boolean = False)

        'Expectation: Calling Sub's Status = 'Resolving: being addressed in Error_clear'

        tLocals_external.Error_count = 0
        tLocals_external.Error_description = ""
        tLocals_external.Error_number = Nothing

        If tLocals_external.Status = enumStatus.Failed Then tLocals_external.Status = enumStatus.Null_
        If tLocals_external.Success = enumBoolean_extended.False_ Then tLocals_external.Success = enumBoolean_extended.Null_

        uError.Description = Nothing
        If tInitialise Then If uError.Count > 0 Then uError.Count -= 1
        If tInitialise Then uError.Count = 0
        uError.Extra = Nothing
        uError.Message = Nothing
        uError.Number = Nothing
        uError.Last_error_sub = ""
        uError.Source = Nothing
        ' Only a full initialise also clears the global error count and the termination flag.
        If tInitialise Then uApp.Terminating = 0

    End Sub

    ''' <summary>
    ''' Fills the global uError from the caller's locals, writes it, emails the app data and then
    ''' speaks and shows the description unless a dialogue is open.
    ''' </summary>
    Public Sub Error_display(ByRef tLocals_external As udtLocals)

        Dim tCalled_from As String
        Dim uError_external As udtError
        Dim uLocals As New udtLocals

        tCalled_from = uOp.Called_from
        uLocals.Subr = "Error display"

        On Error GoTo Error_resume_next

        uLocals.Status = enumStatus.Initiation
        ' Re-entry from its own call chain is treated as fatal: termination is raised and display
        ' is skipped.
        If uOp.Called_from = uLocals.Subr Then
            uApp.Terminating += 1
            GoTo Finally_
        End If

        ' An error already marked as reported is not shown again.
        If uError.Reported Then GoTo Finally_

        If uOp.Subr = "" Then uOp.Subr = uLocals.Subr
        uLocals.Status = enumStatus.Null_
        uLocals.Step_ = "Main start"

        ' The work is done on a copy, which is written back to uError once every field has a
        ' value.
        uError_external = uError
        With uError_external
            If .Last_error_sub = "" Then
                Stop
                uError.Last_error_sub = tLocals_external.Subr
                ' Jumping to Exit_sub skips Finally_, so no success check, log entry or status
                ' reset happens here.
                GoTo Exit_sub
            End If
            If .Number = 0 Then .Number = tLocals_external.Error_number
            If .Description = "" Then .Description = tLocals_external.Error_description
            If tLocals_external.Error_count > .Count Then .Count = tLocals_external.Error_count
            If .Source = "" Then .Source = tLocals_external.Subr
            ' Twenty or more counted errors replace the description with a summary message.
            If .Count >= 20 Then .Description = "Twenty or more uncaptured errors have been encountered."
            If .Description = "" And .Message = "" Then .Description = "An error message was called, but the error was not specified."
            If .Description = "" And .Message <> "" Then
                .Description = .Message
                .Message = ""
            End If

            ' This runtime message is treated as unrecoverable and starts termination.
            If .Description = "Common Language Runtime detected an invalid program." Then uApp.Terminating += 1

            uError = uError_external
        End With

        Stop
        Error_write_mega(tLocals_external, "", "")

        Sound_alert(False)

        ' App data is emailed except on a development machine or when the error came from that
        ' email routine, which avoids recursion.
        If uOp.Called_from <> "Email the appdata zip file" And Not uMachine.Development_machine Then
            uOp.Called_from = uLocals.Subr
            Appdata_email()
            uOp.Subr = uLocals.Subr
        End If

        ' With a dialogue already open, no second box is shown.
        If uDialogue.Active Then GoTo Finally_

        ' Once termination has begun, the synthesizer is used directly instead of Speak_it.
        If uApp.Terminating = 0 Then
            Speak_it(uLocals.Subr, uError_external.Description, 1)
        Else
            mSpeech.Speak(uError_external.Description)
        End If
        Msgbox_OBTELIO_top(uError_external.Description, enumAlert_types.Information, enumDialogue_types.Okay_only, uLocals.Subr)
        uOp.Subr = uLocals.Subr
        If uDialogue.Active Then GoTo Exit_sub

' Reached both by On Error and by falling through; a nonzero Err.Number here means the display
' itself failed.
Error_resume_next:
        If Err.Number <> 0 Then Stop

        'Do not call Error_clear(uLocals_external, True) - the root error must be retained for the next step
Finally_:

        uOp.Called_from = uLocals.Subr
        Success_check(uLocals, True)
        ' No log entry is written once termination has started; the caller's mark is then put back.
        If uApp.Terminating = 0 Then Log_write(uLocals, 0, False) Else uOp.Called_from = tCalled_from

        'If the next step is Finance_files_open then the error state should be removed at that point
        ' - otherwise Infinite_loop is raised
        frmMain.Statuslabel1_set("", True)

Exit_sub:
        uOp.Subr = uLocals.Subr
        Stop
    End Sub

    ''' <summary>
    ''' Writes text to the error log file, retrying once the text-file handler asks for it.
    ''' </summary>
    Public Sub Error_write_micron(ByVal tText As String)

        Dim uFile As udtFile
        Dim uLocals As udtLocals

        uLocals.Subr = "Error write micron"
        On Error GoTo Error_handler

        uOp.Subr = uLocals.Subr
        ' The log location is filled in on first use when it is not yet set.
        If uApp.Error_log_loc Is Nothing Or uApp.Error_log_loc = "" Then uApp_populate()

        uLocals.Step_ = "Main start"

        uLocals.Step_ = "Write it"
        If tText <> "" Then
            uFile.Free_file = FreeFile()
            uFile.Open_file = uApp.Error_log_loc
            ' Output mode replaces the file's contents, so the log holds only the text from the
            ' latest call.
            FileOpen(uFile.Free_file, uApp.Error_log_loc, OpenMode.Output)
            Print(uFile.Free_file, tText)
            FileClose(uFile.Free_file)
            ' Clearing Open_file tells the handler that no file is left open.
            uFile.Open_file = ""
        End If

' Normal completion also falls through here; the error branch runs only when Err.Number is
' nonzero.
Error_handler:
        If Err.Number <> 0 Then
            Error_captured(uLocals, False)
            If uApp.Terminating = 0 Then
                Select Case uLocals.Error_number
                    Case 53, 55, 75, 76 'Cannot find the file. File already open.
                        Error_handler_for_text_file(uLocals)
                        ' The handler sets Step_ to "Resume" to request a retry, and Resume then
                        ' reruns the statement that failed.
                        If uLocals.Step_ = "Resume" Then
                            uLocals.Step_ = "Try again"
                            Resume
                        End If
                    Case Else
                        Error_display(uLocals)
                End Select
            End If
            ' A file still marked open after a failure is closed so its file number is freed.
            If uFile.Open_file <> "" Then FileClose(uFile.Free_file)
        End If

        Success_check(uLocals, True)
        Err.Clear()

    End Sub

#End Region

End Module
