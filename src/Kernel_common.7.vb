' Provides the program's modal message, text-input and chooser dialogues on one shared dialogue
' form, along with a reader for single tags in simple XML-like text files and a once-a-day
' environment report writer. Each dialogue routine first refuses to run when a dialogue is already
' active or an argument is missing. It then resets the shared uDialogue record with
' Dialogue_clear, fills in the alert, type, prompt and placement, and either shows frmDialogue
' modally or hands off to frmMain.Top_dialogue_preparation. Afterwards the result is read back
' from uDialogue. Most routines finish by running Error_process and Success_check on their local
' record and copying the outcome into uOp.Success, which callers test after each call.
Partial Module Kernel_common

    ''' <summary>
    ''' Shows a modal message with the given alert, button set and placement relative to tParent,
    ''' and returns the button pressed. If validation fails, no value is assigned, so the caller
    ''' gets the enum default of 0, which is DialogResult.None.
    ''' </summary>
    Public Function Msgbox_OBTELIO(ByVal tPrompt As String, ByVal tAlert As enumAlert_types, ByVal tType As enumDialogue_types, ByVal tParent As Object,
        ByVal tPosition As enumDialogue_position) As System.Windows.Forms.DialogResult

        Dim uLocal As New udtLocals
        uLocal.Subr = "Msgbox OBTELIO"

        If (uDialogue.Active) Or (tPrompt = "") Or (tAlert = enumAlert_types.Null) Or (tType = enumDialogue_types.Null) Or (tParent Is Nothing) Or
           (tPosition = enumDialogue_position.Null) Then
            Stop
            uLocal.Success = enumBoolean_extended.False_
            GoTo Exit_path
        End If

        ' Set before showing, so that a dialogue still open after ShowDialog returns gives None to
        ' the caller.
        Msgbox_OBTELIO = DialogResult.None
        ' Resets Active, Parent, Position and the other fields, so values left by an earlier
        ' dialogue cannot carry into this one.
        Dialogue_clear()

        uDialogue.Alert = tAlert
        uDialogue.Dialogue_type = tType
        uDialogue.Prompt = tPrompt

        uDialogue.Parent = tParent
        uDialogue.Position = tPosition

        uLocal.Step_ = "Set top level"
        ' Keeps the form's previous TopLevel value in the local record before forcing it on,
        ' because ShowDialog refuses a form that is not top-level.
        uLocal.Msg = frmDialogue.TopLevel
        frmDialogue.TopLevel = True
        uLocal.Step_ = "Show dialogue"
        ' ShowDialog's own return value is ignored; the answer is read from
        ' uDialogue.Dialogue_result afterwards.
        Call frmDialogue.ShowDialog()

        ' An empty uOp.Event_ or a set error number after the form returns counts as failure and
        ' skips reading the result.
        If uOp.Event_ = "" Or uError.Number <> 0 Then
            Stop
            uLocal.Success = enumBoolean_extended.False_
            GoTo Exit_path
        End If

        ' Cleared here so that only the Exit_path outcome below decides what the caller sees in
        ' uOp.Success.
        uOp.Success = False

        ' A form still visible is treated as an open dialogue, and Active then blocks every later
        ' dialogue call until Dialogue_clear runs.
        If frmDialogue.Visible Then
            uDialogue.Active = True
        Else        ' Case: dialogue closed itself
            ' No is the Cancel button of a Yes_no dialogue, so it comes back as DialogResult.No.
            If (uDialogue.Dialogue_result = DialogResult.Cancel) And (tType = enumDialogue_types.Yes_no) Then
                ' Example: a Yes_no dialogue closed with Cancel returns DialogResult.No rather
                ' than Cancel.
                Msgbox_OBTELIO = DialogResult.No
            Else
                Msgbox_OBTELIO = uDialogue.Dialogue_result
            End If
            Call Dialogue_clear()
        End If

Exit_path:
        ' Runs on every path, including early validation failures, and sets uLocal.Success, which
        ' decides uOp.Success.
        Call Error_process(uLocal)
        Call Success_check(uLocal, True)

        If uLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Function
    ''' <summary>
    ''' Prepares a Question dialogue with a suggested answer and passes it to
    ''' frmMain.Top_dialogue_preparation instead of showing frmDialogue here. No value is returned.
    ''' tCalled_from is stored in uDialogue.Called_from.
    ''' </summary>
    Public Sub Inputbox_OBTELIO_top(ByVal tPrompt As String, ByVal tResponse_suggestion As String, ByVal tCalled_from As String)

        Dim uLocal As New udtLocals
        uLocal.Subr = "Inputbox OBTELIO top"

        uLocal.Step_ = "Validity testing"
        ' For a String, VB treats comparison with Nothing as comparison with "", so an empty
        ' tCalled_from is refused as well.
        If (uDialogue.Active) Or (tPrompt = "") Or (tCalled_from = Nothing) Then
            Stop
            ' Sets the Skip action rather than marking failure, unlike the other validation
            ' branches.
            uLocal.Action = enumActions.Skip
            GoTo Exit_path
        End If

        Dialogue_clear()

        uLocal.Step_ = "Main start"
        uDialogue.Alert = enumAlert_types.Information
        uDialogue.Called_from = tCalled_from
        uDialogue.Dialogue_type = enumDialogue_types.Question
        uDialogue.Prompt = tPrompt
        uDialogue.Response_str = tResponse_suggestion

        uLocal.Step_ = "Call Top dialogue preparation"
        Call frmMain.Top_dialogue_preparation()

        ' Besides the error checks, this also fails on uOp.Success being False or on the
        ' application terminating.
        If (uOp.Event_ = "") Or (uOp.Success = False) Or (uError.Number <> 0) Or (uApp.Terminating > 0) Then
            Stop
            uLocal.Success = enumBoolean_extended.False_
            GoTo Exit_path
        End If

        uOp.Success = False

        ' Runs only if the dialogue has already closed. None or Cancel is the expected outcome
        ' here, and any other result breaks into the debugger with Stop.
        If Not (uDialogue.Active) Then        ' Dialogue was closed

            If (uDialogue.Dialogue_result = DialogResult.None) Or (uDialogue.Dialogue_result = DialogResult.Cancel) Then
                ' No action required
            Else
                Stop
            End If

            Call Dialogue_clear()

        End If

Exit_path:
        Call Error_process(uLocal)
        Call Success_check(uLocal, True)

        If uLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub
    ''' <summary>
    ''' Shows a modal Question dialogue pre-filled with tResponse_suggestion and returns the text
    ''' entered. It returns "" when validation fails, when the dialogue is cancelled or closed
    ''' without a result, or when the form is still visible.
    ''' </summary>
    Public Function Inputbox_OBTELIO(ByVal tPrompt As String, ByVal tResponse_suggestion As String, ByVal tParent As Object,
        ByVal tPosition As enumDialogue_position) As String

        Dim uLocal As New udtLocals
        uLocal.Subr = "Inputbox OBTELIO"

        ' Default return for every path that does not reach the assignment from Response_str.
        Inputbox_OBTELIO = ""

        If (uDialogue.Active) Or (tPrompt = "") Or (tParent Is Nothing) Or (tPosition = enumDialogue_position.Null) Then
            Stop
            uLocal.Success = enumBoolean_extended.False_
            GoTo Exit_path
        End If

        Dialogue_clear()

        uDialogue.Alert = enumAlert_types.Information
        uDialogue.Dialogue_type = enumDialogue_types.Question

        uDialogue.Prompt = tPrompt
        uDialogue.Response_str = tResponse_suggestion
        uDialogue.Parent = tParent
        uDialogue.Position = tPosition

        uLocal.Step_ = "Set top level"
        frmDialogue.TopLevel = True
        uLocal.Step_ = "Show dialogue"
        Call frmDialogue.ShowDialog()

        If (uOp.Event_ = "") Or (uOp.Success = False) Or (uError.Number <> 0) Or (uApp.Terminating > 0) Then
            Stop
            uLocal.Success = enumBoolean_extended.False_
            GoTo Exit_path
        End If

        uOp.Success = False

        If frmDialogue.Visible Then
            uDialogue.Active = True
        Else        ' Case: dialogue closed itself
            If (uDialogue.Dialogue_result = DialogResult.None) Or (uDialogue.Dialogue_result = DialogResult.Cancel) Then
            Else
                ' Response_str starts as the suggestion and holds the edited text after the form
                ' closes. Example: with suggestion "10", pressing OK without typing returns "10",
                ' while Cancel returns "".
                Inputbox_OBTELIO = uDialogue.Response_str
            End If

            Call Dialogue_clear()
        End If

Exit_path:
        Call Error_process(uLocal)
        Call Success_check(uLocal, True)

        If uLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Function
    ''' <summary>
    ''' Chooser counterpart of Inputbox_OBTELIO_top. The items in frmDialogue.cboDialogue_response
    ''' must be loaded before the call. On failed validation it records the error and returns with
    ''' Exit Sub, skipping Error_process and Success_check.
    ''' </summary>
    Public Sub Input_chooser_OBTELIO_top(ByVal tPrompt As String, ByVal tCalled_from As String)

        Dim uLocal As New udtLocals
        Stop
        uLocal.Subr = "Input chooser OBTELIO top"
        Stop

        If (uDialogue.Active) Or (tPrompt = "") Or (tCalled_from = "") Then
            Stop
            uLocal.Error_count += 1
            ' Step_ has not been set in this routine, so the description begins with whatever
            ' udtLocals holds by default.
            uLocal.Error_description = uLocal.Step_ & " failed."
            uLocal.Success = enumBoolean_extended.False_
            uOp.Success = False

            Exit Sub
        End If

        Call Dialogue_clear()

        ' Dialogue settings
        uDialogue.Alert = enumAlert_types.Information
        uDialogue.Called_from = tCalled_from
        uDialogue.Prompt = tPrompt
        uDialogue.Dialogue_type = enumDialogue_types.Chooser

        ' With no items to choose from, the dialogue is turned into a Critical, Okay_only message
        ' that asks for items, instead of an empty chooser.
        If frmDialogue.cboDialogue_response.Items.Count = 0 Then
            Stop

            uDialogue.Prompt = "Please define a set of items to choose from."
            uDialogue.Alert = enumAlert_types.Critical
            uDialogue.Dialogue_type = enumDialogue_types.Okay_only
        End If

        Call frmMain.Top_dialogue_preparation()

        If Not (uDialogue.Active) Then
            If (uDialogue.Dialogue_result = DialogResult.None) Or (uDialogue.Dialogue_result = DialogResult.Cancel) Then
                ' OK
            End If

            Call Dialogue_clear()

        End If

        If uLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else

            uOp.Success = False

            Stop
        End If

    End Sub
    ''' <summary>
    ''' Shows a modal chooser over the preloaded cboDialogue_response items and returns the chosen
    ''' text, or "" on failed validation, None or Cancel.
    ''' </summary>
    Public Function Input_chooser_OBTELIO(ByVal tPrompt As String, ByVal tParent As Object, ByVal tPosition As enumDialogue_position) As String

        Dim uLocal As New udtLocals
        uLocal.Subr = "Input chooser OBTELIO"

        Input_chooser_OBTELIO = ""

        If (uDialogue.Active) Or (tPrompt = "") Or (tParent Is Nothing) Or (tPosition = enumDialogue_position.Null) Then
            Stop
            uLocal.Success = enumBoolean_extended.False_
            GoTo Exit_path
        End If

        Call Dialogue_clear()

        uDialogue.Alert = enumAlert_types.Information
        uDialogue.Prompt = tPrompt
        uDialogue.Dialogue_type = enumDialogue_types.Chooser

        If uApp.Debug Then
            ' In debug mode the item count is kept in the local record for inspection.
            uLocal.Msg = frmDialogue.cboDialogue_response.Items.Count
        End If

        ' An empty item list turns the dialogue into a Critical Okay_only message, as in the top
        ' variant.
        If frmDialogue.cboDialogue_response.Items.Count = 0 Then
            Stop

            uDialogue.Prompt = "Please define a set of items to choose from."
            uDialogue.Alert = enumAlert_types.Critical
            uDialogue.Dialogue_type = enumDialogue_types.Okay_only
        End If

        uDialogue.Parent = tParent
        uDialogue.Position = tPosition

        uLocal.Step_ = "Set top level"
        frmDialogue.TopLevel = True
        uLocal.Step_ = "Show dialogue"
        Call frmDialogue.ShowDialog()

        If (uOp.Event_ = "") Or (uOp.Success = False) Or (uError.Number <> 0) Or (uApp.Terminating > 0) Then
            Stop
            uLocal.Success = enumBoolean_extended.False_
            ' Jumps past Error_process, so after a failed show only Success_check runs.
            GoTo Check_path
        End If

        uOp.Success = False

        ' Dialogue_clear is called only when an item was chosen. After None or Cancel, uDialogue
        ' keeps its settings.
        If (uDialogue.Dialogue_result = DialogResult.None) Or (uDialogue.Dialogue_result = DialogResult.Cancel) Then
        Else
            Input_chooser_OBTELIO = uDialogue.Response_str

            Call Dialogue_clear()

        End If

Exit_path:
        Call Error_process(uLocal)
Check_path:
        Call Success_check(uLocal, True)

        If uLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Stop
        End If

    End Function
    ''' <summary>
    ''' Resets uUser.Cancel and every uDialogue field that the callers set before showing.
    ''' Response_str and Dialogue_result are left alone, so code reading them after a clear still
    ''' sees the last dialogue's values.
    ''' </summary>
    Public Sub Dialogue_clear()

        uUser.Cancel = False

        uDialogue.Active = False
        uDialogue.Alert = enumAlert_types.Null
        uDialogue.Called_from = Nothing
        uDialogue.Dialogue_type = enumDialogue_types.Null
        uDialogue.Parent = Nothing
        uDialogue.Position = enumDialogue_position.Null
        uDialogue.Prompt = Nothing

    End Sub
    ''' <summary>
    ''' Returns the text of the first &lt;tTag&gt; element in a line-based file. It returns "False"
    ''' for an empty file name and also when the file does not exist. Example: a field
    ''' "&lt;Size&gt;12&lt;/Size&gt;" yields "12". If the opening tag stands alone, the next field
    ''' read is returned.
    ''' </summary>
    Public Function Xml_read_fn(ByVal tFile_name As String, ByVal tTag As String) As String

        Dim uLocal As New udtLocals
        Dim uFile As New udtFile

        uLocal.Subr = "XML read"

        On Error GoTo Err_

        Xml_read_fn = "False"

        If tFile_name = "" Then
            Exit Function
        End If

        uOp.Subr = uLocal.Subr
        uLocal.Step_ = "Main start"

        uFile.File_full_name = tFile_name

        ' Ensure that the file is present
        If Dir(uFile.File_full_name) = "" Then GoTo Final_path

        ' FreeFile gives an unused file number, so this reader does not clash with other open
        ' files.
        uFile.Free_file = FreeFile()

        ' Marks the file as open so that Final_path can close it if an error interrupts the read.
        uFile.Open_file = uFile.File_full_name
        FileOpen(uFile.Free_file, uFile.File_full_name, OpenMode.Input, OpenAccess.Read)

        ' Seek tag
Seek_tag:
        ' Input reads one comma- or line-delimited field, not a whole line, so a value that
        ' contains a comma arrives in pieces.
        Input(uFile.Free_file, uFile.Text_read_line)
        If (InStr(uFile.Text_read_line, ("<" & tTag & ">")) = 0) And (Not EOF(uFile.Free_file)) Then GoTo Seek_tag

        ' Because the EOF test comes first, a tag found in the file's final field is not
        ' extracted. If the tag is never found, the result is whatever uLocal.Msg already held.
        If Not EOF(uFile.Free_file) Then
            If InStr(uFile.Text_read_line, "</" & tTag & ">") = 0 Then
                Input(uFile.Free_file, uLocal.Msg)
            Else            ' Process inline
                uLocal.Msg = uFile.Text_read_line
                uLocal.Msg = Replace(uLocal.Msg, "<" & tTag & ">", "")
                uLocal.Msg = Replace(uLocal.Msg, "</" & tTag & ">", "")
                uLocal.Msg = Trim(uLocal.Msg)
            End If
        End If

        FileClose(uFile.Free_file)
        uFile.Open_file = ""

        Xml_read_fn = uLocal.Msg

' Falls through into Err_, where nothing further happens unless Err.Number is set.
Exit_path:
        Call Error_process(uLocal)

Err_:
        If Err.Number <> 0 Then
            Call Error_captured(uLocal, False)

            If uApp.Terminating = 0 Then

                Select Case uLocal.Error_number

                    ' These are the VB runtime errors for file not found, file already open,
                    ' path/file access error and path not found, and they go to the text-file
                    ' handler. Its chosen action either resumes at Exit_path or, with Resume,
                    ' re-runs the statement that failed.
                    Case 53, 55, 75, 76
                        Call Error_handler_for_text_file(uLocal)
                        Call Error_clear(uLocal, False)

                        Select Case uLocal.Action
                            Case enumActions.Resume_Exit_path
                                uLocal.Step_ = "Exit gracefully"
                                Resume Exit_path
                            Case enumActions.Resume_To_main
                                Resume
                            Case Else
                                ' Default error processing
                                Call Error_captured(uLocal, True)
                                Call Error_display(uLocal)
                        End Select

                    Case Else
                        ' Default error processing
                        Call Error_captured(uLocal, True)
                        Call Error_display(uLocal)
                End Select
            End If
        End If

Final_path:
        ' Closes the file only when an error left it open. A normal read has already closed it and
        ' cleared Open_file.
        If uFile.Open_file <> "" Then FileClose(uFile.Free_file)
        Call Success_check(uLocal, True)

        uOp.Subr = ""

        If uLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Stop
        End If

    End Function

    ''' <summary>
    ''' Writes a text report of the machine, operating system, screen, culture settings and every
    ''' environment variable to uMachine.Environment_dump_loc, at most once per day. tRegenerate
    ''' forces a rewrite. Because it is passed ByRef, the caller finds it set to True whenever the
    ''' file had to be written.
    ''' </summary>
    Public Sub Environment_dump(ByRef tRegenerate As Boolean)

        Dim sStatus As String
        Dim sIteration As Integer
        Dim sEnviron As String

        Dim uLocal As New udtLocals
        Dim uFile As New udtFile

        sIteration = 0
        sStatus = ""
        sEnviron = ""

        uLocal.Subr = "Environment dump"

        ' A dump already recorded today skips everything, including error processing, and reports
        ' success.
        If uApp.Environment_dump_completed_date = Date.Today Then
            uLocal.Success = enumBoolean_extended.True_
            GoTo Final_path        ' Dump already completed
        End If

        If uMachine.Development_machine Then
            If uOp.Called_from = "" Then
                frmMain.Statuslabel1_set((uLocal.Subr & "."), False)
            Else
                frmMain.Statuslabel1_set((uOp.Called_from & ": " & uLocal.Subr & "."), False)
            End If
        Else
            frmMain.Statuslabel1_set("Generating diagnostic information...", False)
        End If

        sIteration = 1

        ' Culture_detect fills the uActive country and currency fields that the report prints.
        If uActive.Country = "" Then

            uLocal.Step_ = "Call Culture detect"
            Call Culture_detect(False)

            uOp.Success = False
        End If

        If (Dir(uMachine.Environment_dump_loc) = "") Or (tRegenerate) Then        ' No reference file

            tRegenerate = True
            uFile.Open_file = uMachine.Environment_dump_loc

            Try
                ' Uses the fixed file number 1 rather than FreeFile, so the Catch block can close
                ' it by that number.
                FileOpen(1, uMachine.Environment_dump_loc, OpenMode.Output)
                PrintLine(1, "Environment Dump.")
                PrintLine(1, "Date: " & Date_format_fn(Date.Today, False) & "; time: " & TimeOfDay & ".")
                PrintLine(1, "Machine name: " & uMachine.Name & ".")
                PrintLine(1, "Operating system: " & Environment.OSVersion.ToString() & ".")
                PrintLine(1, "Version: " & Environment.OSVersion.Version.Major & "." & Environment.OSVersion.Version.Minor & "." & Environment.OSVersion.Version.Build & ".")
                PrintLine(1, "Environment dump generated by: " & uApp.App_name & ".")
                PrintLine(1, "Screen resolution:" & Str(Get_system_metrics_fn(0)) & " by" & Str(Get_system_metrics_fn(1)) & ".")
                PrintLine(1, "Country: " & uActive.Country & ".")
                PrintLine(1, "Currency format: " & uActive.Currency_format & ".")
                PrintLine(1, "Currency symbol: " & uActive.Currency_symbol & ".")
                PrintLine(1, "Currency tla: " & uActive.Currency_tla & ".")
                PrintLine(1, "Corporation name: " & uActive.Corporation_name & ".")
                PrintLine(1, "Branch name: " & uActive.Branch_name & ".")
                PrintLine(1)
                Do
                    ' Environ(n) returns the n-th "NAME=value" string, starting at 1, and returns
                    ' "" past the last one, which ends the loop.
                    sEnviron = Environ(sIteration)

                    If sEnviron <> "" Then
                        ' Str adds a leading space to non-negative numbers. It is kept below 10 so
                        ' that single digits line up, for example " 5, X=1" beside "12, Y=2".
                        If sIteration < 10 Then
                            sStatus = Str(sIteration) & ", " & sEnviron
                        Else
                            sStatus = Trim(Str(sIteration)) & ", " & sEnviron
                        End If

                        PrintLine(1, sStatus)
                    End If

                    sIteration = sIteration + 1
                Loop While sEnviron <> ""

                PrintLine(1)
                PrintLine(1, "End of report.")
                PrintLine(1)

                FileClose(1)
                uFile.Open_file = ""

                ' Recording today's date makes later calls on the same day exit early.
                ' Preferences_changed triggers Preferences_write below.
                uApp.Environment_dump_completed_date = Date.Today
                uUser.Preferences_changed = True

            Catch ex As Exception
                Stop
                FileClose(1)
                uLocal.Error_description = ex.Message
                Call Error_handler_for_text_file(uLocal)
                ' When the text-file handler answers with Step_ "Resume", the dump is retried by
                ' recursion with tRegenerate False, so the retry writes only if the file is
                ' absent.
                If uLocal.Step_ = "Resume" Then
                    uLocal.Step_ = "Try again"

                    Call Environment_dump(False)
                    uOp.Success = False
                End If
            End Try
        Else        ' File exists
            ' An existing report clears the First_run_in_progress flag.
            If Dir(uMachine.Environment_dump_loc) <> "" Then        ' Report file exists: clear First run in progress flag
                uApp.First_run_in_progress = False

            End If
        End If

        If uUser.Preferences_changed Then
            uLocal.Step_ = "Call Preferences write"
            Call Preferences_write()
            If (uOp.Event_ = "") Or (uOp.Success = False) Or (uError.Number <> 0) Or (uApp.Terminating > 0) Then
                Stop
                uLocal.Error_count += 1
                uLocal.Error_description = uLocal.Step_ & " failed."
                uLocal.Status = enumStatus.Failed
                uLocal.Success = enumBoolean_extended.False_

                GoTo Exit_path
            End If

            uOp.Success = False
        End If

Exit_path:
        Call Error_process(uLocal)

        ' Handles any runtime error still pending in Err, sending the same four file error codes
        ' to the text-file handler.
        If Err.Number <> 0 Then
            Call Error_captured(uLocal, False)

            If uApp.Terminating = 0 Then

                Select Case uLocal.Error_number
                    Case 53, 55, 75, 76
                        Call Error_handler_for_text_file(uLocal)
                        Stop
                    Case Else
                        ' Default error processing
                        Call Error_captured(uLocal, True)
                        Call Error_display(uLocal)
                End Select
            End If
        End If

        Call Success_check(uLocal, True)
        ' Logs the outcome of a dump that ran, whether it succeeded or failed. Same-day skips jump
        ' past this to Final_path.
        Call Log_write(uLocal, 0, False)

        uOp.Success = False

Final_path:
        uOp.Subr = ""

        If uLocal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub
End Module
