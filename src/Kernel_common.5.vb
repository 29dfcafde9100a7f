' Checks at startup that the program's files are in place, counts past sessions to show one-time
' prompts, and speaks text and a greeting through the speech synthesizer. Installed_check looks
' for the log file, the database, every resource file and the environment dump. If something is
' missing it calls First_run once and then checks again, one level deep. The routines share state
' through uOp: each one sets uOp.Subr on entry, resets uOp.Success, and sets uOp.Success again at
' the end for the caller to read. When a routine opens a dialogue and uDialogue.Active is set, it
' jumps to Finish. Run_count_check_after_dialogue_tab handles the answer later.
Imports Financier.Declarations_common

Partial Module Kernel_common
#Disable Warning IDE1006 ' Naming Styles
    '  ---------------------------------------------------------------------------------------------------------------------------------
    '  ---------------------------------------------------------------------------------------------------------------------------------
#Enable Warning IDE1006 ' Naming Styles

    ''' <summary>
    ''' iCheck_total counts the checks expected and iChecked the checks passed, and each stage runs
    ''' only if the earlier stages passed. The routine succeeds only when bInstalled holds and both
    ''' counts match.
    ''' </summary>
    Public Sub Installed_check(Optional ByVal tRecheck As Boolean = False)
        Dim uFile As udtFile
        Dim tFile_found As String
        Dim iChecked, iCheck_total As Integer
        Dim bInstalled As Boolean
        Dim uLocal As udtLocals
        uLocal.Subr = "Installed check"
        uLocal.Status = enumStatus.Initiation
        Log_write(uLocal, 0, False)
        ' Reset here so uOp.Success only comes from the final block, and not from a value left by
        ' an earlier call.
        uOp.Success = False
        bInstalled = True
        iChecked = 0
        iCheck_total = 0
        uLocal.Status = enumStatus.Null_
        uLocal.Step_ = "Main start"
        iCheck_total += 1
        uLocal.Step_ = "Check " & CStr(iChecked + 1) & ", " & uApp.Log_loc
        ' Dir returns an empty string when no file matches, so an empty result means the file is
        ' missing.
        If Dir(uApp.Log_loc, FileAttribute.Normal) = "" Then
            bInstalled = False
            Debugger.Break()
        End If
        iChecked += 1
        If bInstalled Then
            iCheck_total += 1
            uLocal.Step_ = "Check " & CStr(iChecked + 1) & ", " & uMemory.Database_loc
            If Dir(uMemory.Database_loc, FileAttribute.Normal) = "" Then
                bInstalled = False
                Debugger.Break()
            End If
            iChecked += 1
            If bInstalled Then
                uLocal.Step_ = "Check resources"
                ' UBound adds the highest index, not the number of elements. Empty names are
                ' skipped without raising iChecked, so the counts match only when the number of
                ' non-empty names found equals UBound. For example, slots 0 to 3 with slot 0 empty
                ' and three files found give +3 on both sides.
                iCheck_total += UBound(uApp.Resources, 1)
                ' The loop variable is a field of the uFile structure, so the same record is
                ' filled for each resource.
                For Each uFile.File_name In uApp.Resources
                    If uFile.File_name <> "" Then
                        uFile.File_full_name = uOBTELIO.Resources_path & "\" & uFile.File_name
                        uLocal.Step_ = "Check resource " & CStr(iChecked + 1) & ", " & uFile.File_name
                        ' A resource may sit in either the OBTELIO or the user resources folder. It
                        ' counts as missing only when both lack it, and Exit For then leaves
                        ' iChecked short of iCheck_total.
                        If Dir(uFile.File_full_name, FileAttribute.Normal) = "" Then
                            Debugger.Break()
                            uFile.File_full_name = uUser.Resources_path & "\" & uFile.File_name
                            If Dir(uFile.File_full_name, FileAttribute.Normal) = "" Then
                                Debugger.Break()
                                bInstalled = False
                                Exit For
                            End If
                        End If
                        iChecked += 1
                    End If
                    ' Clearing both fields means each pass starts from an empty record and no path
                    ' carries over to the next name.
                    uFile.File_full_name = ""
                    uFile.File_name = ""
                Next
                iCheck_total += 1
                uLocal.Step_ = "Check " & CStr(iChecked + 1) & ", " & uMachine.Environment_dump_loc
                ' A missing environment dump does not count as a failure. Environment_dump(False)
                ' is called and the check is still counted as passed below, unless a dialogue
                ' opened, which ends the routine at Finish.
                If Dir(uMachine.Environment_dump_loc, FileAttribute.Normal) = "" Then
                    Environment_dump(False)
                    uOp.Success = False
                    If uDialogue.Active Then GoTo Finish
                End If
                uOp.Subr = uLocal.Subr
                iChecked += 1
            End If
        End If
        ' tRecheck marks the nested re-check started below, so First_run is not launched a second
        ' time from inside it.
        If bInstalled Or uOp.Called_from = uOp.Subr Or tRecheck Then
        Else
            uLocal.Step_ = "Call First run"
            ' First_run runs only when something is missing and neither the tRecheck flag nor the
            ' Called_from marker shows a nested call.
            First_run()
            uOp.Subr = uLocal.Subr
            If Not uOp.Success Then
                Debugger.Break()
                uLocal.Error_count += 1
                uLocal.Error_description = uLocal.Step_ & " failed."
                uLocal.Status = enumStatus.Failed
                uLocal.Success = enumBoolean_extended.False_
                GoTo Process_error
            End If
            uOp.Success = False
            If uDialogue.Active Then GoTo Finish
            uLocal.Step_ = "Call Installed check"
            ' Together with tRecheck, this marker keeps the nested call from starting First_run
            ' again.
            uOp.Called_from = uLocal.Subr
            Installed_check(True)
            uOp.Subr = uLocal.Subr
            If Not uOp.Success Then
                Debugger.Break()
                uLocal.Error_count += 1
                uLocal.Error_description = uLocal.Step_ & " failed."
                uLocal.Status = enumStatus.Failed
                uLocal.Success = enumBoolean_extended.False_
                GoTo Process_error
            End If
            uOp.Success = False
        End If
        ' The pattern starts with a wildcard, and Dir returns only the matching file name, without
        ' its folder.
        uFile.File_full_name = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\*GalnoTor Systems appdata.zip"
        uLocal.Step_ = "Attempt to delete " & uFile.File_full_name
        tFile_found = Dir(uFile.File_full_name, FileAttribute.Normal)
        If tFile_found <> "" Then
            ' The wildcard is removed to give a concrete path, so File_properties_determine_fn can
            ' fill File_path. The name Dir found is then joined to that folder.
            uFile.File_full_name = Replace(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\*GalnoTor Systems appdata.zip", "*", "")
            File_properties_determine_fn(uFile)
            uFile.File_full_name = uFile.File_path & "\" & tFile_found
            ' A failed delete is only recorded in uLocal.Msg and does not fail the check.
            Try
                Kill(uFile.File_full_name)
            Catch ex As Exception
                uLocal.Msg = ex.Message
            End Try
        End If
        uLocal.Step_ = "Check the number of files checked: " & CStr(iChecked)
        ' If any check failed or was skipped, the whole check runs again once.
        If bInstalled And iChecked = iCheck_total Then
        Else
            Debugger.Break()
            ' The nested re-check does not run itself again; it fails here.
            If Not tRecheck Then Installed_check(True)
            uOp.Subr = uLocal.Subr
            If tRecheck Or Not uOp.Success Then
                Debugger.Break()
                uLocal.Error_count += 1
                uLocal.Error_description = uLocal.Step_ & " failed."
                uLocal.Status = enumStatus.Failed
                uLocal.Success = enumBoolean_extended.False_
                GoTo Process_error
            End If
        End If
        ' On the normal path control falls through the Process_error and Finish labels, so
        ' Error_process and Success_check run on success as well.
        uOp.Success = False
        My.Forms.frmMain.Statuslabel1_set("", False)
Process_error:
        Error_process(uLocal)
Finish:
        Success_check(uLocal, True)
        Log_write(uLocal, 0, False)
        uOp.Success = False
        uOp.Subr = uLocal.Subr
        ' Called_from is cleared only when it names this routine, so a marker set by another
        ' caller survives.
        If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""
        uOp.Subr = ""
        ' The result comes from uLocal.Success as Success_check left it.
        If uLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' Skipped while the first-run wizard is active. Otherwise it loads the session count once and
    ''' shows up to two prompts when the count reaches the thresholds in uApp.Run_count.Iteration.
    ''' Run_count_check_local runs after them.
    ''' </summary>
    Public Sub Run_count_check()
        Dim uLocal As udtLocals
        uLocal.Subr = "Check run count"
        uOp.Subr = uLocal.Subr
        uLocal.Step_ = "Validity testing"
        If uUser.First_run_wizard Then
            uLocal.Action = enumActions.Skip
        Else
            uLocal.Step_ = "Main start"
            uLocal.Step_ = "Get run count"
            ' A count of zero means not loaded yet, so the database is queried only while it is
            ' still zero.
            If uApp.Run_count.Count = 0 Then
                uMemory.Table_name = uTables.Log
                ' Counts log rows whose Step_ contains " session begin", which gives one row per
                ' session start. vbCr separates the clauses of the command text.
                uMemory.Cmd_str = "SELECT COUNT(Step_) as Run_count" & vbCr
                uMemory.Cmd_str = uMemory.Cmd_str & "FROM " & uMemory.Table_name & vbCr
                uMemory.Cmd_str = uMemory.Cmd_str & "WHERE Step_ LIKE '% session begin%'"
                Database_common.Database_general(uMemory)
                uOp.Subr = uLocal.Subr
                uOp.Success = False
                uLocal.Step_ = "Dataset read"
                ' When no rows come back, Continue_ is set so that later failures are recorded but
                ' do not jump to Process_error.
                If uMemory.Rows_affected = 0 Then
                    Debugger.Break()
                    uLocal.Continue_ = enumBoolean_extended.True_
                Else
                    ' CShort converts the count to a Short, so it must stay within the Short
                    ' range.
                    uApp.Run_count.Count = CShort(uMemory.Dataset.Tables(uMemory.Table_name).Rows(0)("Run_count"))
                End If
            End If
            uLocal.Step_ = "Check run_count iteration 1"
            ' For example, with Iteration(1) = 10, a count of 12 and Start_home_tab 0, the first
            ' prompt is shown and three progress-bar steps are added.
            If uUser.Start_home_tab <= 0 And uApp.Run_count.Count >= uApp.Run_count.Iteration(1) Then
                uApp.Progressbar_steps_total += 3
                ' uDialogue.Called_from tells the dialogue which routine asked. If the dialogue
                ' stays open, control goes to Finish and the answer is handled in
                ' Run_count_check_after_dialogue_tab.
                uDialogue.Called_from = uOp.Subr
                Msgbox_OBTELIO_top(uApp.Run_count.Iteration_message(1), enumAlert_types.Information, enumDialogue_types.Yes_no, uLocal.Subr)
                uOp.Subr = uLocal.Subr
                If uDialogue.Active Then GoTo Finish
                ' The step fails when no event was recorded, the call did not succeed, or the
                ' program is terminating.
                If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                    Debugger.Break()
                    uLocal.Error_count += 1
                    uLocal.Error_description = uLocal.Step_ & " failed."
                    uLocal.Status = enumStatus.Failed
                    uLocal.Success = enumBoolean_extended.False_
                    If Not (uLocal.Continue_ = enumBoolean_extended.True_) Then GoTo Process_error
                End If
                uOp.Success = False
            End If
            uLocal.Step_ = "Check run_count iteration 2"
            ' The second prompt is shown only while speech is below 1 and the count has reached
            ' Iteration(2).
            If uUser.Speech < 1 And uApp.Run_count.Count >= uApp.Run_count.Iteration(2) Then
                uApp.Progressbar_steps_total += 2
                uDialogue.Called_from = uOp.Subr
                Msgbox_OBTELIO_top(uApp.Run_count.Iteration_message(2), enumAlert_types.Information, enumDialogue_types.Yes_no, uLocal.Subr)
                uOp.Subr = uLocal.Subr
                If uDialogue.Active Then GoTo Finish
                If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                    Debugger.Break()
                    uLocal.Error_count += 1
                    uLocal.Error_description = uLocal.Step_ & " failed."
                    uLocal.Status = enumStatus.Failed
                    uLocal.Success = enumBoolean_extended.False_
                    If Not (uLocal.Continue_ = enumBoolean_extended.True_) Then GoTo Process_error
                End If
                uOp.Success = False
            End If
            uLocal.Step_ = "Call Check run count local"
            ' This runs whether or not any prompt was shown, and its failure is handled in the
            ' same way as the prompts.
            Kernel.Run_count_check_local()
            uOp.Subr = uLocal.Subr
            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                Debugger.Break()
                uLocal.Error_count += 1
                uLocal.Error_description = uLocal.Step_ & " failed."
                uLocal.Status = enumStatus.Failed
                uLocal.Success = enumBoolean_extended.False_
                If Not (uLocal.Continue_ = enumBoolean_extended.True_) Then GoTo Process_error
            End If
            uOp.Success = False
' Process_error sits inside the Else branch, so the wizard path goes straight to Finish.
Process_error:
            Error_process(uLocal)
        End If
Finish:
        Success_check(uLocal, True)
        Log_write(uLocal, 0, False)
        uOp.Success = False
        uOp.Result = ""
        uOp.Subr = ""
        If uLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' Works out which question was answered by comparing the dialogue prompt text with the two
    ''' iteration messages. Any other prompt is recorded as a failure.
    ''' </summary>
    Public Sub Run_count_check_after_dialogue_tab()
        Dim uLocal As udtLocals
        uLocal.Subr = "Check run count after dialogue tab"
        Select Case uDialogue.Prompt
            Case uApp.Run_count.Iteration_message(1)
                ' OK turns the start home tab on, and any other result turns it off. Either way
                ' the preferences are marked as changed.
                If uDialogue.Dialogue_result = DialogResult.OK Then
                    uUser.Start_home_tab = enumStandard_off_on.On_
                Else
                    uUser.Start_home_tab = enumStandard_off_on.Off
                End If
                uUser.Preferences_changed = True
            Case uApp.Run_count.Iteration_message(2)
                ' Both arguments are Nothing, and the settings menu handler opens settings only
                ' when the answer was OK.
                If uDialogue.Dialogue_result = DialogResult.OK Then My.Forms.frmMain.SettingsToolStripMenuItem_Click(Nothing, Nothing)
                uUser.Preferences_changed = True
            Case Else
                Debugger.Break()
                uLocal.Error_count += 1
                uLocal.Error_description = uLocal.Step_ & " failed."
                uLocal.Status = enumStatus.Failed
                uLocal.Success = enumBoolean_extended.False_
        End Select
        uOp.Subr = ""
        If uLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' Speaks tText only when the requested level passes the user's speech setting. A voice is
    ''' chosen on the first call, and known speech errors either disable speech or retry the voice
    ''' choice.
    ''' </summary>
    Public Sub Speak_it(tCalled_from As String, tText As String, Optional tSpeech_level As Integer = 0)
        Dim uLocal As udtLocals
        uLocal.Subr = "Speak it"
        If tText = "" Then
        Else
            ' This is an early success exit. For example, with uUser.Speech 2 a level of 2 or 3 is
            ' spoken, while a level of 0 or 1 is skipped. A setting of 0 mutes everything.
            If uUser.Speech = 0 Or tSpeech_level = 0 Or tSpeech_level < uUser.Speech Then
                uLocal.Success = enumBoolean_extended.True_ : GoTo Finish
            End If
            On Error GoTo Error_handler
            uLocal.Step_ = "Set statusbar"
            ' A full stop is added when the text lacks one, and the status bar shows the text.
            If Right(tText, 1) <> "." Then
                tText &= "."
            End If
            My.Forms.frmMain.ToolStripStatusLabel1.Text = "Speaking, '" & tText & "'"
            ' Voice_set makes the voice be chosen only once per run.
            If Not uApp.Voice_set Then
                uLocal.Step_ = "Select voice"
                uLocal.Msg = mSpeech.Voice.Name
                ' If this voice cannot be set, the handler's "Cannot set voice." branch sets
                ' Action to Add and resumes at the next line, which then searches the installed
                ' voices.
                mSpeech.SelectVoice("Microsoft Hazel Desktop")
                If uLocal.Action = enumActions.Add Then
                    uLocal.Step_ = "Detect installed voice collection information"
                    Dim oVoice As Speech.Synthesis.InstalledVoice
                    Dim oInfo As Speech.Synthesis.VoiceInfo
                    For Each oVoice In mSpeech.GetInstalledVoices()
                        oInfo = oVoice.VoiceInfo
                        If uApp.Debug Then
                            uLocal.Msg = oInfo.Name
                            uLocal.Msg = oInfo.Culture.ToString()
                            uLocal.Msg = CStr(oInfo.Age)
                            uLocal.Msg = CStr(oInfo.Gender)
                            uLocal.Msg = oInfo.Description
                            uLocal.Msg = CStr(oVoice.Enabled)
                            uLocal.Msg = CStr(oInfo.AdditionalInfo.Count)
                            uLocal.Msg = oInfo.Id
                        End If
                        ' The first female voice is chosen. In debug mode the loop goes on and
                        ' reads each voice's details into Msg, so the last female voice wins.
                        If oInfo.Gender = Speech.Synthesis.VoiceGender.Female Then
                            mSpeech.SelectVoice(oInfo.Name)
                            If Not uApp.Debug Then
                                Exit For
                            End If
                        End If
                    Next
                    uLocal.Action = enumActions.Null
                End If
                uLocal.Msg = mSpeech.Voice.Name
                uApp.Voice_set = True
            End If
            uLocal.Step_ = "Speak"
            ' Speech is synchronous when the current routine is "End game", so it finishes before
            ' the program goes on. Otherwise it runs asynchronously.
            If uOp.Subr = "End game" Then
                mSpeech.Speak(tText)
            Else
                mSpeech.SpeakAsync(tText)
            End If
            ' uOp.Subr is handed back to the caller's name with apostrophes removed.
            If tCalled_from <> "" Then
                tCalled_from = Replace(tCalled_from, "'", "")
                uOp.Subr = tCalled_from
            End If
            uError.Extra = tText
' The normal path also reaches this label, and Err.Number of 0 then skips the handling.
Error_handler:
            If Err.Number <> 0 Then
                Error_captured(uLocal, False)
                If uApp.Terminating = 0 Then
                    ' Errors 5 and 462 with the audio device message turn speech off. The voice
                    ' error retries, number 53 only records the step, and anything else is
                    ' displayed.
                    Select Case uLocal.Error_number
                        Case 0
                            Error_clear(uLocal, False)
                            Resume Next
                        Case 5
                            If uLocal.Error_description = "Audio device error encountered. - Error Code: 0x2" Then
                                uUser.Speech = 0
                            ElseIf InStr(uLocal.Error_description, "Cannot set voice.") > 0 Then
                                Error_clear(uLocal, False)
                                uLocal.Action = enumActions.Add
                                Resume Next
                            Else
                                Error_captured(uLocal, True)
                                Error_display(uLocal)
                            End If
                        Case 53
                            uLocal.Step_ = "Skip and try again later"
                        Case 462
                            uUser.Speech = 0
                            Resume Finish
                        Case Else
                            Error_captured(uLocal, True)
                            Error_display(uLocal)
                    End Select
                End If
            End If
            Success_check(uLocal, True)
            Log_write(uLocal, 0, False)
            uOp.Success = False
            uError.Extra = ""
        End If
Finish:
        ' uOp.Success mirrors uLocal.Success on every path, including the empty-text path that
        ' skips all the steps above.
        If uLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' Builds a greeting for the time of day with the user's first name, adds "back" for a
    ''' returning user, and speaks it at level 2.
    ''' </summary>
    Public Sub Speak_greeting()
        Dim tHour As String
        Dim dHour As Double
        Dim uLocal As udtLocals
        dHour = 0
        tHour = ""
        uLocal.Subr = "Speak greeting"
        uOp.Subr = uLocal.Subr
        uOp.Called_from = uOp.Subr
        ' The hour is the text after the first space up to the first colon. For a time part of
        ' 3:45:00 PM this gives 3, and the PM marker below makes it 15, which is afternoon.
        tHour = Mid(TimeOfDay.ToString(), InStr(TimeOfDay.ToString(), " ") + 1)
        tHour = Left(tHour, InStr(tHour, ":") - 1)
        dHour = Val(tHour)
        If InStr(LCase(TimeOfDay.ToString()), "pm") > 0 Or InStr(LCase(TimeOfDay.ToString()), "p.m.") > 0 Then
            If dHour < 12 Then dHour += 12
        End If
        Select Case dHour
            Case Is < 12
                uLocal.Msg = "Good morning, "
            Case Is < 18
                uLocal.Msg = "Good afternoon, "
                ' An afternoon hour still gives a morning greeting when Now's text contains "am"
                ' or "a.m.".
                If InStr(LCase(Now.ToString()), "am") > 0 Or InStr(LCase(Now.ToString()), "a.m.") > 0 Then uLocal.Msg = "Good morning, "
            Case Else
                uLocal.Msg = "Good evening, "
        End Select
        uLocal.Msg = uLocal.Msg & uUser.First_name & ". "
        uLocal.Msg = uLocal.Msg & "Welcome "
        ' "back" is added only when Last_use_fn returns True.
        If Database_common.Last_use_fn() Then uLocal.Msg = uLocal.Msg & "back "
        uOp.Subr = uLocal.Subr
        uLocal.Msg = uLocal.Msg & "to " & uApp.English_name & "."
        Speak_it(uLocal.Subr, uLocal.Msg, 2)
        uOp.Subr = ""
    End Sub
End Module
