' Runs checks and upgrades against OLE DB database files. A write test inserts one row that fills
' every expected column and then deletes it, and helpers add missing columns with ALTER TABLE. A
' driver walks a chain of database files, and two data fixes rename Preference columns. The
' routines talk through shared globals rather than return values: after each call the caller reads
' uOp.Success, uOp.Event_, uError.Number and uApp.Terminating, then resets uOp.Success to False
' once consumed. Each routine also keeps its name and current step in a udtLocals so that
' Error_process and Log_write can report where it stopped.
Imports System.IO
Imports Financier.Declarations_common

Partial Module Database_common

#Region "Database.."

#Region "Database - Diagnostic"


    ''' <summary>
    ''' Builds one INSERT listing every non-Autoincrement field of tTable_var with a placeholder
    ''' value for its type, and one DELETE matching the unique value put in tTest_field, then runs
    ''' both on tDb's connection. The column list and the value list come from two separate loops
    ''' over 1 to Length, so the same fields must be emitted in the same order by both for the
    ''' INSERT to line up.
    ''' </summary>
    Private Sub Database_diagnostic_level_05_part_04(ByRef tDb As udtDatabase_oledb, ByRef tTable_var As udtMemory_fields, ByVal tTest_field As String)
        'Description: Test write, to check that all fields that are supposed to be in the table, is
        '  Precondition: None.
        'Postconditions: None.
        Dim ii As Short
        Dim sDef_value As String = ""
        Dim sSQL1 As String = ""
        Dim sSQL2 As String = ""
        ' The "N" format gives the GUID as 32 hex digits without hyphens, so each run writes a
        ' value no earlier run has used, and the DELETE can find this row by it.
        Dim sTest_value As String = "Test" & System.Guid.NewGuid().ToString("N")
        Dim Local As udtLocals

        Local.Subr = "Database diagnostic level 05, part 04"
        Local.Status = enumStatus.Null_
        Local.Step_ = "Test write, to check that all fields are there"
        frmMain.txtDiagnostic_result_append("Check all fields... ")

        Local.Step_ = "Sql build insert"  ' 'INSERT INTO' and all fields and values
        sSQL1 = "INSERT INTO [" & tDb.Table_name & "] (" & vbCr
        For ii = 1 To tTable_var.Length
            If uApp.Debug Then
                Local.Msg = tTable_var.Field_name(ii)
            End If
            If (tTable_var.Field_type(ii) = "Autoincrement") Then
                Local.Step_ = "Skip Autoincrement"
            Else
                sSQL1 &= tDb.Indent & "[" & tTable_var.Field_name(ii) & "]"
            End If
            ' A comma follows every field except the last and any Autoincrement field. Example
            ' with Id (Autoincrement), Name (Text), Amount (Decimal) gives "[Name], " then
            ' "[Amount]".
            If (ii <> tTable_var.Length And tTable_var.Field_type(ii) <> "Autoincrement") Then
                sSQL1 &= ", " & vbCr
            End If
            ' The test field's type is kept for the DELETE, which matches on the value written to it.
            ' Only Text is accepted here; any other type stops the check before anything runs.
            If tTable_var.Field_name(ii) = tTest_field Then
                sDef_value = tTable_var.Field_type(ii)
                If sDef_value <> "Text" Then
                    System.Diagnostics.Debugger.Break()
                    Local.Continue_ = enumBoolean_extended.False_ : Local.Error_count += 1 : Local.Status = enumStatus.Failed : Local.Success = enumBoolean_extended.False_ : uApp.Terminating += 1
                    GoTo Finished
                End If
            End If
        Next
        ' The column list is closed here and the value list is opened; the second loop appends the
        ' values and the final ")".
        sSQL1 &= vbCr & ") VALUES (" & vbCr

        For ii = 1 To tTable_var.Length
            If uApp.Debug Then
                Local.Msg = tTable_var.Field_type(ii)
            End If
            ' Placeholders by type: Bit gets True, the numeric types get 1, Text gets 'Test' or
            ' the unique value for the test field, Date gets a fixed literal and Time gets the
            ' current time.
            Select Case tTable_var.Field_type(ii)
                Case "Autoincrement"

                Case "Bit"
                    sSQL1 &= tDb.Indent & "True"

                Case "Decimal", "Integer", "Single", "Short"
                    sSQL1 &= tDb.Indent & "1"

                Case "Text", "VARCHAR(MAX)"
                    If tTable_var.Field_name(ii) = tTest_field Then
                        sSQL1 &= tDb.Indent & "'" & sTest_value & "'"
                    Else
                        sSQL1 &= tDb.Indent & "'Test'"
                    End If

                Case "Date"
                    ' Concatenating the date literal converts it to text, so its written form
                    ' follows the current culture settings.
                    sSQL1 &= tDb.Indent & "'" & #1/1/1904# & "'"
                Case "Time"
                    ' TimeString is the current system time as text, quoted like a string value.
                    sSQL1 &= tDb.Indent & "'" & TimeString & "'"

                Case Else
                    Local.Msg = tTable_var.Field_type(ii)
                    System.Diagnostics.Debugger.Break()

            End Select
            ' After the last field the value list is closed whatever its type; otherwise a comma
            ' follows only non-Autoincrement values, keeping the count in step with the column
            ' list.
            If ii = tTable_var.Length Then
                sSQL1 &= ")"
            Else
                If tTable_var.Field_type(ii) <> "Autoincrement" Then
                    sSQL1 &= ", " & vbCr
                End If
            End If
        Next

        Local.Step_ = "Sql build delete"
        ' sDef_value was set by the first loop when the test field was found; if no field matched,
        ' it is still empty and falls to Case Else below.
        sSQL2 = "DELETE FROM " & tDb.Table_name & " WHERE " & tTest_field & "="
        If uApp.Debug Then
            Local.Msg = (tTest_field.GetTypeCode).ToString
        End If
        Select Case sDef_value
            Case "Autoincrement"
                System.Diagnostics.Debugger.Break()
            Case "Text", "VARCHAR(MAX)"
                sSQL2 &= "'" & sTest_value & "'"
            Case Else
                System.Diagnostics.Debugger.Break()
        End Select

        Local.Step_ = "Call Sql write"
        ' Both statements go to Sql_write together before either is run.
        Sql_write(sSQL1 & vbCr & sSQL2)

        uOp.Success = False
        tDb.Rows_affected = -1
        ' The connection is opened only when needed and is closed again once both statements have
        ' run.
        If tDb.Conn.State <> ConnectionState.Open Then tDb.Conn.Open()

        Local.Step_ = "Check " & tDb.Table_name
        tDb.Cmd_str = sSQL1
        tDb.Cmd.CommandText = tDb.Cmd_str
        ' The message below is written only once the database has accepted an INSERT naming every
        ' listed column.
        tDb.Cmd.ExecuteNonQuery()
        Local.Step_ = "INSERT INTO table with all fields works"
        frmMain.txtDiagnostic_result_append("All fields exist." & vbCrLf)

        tDb.Cmd_str = sSQL2
        tDb.Cmd.CommandText = tDb.Cmd_str
        ' The DELETE runs only after the INSERT has gone through, and it removes every row whose
        ' test field holds the value written by this check.
        tDb.Cmd.ExecuteNonQuery()
        Local.Step_ = "DELETE FROM table with all fields works"

        tDb.Conn.Close()
        ' Clearing the command text leaves no statement on the shared command for the next caller.
        tDb.Cmd_str = ""
        tDb.Cmd.CommandText = tDb.Cmd_str

' Both normal completion and the early exit on a non-Text test field arrive here, and
' Error_process receives whatever status Local holds.
Finished:
        Error_process(Local)
        uOp.Subr = ""

    End Sub

#End Region
#Region "Database - Upgrade"

    ''' <summary>
    ''' With no tField, issues one ALTER TABLE ADD per field through Database_general and stops at
    ''' the first failure; with tField, takes that field's type from the same position in Field_type
    ''' and delegates to Database_upgrade_insert_one. The outcome is left in uOp.Success.
    ''' </summary>
    Private Sub Database_upgrade_insert(ByRef tDb As udtDatabase_oledb, ByVal tTable_var As udtMemory_fields, Optional ByVal tField As String = "")
        '  Precondition: None.
        'Postconditions: None.
        Dim ii As Short
        Dim sType As String = ""
        Dim Local As udtLocals
        Dim Search As udtSearch

        Local.Subr = "Database upgrade insert"

        ' Table_name is reset from this copy before each ALTER, so every column is added to the
        ' table the call began with.
        Dim sTable As String = tDb.Table_name

        If tField = "" Then
            For ii = 1 To tTable_var.Length
                tDb.Table_name = sTable
                Local.Step_ = Replace(Replace("Insert field " & tTable_var.Field_name(ii), "[", ""), "]", "")

                Local.Step_ = "Sql build alter"
                tDb.Cmd_str = "ALTER TABLE " & tDb.Table_name & " ADD [" & tTable_var.Field_name(ii) & "] " & tTable_var.Field_type(ii)
                ' Id is made the primary key whether its name is written with or without brackets.
                If tTable_var.Field_name(ii) = "Id" Or tTable_var.Field_name(ii) = "[Id]" Then
                    tDb.Cmd_str &= " NOT NULL PRIMARY KEY"
                End If

                Local.Step_ = "Call Database general"
                Database_general(tDb)

                If uOp.Success Then
                    Search.Keyword &= tTable_var.Field_name(ii) & ", "
                    frmMain.txtDiagnostic_result_append("Added field '" & tTable_var.Field_name(ii) & "'. ")
                Else
                    System.Diagnostics.Debugger.Break()
                    Local.Error_count += 1 : Local.Status = enumStatus.Failed : Local.Success = enumBoolean_extended.False_
                    GoTo Finished
                End If
            Next
        Else
            sType = ""
            ' tField must appear in Field_name, because its position there is the index used to
            ' read Field_type.
            sType = tTable_var.Field_type(Array.IndexOf(tTable_var.Field_name, tField))
            Local.Step_ = "Call Database upgrade insert one"
            Database_upgrade_insert_one(tDb, tField, sType)

            ' Any of these counts as failure: no event recorded, no success reported, a nonzero
            ' error number, or termination pending.
            If uOp.Event_ = "" Or Not uOp.Success Or Not uError.Number = 0 Or uApp.Terminating > 0 Then
                System.Diagnostics.Debugger.Break()
                Local.Error_count += 1 : Local.Status = enumStatus.Failed : Local.Success = enumBoolean_extended.False_
            Else
                uOp.Success = False
            End If
        End If
Finished:
        Error_process(Local)
        ' Success_check settles Local.Success, and the block below copies it into uOp.Success for
        ' the caller.
        Success_check(Local, True)
        uOp.Subr = ""

        If Local.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' Adds one column through Sql_builder_alter_one. On success it increments tDb.Upgrade_counter,
    ''' which reaches the caller because tDb is ByRef and which Diagnostic_all_tables reads to see
    ''' whether anything changed.
    ''' </summary>
    Private Sub Database_upgrade_insert_one(ByRef tDb As udtDatabase_oledb, ByVal tField As String, ByVal tType As String)
        '  Precondition: None.
        'Postconditions: None.
        Dim Local As udtLocals

        Local.Subr = "Database upgrade insert one"

        Local.Step_ = "Insert field " & tField & " into " & tDb.Table_name
        Sql_builder_alter_one(tDb, tField, tType)

        If uOp.Success Then
            tDb.Upgrade_counter += 1

            frmMain.txtDiagnostic_result_append(vbCrLf & "Added field '" & tField & "'. ")
            uOp.Success = True
        Else
            System.Diagnostics.Debugger.Break()
            Local.Error_count += 1 : Local.Status = enumStatus.Failed : Local.Success = enumBoolean_extended.False_
            uOp.Success = False
        End If

        uOp.Subr = ""
    End Sub

#End Region

    ''' <summary>
    ''' Runs Database_diagnostic_level_05 on one database file. When started on the main memory
    ''' database, it then calls itself for each further file in a fixed chain, and each nested call
    ''' passes an explicit path. The All_tables_done flag stops repeated runs once the chain has
    ''' finished.
    ''' </summary>
    Public Sub Diagnostic_all_tables(Optional ByVal tDatabase As String = "")
        'Description: Decide whether to create a new or upgrade an existing table.
        'Preconditions: None.
        'Postconditions: None.
        Const PROGRESS_STEPS As Integer = 135

        Dim bUpgraded As Boolean = False

        Dim Locals As udtLocals
        Dim Database As udtDatabase_oledb
        Dim File As udtFile

        Locals.Subr = "Diagnostic all tables"

        Locals.Status = enumStatus.Initiation
        Locals.Step_ = "Validity testing"

        If uOp.Diagnostics.All_tables_done Then
            System.Diagnostics.Debugger.Break()
            Locals.Action = enumActions.Skip

            GoTo Finished
        Else

            Log_write(Locals, 0, False)
            uOp.Subr = Locals.Subr
            uOp.Success = False

            Locals.Success = enumBoolean_extended.Null_

            ' The progress total grows once per call, nested calls included.
            uApp.Progressbar_steps_total += PROGRESS_STEPS
            frmMain.Statuslabel1_set("Running system wide memory diagnostic tests.", uApp.Colours.Alert, FontStyle.Bold)

            Locals.Status = enumStatus.Null_
            Locals.Step_ = "Main start"

            uOp.Diagnostics.All_tables_in_progress = True
            If tDatabase = "" Then
                tDatabase = uMemory.Database_loc
            End If
            ' An empty or missing path jumps straight to Finished, so Error_process is skipped.
            If tDatabase = "" Or Not System.IO.File.Exists(tDatabase) Then GoTo Finished

            Database.Database_loc = tDatabase

            ' Database_instantiate runs only while no connection string is set.
            If Database.Conn_str = "" Then
                Locals.Step_ = "Call Database instantiate"
                Database_instantiate(Database)
                If uOp.Event_ = "" Or Not uOp.Success Or Not uError.Number = 0 Or uApp.Terminating > 0 Then
                    System.Diagnostics.Debugger.Break()
                    Locals.Error_count += 1 : Locals.Status = enumStatus.Failed : Locals.Success = enumBoolean_extended.False_
                    GoTo Catches
                Else
                    uOp.Success = False
                End If
            End If

            Database.Upgrade_table_name = "All"

            Locals.Step_ = "Call Database diagnostic level 05"
            Database_diagnostic_level_05(Database)

            uOp.Success = False
            If Database.Upgrade_counter > 0 Then bUpgraded = True

            File.File_full_name = tDatabase
            ' A nested call never receives uMemory.Database_loc, so it takes the final Else and
            ' sets All_tables_done to True. This level therefore sets the flags back after each
            ' nested call, so that the next call is not skipped by the guard at the top.
            If tDatabase = uMemory.Database_loc Then
                tDatabase = uMemory_ProgFiles.Database_loc
                If Not tDatabase = "" Then Diagnostic_all_tables(tDatabase)
                uOp.Diagnostics.All_tables_in_progress = True
                uOp.Diagnostics.All_tables_done = False
                uOp.Success = False

                If tDatabase = uMemory_ProgFiles.Database_loc Then
                    tDatabase = uOBTELIO.Resources_path & "\OBTELIO_memory_populated_password.mdb"
                    If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                    Diagnostic_all_tables(tDatabase)
                    uOp.Diagnostics.All_tables_in_progress = True
                    uOp.Diagnostics.All_tables_done = False
                    uOp.Success = False

                    If tDatabase = uOBTELIO.Resources_path & "\OBTELIO_memory_populated_password.mdb" Then
                        tDatabase = uOBTELIO.Resources_path & "\OBTELIO_memory_populated_no_password.mdb"
                        Diagnostic_all_tables(tDatabase)
                        uOp.Diagnostics.All_tables_in_progress = True
                        uOp.Diagnostics.All_tables_done = False
                        uOp.Success = False

                        If tDatabase = uOBTELIO.Resources_path & "\OBTELIO_memory_populated_no_password.mdb" Then
                            ' The last two files are checked only on development or testing
                            ' machines; otherwise the chain ends and is marked done here.
                            If uMachine.Development_machine Or uMachine.Testing_machine Then
                                tDatabase = uOBTELIO.Development_path & "\Dept 11A-2, Application development\0 Programme files shared\Resources\OBTELIO_memory_populated_no_password.mdb"
                                Diagnostic_all_tables(tDatabase)
                                uOp.Diagnostics.All_tables_in_progress = True
                                uOp.Diagnostics.All_tables_done = False
                                uOp.Success = False

                                If tDatabase = uOBTELIO.Development_path & "\Dept 11A-2, Application development\0 Programme files shared\Resources\OBTELIO_memory_populated_no_password.mdb" Then
                                    tDatabase = uOBTELIO.Development_path & "\Dept 11A-2, Application development\0 Programme files shared\Resources\OBTELIO_memory_populated_password.mdb"
                                    ' The flags are not reset after this last call, so the nested
                                    ' call's own Else leaves done True and in progress False.
                                    Diagnostic_all_tables(tDatabase)
                                    uOp.Success = False
                                End If
                            Else
                                uOp.Diagnostics.All_tables_in_progress = False
                                uOp.Diagnostics.All_tables_done = True
                            End If
                        End If
                    Else
                        uOp.Diagnostics.All_tables_in_progress = False
                        uOp.Diagnostics.All_tables_done = True
                    End If
                Else
                    uOp.Diagnostics.All_tables_in_progress = False
                    uOp.Diagnostics.All_tables_done = True
                End If
            Else
                uOp.Diagnostics.All_tables_in_progress = False
                uOp.Diagnostics.All_tables_done = True
            End If
        End If

' Reached by fall-through as well, so Error_process runs on every path except the early jumps to
' Finished.
Catches:
        Error_process(Locals)

Finished:
        Success_check(Locals, True)
        Log_write(Locals, 0, False)
        uOp.Success = False

        Database.Upgrade_table_name = ""

        If Locals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

    ''' <summary>
    ''' Renames Preference.Currency_sign to Currency_symbol through Data_fix_field_rename. It sets
    ''' tUpgraded to True whenever the rename reports success, and shows the failure on the status
    ''' label otherwise.
    ''' </summary>
    Public Sub Data_fix_currency_sign_to_currency_symbol(ByRef tUpgraded As Boolean)
        'Preconditions: None.
        'Postconditions: None.
        Dim Locals As New udtLocals

        Locals.Subr = "Data fix currency_sign to currency_symbol"

        Locals.Status = enumStatus.Initiation
        Log_write(Locals, 0, False)
        ' Called_from gets fixed text here, while Data_fix_currency_to_currency_ records the
        ' caller's uOp.Subr instead.
        uOp.Called_from = "Data fix"

        Locals.Status = enumStatus.Null_
        Locals.Step_ = "Call Data fix field rename"

        Data_fix_field_rename("Preference", "Currency_sign", "Currency_symbol", "Text", tUpgraded)

        uOp.Subr = Locals.Subr
        ' On failure only Status is set to Failed, and Success_check derives Local.Success from
        ' it.
        If uOp.Event_ = "" Or Not uOp.Success Or Not uError.Number = 0 Then
            System.Diagnostics.Debugger.Break()
            Locals.Status = enumStatus.Failed
        Else
            tUpgraded = True
        End If

        Success_check(Locals, True)
        Log_write(Locals, 0, False)
        uOp.Subr = ""
        If Locals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(Locals.Subr)
        End If

    End Sub

    ''' <summary>
    ''' Renames Preference.Currency to Currency_ the same way as the currency sign fix, but it also
    ''' records the caller and calls Error_clear before the rename.
    ''' </summary>
    Public Sub Data_fix_currency_to_currency_(ByRef tUpgraded As Boolean)
        'Preconditions: None.
        'Postconditions: None.
        Dim Locals As New udtLocals

        Locals.Subr = "Data fix Currency to Currency_"

        Locals.Status = enumStatus.Initiation
        Log_write(Locals, 0, False)
        ' The caller's name must be read before uOp.Subr is overwritten just below.
        uOp.Called_from = uOp.Subr
        Error_clear(Locals, False)
        uOp.Subr = Locals.Subr

        Locals.Status = enumStatus.Null_
        Locals.Step_ = "Call Data fix field rename"

        Data_fix_field_rename("Preference", "Currency", "Currency_", "Text", tUpgraded)

        uOp.Subr = Locals.Subr
        If uOp.Event_ = "" Or Not uOp.Success Or Not uError.Number = 0 Then
            System.Diagnostics.Debugger.Break()
            ' Here failure sets Local.Success directly rather than Status, before Success_check
            ' runs.
            Locals.Success = enumBoolean_extended.False_
        Else
            tUpgraded = True
        End If

        Success_check(Locals, True)
        Log_write(Locals, 0, False)
        uOp.Subr = ""
        If Locals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(Locals.Subr)
        End If

    End Sub

#End Region

End Module
