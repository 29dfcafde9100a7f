' Runs SQL against an OLE DB database described by a udtDatabase_oledb record, with checks before
' the statement and recovery after it. Database_general checks the table name and command,
' instantiates the connection when parts are missing, calls Memory_create when the database file
' is absent, conditions and logs the SQL, and confirms that the table named in the SQL matches
' tDb.Table_name. It then runs CREATE, INSERT INTO, UPDATE, DELETE and ALTER TABLE through
' tDb.Cmd, or fills tDb.Dataset for a SELECT. Errors go to Database_error_handler, whose chosen
' action is carried out at Ender. Callees report success through the shared uOp.Success flag,
' which is read after each call and then reset to False.
Imports System.Data.OleDb

Partial Module Database_common

    ''' <summary>
    ''' Results come back in tDb.Rows_affected, tDb.Dataset and tDb.Error_, and in uOp.Success and
    ''' uOp.Result; once a statement has run, tDb.Cmd_str is emptied.
    ''' </summary>
    Public Sub Database_general(ByRef tDb As udtDatabase_oledb)
        ' Database database_general provides general sql statement integrity check and execution.
        ' arguments: tDb
        ' revised: 170816


        Const THIS_SUB_ As String = "Database_general"

        Dim Local As udtLocals
        Dim tCmd_str As String = ""
        Dim tTable_name As String = ""
        Dim tStatement As String = ""

        On Error GoTo Error_

        Local.Subr = "Database general"
        Local.Status = enumStatus.Initiation

        uOp.Subr = Local.Subr

        uError.Message = ""

        Local.Step_ = "Check database and sql basics"

        tDb.Error_ = ""
        ' -1 stays in Rows_affected unless a statement actually runs, so callers can tell "nothing
        ' executed" from zero rows.
        tDb.Rows_affected = -1

        If tDb.Table_name = "" Then
            Sound_alert()
            Stop
            Local.Error_count += 1
            Local.Status = enumStatus.Failed
            Local.Success = enumBoolean_extended.False_
            uError.Message = "Table not specified in tDb.Table_name."
            GoTo Ender_Finally
        ElseIf tDb.Cmd_str = "" Then
            Stop
            uError.Message = "No s.q.l. command."
            Local.Status = enumStatus.Failed
            GoTo Ender_Finally
        End If

        tDb.Cmd_str = Trim(tDb.Cmd_str)
        tCmd_str = tDb.Cmd_str

        ' Any missing piece (connection string, connection, command or database location) leads to
        ' a full Database_instantiate call.
        If tDb.Conn_str = "" Or tDb.Conn Is Nothing Or tDb.Cmd Is Nothing Or tDb.Database_loc Is Nothing Then

            Stop

            Local.Subr = uOp.Subr
            ' Table name and command are saved so that they can be put back after
            ' Database_instantiate, which takes the whole tDb record by reference.
            tTable_name = tDb.Table_name
            tCmd_str = tDb.Cmd_str

            Local.Step_ = "Call Database instantiate"
            Database_instantiate(tDb)
            uOp.Subr = Local.Subr

            ' A callee counts as successful only if it set an event, reported success and left no
            ' error number; any other case falls through to the failure lines.
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Then
                Stop
            Else
                GoTo Skip_
            End If

            Local.Error_count += 1
            Local.Status = enumStatus.Failed
            Local.Success = enumBoolean_extended.False_

            uError.Message = "Database not instantiated."

            GoTo Ender_Finally

Skip_:
            ' Resetting the shared flag keeps this call's True from being read as the result of
            ' the next callee.
            uOp.Success = False

            tDb.Table_name = tTable_name
            tDb.Cmd_str = tCmd_str

        End If

        Dim tChanged As Boolean

        ' An empty Database_loc skips this check, so only a named location whose file does not
        ' exist leads to Memory_create.
        If tDb.Database_loc <> "" And Not System.IO.File.Exists(tDb.Database_loc) Then

            Sound_alert()
            Stop

            tCmd_str = tDb.Cmd_str

            Local.Step_ = "Call Memory create"
            tChanged = False
            Memory_create(tChanged)

            uOp.Subr = Local.Subr

            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Then
                Stop
            Else
                GoTo Skip_A
            End If

            Local.Continue_ = enumBoolean_extended.False_

            Local.Error_count += 1
            Local.Status = enumStatus.Failed
            Local.Success = enumBoolean_extended.False_
            GoTo Ender_Finally

Skip_A:
            uOp.Success = False

            tDb.Cmd_str = tCmd_str

        End If

        uError.Message = ""
        Local.Status = enumStatus.Null_

        Local.Step_ = "Check sql syntax"

        ' The statement keyword is the text before the first space, in upper case, e.g. "insert
        ' into Users (a) values (1)" gives "INSERT". A command with no space makes the length -1,
        ' so Left$ raises an error that On Error sends to Error_.
        tStatement = UCase$(Left$(tDb.Cmd_str, InStr(tDb.Cmd_str, " ") - 1))

        Local.Step_ = "Call Sql conditioning"
        ' tDb goes by reference, so conditioning may rewrite Cmd_str before it is logged and run.
        Sql_conditioning(tDb, tStatement)

        If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Then
            Stop
        Else
            GoTo Skip_B
        End If

        Local.Error_count += 1
        Local.Status = enumStatus.Failed
        Local.Success = enumBoolean_extended.False_
        GoTo Ender_Finally

Skip_B:
        uOp.Success = False

        Local.Step_ = "Write sql to text file"
        Sql_write(tDb.Cmd_str)
        If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Then
            Stop
        End If
        uOp.Success = False

        uOp.Subr = Local.Subr

        Local.Step_ = "Detect and check table"

        ' The detect function may change tStatement, e.g. "INSERT" becomes "INSERT INTO", which is
        ' the form the Select Case below expects.
        If Database_general_detect_table_fn(tDb, tTable_name, tStatement) = False Then
            Stop
            Local.Error_count += 1
            Local.Status = enumStatus.Failed
            Local.Success = enumBoolean_extended.False_
            GoTo Ender_Finally
        End If
        uOp.Success = False

        Local.Step_ = "Execute sql"

        Select Case tStatement
            Case "CREATE", "INSERT INTO", "UPDATE", "DELETE", "ALTER TABLE"

                Local.Step_ = tStatement & " " & tDb.Table_name

                ' The connection is opened only when needed and closed straight after, so no
                ' connection stays open between calls.
                If tDb.Conn.State <> ConnectionState.Open Then tDb.Conn.Open()

                tDb.Cmd.CommandText = tDb.Cmd_str

                ' Setting the step here matters at Ender: an error raised during the execute
                ' leaves "Sql write", which skips the action dispatch.
                Local.Step_ = "Sql write"

                tDb.Rows_affected = tDb.Cmd.ExecuteNonQuery()

                tDb.Conn.Close()

                Local.Msg = "records returned: " & CStr(tDb.Rows_affected) & "."

            Case "SELECT"
                tDb.Dataset = New DataSet
                ' The adapter is given the connection string, not tDb.Conn, so it opens and closes
                ' its own connection for the fill.
                tDb.Data_adapter = New OleDbDataAdapter(tDb.Cmd_str, tDb.Conn_str)
                Local.Step_ = "Dataset fill"
                ' Fill returns the number of rows added to the table named tDb.Table_name inside
                ' the new DataSet.
                tDb.Rows_affected = tDb.Data_adapter.Fill(tDb.Dataset, tDb.Table_name)
                Local.Msg = "records returned: " & CStr(tDb.Rows_affected) & "."
                If tDb.Rows_affected = 0 Then
                End If

            Case Else
                Stop
                Local.Error_count += 1
                Local.Status = enumStatus.Failed
                Local.Success = enumBoolean_extended.False_
                GoTo Ender_Finally
        End Select

        Success_check(Local)

        ' Clearing the command after it runs stops the same SQL from being run again by a later
        ' call on this record.
        tDb.Cmd_str = "" 'action performed, remove
        tDb.Cmd.CommandText = ""

' Reached by normal fall-through and by Resume Ender after the error handler has set Local.Action.
Ender:

        Select Case Local.Step_
            ' A step of "Sql write" or "Dataset fill" means the error came from execution itself,
            ' so this empty case skips the recovery actions.
            Case "Sql write", "Dataset fill"
            Case "Dataset fill"
                GoTo Skip_G
            Case Else

                ' A step that still holds the statement keyword, e.g. "UPDATE Users", also skips
                ' recovery; the error block clears such steps for INSERT INTO and UPDATE so that
                ' recovery can run.
                If tStatement <> "" AndAlso InStr(Local.Step_, tStatement) > 0 Then GoTo Skip_G

                If Local.Action = enumActions.Add_password Then
                    ' For Add_password, memory, the database record and the local database are
                    ' instantiated again, then the statement is rerun through a recursive call.
                    Memory_instantiate()
                    uOp.Success = False
                    Database_instantiate(tDb)
                    uOp.Success = False
                    Database_.Database_instantiate_local()
                    uOp.Success = False
                    Database_general(tDb)
                    If uOp.Success = True Then Local.Success = enumBoolean_extended.True_ Else Local.Success = enumBoolean_extended.False_
                    uOp.Success = False

                ElseIf Local.Action = enumActions.Continue_ Then
                    Local.Continue_ = enumBoolean_extended.True_
                    Local.Success = enumBoolean_extended.True_

                ElseIf Local.Action = enumActions.Retry Then
                    Stop
                    Local.Step_ = "Call Database general"

                    ' Retry reruns the same tDb through a recursive call; an open dialogue ends
                    ' the call without judging success.
                    Database_general(tDb)
                    uOp.Subr = Local.Subr

                    If uDialogue.Active = True Then
                        GoTo Ender_Finally
                    ElseIf uOp.Success = True Then
                        Local.Success = enumBoolean_extended.True_
                    Else
                        Stop
                        Local.Error_count += 1
                        Local.Success = enumBoolean_extended.False_
                        GoTo Ender_Finally
                    End If

                ElseIf Local.Action = enumActions.Unrecoverable_error Then
                    Stop
                    Local.Error_count += 1
                    Local.Status = enumStatus.Failed
                    Local.Success = enumBoolean_extended.False_
                    uApp.Terminating += 1
                    GoTo Ender_Finally

                ElseIf Local.Action = enumActions.Upgrade Then

                    ' The connection is closed before Database_diagnostic_00 so the diagnostic
                    ' does not meet this call's open connection.
                    If tDb.Conn.State = ConnectionState.Open Then tDb.Conn.Close()

                    Local.Step_ = "Call Database diagnostic 00"

                    Database_diagnostic_00(tDb)

                    uOp.Subr = Local.Subr

                    If uOp.Event_ = "" Or uOp.Success = False Then
                        Stop
                        Local.Error_count += 1
                        Local.Success = enumBoolean_extended.False_
                        GoTo Ender_Finally
                    End If

                    uOp.Success = False
                    Local.Step_ = "Upgrade section completed"

                Else
                    Stop
                    Local.Error_count += 1
                    Local.Status = enumStatus.Failed
                    Local.Success = enumBoolean_extended.False_
                    GoTo Ender_Finally
                End If

        End Select

Skip_G:

        ' The action is cleared so that a later pass through Ender does not repeat it.
        Local.Action = enumActions.Null
        Local.Step_ = "Ender part 1"

        ' The cases match the messages set by the early checks; an empty description is the normal
        ' path and builds uOp.Result.
        Select Case Local.Error_description

            Case ""
                If Local.Success = enumBoolean_extended.True_ Then
                    tDb.Attempt = 0
                    tDb.Error_ = ""
                    If Local.Msg = "" Then
                        Local.Response = "Success."
                    Else
                        Local.Response = "Success; " & Local.Msg
                    End If
                Else
                    If Local.Msg = "" Then
                        Local.Response = "Failure."
                    Else
                        Local.Response = "Failure;" & Local.Msg
                    End If
                    Stop
                End If
                uOp.Result = Local.Response

            Case "Database not instantiated."
                Stop
                Local.Error_count += 1
                Local.Status = enumStatus.Failed
                Local.Success = enumBoolean_extended.False_

            Case "No s.q.l. command."
                Sound_alert()
                Stop
                Local.Error_count += 1
                Local.Status = enumStatus.Failed
                Local.Success = enumBoolean_extended.False_
                uError.Message = "The s.q.l. command was empty."
                Local.Step_ = "Call Msgbox OBTELIO top"
                Msgbox_OBTELIO_top(uError.Message, enumAlert_types.Critical, enumDialogue_types.Okay_only, uOp.Subr)

            Case "Table not specified in tDb.Table_name."
                Stop
                Local.Error_count += 1
                Local.Status = enumStatus.Failed
                Local.Success = enumBoolean_extended.False_

            Case Else
                Stop
                If uApp.Terminating = 0 Then Msgbox_OBTELIO_top(uError.Message, enumAlert_types.Critical, enumDialogue_types.Okay_only, uOp.Subr)
                ' A locked database file ends the call as failed, after the message box if the
                ' application is not terminating.
                If InStr(uError.Description, "The process cannot access the file") > 0 Then
                    Stop
                    Local.Error_count += 1
                    Local.Status = enumStatus.Failed
                    Local.Success = enumBoolean_extended.False_
                    GoTo Ender_Finally
                End If

        End Select

' Error_process runs on every exit path, and control then falls into Error_, whose block runs only
' when Err.Number is set.
Ender_Finally:

        Error_process(Local)

Error_:

        If Err.Number <> 0 Then

            Error_captured(Local)

            If Local.Error_number <> 0 Then

                ' Clearing the step lets a resumed Ender reach the action dispatch instead of
                ' skipping it through the keyword test.
                If Local.Step_ = "Fill" Or _
                        Left$(Local.Step_, 11) = "INSERT INTO" Or _
                        Left$(Local.Step_, 6) = "UPDATE" Then
                    Stop
                    Local.Step_ = ""
                End If

                ' While the application is terminating, errors are only counted and not handled.
                If uApp.Terminating = 0 Then
                    tDb.Error_ = uError.Description
                    ' The handler receives tDb with Error_ set and decides Local.Action; if it
                    ' reports success, execution resumes at Ender to carry out that action, and a
                    ' Null action is treated as failure.
                    Database_error_handler(Local, tDb)
                    Error_clear(Local)
                    If uOp.Success = True Then
                        If Local.Action = enumActions.Null Then
                            Stop
                            Local.Error_count += 1
                            Local.Status = enumStatus.Failed
                            Local.Success = enumBoolean_extended.False_
                            Resume Ender_Finally
                        End If
                        Resume Ender
                    Else
                        Stop
                        Local.Error_count += 1
                        Local.Status = enumStatus.Failed
                        Local.Success = enumBoolean_extended.False_
                        uOp.Success = False
                    End If
                End If

            End If

            uError.Message = ""

        End If

        ' A successful SELECT or UPDATE keeps the record's data; every other outcome passes tDb to
        ' Database_clear_partial.
        If (tStatement = "SELECT" Or tStatement = "UPDATE") And Local.Success = enumBoolean_extended.True_ Then
        Else
            Database_clear_partial(tDb)
        End If

        Success_check(Local, True)

        uOp.Subr = ""

        ' The final outcome is published in uOp.Success, the same flag this routine reads after
        ' its own callees.
        If Local.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False

    End Sub

    ''' <summary>
    ''' Runs tDb.Cmd_str as a scalar query without the checks of Database_general, and returns the
    ''' first column of the first row, or Nothing for a database null.
    ''' </summary>
    Public Function Database_general_micro_execute(ByRef tDb As udtDatabase_oledb) As Object

        If tDb.Cmd.CommandText <> "" Then
            If tDb.Cmd_str <> tDb.Cmd.CommandText Then
                Database_general_micro_execute = Nothing
            End If
        End If

        Sql_write(tDb.Cmd_str)
        tDb.Cmd.CommandText = tDb.Cmd_str

        ' The connection is opened if needed, and the Finally block closes it even when
        ' ExecuteScalar throws.
        If tDb.Conn.State <> ConnectionState.Open Then tDb.Conn.Open()

        Try
            Database_general_micro_execute = tDb.Cmd.ExecuteScalar()
        Finally
            tDb.Conn.Close()
        End Try
        ' Command text is cleared after the run, as in Database_general, so the statement cannot
        ' be run twice.
        tDb.Cmd_str = Nothing
        tDb.Cmd.CommandText = Nothing
        If IsDBNull(Database_general_micro_execute) Then Database_general_micro_execute = Nothing

    End Function

    ''' <summary>
    ''' Refills tDb.Dataset from tDb.Cmd_str without the checks of Database_general; tDb.Conn and
    ''' tDb.Dataset must already exist.
    ''' </summary>
    Public Sub Database_general_micro_fill(ByRef tDb As udtDatabase_oledb)

        If tDb.Cmd.CommandText <> "" Then
            If tDb.Cmd_str <> tDb.Cmd.CommandText Then
                tDb.Rows_affected = -2
            End If
        End If

        Sql_write(tDb.Cmd_str)
        tDb.Cmd.CommandText = tDb.Cmd_str

        ' This adapter uses tDb.Conn, which the fill opens and closes again if it was closed.
        tDb.Data_adapter = New OleDbDataAdapter(tDb.Cmd_str, tDb.Conn)
        ' Clearing first means the DataSet holds only this query's rows, and Rows_affected is the
        ' count Fill added.
        tDb.Dataset.Clear()
        tDb.Rows_affected = tDb.Data_adapter.Fill(tDb.Dataset, tDb.Table_name)

        tDb.Cmd_str = Nothing
        tDb.Cmd.CommandText = Nothing

    End Sub

    ''' <summary>
    ''' Pulls the table name out of tDb.Cmd_str and returns True only if it equals tDb.Table_name,
    ''' ignoring case. The normalised keyword and the table name found are handed back through the
    ''' ByRef arguments.
    ''' </summary>
    Private Function Database_general_detect_table_fn(tDb As udtDatabase_oledb, ByRef tTable_name As String, ByRef tStatement As String) As Boolean

        Const THIS_SUB_ As String = "Database_general_detect_table_fn"

        Dim i As Integer
        Dim Local As udtLocals

        Local.Subr = "Database general detect table"

        Local.Step_ = "Determine table name"

        i = 0

        ' The order of the tests matters. An insert and a create are recognised by the first word
        ' of the command, and "alter" is matched anywhere in the text.
        If UCase$(tStatement) = "INSERT" Or UCase$(tStatement) = "INSERT INTO" Then
            tStatement = "INSERT INTO"
            i = InStr(tDb.Cmd_str, "INTO", Compare:=vbTextCompare)
            ' Taking the text from "INTO" and removing "into " or "INTO " leaves the table name
            ' followed by the rest of the command.
            tTable_name = Mid$(tDb.Cmd_str, i)
            tTable_name = Replace$(tTable_name, "into ", "")
            tTable_name = Replace$(tTable_name, "INTO ", "")

        ElseIf UCase$(tStatement) = "SELECT" Then
            i = InStr(tDb.Cmd_str, "FROM", Compare:=vbTextCompare)
            tTable_name = Mid$(tDb.Cmd_str, i)
            tTable_name = Replace$(tTable_name, "from ", "")
            tTable_name = Replace$(tTable_name, "FROM ", "")

        ElseIf UCase$(tStatement) = "CREATE" Then
            tStatement = "CREATE"
            i = InStr(tDb.Cmd_str, "CREATE TABLE", Compare:=vbTextCompare)
            tTable_name = Mid$(tDb.Cmd_str, i)
            tTable_name = Replace$(tTable_name, "create table ", "")
            tTable_name = Replace$(tTable_name, "CREATE TABLE ", "")

        ElseIf UCase$(tStatement) = "UPDATE" Then
            i = InStr(tDb.Cmd_str, "UPDATE", Compare:=vbTextCompare)
            tTable_name = Mid$(tDb.Cmd_str, i)
            tTable_name = Replace$(tTable_name, "update ", "")
            tTable_name = Replace$(tTable_name, "UPDATE ", "")

        ElseIf UCase$(tStatement) = "DELETE" Then
            i = InStr(tDb.Cmd_str, "DELETE", Compare:=vbTextCompare)
            tTable_name = Mid$(tDb.Cmd_str, i)
            tTable_name = Replace$(tTable_name, "delete from ", "")
            tTable_name = Replace$(tTable_name, "DELETE FROM ", "")

        ElseIf InStr(LCase$(tDb.Cmd_str), "alter") > 0 Then
            tStatement = "ALTER TABLE"
            i = InStr(tDb.Cmd_str, "ALTER TABLE", Compare:=vbTextCompare)
            tTable_name = Mid$(tDb.Cmd_str, i)
            tTable_name = Replace$(tTable_name, "alter table ", "")
            tTable_name = Replace$(tTable_name, "ALTER TABLE ", "")

        ElseIf UCase$(tStatement) = "PROCEDURE" Then
            Stop
            Local.Error_count += 1
            Local.Status = enumStatus.Failed
            Local.Success = enumBoolean_extended.False_
            GoTo Ender

        Else
            Stop
            Local.Error_count += 1
            Local.Status = enumStatus.Failed
            Local.Success = enumBoolean_extended.False_
            GoTo Ender
        End If

        Dim k As Integer

        If tTable_name = "" Then
            Stop
            Local.Status = enumStatus.Failed
            GoTo Ender
        Else
            ' The name ends at the first space, or at an earlier "(" for an INSERT INTO. E.g.
            ' "Users(a) values(1)" has its space at 9 and "(" at 6, so it is cut to "Users".
            i = InStr(tTable_name, " ")
            k = InStr(tTable_name, "(")
            If UCase$(tStatement) = "INSERT INTO" And _
            k > 0 And (k < i Or i = 0) Then
                i = k
            End If
            If i > 0 Then tTable_name = Mid$(tTable_name, 1, i - 1)

            ' A carriage return also ends the name, for commands split over lines.
            i = InStr(tTable_name, vbCr, Compare:=vbTextCompare)
            If i > 0 Then tTable_name = Mid$(tTable_name, 1, i - 1)

            ' Bracket quoting is removed, so "[Users]" compares equal to "Users".
            tTable_name = Replace$(tTable_name, "[", "")
            tTable_name = Replace$(tTable_name, "]", "")
            tTable_name = Replace$(tTable_name, "(", "")

            If UCase$(tDb.Table_name) <> UCase$(tTable_name) Then
                Stop
                Local.Status = enumStatus.Failed
                ' On a mismatch the function returns its default False, and the name found is
                ' written into the parameter tDb.
                tDb.Table_name = tTable_name
            Else
                Database_general_detect_table_fn = True
            End If
        End If

Ender:


        ' Like Database_general, this function also sets the shared uOp.Success from its Local
        ' state.
        Success_check(Local, True)

        uOp.Subr = ""

        If Local.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False

    End Function

End Module
