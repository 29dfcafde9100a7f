' Creates, opens and describes the Access memory database kept in the user's profile folder.
' Memory_create copies a populated database into place, then Memory_instantiate points uMemory at
' the profile copy and opens it through Database_instantiate, which builds the OLE DB connection
' string, optional password and command; tDb_point_to_uMemory_fn opens another handle on the same
' file. Each sub returns its result through the shared uOp.Success flag, which it sets last from
' Locals.Success and which callers reset to False once read, while uOp.Subr and uOp.Called_from
' name the active step. Memory_define_Log fills the 1-based field list that Database_table_create
' turns into CREATE TABLE.
Partial Module Database_common
    Public Const cDatabase_common_version As Date = #2/13/2022#

    ''' <summary>
    ''' Copies the memory database into the profile folder if needed, then instantiates it. The copy
    ''' step sets tChanged to True whenever a file is actually copied and nothing here resets it, so
    ''' the caller must start it at False.
    ''' </summary>
    Public Sub Memory_create(ByRef tChanged As Boolean)

        Dim Locals As New udtLocals : With Locals
            .Subr = "Memory create"
            .Status = enumStatus.Initiation : Log_write(Locals, 0, False)
        End With

        uOp.Success = False
        Locals.Success = enumBoolean_extended.Null_

        frmMain.Statuslabel1_set(Locals.Subr & ".", False)
        ' Adds one step to the progress bar total before the calls to
        ' ToolStripProgressBar1_set(True); the copy sub adds three more of its own.
        uApp.Progressbar_steps_total += 1
        frmMain.txtDiagnostic_result_append(Locals.Subr & ": check memory.")

        Locals.Status = enumStatus.Null_

        Locals.Step_ = "Call uMemory copy from progfiles"
        uMemory_copy_from_progfiles(tChanged)

        ' The copy sub clears uOp.Subr before returning, so this sub's name is restored before
        ' failure is judged and logged.
        uOp.Subr = Locals.Subr

        ' A step counts as failed when it left uOp.Event_ empty or uOp.Success False; on success
        ' the flag is reset so the next call starts from False.
        If uOp.Event_ = "" Or Not uOp.Success Then
            Stop : Locals.Error_count += 1
            Locals.Error_description = Locals.Step_ & " failed."
            Locals.Status = enumStatus.Failed
            Locals.Success = enumBoolean_extended.False_

        Else
            uOp.Success = False

            Locals.Step_ = "Call Memory instantiate"
            Memory_instantiate()

            uOp.Subr = Locals.Subr

            If uOp.Event_ = "" Or Not uOp.Success Then
                Stop : Locals.Error_count += 1
                Locals.Error_description = Locals.Step_ & " failed."
                Locals.Status = enumStatus.Failed
                Locals.Success = enumBoolean_extended.False_

            Else
                uOp.Success = False

            End If
        End If

        Error_process(Locals)

        ' Both called subs set uOp.Called_from to their own names, so it is cleared here to leave
        ' no stale value for later callers.
        uOp.Called_from = ""
        Success_check(Locals, True)

        With Locals
            Log_write(Locals, 0, False)

            uOp.Success = False
        End With

        frmMain.ToolStripProgressBar1_set(True)

        uOp.Subr = ""

        ' Publishes the result to the caller through uOp.Success, which is True only when
        ' Locals.Success ended as True_.
        If Locals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False

    End Sub

    ''' <summary>
    ''' Makes sure two files exist: on development and testing machines, the password-protected
    ''' populated database in the resources folder, then on every machine the working copy
    ''' OBTELIO_memory.mdb in the profile folder. Existing files are never overwritten, and tChanged
    ''' becomes True after each successful copy.
    ''' </summary>
    Private Sub uMemory_copy_from_progfiles(ByRef tChanged As Boolean)

        Dim tFile As New udtFile
        Dim tError_number As Decimal
        Dim Locals As New udtLocals : With Locals
            .Subr = "uMemory copy from progfiles"
        End With
        uOp.Subr = Locals.Subr
        uOp.Called_from = Locals.Subr

        uApp.Progressbar_steps_total += 3

        Locals.Step_ = "Main start"

        ' Steps 1 and 2 run only on development and testing machines, which fetch the resources
        ' copy from a shared folder; a testing machine takes it from under uUser.My_dox instead of
        ' uOBTELIO.Development_path.
        If uMachine.Development_machine Or uMachine.Testing_machine Then
            With tFile
                .File_name = "OBTELIO_memory_populated_password.mdb"
                .File_full_name = uOBTELIO.Resources_path & "\" & .File_name
                Locals.Step_ = "Check exists 1, " & .File_full_name
                ' Dir returns an empty string when no file matches, so this branch runs only when
                ' the resources copy is absent.
                If Dir(.File_full_name) = "" Then
                    .Copy_source = uOBTELIO.Development_path & "\Dept 11A-2, Application development\0 Programme files shared\Resources\" & .File_name
                    If uMachine.Testing_machine Then
                        .Copy_source = uUser.My_dox & "\Dept 11A-2, Application development\0 Programme files shared\Resources\" & .File_name
                    End If
                    If Dir(.Copy_source) = "" Then
                        Stop

                    Else
                        .Copy_destination = uOBTELIO.Resources_path & "\" & .File_name
                        Locals.Step_ = "Copy OBTELIO_memory_populated_password.mdb from " & .Copy_source & " to " & .Copy_destination
                        If Dir(.Copy_destination) = "" Then
                            Try
                                FileCopy(.Copy_source, .Copy_destination) : tChanged = True
                            Catch ex As Exception
                                Stop
                                Locals.Error_description = ex.Message
                                uError.Message = .File_name & " could not be copied from" & vbNewLine
                                uError.Message &= uOBTELIO.Development_path & "\Dept 11A-2, Application development\0 Programme files shared\Resources to" & vbNewLine
                                uError.Message &= uOBTELIO.Resources_path & "." & vbNewLine
                                uError.Message &= "This is a non-critical error."
                                uDialogue.Dialogue_result = Msgbox_OBTELIO(uError.Message, enumAlert_types.Information, enumDialogue_types.Okay_only, frmMain.tabControl_main, enumDialogue_position.Top_left)
                                ' A failed copy is reported as non-critical and raises
                                ' uApp.Terminating only when no file exists at
                                ' uMemory.Database_loc either; the check at the end of this block
                                ' then jumps to Exit_sub.
                                If Dir(uMemory.Database_loc) = "" Then
                                    uApp.Terminating += 1
                                End If
                            End Try
                        End If
                    End If
                End If
            End With

            Success_check(Locals, False)
            Log_write(Locals, 0, False)

            Locals.Success = enumBoolean_extended.Null_

            frmMain.ToolStripProgressBar1_set(True)

            ' Clears the file record so step 3 starts from empty paths.
            With tFile
                .Copy_source = ""
                .Copy_destination = ""
                .File_name = ""
                .File_full_name = ""
            End With
            If uApp.Terminating > 0 Then GoTo Exit_sub

        Else
            Locals.Step_ = "Steps 1 and 2 skipped; not development machine or testing machine"
            Success_check(Locals, False)
            Log_write(Locals, 0, False)
            Locals.Success = enumBoolean_extended.Null_
        End If

        Locals.Success = enumBoolean_extended.Null_

        With tFile
            .File_full_name = uOBTELIO.Profile_path & "\OBTELIO_memory.mdb"
            Locals.Step_ = "Check exists 3, " & .File_full_name
            ' Step 3 copies the profile file only when it is missing. The source is tried in
            ' order: the no-password populated database (on development or testing machines, or
            ' wherever that file exists), then the password-protected resources copy, and
            ' uMemory.Use_password records which of the two was chosen.
            If Dir(.File_full_name) = "" Then
                .Copy_source = uOBTELIO.Resources_path & "\OBTELIO_memory_populated_password.mdb"

                If uMachine.Development_machine Or uMachine.Testing_machine Or Dir(uOBTELIO.OBTELIO_memory_populated_no_password_loc) <> "" Then
                    Locals.Step_ = "No password"
                    ' With no My_dox path the sub returns success at once through Exit_sub_end,
                    ' skipping error processing, the final log entry and the progress bar step.
                    If uUser.My_dox = "" Then
                        Locals.Success = enumBoolean_extended.True_ : GoTo Exit_sub_end
                    End If
                    .Copy_source = uOBTELIO.OBTELIO_memory_populated_no_password_loc
                    uMemory.Use_password = enumBoolean_extended.False_
                    If Dir(.Copy_source) = "" Then
                        Stop
                        Locals.Error_count += 1
                        Locals.Status = enumStatus.Failed
                        Locals.Success = enumBoolean_extended.False_
                        ' A missing no-password file counts as an error, and the sub stops here
                        ' unless Locals.Continue_ is True_; when it goes on, the next check falls
                        ' back to the password copy.
                        If Locals.Continue_ <> enumBoolean_extended.True_ Then GoTo Exit_sub
                    End If
                End If

                If Dir(.Copy_source) = "" Then
                    .Copy_source = uOBTELIO.Resources_path & "\OBTELIO_memory_populated_password.mdb"
                    uMemory.Use_password = enumBoolean_extended.True_
                End If
                ' If neither source exists the profile copy cannot be made, so the sub fails.
                If Dir(.Copy_source) = "" Then
                    Stop
                    Locals.Error_count += 1
                    Locals.Success = enumBoolean_extended.False_
                    GoTo Exit_sub
                End If

                .Copy_destination = uOBTELIO.Profile_path & "\OBTELIO_memory.mdb"
                Locals.Step_ = "Copy OBTELIO_memory_populated from " & .Copy_source & " to " & .Copy_destination
                Try
                    FileCopy(.Copy_source, .Copy_destination)
                    tChanged = True
                Catch ex As Exception
                    uError.Description = ex.Message : Stop : Locals.Error_description = ex.Message : Locals.Error_count += 1
                    Locals.Success = enumBoolean_extended.False_
                    GoTo Exit_sub
                End Try
            End If
        End With

' Every failure path lands here: error processing runs first, then any error left in Err is
' captured, and it is also displayed unless the program is already terminating.
Exit_sub:

        Error_process(Locals)
        If Err.Number <> 0 Then
            Error_captured(Locals, False)

            If uApp.Terminating = 0 Then
                tError_number = Locals.Error_number
                Error_captured(Locals, True)
                Error_display(Locals)
            End If

        End If

        frmMain.ToolStripProgressBar1_set(True)

        Success_check(Locals, True)
        Log_write(Locals, 0, False)
        uOp.Success = False

Exit_sub_end:

        uOp.Subr = ""

        If Locals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False


    End Sub

    ''' <summary>
    ''' Builds an SQL CREATE TABLE statement from the 1-based field lists in tTable_def and runs it
    ''' through Database_general on tDb's command. For fields Id Autoincrement and User Text in
    ''' table Log, the text is CREATE TABLE Log ([Id] Autoincrement NOT NULL PRIMARY KEY, [User]
    ''' Text), with a vbCr after the opening bracket and after each comma.
    ''' </summary>
    Public Sub Database_table_create(ByRef tDb As udtDatabase_oledb, ByVal tTable_def As udtMemory_fields)

        Dim Locals As New udtLocals : With Locals
            .Subr = "Create table " & tTable_def.Table_name
        End With
        tDb.Table_name = tTable_def.Table_name
        uOp.Subr = Locals.Subr

        Locals.Step_ = "Main start"

        ' A caller that set uOp.Called_from to First run keeps that value, while any other value
        ' is replaced with this sub's name.
        If uOp.Called_from <> "First run" Then uOp.Called_from = Locals.Subr

        Locals.Step_ = "Create table"

        With tDb
            .Cmd_str = "CREATE TABLE " & tDb.Table_name & " (" & vbCr

            For lField_index As Short = 1 To tTable_def.Length

                ' Field names are bracketed, and a field named exactly Id becomes the non-null
                ' primary key wherever it sits in the list.
                .Cmd_str &= "[" & tTable_def.Field_name(lField_index) & "] " & tTable_def.Field_type(lField_index)

                If tTable_def.Field_name(lField_index) = "Id" Then
                    .Cmd_str &= " NOT NULL PRIMARY KEY"
                End If

                If lField_index = tTable_def.Length Then
                    .Cmd_str &= ")"
                Else
                    .Cmd_str &= ", " & vbCr
                End If
            Next
        End With

        Database_general(tDb)

        ' A failure whose uOp.Result contains already exists. is not counted as an error, so
        ' calling this for a table that is present does no harm; Upgrade_counter is incremented
        ' either way.
        If Not uOp.Success Then
            If InStr(uOp.Result, "already exists.") = 0 Then Stop : Locals.Error_count += 1 : Locals.Status = enumStatus.Failed : Locals.Success = enumBoolean_extended.False_
        End If

        uOp.Success = False

        tDb.Upgrade_counter += 1

        Success_check(Locals, True)
        Log_write(Locals, 0, False)
        uOp.Subr = Locals.Subr

        uOp.Called_from = ""
        uOp.Subr = ""
        If Locals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False : frmMain.Statuslabel1_failed(Locals.Subr)

    End Sub

    ''' <summary>
    ''' Prepares tDb for use. It checks the file and creates the memory database when the file is
    ''' missing, then builds the connection string, the connection and a text command. The
    ''' connection is only constructed here, not opened.
    ''' </summary>
    Public Sub Database_instantiate(ByRef tDb As udtDatabase_oledb)

        Dim Locals As New udtLocals : With Locals
            .Subr = "Database instantiate"
            .Status = enumStatus.Initiation
        End With

        ' Calls from Log write memory skip both log entries of this sub.
        If uOp.Called_from = "Log write memory" Then

        Else
            Log_write(Locals, 0, True)
            uOp.Success = False
        End If

        uOp.Success = False
        Locals.Status = enumStatus.Null_

        Locals.Step_ = "Main start"

        ' An empty location is an error. The value Off only halts in the debugger and leaves
        ' Locals.Success unset, and neither case builds a connection.
        If tDb.Database_loc = "" Then
            Sound_alert(False)
            Stop
            Locals.Error_count += 1
            Locals.Status = enumStatus.Failed
            Locals.Success = enumBoolean_extended.False_

        ElseIf tDb.Database_loc = "Off" Then
            Stop

        Else
            Locals.Step_ = "Instantiate database " & tDb.Database_loc
            ' A missing file triggers Memory_create, which copies the memory database into the
            ' profile folder whatever file tDb names; failure or termination ends the sub without
            ' building a connection.
            If Dir(tDb.Database_loc) = "" Then
                Stop
                Locals.Step_ = "Call Memory create"
                Dim tChanged As Boolean = False
                Memory_create(tChanged)
                If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                    Stop
                    Locals.Error_count += 1
                    Locals.Status = enumStatus.Failed
                    Locals.Success = enumBoolean_extended.False_
                    GoTo Exit_sub
                Else
                    uOp.Success = False
                End If
            End If

            With tDb
                .Indent = Space(8)

                Locals.Step_ = "Set tDb.Conn_str"
                ' The provider is chosen by extension, ignoring case. Data.MDB ends in .mdb and
                ' gets the Jet 4.0 provider and Database_version 11, a name ending in .accdb gets
                ' ACE 12.0 and version 12, and any other ending fails.
                If LCase(Right(tDb.Database_loc, 4)) = ".mdb" Then
                    .Database_version = 11
                    .Conn_str = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & tDb.Database_loc
                ElseIf LCase(Right(tDb.Database_loc, 6)) = ".accdb" Then
                    .Conn_str = "Provider=Microsoft.ACE.OLEDB.12.0; Data Source=" & tDb.Database_loc
                    .Database_version = 12
                Else
                    Stop
                    Locals.Error_count += 1
                    Locals.Status = enumStatus.Failed
                    Locals.Success = enumBoolean_extended.False_
                    GoTo Exit_sub
                End If

                Locals.Step_ = "Set tDb.Use_password"
                ' On a development machine the password is switched on only for the
                ' password-protected populated file, a testing machine keeps whatever Use_password
                ' already holds, and every other machine always uses it; nothing here switches it
                ' off.
                If uMachine.Development_machine Then
                    If InStr(tDb.Database_loc, "OBTELIO_memory_populated_password.mdb") > 0 Then
                        .Use_password = enumBoolean_extended.True_
                    End If
                ElseIf Not uMachine.Testing_machine Then
                    .Use_password = enumBoolean_extended.True_
                End If
                If .Use_password = enumBoolean_extended.True_ Then
                    ' The password comes from clsEncrypt and is appended as a Jet OLEDB property
                    ' after the Data Source part.
                    .Conn_str &= ";Jet OLEDB:Database Password=" & clsEncrypt.Encrypt_OBTELIO_fn()
                End If

                Locals.Step_ = "Set tDb.Conn"
                .Conn = New OleDb.OleDbConnection(.Conn_str)

                Locals.Step_ = "Set tDb.Cmd"
                .Cmd = New OleDb.OleDbCommand

                Locals.Step_ = "Set tDb.Cmd.Connection"
                .Cmd.Connection = .Conn

                Locals.Step_ = "Set tDb.Cmd.CommandType"
                .Cmd.CommandType = CommandType.Text


            End With

        End If

Exit_sub:

        Error_process(Locals)

        Success_check(Locals, True)

        If uOp.Called_from <> "Log write memory" Then
            Log_write(Locals, 0, False)
            uOp.Success = False
        End If

        uOp.Subr = ""

        If Locals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False


    End Sub

    ''' <summary>
    ''' Finds the profile copy of the memory database. When it is absent this runs First_run to
    ''' create it; otherwise it instantiates uMemory and marks it initialised. In both cases it then
    ''' instantiates the local database through Database_.Database_instantiate_local.
    ''' </summary>
    Public Sub Memory_instantiate()

        Dim Locals As New udtLocals : With Locals
            .Subr = "Memory instantiate"
            .Status = enumStatus.Initiation
        End With

        Log_write(Locals, 0, True)

        ' The guard reads the shared uOp and uApp state as it stands after the opening Log_write,
        ' so it depends on what earlier calls left there.
        If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
            Stop
            Locals.Error_count += 1
            Locals.Status = enumStatus.Failed
            Locals.Success = enumBoolean_extended.False_

        Else
            uOp.Success = False

            uOp.Called_from = Locals.Subr
            Locals.Status = enumStatus.Null_

            Locals.Step_ = "Main start"

            uMemory.Database_loc = uOBTELIO.Profile_path & "\OBTELIO_memory.mdb"
            If Dir(uMemory.Database_loc) = "" Then
                ' During a first run already in progress the missing file is expected: Continue_
                ' is set and the sub jumps past Error_process and the local database step straight
                ' to the success check.
                If uApp.First_run_in_progress Then Locals.Continue_ = enumBoolean_extended.True_ : GoTo Exit_sub_check

                Locals.Step_ = "Call First run"
                First_run()
                ' First_run must leave a file at uMemory.Database_loc, or the sub fails before the
                ' local database step; on this path uMemory is not instantiated and Initialised is
                ' not set.
                If Dir(uMemory.Database_loc) = "" Then
                    Stop
                    Locals.Error_count += 1
                    Locals.Status = enumStatus.Failed
                    Locals.Success = enumBoolean_extended.False_
                    GoTo Exit_sub
                End If

            Else
                Locals.Step_ = "Call Database instantiate(uMemory)"
                Database_instantiate(uMemory)
                If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Stop
                    Locals.Error_count += 1
                    Locals.Status = enumStatus.Failed
                    Locals.Success = enumBoolean_extended.False_
                    GoTo Exit_sub
                Else
                    uOp.Success = False
                End If
                ' Initialised is set only on this path, after a successful Database_instantiate.
                uMemory.Initialised = True
            End If

            Locals.Step_ = "Call Database instantiate local"

            Database_.Database_instantiate_local()

            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                Locals.Error_count += 1
                Locals.Status = enumStatus.Failed
                Locals.Success = enumBoolean_extended.False_
            Else
                uOp.Success = False
            End If
        End If

Exit_sub:

        Error_process(Locals)

Exit_sub_check:

        Success_check(Locals, True)
        Log_write(Locals, 0, False)
        uOp.Success = False

        frmMain.Statuslabel1_set("", False)

        uOp.Subr = ""

        If Locals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False


    End Sub

    ''' <summary>
    ''' Gives tDb its own connection and command on the memory database file by copying uMemory's
    ''' location and password setting, then instantiating it. An empty Database_loc is not Nothing
    ''' and passes the first check, but Database_instantiate then rejects it as an empty location.
    ''' </summary>
    Public Sub tDb_point_to_uMemory_fn(ByRef tDb As udtDatabase_oledb)

        Dim Locals As New udtLocals : With Locals
            .Subr = "tDb point to uMemory"
            .Status = enumStatus.Initiation
        End With

        If uMemory.Database_loc Is Nothing Then
            Stop

            Locals.Error_count += 1
            Locals.Status = enumStatus.Failed
            Locals.Success = enumBoolean_extended.False_

        Else
            uOp.Success = False

            Locals.Status = enumStatus.Null_

            Locals.Step_ = "Main start"

            tDb.Database_loc = uMemory.Database_loc
            tDb.Use_password = uMemory.Use_password

            Database_instantiate(tDb)

            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Then

                Stop : Locals.Error_count += 1
                Locals.Status = enumStatus.Failed
                Locals.Success = enumBoolean_extended.False_

            Else

            End If
        End If

        Error_process(Locals)
        Success_check(Locals, True)
        uOp.Subr = ""
        If Locals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False


    End Sub

    ''' <summary>
    ''' Fills uDef_Log with the Log table layout: 20 fields in slots 1 to 20 with slot 0 unused,
    ''' which matches the 1 To Length loop in Database_table_create. Test_field names User, the type
    ''' strings go straight into CREATE TABLE, and Id in slot 1 becomes the primary key there.
    ''' </summary>
    Public Sub Memory_define_Log()

        With uDef_Log
            .Table_name = uTables.Log

            uOp.Subr = "Memory define " & .Table_name

            .Test_field = "User"

            .Length = 20

            ' All five arrays are sized alike so any field index is valid in each of them; only
            ' names and types are filled here.
            ReDim .Field_name(.Length)
            ReDim .Field_type(.Length)
            ReDim .Field_value(.Length)
            ReDim .Condition_operator(.Length)
            ReDim .Condition_value(.Length)

            .Field_name(1) = "Id"
            .Field_type(1) = "Autoincrement"
            .Field_name(2) = "Date_"
            .Field_type(2) = "Date"
            .Field_name(3) = "Time_"
            .Field_type(3) = "Time"
            .Field_name(4) = "Computer_name"
            .Field_type(4) = "Text"
            .Field_name(5) = "Application"
            .Field_type(5) = "Text"
            .Field_name(6) = "Corporation"
            .Field_type(6) = "Text"
            .Field_name(7) = "Branch"
            .Field_type(7) = "Text"
            .Field_name(8) = "User"
            .Field_type(8) = "Text"
            .Field_name(9) = "Event_"
            .Field_type(9) = "Text"
            .Field_name(10) = "Subr"
            .Field_type(10) = "Text"
            .Field_name(11) = "Step_"
            .Field_type(11) = "Text"
            .Field_name(12) = "OpenF"
            .Field_type(12) = "Text"
            .Field_name(13) = "Document"
            .Field_type(13) = "Text"
            .Field_name(14) = "Error_number"
            .Field_type(14) = "Integer"
            .Field_name(15) = "Error_description"
            .Field_type(15) = "Text"
            .Field_name(16) = "Error_extra"
            .Field_type(16) = "Text"
            .Field_name(17) = "Error_message"
            .Field_type(17) = "Text"
            .Field_name(18) = "Error_source"
            .Field_type(18) = "Text"
            .Field_name(19) = "Status"
            .Field_type(19) = "Text"
            .Field_name(20) = "Success"
            .Field_type(20) = "Bit"
        End With

        uOp.Subr = ""

    End Sub

End Module
