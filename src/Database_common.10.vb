Partial Module Database_common
#Region "Data fix, conversion of individual fields etc"
    ''' <summary>
    ''' Runs a complete SQL statement as a scalar query and returns the first column of the first
    ''' row. The result is Nothing when the value is null.
    ''' </summary>
    Public Function Memory_query_one_fn(ByVal tCmd_str As String) As Object

        'PURPOSE: Test to see whether a parameter value already exists as a field value.   Eg to test to see whether a login_name already has been used.    Conducted as a scalar search.   Supports Upsert_parameter sub and others

        Dim mReturn As Object
        Dim Al As New udtLocals

        'INITIALISE

        Al.Subr = "Memory query one"
        ' Any run-time error jumps to Error_handler. The normal path also falls through to that
        ' label with Err.Number at zero, so the handler does nothing then.
        On Error GoTo Error_handler

        mReturn = Nothing

        'VERIFY



        'PROCESS

        Al.Step_ = "Call Sql write"
        ' Writes the statement out before it runs, so a failing query can still be traced.
        Sql_write(tCmd_str)

        uMemory.Error_ = ""

        'Open database connection 
        If uMemory.Conn.State <> ConnectionState.Open Then uMemory.Conn.Open()

        'Specify sql statement
        uMemory.Cmd.CommandText = tCmd_str

        'Execute sql statement, and return first row/field's value at same time, closing connection after
        mReturn = CStr(uMemory.Cmd.ExecuteScalar)

        ' The connection is closed after every call, so each lookup opens its own connection.
        uMemory.Conn.Close()

        'Optional 
        uMemory.Cmd.CommandText = ""

        uMemory.Error_ = ""

        'Update variable to nothing for further processing
        If IsDBNull(mReturn) Then mReturn = Nothing

Error_handler:
        ' A non-zero Err.Number is the only sign that an error occurred. Without this test the
        ' normal path would be reported as an error.
        If Err.Number Then
            Error_captured(Al, False)

            If uApp.Terminating = False Then
                Select Case Al.Error_number
                    Case 0
                    ' Error 13 is a type mismatch, as raised when CStr meets a database null.
                    ' Resume Next carries on at the statement after the failing one, so the
                    ' connection still gets closed and mReturn stays Nothing.
                    Case 13
                        Resume Next
                    Case Else
                        Error_captured(Al, True)
                        Error_display(Al)
                End Select
            End If
        End If

        '^EXIT
Exit_here:

        'FINISH
        Success_check(Al, True)

        uOp.Subr = ""

        ' The outcome is passed back through the shared uOp. On failure the status bar also names
        ' this routine.
        If Al.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(Al.Subr)
        End If

        '@END
        Return mReturn

    End Function

    ''' <summary>
    ''' Builds a single-field SELECT from table, field and value. It returns "" when no row is
    ''' found, when the field is null, or when more than one row comes back.
    ''' </summary>
    Public Function Memory_query_one_fn(ByVal tTable_name As String, ByVal tSelect_field As String, ByVal tWhere_field As String, ByVal tWhere_value As String) As String

        'PURPOSE: To enable rapid lookup of fields based upon where value held in another field.   Returns the cell's value at the select_field where the where_field has the found value. Tested for String, Numeric, Date, not for Boolean. Supports Display Jobs

        'Machine to look up values of record based upon return for single field including joined tables
        'Eg Category in Setaside Transactions based upon Id in Audit_category table

        ' Used in Setasides dtgv cellvalueneeded

        Dim mReturn As String
        Dim Al As New udtLocals

        'INITIALISE

        uOp.Subr = "Memory query one"
        uOp.Success = False

        mReturn = ""

        uMemory.Error_ = ""

        'VERIFY

        'Assign statement build fragment
        Al.Step_ = "Sql build select"
        ' Dates go through a Format call after dots are swapped for hyphens. Values for which Val
        ' gives 0, including "0" itself and text not starting with a digit, are compared as quoted
        ' text with single quotes doubled. Any other value that reads wholly as a number is placed in
        ' the statement unquoted; the rest are also compared as quoted text.
        If tWhere_field = "Date" Then

            'Replace formatting from the database_spreadsheet formatting to that required for sql [i.e. from European to US]
            tWhere_value = Replace(tWhere_value, ".", "-")
            uMemory.Cmd_str = "SELECT " & tSelect_field & " FROM " & tTable_name & " WHERE " & "[" & tWhere_field & "]=Format (#" & tWhere_value & "#, " & DQ & "yyyy.MM.dd" & DQ & ")"

        ElseIf Val(tWhere_value) = 0 OrElse Not Double.TryParse(tWhere_value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, New Double) Then
            'Field values to be compared with non-numeric values need single quotes [otherwise JET processes them as variables which can cause stack error]
            'For good practice, put in square brackets names which are set to contain spaces [e.g. the variable name is BSB Number, but the field is called BSB]
            uMemory.Cmd_str = "SELECT " & tSelect_field & " FROM " & tTable_name & " WHERE " & "[" & tWhere_field & "]='" & Replace(tWhere_value, "'", "''") & "'"
        Else
            'Do not use the number itself in case have integer & long field types, use the field type both for the source and the result
            uMemory.Cmd_str = "SELECT " & tSelect_field & " FROM " & tTable_name & " WHERE " & "[" & tWhere_field & "]=" & tWhere_value
        End If

        'PROCESS

        Sql_write(uMemory.Cmd_str)

        ' The dataset is created on first use only and then reused across calls.
        If uMemory.Dataset Is Nothing Then uMemory.Dataset = New DataSet
        If uMemory.Dataset.Tables.Contains(tTable_name) Then uMemory.Dataset.Tables(tTable_name).Clear()

        Al.Step_ = "Dataset fill"
        ' Fill returns the number of rows added by this call, which decides the branch below.
        uMemory.Rows_affected = uMemory.Data_adapter.Fill(uMemory.Dataset, tTable_name)

        uMemory.Error_ = ""

        Al.Step_ = "Dataset read"
        ' Zero rows leaves the "" result. More than one row stops in the debugger and also returns
        ' "".
        Select Case uMemory.Rows_affected
            Case 0
                'Do not flag as errors - when uploading data to empty fields in a one to one upload [eg Location->City] can have multiple 0 in the class table, so 0 is neither unusual or an error
            Case 1
                With uMemory.Dataset.Tables(tTable_name)
                    If Not IsDBNull(.Rows(0).Item(tSelect_field)) Then mReturn = .Rows(0).Item(tSelect_field).ToString
                End With
            Case Else
                Debugger.Break() 'Program error - Needs fixing: can only find single records and Upsert a single field
        End Select

        'FINISH

        uOp.Success = True
        uOp.Subr = ""

        '@END
        Return mReturn

    End Function

    ''' <summary>
    ''' Returns True only when the latest log entry dated before today is more than seven days old.
    ''' For example, an entry from 8 days ago gives 8 - 7 = 1 day past, which is True; an entry from
    ''' exactly 7 days ago lands on today and gives False.
    ''' </summary>
    Public Function Last_use_fn() As Boolean

        'PURPOSE: 1] To detect first run for a given day, 2] to make sure haven't failed to back up for more than a week

        Dim mReturn As Boolean
        Dim mDate As Date
        Dim Al As New udtLocals
        Dim Af As New udtSearch

        'INITIALISE

        Al.Subr = "Last use"
        uOp.Subr = Al.Subr

        'VERIFY

        'PROCESS

        '1] Detect first run for a given day

        Al.Step_ = "Sql build select"
        uMemory.Table_name = uTables.Log
        uMemory.Cmd_str = "SELECT TOP 1 Date_ FROM " & uMemory.Table_name & " WHERE " & cCr
        uMemory.Cmd_str &= "Date_= " & Sql_builder_select_date_format_fn(Date.Today) & " AND" & cCr
        uMemory.Cmd_str &= "Subr='End game'" & cCr
        uMemory.Cmd_str &= "ORDER BY Id DESC" '@Error_id

        Al.Step_ = "Call Database general"
        Database_general(uMemory)
        uOp.Subr = Al.Subr

        ' A failed query counts as an error and skips to the handler unless Al.Continue_ is True_.
        If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
            Debugger.Break()
            Al.Error_count += 1 : Al.Status = enumStatus.Failed : Al.Success = enumBoolean_extended.False_
            If Not Al.Continue_ = enumBoolean_extended.True_ Then GoTo Error_handler
        End If
        ' Reset so that a later check cannot mistake this query's success for its own.
        uOp.Success = False

        'Action results
        If uMemory.Rows_affected > 0 Then
            uMemory.Table_name = uTables.Log
            uMemory.Cmd_str = "SELECT TOP 1 Date_ FROM " & uMemory.Table_name & " WHERE" & cCr
            uMemory.Cmd_str &= "Date_<> " & Sql_builder_select_date_format_fn(Date.Today) & cCr
            ' Only for Seer is the search limited to its own application rows.
            If uApp.App_name = "Seer" Then
                uMemory.Cmd_str &= "AND Application='" & uApp.App_name & "'" & cCr 'Seer has first run of today occur prior to log being created on client machine
            End If
            uMemory.Cmd_str &= "ORDER BY Id DESC" '@ 'NB Should be as at end of last completed day rather than any old day

            Al.Step_ = "Call Database general"
            Database_general(uMemory)
            uOp.Subr = Al.Subr

            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                Debugger.Break()
                Al.Error_count += 1 : Al.Status = enumStatus.Failed : Al.Success = enumBoolean_extended.False_
                If Not Al.Continue_ = enumBoolean_extended.True_ Then GoTo Error_handler
            End If
            uOp.Success = False

            Af.Keyword = "Date_"
            ' An empty result (no log row from an earlier day, as on the first day of use) leaves
            ' the result False.
            If uMemory.Rows_affected = 0 Then
            Else
                Al.Step_ = "Dataset read"
                If IsDBNull(uMemory.Dataset.Tables(uMemory.Table_name).Rows(0).Item(Af.Keyword)) Then
                    'No data yet logged at all or in particular the substance_name value seems to have an error
                Else
                    mDate = CDate(uMemory.Dataset.Tables(uMemory.Table_name).Rows(0).Item(Af.Keyword))
                    ' Whole days from DateAdd are compared with Date.Today, so the time of day
                    ' plays no part.
                    If DateAdd(DateInterval.Day, 7, mDate) < Date.Today Then mReturn = True
                End If
            End If
        End If
' Reached on success as well, so Error_process always runs.
Error_handler:

        Error_process(Al)

        If Al.Success = enumBoolean_extended.False_ Then Al.Error_description = "Failure not critical to continued programme execution, however need to find code-level error."

        'FINISH

        uOp.Subr = ""

        '@END
        Return mReturn

    End Function

    ''' <summary>
    ''' Speaks again the Error_Extra text of the newest log row whose Subr begins with "Speak it".
    ''' </summary>
    Public Sub Repeat_last_announcement()

        'PURPOSE: To enable programmer access to announcements to users via the menu bar.  [For user access use the copy command in the status bar context menu]

        Dim Al As New udtLocals

        'INITIALISE

        Al.Subr = "Repeat last announcement"
        Al.Status = enumStatus.Initiation
        On Error GoTo Error_handler

        Log_write(Al, , False)

        uOp.Success = False

        Al.Success = enumBoolean_extended.Null_
        Al.Status = enumStatus.Null_

        'VERIFY

        Al.Step_ = "Main start"

        'PROCESS

        '@DataAccess
        'Retrieve data

        '@Error_id
        'Start from end of day
        uMemory.Table_name = uTables.Log
        uMemory.Cmd_str = "SELECT Top 1 Id, Error_Extra FROM " & uMemory.Table_name & cCr
        uMemory.Cmd_str &= "WHERE    Subr LIKE 'Speak it%'" & cCr
        uMemory.Cmd_str &= "AND      Subr<>'Repeat last announcement.'" & cCr
        uMemory.Cmd_str &= "ORDER BY [Id] Desc" 'Not necessarily descending order

        'Retrieve result set
        Al.Step_ = "Call Database general"
        Database_general(uMemory)

        If uOp.Success Then
            If uMemory.Rows_affected = 0 Then
                Debugger.Break() ' Which sub has just triggered a speech, with the standard speech log opening subr is there no speak_it prior thereto? 
                Al.Error_count += 1 : Al.Status = enumStatus.Failed : Al.Success = enumBoolean_extended.False_
            Else
                With uMemory.Dataset.Tables(uMemory.Table_name).Rows(0)
                    Al.Msg = .Item("Id")
                    Al.Msg = .Item("Error_Extra")
                End With
                ' An empty message is not spoken.
                If Al.Msg <> "" Then Speak_it(Al.Subr, Al.Msg, cSpeech.Error_)
            End If
        Else
            Debugger.Break()
            Al.Error_count += 1 : Al.Status = enumStatus.Failed : Al.Success = enumBoolean_extended.False_
        End If

        'Auto changes Already checked for disaster to false if fails
        Error_process(Al)

Error_handler:

        If Err.Number Then
            Error_captured(Al, False)
            If uApp.Terminating = False Then
                Select Case Al.Error_number
                    ' Error number 0 clears the error and retries the same statement. Every other
                    ' number falls through to capture and display.
                    Case 0
                        Error_clear(Al, False)
                        Resume
                End Select
                Error_captured(Al, True)
                Error_display(Al)
            End If
        End If

        '^EXIT
Exit_here:

        'FINISH
        Success_check(Al, True)

        Log_write(Al, , False)

        uOp.Called_from = ""
        uOp.Subr = ""

        ' Unlike the lookup functions, this routine also stops in the debugger when it fails.
        If Al.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Debugger.Break()
        End If

        '@END

    End Sub

    ''' <summary>
    ''' With tBefore True it prepares for a query by clearing the command text, the error and the
    ''' dataset rows. With tBefore False it tidies up afterwards by clearing the table name. In both
    ''' cases it closes the connection, drops the adapter and resets the row count.
    ''' </summary>
    Public Sub Database_clear_partial(ByRef tDb As udtDatabase_oledb, Optional ByVal tBefore As Boolean = True)

        '@Does_what

        Dim Al As New udtLocals

        'INITIALISE

        Al.Subr = "Database clear partial"

        'VERIFY

        'PROCESS

        '#Connection
        If Not tDb.Conn Is Nothing Then
            ' Closing only when the connection is open avoids acting on one that is already
            ' closed.
            If tDb.Conn.State = ConnectionState.Open Then tDb.Conn.Close()
        End If

        '#Command
        If tBefore = True Then tDb.Cmd_str = Nothing
        If tBefore = True Then
            If Not tDb.Cmd Is Nothing Then tDb.Cmd.CommandText = Nothing
        End If

        '#Data adapter
        tDb.Data_adapter = Nothing

        '#Dataset
        If Not tDb.Dataset Is Nothing Then
            If tBefore = True Then
                Al.Step_ = "Dataset clear"
                ' The rows are cleared but the dataset object is kept, so later lazy creation does
                ' not replace it.
                tDb.Dataset.Clear()
            End If
        End If

        '#Other
        If tBefore = True Then tDb.Error_ = Nothing
        tDb.Speech_marks_required = False
        ' Assigning Nothing gives the field its type's default value.
        tDb.Rows_affected = Nothing
        If tBefore = False Then tDb.Table_name = Nothing

        'FINISH

        uOp.Subr = ""

    End Sub
#End Region
End Module
