' Appends diagnostic records to a dated text log, overwrites a single SQL text file, splits a file
' path into its parts, and runs the web update behind status-bar messages. Log_write is the hub.
' It checks the shared uOp, uApp and uError state, refreshes the log location, creates folders or
' the log file when they are missing, and cleans the caller's text. It then writes a session
' header once, appends one record, and hands off to Log_write_memory once startup is far enough
' along. Each routine reports its outcome through uOp.Success. Each also falls through its labels
' in order: Exit_procedure, then Error_handler, then Success_check.
Imports System.ComponentModel
Imports Financier.Declarations_common

Partial Module Kernel_common

    ''' <summary>
    ''' Builds one log record from the caller's locals plus the current uError and appends it to
    ''' uApp.Log_loc. tSpeech_level above 0 also reads the record aloud. tText_only skips the
    ''' database copy, and the retry after error 53 uses it for that purpose. On return, uOp.Success
    ''' holds this routine's own result, not the caller's success flag.
    ''' </summary>
    Public Sub Log_write(ByVal tLocals_external As udtLocals, Optional ByVal tSpeech_level As Short = 0, Optional ByVal tText_only As Boolean = False)

        Dim tFile As New udtFile
        Dim tLocals As New udtLocals

        ' Saves the caller's marker at entry. The nested creation call below overwrites
        ' uOp.Called_from, so Estimated_exit_procedure puts this value back.
        Dim tMsg As String = uOp.Called_from

        Dim tError As udtError = Nothing

        'Purpose:   This procedure will write a record to the text log. Each time the application is opened, the log file is created or appended.
        '               The log date is formatted {Month name}-{yyyy}, e.g. "June-2001". The file is comma-delineated and can be opened in Excel for manipulation by the user.

        tLocals.Subr = "Log write"
        tLocals.Status = enumStatus.Initiation

        On Error GoTo Error_handler

        '-----Main start---------------------------------------------

        tLocals.Step_ = "Check for serious error state"
        ' Aborts without writing when there is no current event or the application is already
        ' shutting down beyond level 1.
        If uOp.Event_ = "" _
                Or tLocals.Error_count > 0 _
                Or uApp.Terminating > 1 Then
            Stop
            tLocals.Error_count = tLocals.Error_count + 1
            tLocals.Error_description = tLocals.Step_ & " failed."
            tLocals.Status = enumStatus.Failed
            tLocals.Success = enumBoolean_extended.False_
            GoTo Exit_procedure
        ElseIf uError.Last_error_sub = tLocals.Subr Then
            If uApp.Terminating = 0 Then
                uApp.Terminating = 1
            End If
            tLocals.Error_count = tLocals.Error_count + 1
            tLocals.Error_description = tLocals.Step_ & " failed."
            tLocals.Status = enumStatus.Failed
            tLocals.Success = enumBoolean_extended.False_
            GoTo Exit_procedure
        ElseIf uApp.Terminating >= 3 Then
            GoTo Exit_procedure
        End If
        'For all other logging errors, including when Nightly backups are running, errors appear in the log, but not popup display,
        '   they send/ re-send an email.
        'Any errors accessing the log yields special treatment and they are not recursively logged.

        tError = uError

        tLocals.Step_ = "Update uApp.Log_loc, in case the year turns over during a session"
        ' Recomputes Log_loc, whose name carries the period, so a session that crosses into a new
        ' period writes to the new file. An empty location means nowhere to write.
        uApp_populate()
        If uApp.Log_loc = "" Then
            Stop
            tLocals.Error_count = tLocals.Error_count + 1
            tLocals.Status = enumStatus.Failed
            tLocals.Success = enumBoolean_extended.False_
            GoTo Exit_procedure
        Else
            ' Clears uOp.Success so the checks after First_run and Log_write_memory read those
            ' calls' results rather than a leftover value.
            uOp.Success = False
            tLocals.Status = enumStatus.Null_
        End If

        tLocals.Step_ = "Check folder exists"
        ' Dir with vbDirectory returns an empty string when the folder is missing. The
        ' First_run_in_progress test keeps a log call made during First_run from starting
        ' First_run again.
        If Dir(uApp.Appdata_path, vbDirectory) = "" Then
            If Not uApp.First_run_in_progress Then
                tLocals.Step_ = "Create folders"
                First_run()
                If uOp.Event_ = "" _
                        Or tLocals.Error_count > 0 _
                        Or uOp.Success = False _
                        Or uError.Number <> 0 _
                        Or uApp.Terminating > 1 Then
                    Stop
                    tLocals.Error_count = tLocals.Error_count + 1
                    tLocals.Status = enumStatus.Failed
                    tLocals.Success = enumBoolean_extended.False_
                    GoTo Exit_procedure
                End If
            End If
        End If

        tLocals.Step_ = "Condition data"

        tLocals.Step_ = "Check tLocals_external.Subr"
        ' A record needs a sub-routine name. In debug mode it jumps straight to
        ' Estimated_exit_procedure, skipping Error_process and Success_check. A call from Error
        ' write mega falls through and is still written.
        If tLocals_external.Subr = "" Then
            Stop
            tLocals.Error_count = tLocals.Error_count + 1
            tLocals.Success = enumBoolean_extended.False_
            tLocals.Msg = "Log_write was called, however uOp.Subr is empty."
            If uApp.Debug Then
                GoTo Estimated_exit_procedure
            ElseIf uOp.Called_from <> "Error write mega" Then
                Error_display(tLocals)
                tLocals.Error_count = tLocals.Error_count + 1
                tLocals.Status = enumStatus.Failed
                tLocals.Success = enumBoolean_extended.False_
                GoTo Exit_procedure
            End If
        End If

        tLocals.Step_ = "Check tLocals_external.Status"
        ' An Initiation record marks the entry into a routine and is always logged as a success.
        If tLocals_external.Status = enumStatus.Initiation Then
            tLocals_external.Success = enumBoolean_extended.True_
        End If

        tLocals.Step_ = "Check tLocals_external.Step_"
        If tLocals_external.Step_ = "" Then
            ' For an Initiation record with no step, the status name becomes the step, giving
            ' "Initiation" and then "Initiation." after the period check below.
            If tLocals_external.Status = enumStatus.Initiation Then 'Completion_paragraph Sub-routines
                tLocals_external.Step_ = tLocals_external.Status.ToString
            Else
                Stop
                tLocals.Error_count = tLocals.Error_count + 1
                tLocals.Status = enumStatus.Failed
                tLocals.Success = enumBoolean_extended.False_
                If uApp.Debug Then
                    GoTo Exit_procedure
                End If
            End If
        End If
        ' Ends the step with a period, so "Open file" becomes "Open file.". The record then prints
        ' only a space after it.
        If tLocals_external.Step_ <> "" And Right(tLocals_external.Step_, 1) <> "." Then
            tLocals_external.Step_ = tLocals_external.Step_ & "."
        End If

        tLocals.Step_ = "Check tLocals_external.Success"
        ' Success paired with Failed status pauses the debugger. The one listed Memory create step
        ' is tolerated. Any other unsuccessful record pauses, and in debug mode it is not written.
        If tLocals_external.Success = enumBoolean_extended.True_ Then
            If tLocals_external.Status = enumStatus.Failed Then
                Stop
            End If
        ElseIf tLocals_external.Subr = "Memory create" And tLocals_external.Step_ = "uMemory copy from progfiles." Then
            tLocals.Step_ = "Not a critical error, continue"
        Else
            Stop
            If uApp.Debug Then
                GoTo Estimated_exit_procedure
            End If
        End If

        tLocals.Step_ = "Condition data, part 2"

        ' Drops the uError message when it matches the caller's description, so the same text does
        ' not appear twice in one record.
        If tError.Message = tLocals_external.Error_description Then
            tError.Message = Nothing
        End If

        ' Each error text gets the same clean-up: double quotes become single quotes, and a period
        ' is added if missing. For example, File "a" missing becomes File 'a' missing.
        If tLocals_external.Error_description <> "" Then
            'eliminate double quotes from the individual error text. Double quotes are fine when new error is created.
            tLocals_external.Error_description = Replace(tLocals_external.Error_description, Chr(34), "'")
            If Right(tLocals_external.Error_description, 1) <> "." Then
                tLocals_external.Error_description = tLocals_external.Error_description & "."
            End If
        End If

        If tError.Source <> "" Then
            'eliminate double quotes from the individual error text. Double quotes are fine when new error is created.
            tError.Source = Replace(tError.Source, Chr(34), "'")
            If Right(tError.Source, 1) <> "." Then
                tError.Source = tError.Source & "."
            End If
        End If

        If tError.Message <> "" Then
            'eliminate double quotes from the individual error text. Double quotes are fine when new error is created.
            tError.Message = Replace(tError.Message, Chr(34), "'")
            If Right(tError.Message, 1) <> "." Then
                tError.Message = tError.Message & "."
            End If
        End If

        If tError.Extra <> "" Then
            'eliminate double quotes from the individual error text. Double quotes are fine when new error is created.
            tError.Extra = Replace(tError.Extra, Chr(34), "'")
            If Right(tError.Extra, 1) <> "." Then
                tError.Extra = tError.Extra & "."
            End If
        End If

        tLocals.Step_ = "Check for first run, or new year"
        ' A missing log file means first run or a new period. A nested Log_write with its own
        ' locals writes a creation record. The nested call sees Called_from equal to "Log write"
        ' and does not recurse again. Clearing uError keeps the current error text out of that
        ' record.
        If Dir(uApp.Log_loc) = "" Then
            If uOp.Called_from <> "Log write" Then
                uOp.Called_from = tLocals.Subr
                tLocals.Step_ = uApp.App_name & " text Memory creation"
                tLocals.Status = enumStatus.Null_
                tLocals.Success = enumBoolean_extended.True_
                uError = Nothing
                Log_write(tLocals, 0)
                'Not a critical error
            End If
        End If

        ' FreeFile returns an unused file number. A non-empty Open_file tells the error handler
        ' that the file needs closing.
        tFile.Free_file = FreeFile()
        tFile.Open_file = "Log"

        ' Writes the header before every record until a call succeeds, because First_log_completed
        ' is set only after Success_check. A successful nested creation call therefore suppresses
        ' the outer header.
        If Not uApp.First_log_completed Then
            tLocals.Step_ = "Write session first log"
            FileOpen(tFile.Free_file, uApp.Log_loc, OpenMode.Append)
            ' Print adds no line break. Fields are joined with ". " on one line, and PrintLine
            ' ends the record.
            Print(tFile.Free_file, Date_format_fn(Date.Today) & " " & TimeString() & ". ")
            Print(tFile.Free_file, "Computer: " & uMachine.Name & ". ")
            Print(tFile.Free_file, "Application: " & uApp.App_name & ". ")
            If uActive.Corporation_name <> "" Then
                Print(tFile.Free_file, "Corporation: " & uActive.Corporation_name)
                ' Avoids a doubled period when the corporation name already ends with one.
                If Right(uActive.Corporation_name, 1) = "." Then
                    Print(tFile.Free_file, " ")
                Else
                    Print(tFile.Free_file, ". ")
                End If
            End If
            If uActive.Branch_name <> "" Then
                Print(tFile.Free_file, "Branch: " & uActive.Branch_name & ". ")
            End If
            Print(tFile.Free_file, "Environment user name: " & Environment.UserName & ". ")
            Print(tFile.Free_file, "User-specified user name: " & uUser.First_name & ". ")
            Print(tFile.Free_file, "Session first log.")
            PrintLine(tFile.Free_file)
            FileClose(tFile.Free_file)
        End If


        tLocals.Step_ = "Write log"
        ' Reopens the log in Append mode with the same file number for the record itself.
        FileOpen(tFile.Free_file, uApp.Log_loc, OpenMode.Append)
        Print(tFile.Free_file, Date_format_fn(Date.Today) & " " & TimeString() & ". ")
        Print(tFile.Free_file, "Event: " & uOp.Event_ & ". ")
        Print(tFile.Free_file, "Sub-routine: " & tLocals_external.Subr & ". ")
        ' A Null_ status is left out of the record. Other statuses print by enum name.
        If tLocals_external.Status <> enumStatus.Null_ Then
            Print(tFile.Free_file, "Status: " & tLocals_external.Status.ToString & ". ")
        End If
        Print(tFile.Free_file, "Step: " & tLocals_external.Step_ & " ")
        If tError.Message <> "" Then
            Print(tFile.Free_file, "Error message: " & tError.Message & " ")
        End If
        If tLocals_external.Error_number <> 0 Then
            Print(tFile.Free_file, "Error number: " & tLocals_external.Error_number & ". ")
        End If
        If tLocals_external.Error_description <> "" Then
            Print(tFile.Free_file, "Error description: " & tLocals_external.Error_description & " ")
        End If
        If tError.Source <> "" Then
            Print(tFile.Free_file, "Error source: " & tError.Source & " ")
        End If
        If tError.Extra <> "" Then
            Print(tFile.Free_file, "Extra: " & tError.Extra & " ")
        End If

        ' Copies the caller's success flag into uOp.Success only to print it, as "Success: True."
        ' or "Success: False.". It is reset right after, so it does not leak to the caller.
        If tLocals_external.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
        Print(tFile.Free_file, "Success: " & uOp.Success & ".")
        PrintLine(tFile.Free_file)
        FileClose(tFile.Free_file)

        tFile.Open_file = ""
        uOp.Success = False

        'Database entry

        tLocals.Step_ = "Check call Log write memory"

        ' The database copy starts only once the startup sequence reaches 18 and the caller did
        ' not ask for text only.
        If uApp.Startup_sequence >= 18 And Not tText_only Then

            tLocals.Step_ = "Call Log write memory"
            Log_write_memory(tLocals_external)

            If uOp.Event_ = "" _
                    Or uOp.Success = False _
                    Or uApp.Terminating > 1 Then
                Stop
                tLocals.Error_count = tLocals.Error_count + 1
                tLocals.Status = enumStatus.Failed
                tLocals.Success = enumBoolean_extended.False_
                GoTo Exit_procedure
            End If
        End If
        uOp.Success = False

        tLocals.Step_ = "Check Speech"
        ' A Null_ status speaks the step, and any other status speaks its name, such as "Me update
        ' Initiation".
        If tSpeech_level > 0 Then
            tLocals.Step_ = "Speak"
            If tLocals_external.Status = enumStatus.Null_ Then
                Speak_it(tLocals.Subr, tLocals_external.Subr & " " & tLocals_external.Step_, tSpeech_level)
            Else
                Speak_it(tLocals.Subr, tLocals_external.Subr & " " & tLocals_external.Status.ToString, tSpeech_level)
            End If
        End If

        ' tMsg holds the caller's marker from entry, so this restores it after the nested
        ' creation call.
        uOp.Called_from = tMsg

Exit_procedure:

        Error_process(tLocals)

Error_handler:

        If Err.Number <> 0 Then
            Error_captured(tLocals, False)
            If uApp.Terminating = 0 Then
                Select Case tLocals.Error_number
                    ' With no error number and no description, Resume re-runs the statement that
                    ' raised the error.
                    Case 0 'Resume Next is causing this error, possibly for other errors as well
                        If tLocals.Error_description = "" Then
                            Resume
                        End If
                    ' On the first occurrence, closes the log and retries the whole write as text
                    ' only. A repeat is displayed like any other error.
                    Case 53
                        'Appears to be a flaky error, often occurring when it shouldn't.
                        If tLocals.Error_count = 0 Then
                            If tFile.Open_file <> "" Then FileClose(tFile.Free_file)
                            Log_write(tLocals_external, 0, True)
                        Else
                            'continue to invoke text log
                            GoTo Default_
                        End If
                    Case 55
                        'The user provide a relative file path, effectively "Me" is looking for a file/folder in reference to its current location
                        'On the off-chance that the file/folder is at its home, then continue.
                        GoTo Default_
                    ' Error_handler_for_text_file decides on a retry. When it sets Action to
                    ' Retry, Resume re-runs the failing file statement.
                    Case 75, 76
                        Error_handler_for_text_file(tLocals)
                        Error_clear(tLocals)
                        If tLocals.Action = enumActions.Retry Then
                            tLocals.Step_ = "Try again"
                            Error_clear(tLocals)
                            Resume
                        End If
                    Case Else
Default_:
                        Error_captured(tLocals, True)
                        Error_display(tLocals)
                End Select
            End If
            ' Closes the log if an error left it open, so the file number is freed.
            If tFile.Open_file <> "" Then FileClose(tFile.Free_file)
        End If

        Success_check(tLocals, True)

        If tLocals.Success = enumBoolean_extended.True_ Then
            ' Marks the session header as written only after a successful call.
            uApp.First_log_completed = True
        End If

' Also the target of the debug shortcuts, which skip error processing but still restore the shared
' state.
Estimated_exit_procedure:

        If tMsg <> "" Then
            'Keep prior value for calling routine
            uOp.Called_from = tMsg
        End If

        ' uOp_populate refreshes uOp before its Success flag is set from this routine's result.
        uOp_populate()

        If tLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

    ''' <summary>
    ''' Replaces the whole contents of uApp.Sql_last_loc with tText, adding no line break. The
    ''' outcome goes to uOp.Success, and a failure pauses the debugger.
    ''' </summary>
    Public Sub Sql_write(tText As String)

        'Purpose:   This procedure will write the file passed to uApp.Sql_last_loc without a date stamp.

        Dim tFile As New udtFile
        Dim tLocals As New udtLocals

        tLocals.Subr = "Sql write"

        'ErrorProgramming: Skipping error capture from here to avoid recursion.
        On Error GoTo Error_handler

        '-----Main start---------------------------------------------
        uOp.Subr = tLocals.Subr

        tLocals.Step_ = "Main start"

        tFile.Free_file = FreeFile()
        tFile.Open_file = uApp.Sql_last_loc

        ' OpenMode.Output truncates an existing file, so only the latest text remains.
        FileOpen(tFile.Free_file, uApp.Sql_last_loc, OpenMode.Output)

        Print(tFile.Free_file, tText)

        FileClose(tFile.Free_file)

        tFile.Open_file = ""

Error_handler:

        If Err.Number <> 0 Then
            Error_captured(tLocals, False)
            If uApp.Terminating = 0 Then
                Select Case tLocals.Error_number
                    ' Errors 53 and 55 go to the text-file handler without a retry.
                    Case 53, 55
                        Error_handler_for_text_file(tLocals)
                        'Appears to be a flaky error, often occurring when it shouldn't.
                    Case 75, 76
                        Error_handler_for_text_file(tLocals)
                        ' Retries only when the handler sets the step to "Resume". Error_clear
                        ' resets the error before Resume re-runs the failed statement.
                        If tLocals.Step_ = "Resume" Then
                            tLocals.Step_ = "Try again"
                            Error_clear(tLocals)
                            Resume
                        End If
                    Case Else
                        Error_captured(tLocals, True)
                        Error_display(tLocals)
                End Select
            End If
            If tFile.Open_file <> "" Then FileClose(tFile.Free_file)
        End If

        Success_check(tLocals, True)

        ' Clears the shared sub-routine name set at the start, whether or not the write succeeded.
        uOp.Subr = ""

        If tLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Stop
        End If

    End Sub

    ''' <summary>
    ''' Fills the ByRef tFile parts from File_full_name and returns True. It returns False only when
    ''' the name contains no backslash. An empty name returns True with every part cleared. With no
    ''' On Error statement, an exception such as FileInfo rejecting the path reaches the caller.
    ''' Example: C:\Data\log.txt gives path C:\Data, name log.txt, short name log and extension
    ''' .txt, with the dot from FileInfo.
    ''' </summary>
    Public Function File_properties_determine_fn(ByRef tFile As udtFile) _
            As Boolean

        'Purpose:   This function will determine several properties of the specified file.
        'Note:      "File_properties_determine_fn" and "File_properties_determine_sub" are similar in function.
        'ErrorProgramming:  the function will be used as an error handler, rather than direct error handling.

        Dim tAppend_length As Integer = 0
        Dim tDelimiter_last As Integer = 0
        Dim tFileInfo As System.IO.FileInfo = Nothing
        Dim tLocals As New udtLocals

        tLocals.Subr = "File properties determine"

        File_properties_determine_fn = False

        If tFile.File_full_name <> "" Then
            ' FileInfo is built from the name before the parts are cleared, and it stays Nothing
            ' when the name is empty.
            tFileInfo = New System.IO.FileInfo(tFile.File_full_name)
        End If

        'Inputs
        tFile.Copy_source = Nothing
        tFile.Copy_destination = Nothing
        'Outputs
        tFile.File_attributes = Nothing
        tFile.File_creation_time = Nothing
        tFile.File_exists = Nothing
        tFile.File_extension = Nothing
        tFile.File_is_read_only = Nothing
        tFile.File_last_access_time = Nothing
        tFile.File_last_write_time = Nothing
        tFile.File_length = Nothing
        tFile.File_name = Nothing
        tFile.File_path = Nothing
        tFile.File_name_short = Nothing

        tFile.Open_file = Nothing
        tFile.Path_delimiter = Nothing
        tFile.Text_read_line = Nothing

        '-----Main start-----

        If tFile.File_full_name <> "" Then
            ' A name without a drive marker starts out as the file name. The backslash branch
            ' below overwrites it from FileInfo.
            If InStr(tFile.File_full_name, ":\") = 0 Then
                'A relative file path has been received. uFile.File_full_name needs added.
                tFile.File_name = tFile.File_full_name
            End If
            tDelimiter_last = 0

            If InStr(1, tFile.File_full_name, "/") <> 0 Then
                tFile.Path_delimiter = "/"
            End If

            ' Tested after the forward slash, so a name containing both kinds of separator is
            ' parsed with the backslash.
            If InStr(1, tFile.File_full_name, "\") <> 0 Then
                tFile.Path_delimiter = "\"
            End If

            If tFile.Path_delimiter = "" And tFile.File_path <> "" Then
                'No file path present, but other information available
                'Single "\" divider character anticipated.
                If InStr(1, tFile.File_path, "/") <> 0 Then
                    'determine whether someone forgot a character
                    tFile.Path_delimiter = "/"
                End If

                If InStr(1, tFile.File_path, "\") <> 0 Then
                    tFile.Path_delimiter = "\"
                End If

                If tFile.Path_delimiter = "" Then
                    Stop
                Else
                    tFile.File_full_name = tFile.File_path & "\" & tFile.File_name
                End If
            End If

            ' Only backslash paths are split. A name with no backslash pauses the debugger and
            ' returns False.
            If tFile.Path_delimiter = "\" Then
                'Directory path delimiter

                If tFileInfo IsNot Nothing Then
                    tFile.File_attributes = tFileInfo.Attributes
                    tFile.File_creation_time = tFileInfo.CreationTime
                    tFile.File_path = tFileInfo.DirectoryName
                    tFile.File_exists = tFileInfo.Exists
                    tFile.File_extension = tFileInfo.Extension
                    tFile.File_is_read_only = tFileInfo.IsReadOnly
                    tFile.File_last_access_time = tFileInfo.LastAccessTime
                    tFile.File_last_write_time = tFileInfo.LastWriteTime
                    ' Length is read only for an existing file, because FileInfo.Length throws for
                    ' a missing one.
                    If tFile.File_exists Then
                        tFile.File_length = tFileInfo.Length
                    End If
                    tFile.File_name = tFileInfo.Name
                End If

                tAppend_length = Len(tFile.File_full_name)

                'Determine where the last "\" is located.
                tDelimiter_last = InStrRev(tFile.File_full_name, tFile.Path_delimiter)

                ' These fallbacks cut the path and name at the last backslash, but only where
                ' FileInfo left them empty.
                If tFile.File_path = "" Then
                    tFile.File_path = Mid$(tFile.File_full_name, 1, tDelimiter_last - 1)
                End If

                If tFile.File_name = "" Then
                    tFile.File_name = Mid$(tFile.File_full_name, tDelimiter_last + 1)
                End If

                tAppend_length = Len(tFile.File_name)

                tDelimiter_last = 0
                'Determine where the last "." is located, if any.
                tDelimiter_last = InStrRev(tFile.File_name, ".")
                ' A name without a dot keeps an empty short name. A leading dot, as in .cfg, gives
                ' an empty short name.
                If tDelimiter_last <> 0 Then
                    'File name with no extension
                    If tFile.File_name_short = "" Then
                        tFile.File_name_short = Left(tFile.File_name, tDelimiter_last - 1)
                    End If

                    If tFile.File_extension = "" Then
                        tFile.File_extension = Mid$(tFile.File_name, tDelimiter_last + 1)
                    End If
                End If

            Else
                Stop
                GoTo Exit_procedure
            End If
        End If

        'End of main process

        File_properties_determine_fn = True

Exit_procedure:

    End Function

    ''' <summary>
    ''' Logs entry and exit around Me_web_update and shows progress on the main form's status label.
    ''' A uError message left by the update is shown on that label. A failure sets the label to a
    ''' failed notice for this routine.
    ''' </summary>
    Public Sub Me_update()

        'Purpose:   Test for an internet connection and, if found, invoke a web update.

        Dim tLocals As New udtLocals

        Dim tCalled_from As String = ""
        Dim tMsg As String = ""

        tLocals.Subr = "Me update"
        tLocals.Status = enumStatus.Initiation

        On Error GoTo Error_handler

        ' Logs the Initiation record before uOp.Subr is taken over by this routine.
        Log_write(tLocals, uApp.Speech_level)

        uOp.Subr = tLocals.Subr
        uOp.Success = False
        tLocals.Success = enumBoolean_extended.Null_

        frmMain.Statuslabel1_set("")
        tLocals.Status = enumStatus.Null_

        tLocals.Step_ = "Main start"

        tLocals.Msg = "Connecting to GalnoTor Systems server..."
        frmMain.Statuslabel1_set(tLocals.Msg)
        tLocals.Step_ = "Test web access"

        Me_web_update()

        ' Any termination level above 0 counts as failure here. The routine stops unless Continue_
        ' is True.
        If uOp.Event_ = "" _
                Or uOp.Success = False _
                Or uApp.Terminating > 0 Then
            Stop
            tLocals.Error_count = tLocals.Error_count + 1
            tLocals.Status = enumStatus.Failed
            tLocals.Success = enumBoolean_extended.False_
            If tLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Exit_procedure
        End If

        uOp.Success = False
        ' A non-empty message from the update, including one set on success, replaces the
        ' connecting text on the status label.
        Select Case uError.Message
            Case ""
            Case Else
                frmMain.Statuslabel1_set(uError.Message)
        End Select

Exit_procedure:

        Error_process(tLocals)

Error_handler:

        If Err.Number <> 0 Then
            Error_captured(tLocals, False)
            If uApp.Terminating = 0 Then
                Select Case tLocals.Error_number
                    ' Error 5 only pauses the debugger and is not displayed.
                    Case 5 'Invalid value is the common flaky error that occurs at application start-up. May be systemic.
                        Stop
                    Case Else
                        Error_captured(tLocals, True)
                        Error_display(tLocals)
                End Select
            End If
        End If

        ' Success_check settles the outcome before the closing record, so the log shows the final
        ' state.
        Success_check(tLocals, True)

        'Frame
        Log_write(tLocals, uApp.Speech_level)

        uOp.Subr = ""

        If tLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(tLocals.Subr)
        End If

    End Sub

End Module
