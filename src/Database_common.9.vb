' Conditions, runs and recovers OLE DB SQL commands for an Access-style database, with
' module-level globals (uOp, uApp, uError, uMemory) carrying outcome signals between calls.
' Sql_conditioning checks the text in tDb.Cmd_str by keyword and rewrites it in place, using
' Like_pattern_wildcards_fn for LIKE patterns in UPDATE statements. Database_query_one_fn passes
' its command to Sql_write, gets a connection from Database_instantiate, runs ExecuteScalar and
' returns one value. Its runtime errors, other than number 13, go to Database_error_handler. That
' handler reads the caller's error number and message and writes back an Action (Retry, Upgrade,
' Create, Continue_, Add_password, Unrecoverable_error) for the caller to act on. It often also
' sets tDb.Upgrade_table_name to name the table for that recovery.
Imports System.Data.OleDb

Partial Module Database_common

    ''' <summary>
    ''' tDb is passed ByRef, so the rewritten Cmd_str and any changed fields reach the caller; the
    ''' outcome is reported only through the global uOp.Success.
    ''' </summary>
    Public Sub Sql_conditioning(ByRef tDb As udtDatabase_oledb, ByVal tStatement As String)

        ' tLocals holds this call's step, status, error count and success; Subr labels it for the
        ' shared checking routines.
        Dim tLocals As New udtLocals With {.Subr = "Sql conditioning"}

        tLocals.Step_ = "Main start"

        ' An empty command fails at once and no keyword handling is done.
        If tDb.Cmd_str = "" Then

            Const cBeep As Boolean = False
            Call Sound_alert(cBeep)
            Stop
            tLocals.Status = enumStatus.Failed
        Else

            ' A double quote is rejected unless the text contains "format" in any case or the
            ' caller set Speech_marks_required. For example, UPDATE T SET A = "x" without the flag
            ' fails here. If Continue_ is not True, the keyword handling is skipped by jumping to
            ' Resume_.
            If InStr(LCase(tDb.Cmd_str), "format") = 0 And InStr(tDb.Cmd_str, Chr(34)) > 0 And tDb.Speech_marks_required = False Then

                If Debugger.IsAttached Then Stop
                tLocals.Error_count += 1
                tLocals.Status = enumStatus.Failed
                tLocals.Success = enumBoolean_extended.False_
                If tLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Resume_
            End If

            ' Keyword tests are case-sensitive substring matches taken in this order, and the
            ' first hit wins. For example, INSERT INTO T SELECT ... takes the INSERT INTO branch,
            ' not the SELECT one.
            If InStr(tDb.Cmd_str, "ALTER TABLE") > 0 Then


            ElseIf InStr(tDb.Cmd_str, "CREATE") > 0 Then

            ElseIf InStr(tDb.Cmd_str, "DELETE") > 0 Then

            ElseIf InStr(tDb.Cmd_str, "INSERT INTO") > 0 Then

                ' Every % in the statement is replaced, quoted or not. VALUES ('a%b') becomes
                ' VALUES ('a' & Chr(37) & 'b'), so the percent sign is rebuilt by string
                ' concatenation inside the SQL.
                If InStr(tDb.Cmd_str, "%") <> 0 Then

                    tDb.Cmd_str = Replace(tDb.Cmd_str, "%", "' & Chr(37) & '")
                End If

            ElseIf InStr(tDb.Cmd_str, "MODIFY COLUMN") > 0 Then

                ' This is reached only when "ALTER TABLE" is absent, because that branch is tested
                ' first. MODIFY COLUMN X TEXT becomes ALTER TABLE X TEXT.
                tDb.Cmd_str = Replace(tDb.Cmd_str, "MODIFY COLUMN", "ALTER TABLE")

            ElseIf InStr(tDb.Cmd_str, "SELECT") > 0 Then


            ElseIf InStr(tDb.Cmd_str, "SHOW") > 0 Then

                ' Only the message is set; tLocals status is untouched, so the command still
                ' counts as conditioned.
                uError.Message = "Command 'SHOW' is not understood in an Access database."

            ElseIf InStr(tDb.Cmd_str, "UPDATE") > 0 Then

                ' The uppercased copy makes the LIKE test case-insensitive, while the rewrite
                ' works on the original text.
                If InStr(UCase(tDb.Cmd_str), " LIKE ") > 0 Then

                    ' OLE DB against Jet/ACE uses ANSI-92 wildcards, so * becomes %. Only a * in
                    ' the quoted pattern that follows LIKE is replaced.
                    tDb.Cmd_str = Like_pattern_wildcards_fn(tDb.Cmd_str)
                End If
            Else

                ' Text with none of the listed keywords is counted as a failed, malformed command.
                tLocals.Error_Description = "Sql command has not been properly formed."
                tLocals.Error_count += 1
                tLocals.Status = enumStatus.Failed
                tLocals.Success = enumBoolean_extended.False_
                If tLocals.Continue_ <> enumBoolean_extended.True_ Then GoTo Resume_
            End If
        End If

' Resume_ is reached both by falling through and by the two failure jumps, so every path ends with
' the same success check.
Resume_:

        ' The verdict left in tLocals.Success is copied into the global uOp.Success, which callers
        ' test after this Sub.
        Call Success_check(tLocals, True)

        If tLocals.Success = enumBoolean_extended.True_ Then

            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub


    ''' <summary>
    ''' Returns tCmd with each * changed to % only inside a quoted pattern that directly follows a
    ''' LIKE. Spaces may come between LIKE and the quote; a doubled '' inside the pattern counts as
    ''' an escaped quote. For example, WHERE N LIKE 'a*b''*' becomes WHERE N LIKE 'a%b''%'.
    ''' </summary>
    Private Function Like_pattern_wildcards_fn(ByVal tCmd As String) As String

        ' " LIKE " is six characters, so a match at tPos means the operand starts at tPos + 6.
        Dim tPos As Integer = InStr(UCase(tCmd), " LIKE ")

        Do While tPos > 0
            Dim tOpen As Integer = tPos + 6
            ' Mid past the end returns "", which stops this loop at the end of the text.
            Do While Mid(tCmd, tOpen, 1) = " "
                tOpen += 1
            Loop
            ' An operand that is not a quoted literal, such as a column or a ? parameter, is left
            ' alone, and the search resumes from that point.
            If Mid(tCmd, tOpen, 1) <> "'" Then
                tPos = InStr(tOpen, UCase(tCmd), " LIKE ")
                Continue Do
            End If
            ' tClose walks from the first pattern character to the closing quote. If none is
            ' found, it ends at Len + 1 and the rest of the text is treated as the pattern.
            Dim tClose As Integer = tOpen + 1
            Do While tClose <= Len(tCmd)
                If Mid(tCmd, tClose, 1) = "'" Then
                    ' A quote followed by another quote is an escaped pair, so both are stepped
                    ' over and the scan goes on.
                    If Mid(tCmd, tClose + 1, 1) <> "'" Then Exit Do
                    tClose += 1
                End If
                tClose += 1
            Loop
            ' The text is rebuilt from three parts: everything up to the opening quote, the
            ' pattern body with * replaced, and the text from the closing quote on. For example,
            ' with tOpen = 10 and tClose = 13, the body is the two characters 11 and 12. Since *
            ' and % are each one character, the length and all later positions stay valid.
            tCmd = Left(tCmd, tOpen) & Replace(Mid(tCmd, tOpen + 1, tClose - tOpen - 1), "*", "%") & Mid(tCmd, tClose)
            ' The search resumes at the closing quote, so a LIKE inside a pattern already handled
            ' is not processed twice.
            tPos = InStr(tClose, UCase(tCmd), " LIKE ")
        Loop

        Return tCmd
    End Function


    ''' <summary>
    ''' Maps the caller's Error_Number and Error_Description to a recovery Action written back into
    ''' tLocals_external. tDb is passed ByRef so the handler can set Upgrade_table_name,
    ''' Use_password, Attempt and Error_ for the caller's next try.
    ''' </summary>
    Public Sub Database_error_handler(ByRef tLocals_external As udtLocals, ByRef tDb As udtDatabase_oledb)

        Dim tLocals As New udtLocals With {.Subr = "Database error handler"}

        ' The message is copied into tDb.Error_ and the caller's step is saved before Step_ and
        ' Action are cleared. Any branch that sets no Action leaves it as Null, and the case 9
        ' branch still needs the saved step.
        tDb.Error_ = tLocals_external.Error_Description
        Dim tStep_external As String = tLocals_external.Step_
        tLocals_external.Action = enumActions.Null
        tLocals_external.Step_ = ""

        ' Clears the runtime Err object so the old error does not carry into the routines this
        ' handler calls.
        Err.Clear()

        tLocals.Step_ = "Main start"

        Select Case tLocals_external.Error_Number

            ' With no error number recorded, the caller is simply asked to retry.
            Case 0

                Stop
                Stop

                tLocals_external.Action = enumActions.Retry

            Case 5

                ' Most tests below are substring matches, but some need the full message to be
                ' equal, so a change in the provider's wording makes that test miss.
                If InStr(tLocals_external.Error_Description, "already exists") > 0 Then

                    Stop

                    tLocals.Step_ = "Skip and continue"

                    tLocals_external.Action = enumActions.Continue_

                ElseIf tLocals_external.Error_Description = "Cannot find table or constraint." Then

                    Stop

                    ' Setting Upgrade_table_name to the current table tells the caller's Upgrade
                    ' action which table to upgrade.
                    tDb.Upgrade_table_name = tDb.Table_name

                    tLocals_external.Action = enumActions.Upgrade

                ElseIf InStr(tLocals_external.Error_Description, "Could not find file") > 0 Then

                    Stop
                    Stop
                    Stop

                ElseIf InStr(tLocals_external.Error_Description, "Could not find output table") > 0 Then

                    Stop

                    tDb.Upgrade_table_name = tDb.Table_name

                    tLocals_external.Action = enumActions.Upgrade

                ElseIf InStr(tLocals_external.Error_Description, "Could not lock table") > 0 Then

                    Stop
                    Stop

                    ' In debug mode the lock is retried; otherwise the user is told, and Action
                    ' stays Null.
                    If uApp.Debug = True Then

                        tLocals_external.Action = enumActions.Retry
                    Else

                        uError.Message = "Please close the memory database."

                        tLocals.Step_ = "Call Msgbox OBTELIO top"

                        Call Msgbox_OBTELIO_top(uError.Message, enumAlert_types.Critical, enumDialogue_types.Okay_only, uOp.Subr)
                    End If


                ElseIf tLocals_external.Error_Description = "Could not update; currently locked." Then

                    Stop
                    Stop

                    tLocals_external.Action = enumActions.Retry

                ElseIf InStr(tLocals_external.Error_Description, "Data type mismatch in criteria expression.") > 0 Then
                    Stop
                    Stop

                    ' Raising uApp.Terminating above zero trips the Terminating > 0 checks used
                    ' after calls in this module.
                    uApp.Terminating += 1

                ElseIf InStr(tLocals_external.Error_Description, "does not belong to table") > 0 Then

                    Stop

                    ' The caller's error is cleared first, then a level 05 diagnostic runs on this
                    ' table. Retry is set only if every global signal afterwards shows success,
                    ' and uOp.Success is reset to False so the next operation starts from a known
                    ' state.
                    Call Error_clear(tLocals_external, False)

                    tDb.Upgrade_table_name = tDb.Table_name

                    tLocals.Step_ = "Call Database diagnostic level 05"

                    Call Database_diagnostic_level_05(tDb)

                    uOp.Subr = tLocals.Subr

                    If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then

                        Stop

                        tLocals.Error_count += 1
                        tLocals.Status = enumStatus.Failed
                        tLocals.Success = enumBoolean_extended.False_
                    Else
                        uOp.Success = False
                        tLocals.Continue_ = enumBoolean_extended.True_
                        tLocals_external.Action = enumActions.Retry
                    End If

                ElseIf InStr(tLocals_external.Error_Description, "ERROR [08001] Client unable to establish connection") > 0 Then

                    Stop
                    Stop

                    tLocals.Step_ = "Call Error display"

                    Call Error_display(tLocals)

                ElseIf InStr(tLocals_external.Error_Description, "is already opened exclusively by another user") > 0 Then

                    Stop

                    ' Each pass retries and raises Attempt while it is 2 or less. From 0, retries
                    ' happen at 0, 1 and 2, and the fourth failure shows the message instead.
                    If tDb.Attempt <= 2 Then

                        tDb.Attempt += 1

                        tLocals_external.Action = enumActions.Retry
                    Else

                        uError.Message = "Please close the memory database."

                        tLocals.Step_ = "Call Msgbox OBTELIO top"

                        Call Msgbox_OBTELIO_top(uError.Message, enumAlert_types.Critical, enumDialogue_types.Okay_only, uOp.Subr)
                    End If

                ElseIf InStr(tLocals_external.Error_Description, "is exclusively locked by user ") > 0 Then

                    Stop

                    uError.Message = "Exclusive access denied."

                    If uApp.Debug = True Then

                        tLocals_external.Action = enumActions.Retry
                    Else
                        tLocals_external.Action = enumActions.Null
                        Stop

                        uApp.Terminating += 1

                        Call Error_display(tLocals)
                    End If

                ElseIf InStr(tLocals_external.Error_Description, "No value given for one or more required parameters.") > 0 Then

                    tLocals.Step_ = "Try a memory upgrade; but that may not be the solution"

                    ' During a field rename this error is expected, so the upgrade target is
                    ' cleared and work continues; otherwise an upgrade and a diagnostic run.
                    If uOp.Called_from = "Data fix field rename" Then

                        tDb.Upgrade_table_name = ""

                        tLocals_external.Action = enumActions.Continue_
                    Else
                        Stop
                        tDb.Upgrade_table_name = tDb.Table_name

                        tLocals_external.Action = enumActions.Upgrade
                        Stop

                        tLocals.Step_ = "Call Database diagnostic level 05"

                        Call Database_diagnostic_level_05(tDb)

                        If uOp.Success = False Then

                            tLocals.Success = enumBoolean_extended.False_
                        End If
                    End If

                ElseIf InStr(tLocals_external.Error_Description, "Not a valid password.") > 0 Then

                    Stop

                    ' The first password failure turns the password on for both the memory
                    ' database and tDb and asks for Add_password. If it fails again with the
                    ' password already on, no Action is set.
                    If tDb.Use_password = enumBoolean_extended.True_ Then

                        tLocals.Error_Description = "Houston..."

                        Stop

                    Else
                        uMemory.Use_password = enumBoolean_extended.True_

                        tDb.Use_password = enumBoolean_extended.True_

                        tLocals_external.Action = enumActions.Add_password
                    End If

                ElseIf tLocals_external.Error_Description = "Operation must use an updateable query." Then

                    Stop

                    frmMain.txtDiagnostic_result_append("Access denied. Skipping this database." & vbNewLine & vbNewLine)

                    ' Retry is set together with a Failed status. When tDb is the memory database
                    ' itself, an error is also counted and success is set to False.
                    tLocals_external.Action = enumActions.Retry
                    tLocals.Status = enumStatus.Failed

                    If tDb.Database_loc = uMemory.Database_loc Then

                        Stop

                        tLocals.Error_count += 1
                        tLocals.Status = enumStatus.Failed
                        tLocals.Success = enumBoolean_extended.False_
                    End If

                ElseIf InStr(tLocals_external.Error_Description, "Syntax error (missing operator) in query expression ") > 0 Then
                    Stop
                    Stop
                    tLocals.Step_ = "Call Error display"

                    Call Error_display(tLocals)
                    tLocals.Step_ = "Continue"

                ElseIf InStr(tLocals_external.Error_Description, "Syntax error in date in query expression") > 0 Then

                    Stop
                    Stop

                ElseIf InStr(tLocals_external.Error_Description, "Syntax error in field definition.") > 0 Then

                    Stop
                    Stop

                ElseIf InStr(tLocals_external.Error_Description, "Syntax error in number in query expression") > 0 Then

                    Stop
                    Stop

                ElseIf InStr(tLocals_external.Error_Description, "Syntax error in UPDATE statement.") > 0 Then

                    Stop

                    ' The diagnostic runs first, and Retry is chosen only if it leaves uOp.Success
                    ' True.
                    tLocals.Step_ = "First, do a diagnostic"

                    tDb.Upgrade_table_name = tDb.Table_name

                    Call Database_diagnostic_level_05(tDb)

                    If uOp.Success = True Then

                        tLocals_external.Action = enumActions.Retry
                    Else
                        tLocals.Success = enumBoolean_extended.False_
                    End If

                ElseIf InStr(tLocals_external.Error_Description, "The database engine could not lock table") > 0 Then
                    Stop

                    tLocals_external.Action = enumActions.Retry

                ElseIf InStr(tLocals_external.Error_Description, "The INSERT INTO statement contains the following unknown field name") > 0 Then

                    ' A target of "All" is kept so that a whole-database upgrade is not narrowed
                    ' to one table.
                    If tDb.Upgrade_table_name <> "All" Then

                        tDb.Upgrade_table_name = tDb.Table_name
                    End If

                    ' When the error comes from the diagnostic's own part 01 step, Upgrade is
                    ' returned rather than running diagnostic 00 from here.
                    If uOp.Called_from = "Database diagnostic level 05, part 01" Then

                        tLocals_external.Action = enumActions.Upgrade
                    Else

                        Stop

                        ' The connection is closed before Database_diagnostic_00 runs. Retry
                        ' follows only if every global signal shows success afterwards.
                        If tDb.Conn.State = ConnectionState.Open Then

                            tDb.Conn.Close()
                        End If

                        tLocals.Step_ = "Call Database diagnostic 00"

                        Call Database_diagnostic_00(tDb)

                        If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then

                            Stop

                            tLocals.Continue_ = enumBoolean_extended.False_
                            tLocals.Error_count += 1
                            tLocals.Status = enumStatus.Failed
                            tLocals.Success = enumBoolean_extended.False_
                        Else
                            uOp.Success = False
                            tLocals_external.Action = enumActions.Retry
                        End If
                    End If

                ElseIf tLocals_external.Error_Description = "The 'Microsoft.ACE.OLEDB.12.0' provider is not registered on the local machine." Then

                    Stop

                    ' A missing ACE provider is final: the caller gets Unrecoverable_error, one
                    ' more error counted and Continue_ set to False.
                    tDb.Error_ = "Access to the database " & tDb.Database_loc & " failed." & vbNewLine
                    tDb.Error_ &= tLocals_external.Error_Description

                    tLocals_external.Action = enumActions.Unrecoverable_error
                    tLocals_external.Error_count += 1
                    tLocals_external.Continue_ = enumBoolean_extended.False_

                ElseIf tLocals_external.Error_Description = "The 'Microsoft.Jet.OLEDB.4.0' provider is not registered on the local machine." Then

                    Stop

                    ' For the Jet provider only the message is built; Action stays Null.
                    tDb.Error_ = "Access to the database " & tDb.Database_loc & " failed." & vbNewLine
                    tDb.Error_ &= tLocals_external.Error_Description

                ElseIf InStr(tLocals_external.Error_Description, "The Microsoft Jet database engine cannot find the input table or query") > 0 Then

                    If uOp.Diagnostics.In_progress = False Then Stop

                    ' A missing input table asks the caller to create it, with this table named as
                    ' the target.
                    tDb.Upgrade_table_name = tDb.Table_name

                    tLocals_external.Action = enumActions.Create

                ElseIf InStr(tLocals_external.Error_Description, "The table '") > 0 And InStr(tLocals_external.Error_Description, "' is already opened exclusively by another user, or it is already open through the user interface and cannot be manipulated programmatically.") > 0 Then

                    Stop
                    Stop

                    ' A table locked through the user interface is treated as terminating for the
                    ' application.
                    uApp.Terminating += 1

                    tLocals.Step_ = "Call Error display"

                    Call Error_display(tLocals)

                ElseIf InStr(tLocals_external.Error_Description, "There is no field named") > 0 Then

                    ' Same rule as the "No value given" case: expected during a field rename,
                    ' otherwise an upgrade of this table.
                    If uOp.Called_from = "Data fix field rename" Then

                        tDb.Upgrade_table_name = ""

                        tLocals_external.Action = enumActions.Continue_
                    Else

                        Stop

                        tDb.Upgrade_table_name = tDb.Table_name

                        tLocals_external.Action = enumActions.Upgrade
                    End If

                ElseIf InStr(tLocals_external.Error_Description, "Unrecognized database format") > 0 Then

                    Stop
                    Stop

                Else
                    Stop
                    Stop
                    ' An unmatched message that is empty gets a retry; any other text is
                    ' displayed.
                    If tLocals_external.Error_Description = "" Then

                        tLocals_external.Action = enumActions.Retry
                    Else

                        tLocals.Step_ = "Call Error display"

                        Call Error_display(tLocals)
                    End If

                End If

            Case 9

                Stop
                Stop

                Select Case tLocals_external.Error_Description

                    Case Else

                        ' Error 9 is decided by the step the caller was in, saved before Step_ was
                        ' cleared: "Check memory db" and "Read" continue, while any other step is
                        ' displayed.
                        Select Case tStep_external

                            Case "Check memory db", "Read"

                                tLocals_external.Action = enumActions.Continue_

                            Case Else

                                Stop

                                tLocals.Step_ = "Call Error display"

                                Call Error_display(tLocals)

                        End Select
                End Select

            Case 13

                Stop

                Select Case tLocals_external.Error_Description

                    ' A DBNull read into a String marks the user preferences as changed and lets
                    ' the caller continue.
                    Case "Conversion from type 'DBNull' to type 'String' is not valid."

                        uUser.Preferences_changed = True

                        Call Error_clear(tLocals, False)

                        tLocals_external.Action = enumActions.Continue_

                    Case Else

                        Stop

                        tLocals.Error_count += 1
                        tLocals.Status = enumStatus.Failed
                        tLocals.Success = enumBoolean_extended.False_

                End Select

            Case 91

                Stop

                ' Error 91 is treated as a table needing an upgrade.
                tDb.Upgrade_table_name = tDb.Table_name

                tLocals_external.Action = enumActions.Upgrade

            Case Else

                Stop
                Stop

                tLocals.Step_ = "Call Error display"

                Call Error_display(tLocals)
        End Select

        ' On success the caller's Step_ is set to the Action's name, such as "Retry". On failure
        ' it stays "" from the earlier clear.
        Call Error_process(tLocals)

        Call Success_check(tLocals, True)

        If tLocals.Success = enumBoolean_extended.True_ Then

            tLocals_external.Step_ = tLocals_external.Action.ToString
        End If

        If tLocals.Success = enumBoolean_extended.True_ Then

            uOp.Success = True
        Else
            uOp.Success = False

            Stop
        End If

    End Sub


    ''' <summary>
    ''' Returns the first column of the first row. ExecuteScalar gives Nothing when there are no
    ''' rows, and a DBNull value is also turned into Nothing. If an error happens after the return
    ''' value is preset, it stays "".
    ''' </summary>
    Public Function Database_query_one_fn(ByVal tCmd_str As String, ByRef tDatabase As String) As Object

        '   Purpose: intended for calculating a minimum, maximum, or next-in-series

        Dim tLocals As New udtLocals With {.Subr = "Database query one"}
        ' A fresh udtDatabase_oledb is made on each call; its connection is closed at Proc_exit.
        Dim tDb As New udtDatabase_oledb

        ' Any runtime error from here on jumps to Error_handler with Err set.
        On Error GoTo Error_handler

        '   Initiation...

        tLocals.Status = enumStatus.Initiation

        tLocals.Step_ = "Validity testing"

        If uApp.App_name <> "Financier Commercial Edition" Then Stop

        '   Step 1.  Write data...

        Database_query_one_fn = ""

        tLocals.Status = enumStatus.Null_

        tLocals.Step_ = "Call Sql write"

        ' The command text is handed to Sql_write before it is run.
        Call Sql_write(tCmd_str)

        '   Step 2.  Do actual retrieval...

        tLocals.Step_ = "Main start"

        tDb.Error_ = ""
        tDb.Cmd_str = tCmd_str
        tDb.Database_loc = tDatabase


        tLocals.Step_ = "Call Database instantiate"

        Call Database_instantiate(tDb)

        ' This global guard follows each call: an empty uOp.Event_, a failed uOp.Success, an error
        ' number or termination aborts the query. Otherwise uOp.Success is reset so the final
        ' result is decided afresh.
        If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then

            Stop

            tLocals.Success = enumBoolean_extended.False_

            GoTo Proc_exit
        Else

            uOp.Success = False
        End If

        '   Step 4. Open the database for use...

        If tDb.Conn.State <> ConnectionState.Open Then

            ' The connection is opened only if Database_instantiate did not leave it open.
            tLocals.Step_ = "Open database"

            tDb.Conn.Open()
        End If

        tDb.Cmd.CommandText = tCmd_str

        tLocals.Step_ = "Execute scalar"

        ' ExecuteScalar runs the command and reads only the first column of the first row; other
        ' rows and columns are ignored.
        Database_query_one_fn = tDb.Cmd.ExecuteScalar()

        tDb.Conn.Close()

        tDb.Cmd.CommandText = ""

        tDb.Error_ = ""

        ' DBNull is turned into Nothing so that callers check one empty value.
        If IsDBNull(Database_query_one_fn) = True Then

            Database_query_one_fn = Nothing
        End If

' Normal flow also falls through this label, so the Err.Number test separates real errors from a
' clean finish.
Error_handler:

        If Err.Number <> 0 Then

            Call Error_captured(tLocals, False)

            If uApp.Terminating = 0 Then

                Select Case tLocals.Error_number

                    Case 13

                        ' For a type mismatch, Resume Next goes on at the statement after the one
                        ' that failed.
                        Resume Next

                    Case Else

                        ' The Action chosen there stays in tLocals; this function does not retry.
                        Call Database_error_handler(tLocals, tDb)

                End Select
            End If
        End If

        Call Success_check(tLocals, True)
' The GoTo from the instantiate guard lands here and skips Success_check. The Nothing test lets
' the close run even when no connection object was made.
Proc_exit:

        If tDb.Conn IsNot Nothing AndAlso tDb.Conn.State = ConnectionState.Open Then tDb.Conn.Close()

        ' uOp.Subr is cleared and uOp.Success set from tLocals, so callers read the outcome from
        ' the globals as well as the return value.
        uOp.Subr = ""

        If tLocals.Success = enumBoolean_extended.True_ Then

            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Function


End Module
