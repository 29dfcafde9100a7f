Imports System.Data.OleDb

Partial Module Database_common
#Region "Sql builders"

    ''' <summary>
    ''' Builds a single-condition DELETE for tDb.Table_name and hands it to Database_general. The
    ''' condition column, operator and value are joined with no spaces, so the operator must carry
    ''' any spacing it needs. For example, field "Id", operator "=" and condition "5" give "DELETE
    ''' FROM T" plus a line break and " WHERE Id=5".
    ''' </summary>
    Public Sub Sql_builder_delete_one(tDb As Declarations_common.udtDatabase_oledb, tField As String, ByRef tOperator As String, ByRef tCondition As String)
        'build delete SQL string from given db parameters

        Dim uLocal As Declarations_common.udtLocals = Nothing

        If Debugger.IsAttached Then Stop
        With uLocal
            .Subr = "Sql builder delete one"
            .Status = Declarations_common.enumStatus.Initiation

            ' Each of the four inputs is checked for an empty string. When one is empty, Stop
            ' pauses in the debugger, and execution then carries on to build the statement anyway.
            If tDb.Table_name = "" Then
                Stop
            End If

            If tField = "" Then
                Stop
            End If

            If tOperator = "" Then
                Stop
            End If

            If tCondition = "" Then
                Stop
            End If

            .Status = Declarations_common.enumStatus.Null_
            .Step_ = "Sql build delete"

            tDb.Cmd_str = "DELETE FROM " & tDb.Table_name & vbCrLf
            tDb.Cmd_str &= " WHERE "

            If Debugger.IsAttached Then Stop
            ' A condition that IsNumeric accepts goes in unquoted and as given. "5" gives Id=5,
            ' and a numeric-looking text such as "007" is also left bare as 007.
            If IsNumeric(tCondition) Or tCondition.GetType Is GetType(Boolean) Then
                tDb.Cmd_str &= tField & tOperator & tCondition                                          ' Condition field has a numeric or boolean value
            ElseIf tCondition.GetType Is GetType(Date) Then
                Stop
                tDb.Cmd_str &= tField & tOperator & "'" & Format(tCondition, uApp.Sql_date_format_for_select) & "'" & vbCrLf
            Else
                ' Text with no apostrophe is wrapped in single quotes, so "Pot" gives Name='Pot'.
                If InStr(tCondition, "'") = 0 Then
                    tDb.Cmd_str &= tField & tOperator & "'" & tCondition & "'" & vbCrLf       ' Condition field contains no single quotes
                Else
                    ' Text that contains an apostrophe is wrapped in double quotes, and any double
                    ' quote inside it is doubled. "O'Brien" gives Name="O'Brien", and a"b gives
                    ' "a""b".
                    tDb.Cmd_str &= tField & tOperator & Chr(34) & Replace(tCondition, Chr(34), Chr(34) & Chr(34)) & Chr(34) & vbCrLf           ' Condition field contains single quotes, put double quotes around it instead
                End If
            End If

            .Step_ = "Call Database general"
            ' The finished command travels to Database_general inside tDb.Cmd_str. Afterwards the
            ' shared uOp.Subr is cleared.
            Database_general(tDb)
        End With

        uOp.Subr = ""
    End Sub

    Public Sub Sql_builder_delete_many(tDb As Declarations_common.udtDatabase_oledb, tTable_definition As Declarations_common.udtMemory_fields)
        'uses condition_field, condition_operator and condition_value for each field
        Stop
    End Sub

    ''' <summary>
    ''' Builds an INSERT from the table definition and runs it through Database_general. The column
    ''' list and the value list are made by two passes over the same indices, 2 through Length, and
    ''' both passes use the same Nothing test. Because of this, the nth column always pairs with the
    ''' nth value. Index 1 is never included.
    ''' </summary>
    Public Sub Sql_builder_insert(ByRef tDb As Declarations_common.udtDatabase_oledb, tTable_definition As Declarations_common.udtMemory_fields)

        Dim uLocal As Declarations_common.udtLocals = Nothing
        Dim tField_count As Short

        With uLocal
            .Subr = "Sql builder insert"
            .Step_ = uOp.Subr

            If tDb.Table_name = "" Then
                Stop
            Else

                'INSERT INTO table VALUES;
                'INSERT INTO table (column1, column2, column3, ...)
                'VALUES (value1, value2, value3, ...);

                tDb.Cmd_str = "INSERT INTO " & tDb.Table_name & " ("

                ' The first column is the one that follows "(", so every later column is preceded
                ' by ", ". Fields whose value is Nothing are left out of the statement entirely.
                For tField_count = 2 To tTable_definition.Length
                    If Not tTable_definition.Field_value(tField_count) Is Nothing Then
                        If Not tDb.Cmd_str.EndsWith("(") Then
                            tDb.Cmd_str &= ", "
                        End If

                        tDb.Cmd_str &= tTable_definition.Field_name(tField_count)
                    End If
                Next

                tDb.Cmd_str &= ")" & vbCrLf
                tDb.Cmd_str &= "VALUES (" & vbCrLf

                ' The values pass uses the same Nothing test as the columns pass. Changing one of
                ' the two tests without the other would misalign columns and values.
                For tField_count = 2 To tTable_definition.Length
                    If Not tTable_definition.Field_value(tField_count) Is Nothing Then
                        ' The first value sits directly after "VALUES (" and a line break. Every
                        ' later value is preceded by ", " and a line break.
                        If Not tDb.Cmd_str.EndsWith("VALUES (" & vbCrLf) Then
                            tDb.Cmd_str &= ", " & vbCrLf
                        End If

                        ' The order of these checks matters. Boolean and Date are tested by
                        ' runtime type before IsNumeric, so a Date is formatted and quoted rather
                        ' than being treated as a number. A Boolean is appended through string
                        ' concatenation as True or False.
                        If tTable_definition.Field_value(tField_count).GetType Is GetType(Boolean) Then
                            tDb.Cmd_str &= CBool(tTable_definition.Field_value(tField_count))
                        ElseIf tTable_definition.Field_value(tField_count).GetType Is GetType(Date) Then
                            tDb.Cmd_str &= "'" & Format(tTable_definition.Field_value(tField_count), uApp.Sql_date_format_for_insert) & "'"
                        ElseIf IsNumeric(tTable_definition.Field_value(tField_count)) Then
                            ' Numbers are written with the invariant culture, so 19.99 becomes
                            ' "19.99" even where the local decimal separator is a comma.
                            ' Numeric-looking text such as "007" passes IsNumeric and goes in
                            ' unquoted as 7.
                            tDb.Cmd_str &= CDec(tTable_definition.Field_value(tField_count)).ToString(Globalization.CultureInfo.InvariantCulture)
                        Else
                            ' Any other value is converted to text and single-quoted, with
                            ' embedded apostrophes doubled, so O'Brien becomes 'O''Brien'. As an
                            ' example of the whole statement, Name="Pot" and Price=19.99 give
                            ' INSERT INTO T (Name, Price) VALUES ('Pot', 19.99), split across
                            ' lines.
                            tDb.Cmd_str &= "'" & Replace(CStr(tTable_definition.Field_value(tField_count)), "'", "''") & "'"
                        End If
                    End If
                Next tField_count

                tDb.Cmd_str &= ")" & vbCrLf

                .Step_ = "Call Database general"
                Database_general(tDb)
            End If
        End With
        uOp.Subr = ""
    End Sub

    ''' <summary>
    ''' Builds a SELECT that returns only the condition column, filtered on that same column, and
    ''' hands it to Database_general. The four inputs are checked in order, and the first empty one
    ''' stops the build so that no SQL is run.
    ''' </summary>
    Public Sub Sql_builder_select_one(ByRef tDb As Declarations_common.udtDatabase_oledb, tCondition_field As String, ByRef tCondition_operator As String, ByRef tCondition_value As String)
        'build select one SQL string from given parameters

        Dim uLocal As Declarations_common.udtLocals = Nothing

        If Debugger.IsAttached Then Stop
        With uLocal
            .Subr = "Sql builder select one"
            .Step_ = "Sql build select"

            If tDb.Table_name = "" Then
                Stop
            ElseIf tCondition_field = "" Then
                Stop
            ElseIf tCondition_operator = "" Then
                Stop
            ElseIf tCondition_value = "" Then
                Stop
            Else
                'SELECT column_names FROM table_name WHERE column_name value_prefix value;
                ' e.g. SELECT * FROM Customers WHERE CustomerName LIKE 'a%';

                tDb.Cmd_str = "SELECT " & tCondition_field & " FROM " & tDb.Table_name & vbCrLf
                tDb.Cmd_str &= " WHERE "

                If Debugger.IsAttached Then Stop
                ' Numeric values go in unquoted. For example, field "Qty", operator ">" and value
                ' "3" give "SELECT Qty FROM T" plus a line break and " WHERE Qty>3".
                If IsNumeric(tCondition_value) Or tCondition_value.GetType Is GetType(Boolean) Then
                    tDb.Cmd_str &= tCondition_field & tCondition_operator & tCondition_value            ' Condition field has a numeric or boolean value
                ElseIf tCondition_value.GetType Is GetType(Date) Then
                    Stop
                    tDb.Cmd_str &= tCondition_operator & "'" & Format(tCondition_value, uApp.Sql_date_format_for_select) & "'"
                Else
                    ' Text values are single-quoted with apostrophes doubled, so "O'Brien" gives
                    ' Name='O''Brien'. This differs from the delete builder, which switches to
                    ' double quotes instead.
                    tDb.Cmd_str &= tCondition_field & tCondition_operator & "'" & Replace(tCondition_value, "'", "''") & "'" & vbCrLf
                End If

                .Step_ = "Call Database general"
                Database_general(tDb)
            End If
        End With

        uOp.Subr = ""
    End Sub

    ''' <summary>
    ''' Builds SELECT * with an AND-joined WHERE taken from the per-field Condition_operator and
    ''' Condition_value entries, then runs it. If no field yields a usable condition, nothing is
    ''' executed and the routine reports failure. The final uOp.Success reflects only this routine's
    ''' uLocal.Success.
    ''' </summary>
    Public Sub Sql_builder_select_many(ByRef tDb As Declarations_common.udtDatabase_oledb, ByRef tTable_definition As Declarations_common.udtMemory_fields)
        'uses condition_field, condition_operator and condition_value for each field

        ' SELECT * FROM Customers WHERE Country='Mexico' AND CustomerName LIKE 'a%';
        ' SELECT * FROM Customers WHERE Country='Mexico';
        ' SELECT * FROM Customers;

        Dim uLocal As Declarations_common.udtLocals = Nothing
        Dim build_check As Boolean = False
        Dim i As Short

        With uLocal
            .Subr = "Sql builder select many"
            .Step_ = "Sql build select"

            If tDb.Table_name = "" Then
                Stop
            Else
                .Step_ = "Sql build select"
                tDb.Cmd_str = "SELECT * FROM " & tDb.Table_name

                ' The outer loop looks only for the first index that has a condition value. Once
                ' it finds one, it writes WHERE, lets the inner loop build every condition, and
                ' leaves through Exit For, so WHERE is written at most once.
                For i = 2 To tTable_definition.Length
                    If Not tTable_definition.Condition_value(i) Is Nothing Then
                        Stop
                        tDb.Cmd_str &= vbCrLf                   ' newline
                        tDb.Cmd_str &= "WHERE" & vbCrLf

                        ' The inner loop scans all fields from index 2 again. It therefore also
                        ' picks up conditions on indices before the one the outer loop found.
                        For x As Short = 2 To tTable_definition.Length
                            ' A field is skipped when its operator is empty or its value converts
                            ' to empty text. A Nothing value also compares equal to "" here, so it
                            ' is skipped too.
                            If tTable_definition.Condition_operator(x) = "" Or CStr(tTable_definition.Condition_value(x)) = "" Then
                                Continue For
                            Else
                                ' build_check turns True only after a condition has been written.
                                ' Every condition after the first is therefore prefixed with AND,
                                ' for example "WHERE Country='Mexico' AND Name LIKE 'a%'".
                                If build_check Then
                                    tDb.Cmd_str &= "AND "
                                End If
                                Stop
                                ' Boolean and DateTime are tested before IsNumeric. Numbers are
                                ' appended through CDec and concatenation, and text is
                                ' single-quoted with apostrophes doubled.
                                If tTable_definition.Condition_value(x).GetType Is GetType(Boolean) Then
                                    tDb.Cmd_str &= tTable_definition.Field_name(x) & tTable_definition.Condition_operator(x) & CBool(tTable_definition.Condition_value(x)) & vbCrLf
                                ElseIf tTable_definition.Condition_value(x).GetType Is GetType(System.DateTime) Then
                                    Stop
                                    tDb.Cmd_str &= tTable_definition.Field_name(x) & tTable_definition.Condition_operator(x) & "'" & Format(tTable_definition.Condition_value(x), uApp.Sql_date_format_for_select) & "'" & vbCrLf
                                ElseIf IsNumeric(tTable_definition.Condition_value(x)) Then
                                    tDb.Cmd_str &= tTable_definition.Field_name(x) & tTable_definition.Condition_operator(x) & CDec(tTable_definition.Condition_value(x)) & vbCrLf
                                Else
                                    tDb.Cmd_str &= tTable_definition.Field_name(x) & tTable_definition.Condition_operator(x) & "'" & Replace(CStr(tTable_definition.Condition_value(x)), "'", "''") & "'" & vbCrLf
                                End If
                            End If

                            build_check = True
                        Next x
                        Exit For
                    End If
                Next

                ' When build_check is still False, no condition was written. The statement is then
                ' never executed, and Status is set to Failed.
                If build_check Then
                    .Step_ = "Call Database general"
                    Database_general(tDb)

                    ' The run counts as failed if Database_general left no uOp.Event_, left
                    ' uOp.Success false, left a nonzero uError.Number, or if the application is
                    ' terminating.
                    If uOp.Event_ = "" Or Not uOp.Success Or Not uError.Number = 0 Or uApp.Terminating > 0 Then
                        Stop
                        .Error_count += 1
                        .Status = Declarations_common.enumStatus.Failed
                        .Success = Declarations_common.enumBoolean_extended.False_
                    Else
                        .Success = Declarations_common.enumBoolean_extended.True_
                    End If

                    ' The shared flag is cleared here. It is set again at the end solely from
                    ' uLocal.Success, so a stale True from Database_general cannot leak out.
                    uOp.Success = False
                Else
                    .Status = Declarations_common.enumStatus.Failed
                End If
            End If
        End With

        uOp.Subr = ""

        If uLocal.Success = Declarations_common.enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' Builds an UPDATE whose SET list holds every field from index 2 up with a non-Nothing
    ''' Field_value. The WHERE clause can come from two sources: the optional argument condition,
    ''' and the per-field condition entries. Both are joined with AND. The statement is run through
    ''' Database_general, then Error_process and Success_check, and uOp.Success is set from the
    ''' local result.
    ''' </summary>
    Public Sub Sql_builder_update(ByRef tDb As Declarations_common.udtDatabase_oledb, tTable_definition As Declarations_common.udtMemory_fields, Optional tCondition_field As String = "", Optional tCondition_operator As String = "", Optional tCondition_value As Object = "")
        'uses condition_field, condition_operator and condition_value for each field
        Dim uLocal As Declarations_common.udtLocals = Nothing
        Dim build_check As Boolean = False
        Dim field_count As Short
        Dim x, y As Short
        Dim where_check As Boolean = False

        With uLocal
            .Subr = "Sql builder update"
            .Step_ = "Main start"

            ' A missing table name or an empty definition marks the call as failed. No SQL is
            ' built in that case, but the error and success processing at the end still runs.
            If tDb.Table_name = "" Or tTable_definition.Length = 0 Then
                Stop
                .Error_count += 1
                .Status = Declarations_common.enumStatus.Failed
                .Success = Declarations_common.enumBoolean_extended.False_
            Else
                .Step_ = "Sql build update"
                tDb.Cmd_str = "UPDATE " & tDb.Table_name & vbCrLf        'UPDATE Products SET ProductName = 'Hot Pot', Price= '19.99'
                tDb.Cmd_str &= "SET "

                ' Fields whose value is Nothing are left out of SET. After the first field, each
                ' field is preceded by ", " and a line break.
                For field_count = 2 To tTable_definition.Length
                    If Not tTable_definition.Field_value(field_count) Is Nothing Then          'field is blank until it is processed
                        If build_check = True Then
                            tDb.Cmd_str &= ", " & vbCrLf                        ' newline and space if not the last field
                        End If

                        tDb.Cmd_str &= tTable_definition.Field_name(field_count) & "="         ' add next field

                        ' Field_type can force a format regardless of the runtime type. A "Bit"
                        ' field is written through CBool, and a "Date" field is formatted with
                        ' uApp.Sql_date_format_for_insert and quoted. Otherwise, numbers go
                        ' through CDec and text is single-quoted with apostrophes doubled.
                        If tTable_definition.Field_value(field_count).GetType Is GetType(Boolean) Or tTable_definition.Field_type(field_count) = "Bit" Then
                            tDb.Cmd_str &= CBool(tTable_definition.Field_value(field_count))
                            build_check = True
                        ElseIf tTable_definition.Field_value(field_count).GetType Is GetType(Date) Or tTable_definition.Field_type(field_count) = "Date" Then
                            tDb.Cmd_str &= "'" & Format(tTable_definition.Field_value(field_count), uApp.Sql_date_format_for_insert) & "'"
                            build_check = True
                        ElseIf IsNumeric(tTable_definition.Field_value(field_count)) Then
                            tDb.Cmd_str &= CDec(tTable_definition.Field_value(field_count))
                            build_check = True
                        Else
                            tDb.Cmd_str &= "'" & Replace(CStr(tTable_definition.Field_value(field_count)), "'", "''") & "'"
                            build_check = True
                        End If
                    End If
                Next field_count

                If build_check Then
                    ' All three optional arguments must be set for the argument condition to be
                    ' written. Once it is written, where_check is True, and any per-field
                    ' conditions that follow get AND instead of WHERE.
                    If tCondition_field = "" Or tCondition_operator = "" Or tCondition_value Is Nothing Then
                        ' do not type cast tCondition_value as it is sometimes empty - ex:   sql_builder_update(db2, table, field_Group)
                        'no condition field, operator or value entered so will update all rows in table

                    Else
                        tDb.Cmd_str &= vbCrLf
                        tDb.Cmd_str &= "WHERE " & tCondition_field & tCondition_operator
                        where_check = True

                        ' The argument value is typed at runtime. For example, field "Id",
                        ' operator "=" and value 5 give "WHERE Id=5", while the value "Pot" gives
                        ' "WHERE Id='Pot'".
                        If tCondition_value.GetType Is GetType(Boolean) Then
                            tDb.Cmd_str &= CBool(tCondition_value)
                        ElseIf tCondition_value.GetType Is GetType(Date) Then
                            Stop
                            tDb.Cmd_str &= "'" & CDate(tCondition_value) & "'"
                        ElseIf IsNumeric(tCondition_value) Then
                            tDb.Cmd_str &= CDec(tCondition_value)
                        Else
                            tDb.Cmd_str &= "'" & Replace(CStr(tCondition_value), "'", "''") & "'"
                        End If
                    End If

                    ' The outer loop finds the first field with a non-empty Condition_operator. It
                    ' then writes a line break, adds WHERE only if the argument condition has not
                    ' already supplied one, and leaves after a single inner pass.
                    For y = 2 To tTable_definition.Length
                        If Not tTable_definition.Condition_operator(y) = "" Then
                            tDb.Cmd_str &= vbCrLf                        ' newline and space
                            If Not where_check Then
                                tDb.Cmd_str &= "WHERE "
                            End If

                            ' The inner loop writes a condition for each field whose
                            ' Condition_operator is not Nothing. For example, with Id=5 from the
                            ' arguments and Name='Pot' on a field, the result is "WHERE Id=5" then
                            ' a line break and "AND Name='Pot'".
                            For x = 2 To tTable_definition.Length
                                If Not tTable_definition.Condition_operator(x) Is Nothing Then
                                    If where_check Then
                                        tDb.Cmd_str &= "AND "
                                    End If
                                    where_check = True
                                    Stop
                                    ' The Date test looks at Field_value and Field_type rather
                                    ' than Condition_value, so a date column's condition is
                                    ' formatted with uApp.Sql_date_format_for_select.
                                    If tTable_definition.Condition_value(x).GetType Is GetType(Boolean) Then
                                        tDb.Cmd_str &= tTable_definition.Field_name(x) & tTable_definition.Condition_operator(x) & CBool(tTable_definition.Condition_value(x)) & vbCrLf
                                    ElseIf tTable_definition.Field_value(x).GetType Is GetType(Date) Or tTable_definition.Field_type(x) = "Date" Then
                                        Stop

                                        tDb.Cmd_str &= tTable_definition.Field_name(x) & tTable_definition.Condition_operator(x) & "'" & Format(tTable_definition.Condition_value(x), uApp.Sql_date_format_for_select) & "'" & vbCrLf

                                    ElseIf IsNumeric(tTable_definition.Condition_value(x)) Then
                                        tDb.Cmd_str &= tTable_definition.Field_name(x) & tTable_definition.Condition_operator(x) & CDec(tTable_definition.Condition_value(x)) & vbCrLf
                                    Else
                                        tDb.Cmd_str &= tTable_definition.Field_name(x) & tTable_definition.Condition_operator(x) & "'" & Replace(CStr(tTable_definition.Condition_value(x)), "'", "''") & "'" & vbCrLf
                                    End If
                                End If
                            Next x
                            Exit For
                        End If
                    Next y

                    .Step_ = "Call Database general"
                    Database_general(tDb)

                    ' The shared uOp.Subr is pointed back at this routine after Database_general
                    ' returns, before the shared result flags are checked.
                    uOp.Subr = .Subr

                    ' Failure is judged from state that Database_general shared: uOp.Event_,
                    ' uOp.Success and uError.Number, together with uApp.Terminating.
                    If uOp.Event_ = "" Or Not uOp.Success Or Not uError.Number = 0 Or uApp.Terminating > 0 Then
                        Stop
                        .Error_count += 1
                        .Status = Declarations_common.enumStatus.Failed
                        .Success = Declarations_common.enumBoolean_extended.False_
                    Else

                    End If
                Else
                    ' This branch is reached when no field had a value, so the SET list is empty.
                    ' The statement is not executed, and the call is marked failed.
                    Stop
                    .Error_count += 1
                    .Status = Declarations_common.enumStatus.Failed
                    .Success = Declarations_common.enumBoolean_extended.False_
                End If
            End If
        End With

        ' Error_process and Success_check run on every path, including after the early validation
        ' failure.
        Error_process(uLocal)
        Success_check(uLocal, True)

        uOp.Subr = ""

        If uLocal.Success = Declarations_common.enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' Runs an update, and if it affected no rows, runs an insert with the same definition. The
    ''' update is called without the optional condition arguments, so its WHERE comes only from the
    ''' per-field condition operators in tTable_definition. uOp.Result gains " Updated." after the
    ''' update step and " Inserted." when an insert follows.
    ''' </summary>
    Public Sub Sql_builder_upsert_one(ByRef tDb As Declarations_common.udtDatabase_oledb, tTable_definition As Declarations_common.udtMemory_fields)
        'tries an update first, and if no rows are affected, then inserts a new record

        Dim uLocal As Declarations_common.udtLocals = Nothing

        With uLocal
            .Subr = "Sql builder upsert one"
            .Step_ = "Sql build upsert"

            .Step_ = "Call Sql builder update"
            ' tDb is passed ByRef, so its Rows_affected and Cmd_str after this call are whatever
            ' the update and Database_general left in it.
            Sql_builder_update(tDb, tTable_definition)

            uOp.Subr = .Subr

            ' On failure, the routine jumps to Sub_end unless uLocal.Continue_ is True_. With
            ' Continue_ set, it goes on to the row check and a possible insert.
            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                Stop
                .Error_count += 1
                .Status = Declarations_common.enumStatus.Failed
                .Success = Declarations_common.enumBoolean_extended.False_

                If .Continue_ <> Declarations_common.enumBoolean_extended.True_ Then
                    GoTo Sub_end
                End If
            End If

            ' uOp.Success is cleared before the next step, so the insert's result is read fresh. "
            ' Updated." is appended even when zero rows matched, so a fallback insert leaves the
            ' result ending in " Updated. Inserted.".
            uOp.Success = False
            uOp.Result &= " Updated."

            ' Zero affected rows is the signal that no matching row exists, and that is what
            ' triggers the insert.
            If tDb.Rows_affected = 0 Then
                .Step_ = "Call Sql builder insert"
                Sql_builder_insert(tDb, tTable_definition)

                uOp.Subr = .Subr

                If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                    Stop
                    .Error_count += 1
                    .Status = Declarations_common.enumStatus.Failed
                    .Success = Declarations_common.enumBoolean_extended.False_

                    If .Continue_ <> Declarations_common.enumBoolean_extended.True_ Then
                        GoTo Sub_end
                    End If
                End If

                uOp.Success = False
                uOp.Result &= " Inserted."
            End If

        End With

Sub_end:
        ' Both the normal end and the early jump arrive here, so error and success processing
        ' always runs before uOp.Success is set from uLocal.Success.
        Error_process(uLocal)
        Success_check(uLocal, True)

        uOp.Subr = ""

        If uLocal.Success = Declarations_common.enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' Runs the multi-condition select, then inserts when it affected no rows and updates
    ''' otherwise. Both steps use the same definition, and the update takes its WHERE from the
    ''' per-field conditions. If the select fails, including when no condition could be built,
    ''' neither insert nor update runs.
    ''' </summary>
    Public Sub Sql_builder_upsert_many(ByRef tDb As Declarations_common.udtDatabase_oledb, tTable_definition As Declarations_common.udtMemory_fields)
        'tries a select first, and if no rows are affected, then inserts a new record
        'if rows affected, then updates matching records
        Dim uLocal As Declarations_common.udtLocals = Nothing

        With uLocal
            .Subr = "Sql builder upsert many"
            .Step_ = "Sql build upsert"

            Sql_builder_select_many(tDb, tTable_definition)

            ' uOp.Success here is the value that Sql_builder_select_many set from its own local
            ' result.
            If Not uOp.Success Then
                Stop
                .Error_count += 1
                .Status = Declarations_common.enumStatus.Failed
                .Success = Declarations_common.enumBoolean_extended.False_
            Else
                uOp.Success = False

                ' The choice between insert and update rests on tDb.Rows_affected as left by the
                ' select.
                If tDb.Rows_affected = 0 Then
                    .Step_ = "Call Sql builder insert"
                    Sql_builder_insert(tDb, tTable_definition)
                Else
                    .Step_ = "Call Sql builder update"
                    Sql_builder_update(tDb, tTable_definition)

                End If

                ' One check covers both branches, because insert and update each report through
                ' the shared uOp.Success.
                If Not uOp.Success Then
                    Stop
                    .Error_count += 1
                    .Status = Declarations_common.enumStatus.Failed
                    .Success = Declarations_common.enumBoolean_extended.False_
                    uOp.Success = False
                End If
            End If
        End With

        uOp.Subr = ""

        ' The caller sees uOp.Success set from uLocal.Success, replacing whatever the inner
        ' builders left there.
        If uLocal.Success = Declarations_common.enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub

#End Region
End Module
