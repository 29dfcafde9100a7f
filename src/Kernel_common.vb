' Runs the program's start-up. Environment_determine steps through numbered stages that fill
' shared records such as uOBTELIO, uMachine, uApp and uUser, and logs and checks each result,
' while the helper procedures work out paths and machine type and read the motherboard serial
' through WMI. Progress is kept in uApp.Startup_sequence, which is raised to a stage's number only
' once that stage passes, so a later call resumes at the first unfinished stage. Called procedures
' report back through the shared uOp (Event_, Success) and uError, which the caller inspects and
' then resets. uOBTELIO_populate must run before uMachine_populate, because the second reads the
' config location and profile path that the first sets.
Imports System.Management

Partial Module Kernel_common
#Region "Declarations"
    Public Const cKernel_common_version As Date = #2/21/2022#
#End Region

#Region "APIs"
    ''' <summary>
    ''' Shell32's ShellExecute, done with the framework: opens the file through the desktop, and
    ''' gives back a value above 32 when it started.
    ''' </summary>
    Public Function ShellExecute(ByVal hwnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal pParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As IntPtr
        ' Path.Combine joins the directory and file name, or gives back the file name alone when
        ' the directory is empty, and backslashes are then turned into the platform separator. For
        ' example, "docs" and "a.txt" become "docs\a.txt" on Windows.
        Dim tFile As String = IO.Path.Combine(lpDirectory, lpFile).Replace("\"c, IO.Path.DirectorySeparatorChar)
        ' Process.Start returns Nothing when no new process was started, for instance when an
        ' existing process handles the file; that case gets 2, a value of 32 or less. A failed
        ' launch raises an exception here rather than returning a value.
        If Process.Start(New ProcessStartInfo(tFile) With {.UseShellExecute = True}) Is Nothing Then Return New IntPtr(2)
        ' 33 is the smallest value above 32, so callers that test the result against 32 read it as
        ' success.
        Return New IntPtr(33)
    End Function
#End Region

#Region "Variables"
    Private mModule As New Collection
    Public mSpeech As New Speech.Synthesis.SpeechSynthesizer
#End Region

    Public Sub Environment_determine()

#Region "Declarations"
        ' Holds this run's step text, status, success value and error details, and is handed to
        ' Log_write, Error_process, Error_captured and Success_check.
        Dim d As New udtLocals
#End Region

        d.Subr = "Detect environment"
        d.Status = EnumStatus.Initiation
        ' A runtime error in any stage jumps to the Error_suppressed handler, which chooses
        ' between retrying, skipping, closing and reporting.
        On Error GoTo Error_suppressed
        uOp.Subr = d.Subr
        uOp.Called_from = d.Subr
        uApp.Initialising = True

STARTUP_ORDER:
        d.Step_ = "Set variables"

        ' Each stage follows the same pattern: it runs only while the counter is below its number,
        ' and the counter is raised only at the stage's end. For example, a call that leaves at
        ' stage 10 leaves the counter at 9, so the next call skips stages 7 to 9 and runs
        ' uApp_populate again.
        If uApp.Startup_sequence < 7 Then
            d.Step_ = "Set uOBTELIO"

            uOBTELIO_populate()

            If uApp.Startup_sequence < 7 Then uApp.Startup_sequence = 7
        End If

        If uApp.Startup_sequence < 8 Then
            d.Step_ = "Set uMachine"

            uMachine_populate()

            If uApp.Startup_sequence < 8 Then uApp.Startup_sequence = 8
        End If

        If uApp.Startup_sequence < 9 Then
            d.Step_ = "Call Kernel local pre"

            Kernel_local_pre()
            ' A stage fails when the called procedure left uOp.Event_ empty, did not set
            ' uOp.Success, or the app is terminating. Unlike the later checks, this one does not
            ' look at uError.Number.
            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then 'although we need this here, it is dangerous because it could involve many things, like dir['s). Even such as when a PIN or password is needed. Therefore use procedures calling this __pre) and someimes __post procedures sparingly and keep an eye on errors and messages as a result. 
                Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_
                ' Only here does d.Continue_ decide the outcome: when it is True_, a failure is
                ' recorded in d, start-up goes on and the counter still advances to 9.
                If d.Continue_ <> EnumBoolean_extended.True_ Then GoTo Error_process
            End If
            ' uOp.Success is reset after every check, so a True left over from one stage cannot
            ' let the next stage pass unless that stage's procedure sets it again.
            uOp.Success = False

            If uApp.Startup_sequence < 9 Then uApp.Startup_sequence = 9
        End If

        If uApp.Startup_sequence < 10 Then
            d.Step_ = "Set uApp"

            uOp.Subr = d.Subr

            uApp_populate()

            ' When uApp_populate leaves a dialogue open, the procedure leaves at once without
            ' raising the counter to 10, so this stage runs again on the next call.
            If uDialogue.Active Then GoTo Exit_procedure
            If uApp.Startup_sequence < 10 Then uApp.Startup_sequence = 10
        End If

        If uApp.Startup_sequence < 11 Then
            d.Step_ = "Set table names"

            uTables_populate()

            If uApp.Startup_sequence < 11 Then uApp.Startup_sequence = 11
        End If

        If uApp.Startup_sequence < 12 Then
            d.Step_ = "Set uCrypt"

            uCrypt_populate()

            If uApp.Startup_sequence < 12 Then uApp.Startup_sequence = 12
        End If

        If uApp.Startup_sequence < 13 Then
            d.Step_ = "Set uUser"

            ' The user record is filled after the table names and crypt settings from stages 11
            ' and 12. Stage 16 below reads uUser.My_dox, which is set here.
            uUser_populate(0)

            If uApp.Startup_sequence < 13 Then uApp.Startup_sequence = 13
        End If

        If uApp.Startup_sequence < 14 Then
            d.Step_ = "Set uActive"

            uActive_populate()

            If uApp.Startup_sequence < 14 Then uApp.Startup_sequence = 14
        End If

        If uApp.Startup_sequence < 15 Then
            d.Step_ = "Set uCon_help"

            uCon_help_populate()

            If uApp.Startup_sequence < 15 Then uApp.Startup_sequence = 15
        End If

        d.Step_ = "Detect environment"

        If uApp.Startup_sequence < 16 Then
            d.Step_ = "Set operating system version dependants"

            Operating_system_detect()
            uOp.Subr = d.Subr
            If uDialogue.Active Then GoTo Exit_procedure
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_ : GoTo Error_process
            End If
            uOp.Success = False
            frmMain.Statuslabel1_set("", False)

            ' This must follow stage 13 because it reads uUser.My_dox. Development machines keep
            ' the fixed path set in uOBTELIO_populate.
            If uMachine.Development_machine Then
            Else
                uOBTELIO.Development_path = uUser.My_dox
            End If

            If uApp.Startup_sequence < 16 Then uApp.Startup_sequence = 16
        End If

        If uApp.Startup_sequence < 17 Then
            d.Step_ = "Start-up sequence begins"

            d.Success = EnumBoolean_extended.True_
            ' Writes the first log entry with d.Success True and d.Status still at Initiation; the
            ' entry for stage 19 is written after the status has been reset.
            Log_write(d, 0, False)
            If uDialogue.Active Then GoTo Exit_procedure
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_ : GoTo Error_process
            End If
            ' Returning d.Success to Null_ means later steps start neutral and only a failure or
            ' the next log entry changes it.
            d.Success = EnumBoolean_extended.Null_
            uOp.Success = False

            frmMain.Statuslabel1_set("", False)

            If uApp.Startup_sequence < 17 Then uApp.Startup_sequence = 17
        End If

        If uApp.Startup_sequence < 18 Then
            d.Step_ = "Memory instantiate"

            ' The memory store is set up before the stage 19 log entry and the installation and
            ' version checks that follow it.
            Memory_instantiate()
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_ : GoTo Error_process
            End If
            uOp.Success = False
            frmMain.Statuslabel1_set("", False)

            If uApp.Startup_sequence < 18 Then uApp.Startup_sequence = 18
        End If

        d.Status = EnumStatus.Null_ 'reset

        If uApp.Startup_sequence < 19 Then
            uOp.Called_from = d.Subr
            d.Step_ = "First Memory log entry"

            d.Success = EnumBoolean_extended.True_
            Log_write(d, 0, False)
            If uDialogue.Active Then GoTo Exit_procedure
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_ : GoTo Error_process
            End If
            d.Success = EnumBoolean_extended.Null_
            uOp.Subr = d.Subr
            uOp.Success = False
            frmMain.Statuslabel1_set("", False)

            If uApp.Startup_sequence < 19 Then uApp.Startup_sequence = 19
        End If

        If uApp.Startup_sequence < 20 Then
            d.Step_ = "Installed check"

            Installed_check()
            uOp.Subr = d.Subr
            If uDialogue.Active Then GoTo Exit_procedure
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_ : GoTo Error_process
            End If
            uOp.Success = False
            frmMain.Statuslabel1_set("", False)

            If uApp.Startup_sequence < 20 Then uApp.Startup_sequence = 20
        End If

        If uApp.Startup_sequence < 21 Then
            d.Step_ = "Call Version check"

            Version_check("")
            If uDialogue.Active Then GoTo Exit_procedure
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_ : GoTo Error_process
            End If
            uOp.Success = False
            frmMain.Statuslabel1_set("", False)

            If uApp.Startup_sequence < 21 Then uApp.Startup_sequence = 21
        End If


        d.Step_ = "Detect user settings and act on them"

        If uApp.Startup_sequence < 22 Then
            d.Step_ = "Call Preferences load"

            Preferences_load(False)
            If uDialogue.Active Then GoTo Exit_procedure
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_ : GoTo Error_process
            End If
            uOp.Success = False

            ' This runs after Preferences_load, so on a first run the loaded value is overridden
            ' with a maximised start and the preferences are flagged as changed.
            If uApp.First_run_in_progress Then
                uUser.Start_maximised = True
                uUser.Preferences_changed = True
            End If

            ' First_run is called only while the completion date still equals the fixed value
            ' compared here, that is, until a first run has been recorded.
            If uApp.First_run_completed_date = #1/1/1904# Then
                d.Step_ = "Call First run"

                First_run()
                If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_
                    GoTo Error_process
                End If
                uOp.Success = False
            End If

            uOp.Called_from = d.Subr

            ' When the preferences give no first name, the Windows user name from the environment
            ' is used.
            If uUser.First_name = "" Then uUser.First_name = Environ("UserName")

            frmMain.Statuslabel1_set("", False)

            If uApp.Startup_sequence < 22 Then uApp.Startup_sequence = 22
        End If

        If uApp.Startup_sequence < 23 Then
            d.Step_ = "Check registration"

            Registration()
            If uDialogue.Active Then GoTo Exit_procedure
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_ : GoTo Error_process
            End If
            uOp.Success = False
            frmMain.Statuslabel1_set("", False)

            If uApp.Startup_sequence < 23 Then uApp.Startup_sequence = 23
        End If

        If uApp.Startup_sequence < 24 Then
            d.Step_ = "Kernel local post"

            Kernel_local_post()
            uOp.Subr = d.Subr
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_ : GoTo Error_process
            End If
            uOp.Success = False
            uOp.Called_from = d.Subr
            frmMain.Statuslabel1_set("", False)

            If uApp.Startup_sequence < 24 Then uApp.Startup_sequence = 24
        End If

        If uApp.Startup_sequence < 25 Then
            d.Step_ = "Call Check run count"

            Run_count_check()
            If uDialogue.Active Then GoTo Exit_procedure
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_ : GoTo Error_process
            End If
            uOp.Success = False
            frmMain.Statuslabel1_set("", False)

            If uApp.Startup_sequence < 25 Then uApp.Startup_sequence = 25
        End If

        If uApp.Startup_sequence < 26 Then
            d.Step_ = uApp.App_name & " session begin"

            d.Success = EnumBoolean_extended.True_
            ' The closing log entry is not checked; the counter reaches 26 whether or not
            ' Log_write succeeds.
            Log_write(d, 0, False)
            d.Success = EnumBoolean_extended.Null_
            uOp.Success = False
            frmMain.Statuslabel1_set("", False)

            If uApp.Startup_sequence < 26 Then uApp.Startup_sequence = 26
        End If

' Control also falls through to this label after the last stage, so Error_process(d) runs on every
' path except the early jumps to Exit_procedure.
Error_process:
        Error_process(d)

Error_suppressed:
        ' This block acts only when a runtime error is pending; after normal fall-through
        ' Err.Number is 0 and control goes on to Exit_procedure.
        If Err.Number <> 0 Then
            Error_captured(d, False)
            If uApp.Terminating = 0 Then
                ' The branch depends on d.Error_number as it stands after Error_captured has been
                ' given d. Number 0 clears the error and retries the failing statement with
                ' Resume, and number 75 skips that statement.
                Select Case d.Error_number
                    Case 0
                        Error_clear(d, False)
                        Resume
                        Resume Next
                    Case 5
                        ' Only this one form-creation message, about missing culture resources,
                        ' closes the main form after an alert; any other error 5 is captured and
                        ' shown like the remaining numbers.
                        If InStr(Err.Description, "An error occurred creating the form. See Exception.InnerException for details. The error is: Could not find any resources appropriate for the specified culture or the neutral culture.") > 0 Then
                            Debugger.Break() : Sound_alert(False) : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Success = EnumBoolean_extended.False_ : frmMain.Close()
                        Else
                            Error_captured(d, True)
                            Error_display(d)
                        End If
                    Case 75 ' #75 Error
                        Resume Next
                    Case Else
                        Error_captured(d, True)
                        Error_display(d)
                End Select
            End If
        End If

Exit_procedure:
        ' Called_from is cleared only when it still names this procedure, so a value set by
        ' another procedure is kept.
        If uOp.Called_from = d.Subr Then uOp.Called_from = ""
        Success_check(d, True)

        uOp.Subr = ""

        If Not uDialogue.Active Then frmMain.Statuslabel1_set("", False)

        ' The shared uOp.Success ends up matching this run's d.Success, which is what callers of
        ' Environment_determine test.
        If d.Success = EnumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False

    End Sub

    Public Sub uOBTELIO_populate()

        Dim d As udtLocals

        d.Subr = "Set uOBTELIO"
        d.Step_ = "Main start"

        ' The Initialised flag means the paths are set only once per session; later calls change
        ' nothing.
        If uOBTELIO.Initialised = False Then
            uOBTELIO.Development_path = "C:\GalnoTor Systems"
            uOBTELIO.LLC = "GalnoTor Systems Limited"
            uOBTELIO.OBTELIO_memory_populated_no_password_loc = uOBTELIO.Development_path & "\Dept 11A-2, Application development\0 Programme files shared\Resources\OBTELIO_memory_populated_no_password.mdb"
            ' Within Environment_determine this runs before uMachine_populate, so the flag tested
            ' here has not yet been set by the name or config checks.
            If uMachine.Development_machine = False Then uOBTELIO.OBTELIO_memory_populated_no_password_loc = Environ("Userprofile") & "\OneDrive\Dept 11A-2, Application development\0 Programme files shared\Resources\OBTELIO_memory_populated_no_password.mdb"

            uOBTELIO.Profile_path = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\GalnoTor Systems"
            uOBTELIO.Prog_file_path = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFilesX86) & "\GalnoTor Systems"

            ' A major version of 6 or more uses the common application data folder. Older systems
            ' fall back to the ALLUSERSPROFILE variable, and when that variable is empty the
            ' failure is recorded in d.
            If System.Environment.OSVersion.Version.Major >= 6 Then
                uOBTELIO.ProgrammeData = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\GalnoTor Systems"
            Else
                Debugger.Break()
                uOBTELIO.ProgrammeData = Environ("ALLUSERSPROFILE")
                If uOBTELIO.ProgrammeData = "" Then
                    Debugger.Break() : d.Error_count += 1 : d.Error_description = d.Step_ & " failed." : d.Status = EnumStatus.Failed : d.Success = EnumBoolean_extended.False_
                Else
                    uOBTELIO.ProgrammeData = uOBTELIO.ProgrammeData & "\GalnoTor Systems"
                End If
            End If

            uOBTELIO.Resources_path = uOBTELIO.Prog_file_path & "\Resources"
            ' The config file path is built from ProgrammeData, so it depends on the branch taken
            ' just above.
            uOBTELIO.Config_loc = uOBTELIO.ProgrammeData & "\Config.xml"
            uOp.Success = False

            uOBTELIO.Support_email = "support@softwarehouse.example"

            uOBTELIO.Initialised = True
        End If

    End Sub

    Public Sub uMachine_populate()

        Dim d As udtLocals

        d.Subr = "Set uMachine"

        ' Like uOBTELIO_populate, this runs its body only once per session because of the
        ' Initialised flag.
        If uMachine.Initialised = False Then
            uMachine.Name = System.Environment.MachineName
            If Left(uMachine.Name, 7) = "OBTELIO-DEV" Then uMachine.Development_machine = True

            ' The name checks and the config entry below can only set the development flag to
            ' True; nothing here sets it back to False.
            If Left(uMachine.Name, 5) = "BRIVITIA-" Then uMachine.Development_machine = True

            If uMachine.Development_machine = False Then
                ' The flag is read from uOBTELIO.Config_loc, so uOBTELIO_populate must run first. A
                ' missing entry leaves the flag False. Text that CBool cannot convert raises
                ' InvalidCastException.
                d.Msg = Xml_read_fn(uOBTELIO.Config_loc, "Dev")
                If Not d.Msg Is Nothing Then uMachine.Development_machine = CBool(d.Msg)
            End If
            uOp.Success = False

            ' uOBTELIO_populate ran before the machine type was known, so the database location is set
            ' again here once the development flag is settled.
            If uMachine.Development_machine Then
                uOBTELIO.OBTELIO_memory_populated_no_password_loc = "C:\GalnoTor Systems\Dept 11A-2, Application development\0 Programme files shared\Resources\OBTELIO_memory_populated_no_password.mdb"
            End If

            If uMachine.Development_machine = False Then
                ' The machine name is upper-cased before this comparison, so the testing-name
                ' check ignores case, unlike the development-name checks above.
                If Left(UCase(uMachine.Name), 8) = "OBTELIO-TEST" Then uMachine.Testing_machine = True
                If uMachine.Testing_machine = False Then
                    d.Msg = Xml_read_fn(uOBTELIO.Config_loc, "Testing")
                    ' As with the "Dev" entry, a missing "Testing" entry leaves the flag False,
                    ' and text that CBool cannot convert raises InvalidCastException.
                    If Not d.Msg Is Nothing Then uMachine.Testing_machine = CBool(d.Msg)
                End If
                uOp.Success = False

                If uMachine.Testing_machine Then
                    uOBTELIO.OBTELIO_memory_populated_no_password_loc = Environ("Userprofile") & "\OneDrive\Dept 11A-2, Application development\0 Programme files shared\Resources\OBTELIO_memory_populated_no_password.mdb"
                End If
            End If

            ' Built from uOBTELIO.Profile_path, which is another reason uOBTELIO_populate must run first.
            uMachine.Environment_dump_loc = uOBTELIO.Profile_path & "\Environment dump.txt"

            uMachine.Initialised = True
        End If

Exit_procedure:

    End Sub

    Public Sub Motherboard_id_determine()

        Dim d As New udtLocals

        d.Subr = "Motherboard id"
        d.Step_ = "Main start"

        ' Makes sure the development and testing flags have been set before they are read on the
        ' next line.
        If uMachine.Initialised = False Then uMachine_populate()
        If uMachine.Development_machine = True Or uMachine.Testing_machine = True Then
        Else
            Debugger.Break()
        End If

        ' The serial is queried only while none is stored, so after one successful read later
        ' calls reuse the stored value.
        If uMachine.Motherboard_id = "" Then
            uMachine.Motherboard_id = ""

            d.Step_ = "Dim tQuery"

            'Win32_Processor, CPU_Id
            Dim tQuery As SelectQuery = New SelectQuery("Win32_BaseBoard")

            d.Step_ = "Dim tSearch"

            Dim tSearch As ManagementObjectSearcher = New ManagementObjectSearcher(tQuery)

            d.Step_ = "Dim tInfo"


            Try
                Dim mo As ManagementObject

                ' Each board returned overwrites the previous value, so with several results the
                ' last one wins. A Nothing SerialNumber makes ToString throw, and the Catch below
                ' records that as a failure.
                For Each mo In tSearch.Get()
                    uMachine.Motherboard_id = mo.Item("SerialNumber").ToString
                    uMachine.Motherboard_id = Trim(uMachine.Motherboard_id)
                Next


            Catch ex As Exception
                Debugger.Break() : d.Error_description = ex.Message : d.Success = EnumBoolean_extended.False_
            End Try
        End If

Exit_procedure:
        Success_check(d, True)

        uOp.Subr = ""

        ' In this single-line If, the Statuslabel1_failed call belongs to the Else part, so the
        ' failure label is shown only when d.Success is not True_.
        If d.Success = EnumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False : frmMain.Statuslabel1_failed(d.Subr)

    End Sub

End Module
