' Initialises the shared state records (uApp, uTables, uCrypt, uUser, uActive, uCon_help, uOp)
' that the rest of Kernel_common reads. Most populate routines test an Initialised flag first, so
' a repeat call leaves earlier values in place. uApp_populate is the central step: it sets
' colours, makes sure uOBTELIO is populated, calls Kernel_local_pre while the log name is empty,
' builds paths from uOBTELIO.Prog_file_path and APPDATA, and picks SQL date patterns from the
' current culture. Results come back through uOp.Success after Success_check.
' Operating_system_detect sets default window offsets and document paths from the OS version.
Option Explicit On
Option Strict Off

Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.DirectoryServices.AccountManagement

Partial Module Kernel_common

    Public Sub uApp_populate()
        ' l carries the routine name, current step, error count and status to Error_process and
        ' Success_check at the end. Updating l.Step_ before each stage lets a failure report the
        ' stage it reached.
        Dim l As udtLocals = Nothing

        l.Subr = "uApp initialise"
        ' When already initialised, all setup is skipped, but Log_loc is still rebuilt below and
        ' success is still reported.
        If uApp.Initialised Then
            l.Step_ = "Already initialised"
        Else
            l.Step_ = "Set colours"
            uApp_Colours_set()
            ' uOBTELIO must be populated first, because Me_ and Prog_file_path below are built from
            ' uOBTELIO.Prog_file_path.
            If Not uOBTELIO.Initialised Then uOBTELIO_populate()
            ' An empty Name_for_log means the application-specific Kernel_local_pre has not yet
            ' run. That routine is expected to set uOp.Event_, uOp.Success and Name_for_log.
            If uApp.Name_for_log = "" Then
                l.Step_ = "Call Kernel local pre"
                Kernel_local_pre()
                ' Any one of these counts as failure: no event recorded, a failed result, a
                ' pending termination, or a still-empty log name. A failure jumps to Error_label,
                ' which skips path setup and leaves Initialised False. Only an empty log name also
                ' shows a critical message.
                If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Or uApp.Name_for_log = "" Then
                    System.Diagnostics.Debugger.Break()
                    l.Error_count += 1
                    l.Error_description = l.Step_ & " failed."
                    If uApp.Name_for_log = "" Then
                        l.Error_description = "This code is too old to use, please use WinMerge to update at least Declarations and Kernel."
                        Sound_alert(False)
                        Msgbox_OBTELIO_top(l.Error_description, enumAlert_types.Critical, enumDialogue_types.Okay_only, l.Subr)
                    End If
                    l.Status = enumStatus.Failed
                    l.Success = enumBoolean_extended.False_
                    GoTo Error_label
                Else
                    ' The success flag returned by Kernel_local_pre is cleared once it has been
                    ' checked.
                    uOp.Success = False
                End If
            End If
            frmMain.Statuslabel1_set("", False)
            uApp.Default_tab = frmMain.tabHome.Name
            uApp.Default_top = 0
            ' Default_top becomes the height the screen loses to docked bars, but only when that
            ' height is positive. For example, Bounds height 1080 and WorkingArea height 1040 give
            ' 40.
            If My.Computer.Screen.Bounds.Height - My.Computer.Screen.WorkingArea.Height > uApp.Default_top Then uApp.Default_top = My.Computer.Screen.Bounds.Height - My.Computer.Screen.WorkingArea.Height
            uApp.Default_tab = frmMain.tabHome.Name
            uApp.Environment_dump_completed_date = DateSerial(1904, 1, 1)
            uApp.First_run_completed_date = DateSerial(1904, 1, 1)
            uApp.Memory_check_completed_date = DateSerial(1904, 1, 1)

            ' ReDim(9) allocates indices 0 to 9. Index 0 is left unset and the nine resource names
            ' fill 1 to 9.
            ReDim uApp.Resources(9)
            uApp.Resources(1) = "Alert.wav"
            uApp.Resources(2) = "Critical.png"
            uApp.Resources(3) = "Exclamation.jpg"
            uApp.Resources(4) = "Gear.png"
            uApp.Resources(5) = "Info_tree.jpg"
            uApp.Resources(6) = "Information.jpg"
            uApp.Resources(7) = "OBTELIO.gif"
            uApp.Resources(8) = "Ready.wav"
            uApp.Resources(9) = "OBTELIO_memory_populated_password.mdb"
            ' Me_ and Prog_file_path both join uOBTELIO.Prog_file_path with Name_short. The two
            ' log file locations sit under Appdata_path, which is APPDATA, a fixed subfolder, then
            ' Name_short.
            uApp.Me_ = uOBTELIO.Prog_file_path & "\" & uApp.Name_short
            uApp.Appdata_path = Environ("APPDATA") & "\GalnoTor Systems\" & uApp.Name_short
            uApp.Error_log_loc = uApp.Appdata_path & "\" & uApp.Name_short & " error log.txt"
            uApp.Prog_file_path = uOBTELIO.Prog_file_path & "\" & uApp.Name_short
            uApp.Sql_last_loc = uApp.Appdata_path & "\" & uApp.Name_short & " sql last.txt"
            ' The arrays are allocated only when absent, so an existing array keeps its size.
            ' Slots 1 and 2 pair the run counts 3 and 7 with their prompts, and slot 0 is unused.
            If uApp.Run_count.Iteration Is Nothing Then
                ReDim uApp.Run_count.Iteration(2)
                ReDim uApp.Run_count.Iteration_message(2)
            End If
            uApp.Run_count.Iteration(1) = 3
            uApp.Run_count.Iteration_message(1) = "Looks like you've run " & uApp.App_name & " a few times. Do you want to start at the Home tab (or the last tab you used)?" & vbCrLf
            uApp.Run_count.Iteration_message(1) = uApp.Run_count.Iteration_message(1) & "You can set this in Edit menu: " & frmMain.tabSettings.Text & "."
            uApp.Run_count.Iteration(2) = 7
            uApp.Run_count.Iteration_message(2) = "Looks like you've run " & uApp.App_name & " a few times. Do you want to set the amount of speech " & uApp.App_name & " uses?" & vbCrLf
            uApp.Run_count.Iteration_message(2) = uApp.Run_count.Iteration_message(2) & "You can set this in Edit menu: " & frmMain.tabSettings.Text & "."

            ' Guarantees a progress total of at least 26. For example, 10 becomes 26, while 25 or
            ' 30 is kept.
            If uApp.Progressbar_steps_total < 25 Then uApp.Progressbar_steps_total = 26
            uApp_sql_date_format_for_insert_set()
            uApp_sql_date_format_for_select_set()
            ' Reached only on success, because the GoTo on failure skips it. A later call
            ' therefore retries the full setup.
            uApp.Initialised = True
        End If
        ' Runs on both branches. The log file name embeds the current year, giving "<Name_for_log>
        ' log <year>.txt", so each calendar year writes a separate file.
        If uApp.Appdata_path = "" Or uApp.Name_for_log = "" Then
            System.Diagnostics.Debugger.Break()
            uApp.Log_loc = ""
        Else
            uApp.Log_loc = uApp.Appdata_path & "\" & uApp.Name_for_log & " log " & Year(Now) & ".txt"
        End If
' Both the failure jump and normal completion arrive here. Success_check's verdict in l.Success is
' copied to uOp.Success for callers.
Error_label:
        Error_process(l)
        Success_check(l, True)
        If l.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            System.Diagnostics.Debugger.Break()
        End If
    End Sub

    Public Sub uApp_Colours_set()
        ' The Initialised guard jumps past all assignments, so colours are set only once per run.
        If uApp.Colours.Initialised Then GoTo Finished_all
        uApp.Colours.Highlight = Color.LemonChiffon
        uApp.Colours.On_ = Color.DarkGreen
        uApp.Colours.Off_ = Color.Red
        uApp.Colours.Okay = Color.LightGreen
        uApp.Colours.Cancel = Color.OrangeRed
        uApp.Colours.Alert = Color.OrangeRed
        uApp.Colours.Initialised = True
Finished_all:
    End Sub

    ''' <summary>
    ''' Maps the culture's ShortDatePattern to one of two fixed patterns for dates written into SQL
    ''' text. The tests use substrings and the first match wins, so branch order matters. For
    ''' example, "d/MM/yyyy" fails the earlier tests and reaches the slash branch, giving
    ''' dd/MM/yyyy. "M/d/yyyy" contains "M/d/yy" and gives MM/dd/yyyy.
    ''' </summary>
    Public Sub uApp_sql_date_format_for_insert_set()
        Dim l As udtLocals = Nothing
        Dim tDate_format_local As String

        tDate_format_local = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        l.Subr = "Sql date format for insert set"
        If tDate_format_local = "yyyy.MM.dd" Then
            uApp.Sql_date_format_for_insert = "MM/dd/yyyy"
        ElseIf InStr(tDate_format_local, "yyyy/MM/d") > 0 Or InStr(tDate_format_local, "yyyy/M/d") > 0 Then
            uApp.Sql_date_format_for_insert = "MM/dd/yyyy"
        ElseIf InStr(tDate_format_local, "d-M-yy") > 0 Or InStr(tDate_format_local, "d-MM-yy") > 0 Then
            uApp.Sql_date_format_for_insert = "dd/MM/yyyy"
        ElseIf InStr(tDate_format_local, "d-MM-yyyy") > 0 Or InStr(tDate_format_local, "d-M-yyyy") > 0 Then
            uApp.Sql_date_format_for_insert = "MM/dd/yyyy"
        ElseIf InStr(tDate_format_local, "d/M/yy") > 0 Or InStr(tDate_format_local, "d/MM/yyyy") > 0 Or _
        InStr(tDate_format_local, "dd/M/yyyy") > 0 Then
            uApp.Sql_date_format_for_insert = "dd/MM/yyyy"
        ElseIf InStr(tDate_format_local, "M/d/yy") > 0 Or tDate_format_local = "M/dd/yy" Then
            uApp.Sql_date_format_for_insert = "MM/dd/yyyy"
        ElseIf InStr(tDate_format_local, "d.M.yy") > 0 Or InStr(tDate_format_local, "d.MM.yy") > 0 Or _
        InStr(tDate_format_local, "dd.M.yy") > 0 Then
            uApp.Sql_date_format_for_insert = "MM/dd/yyyy"
        ElseIf tDate_format_local = "dd-MMM-yy" Then
            uApp.Sql_date_format_for_insert = "dd/MM/yyyy"
        Else
            uApp.Sql_date_format_for_insert = "MM/dd/yyyy"
        End If

        ' Dotted day-first patterns such as "d.M.yy" get extra handling. Unless a dialogue is
        ' already open, the progress total grows by 2 and an information message is shown. The
        ' debugger break is skipped on a development machine.
        If InStr(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern, "d.M.yy") > 0 Then
            If Not uMachine.Development_machine Then System.Diagnostics.Debugger.Break()
            If Not uDialogue.Active Then
                uApp.Progressbar_steps_total += 2
                l.Msg = "GalnoTor Systems recommends not using a date format of '"
                l.Msg = l.Msg & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
                l.Msg = l.Msg & "' for your computer, because unusual results can occur because of it."
                Msgbox_OBTELIO_top(l.Msg, enumAlert_types.Information, enumDialogue_types.Okay_only, l.Subr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same pattern tests as the insert mapping, but slash and dash day-first patterns map
    ''' to MM/dd/yyyy here. Only an exact "dd-MMM-yy" gives dd/MM/yyyy, so insert and select
    ''' patterns can differ for the same culture.
    ''' </summary>
    Public Sub uApp_sql_date_format_for_select_set()
        Dim l As udtLocals = Nothing
        Dim tDate_format_local As String

        tDate_format_local = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        l.Subr = "Sql date format for select set"
        If tDate_format_local = "yyyy.MM.dd" Then
            uApp.Sql_date_format_for_select = "MM/dd/yyyy"
        ElseIf InStr(tDate_format_local, "yyyy/MM/d") > 0 Or InStr(tDate_format_local, "yyyy/M/d") > 0 Then
            uApp.Sql_date_format_for_select = "MM/dd/yyyy"
        ElseIf InStr(tDate_format_local, "d-M-yy") > 0 Or InStr(tDate_format_local, "d-MM-yy") > 0 Then
            uApp.Sql_date_format_for_select = "MM/dd/yyyy"
        ElseIf InStr(tDate_format_local, "d-MM-yyyy") > 0 Or InStr(tDate_format_local, "d-M-yyyy") > 0 Then
            uApp.Sql_date_format_for_select = "MM/dd/yyyy"
        ElseIf InStr(tDate_format_local, "d/M/yyyy") > 0 Or InStr(tDate_format_local, "d/MM/yyyy") > 0 Then
            uApp.Sql_date_format_for_select = "MM/dd/yyyy"
        ElseIf InStr(tDate_format_local, "M/d/yy") > 0 Or tDate_format_local = "M/dd/yy" Then
            uApp.Sql_date_format_for_select = "MM/dd/yyyy"
        ElseIf InStr(tDate_format_local, "d.M.yy") > 0 Or InStr(tDate_format_local, "d.MM.yy") > 0 Or _
        InStr(tDate_format_local, "dd.M.yy") > 0 Then
            uApp.Sql_date_format_for_select = "MM/dd/yyyy"
        ElseIf tDate_format_local = "dd-MMM-yy" Then
            uApp.Sql_date_format_for_select = "dd/MM/yyyy"
        Else
            uApp.Sql_date_format_for_select = "MM/dd/yyyy"
        End If
    End Sub

    Public Sub uTables_populate()
        If uTables.Initialised Then Exit Sub
        ' The table name is built from uApp.Name_for_log, so uApp_populate must have set it first.
        ' Otherwise the name is just "_log".
        uTables.Log = uApp.Name_for_log & "_log"
        uTables.Initialised = True
    End Sub

    Public Sub uCrypt_populate()
        ' The key is assigned only on the first call, and later calls keep the stored value.
        If uCrypt.Initialised Then Exit Sub
        uCrypt.Private_key = "PRIVATE_KEY_PLACEHOLDER"
        uCrypt.Initialised = True
    End Sub

    ''' <summary>
    ''' When uUser is already initialised, the routine exits before tFirst_run_wizard_max is
    ''' applied, so the argument is ignored. If Appdata_path is already set but Initialised is
    ''' False, only the wizard maximum is applied and the flag stays False. The maximum is applied
    ''' only when it is greater than zero.
    ''' </summary>
    Public Sub uUser_populate(Optional ByRef tFirst_run_wizard_max As Int16 = 0)
        If uUser.Initialised Then Exit Sub
        If uUser.Appdata_path = "" Then
            Dim tUserDescription As String

            uUser.Appdata_path = Environ("APPDATA")
            uUser.Appdata_path = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

            uUser.Profile_path = Environ("UserProfile")
            ' The resources path comes from uOBTELIO.Profile_path, not from the user profile read
            ' on the line above.
            uUser.Resources_path = uOBTELIO.Profile_path & "\Resources"
            uUser.Speech = 2
            ' The account display name is preferred over the USERNAME variable, and only the text
            ' before the first space is kept. For example, "First Last" becomes "First".
            tUserDescription = UserPrincipal.Current.DisplayName
            uUser.First_name = Environ("USERNAME")
            If tUserDescription <> "" Then uUser.First_name = tUserDescription
            If InStr(uUser.First_name, " ") > 0 Then uUser.First_name = Left(uUser.First_name, InStr(uUser.First_name, " ") - 1)
            ' The window position copies uApp defaults, so uApp_populate and any OS-based
            ' adjustment of Default_top and Default_left should already have run.
            uUser.Main_top = uApp.Default_top
            uUser.Main_left = uApp.Default_left
            uUser.Initialised = True
        End If
        If tFirst_run_wizard_max > 0 Then uUser.First_run_wizard_max = tFirst_run_wizard_max
    End Sub

    Public Sub uActive_populate()
        If uActive.Initialised Then Exit Sub
        ' Comma-grouped with two decimals, so 1234.5 formats as "1,234.50".
        uActive.Currency_format = "##,###,###,##0.00"
        uActive.Initialised = True
    End Sub

    Public Sub uCon_help_populate()
        If uCon_help.Initialised Then Exit Sub
        ' The help texts embed uApp.App_name and uOBTELIO.Support_email, so both records must be
        ' populated first or blanks appear in the text.
        uCon_help.FRW_default = "This is the First Run Wizard tab. This guides you through learning to use " & uApp.App_name & "."
        uCon_help.Default_ = "This text box is context-sensitive help. The help shown here dependends on what you point to, or what you select." & vbCrLf
        uCon_help.Default_ = uCon_help.Default_ & "Try pointing to the items in this window, to see."
        uCon_help.F1_default = "GalnoTor Systems help is not accessed from the F1 key, but is on screen at all times in this field, Context Sensitive Help." & vbCrLf
        uCon_help.F1_default = uCon_help.F1_default & "If you have a question that has not been answered by that, please email GalnoTor Systems Support, at " & uOBTELIO.Support_email & "."
        uCon_help.Home_default = "This the Home tab. It shows a brief introduction to " & uApp.App_name & "."
        uCon_help.About_default = "This tab shows information about GalnoTor Systems, and about " & uApp.App_name & "."
        uCon_help.Diagnostic_default = "This tab lets you run diagnostic tests, and shows the results of them."
        uCon_help.Memory_query_default = "This tab lets you remember something."
        uCon_help.Password_default = "This tab lets you enter a password."
        uCon_help.Settings_default = "This tab shows the options (settings, preferences) available to you in " & uApp.App_name & ", and the status of some values."
        uCon_help.System_information_default = "This tab gives detailed system information."
        uCon_help.Initialised = True
    End Sub

    Public Sub uOp_populate()
        ' Has no Initialised guard, so each call clears the per-operation fields.
        uOp.Subr = ""
        uOp.Called_from = ""
        uOp.Success = False
        uOp.Result = ""
    End Sub

    Private Sub Operating_system_detect()
        Dim l As udtLocals = Nothing

        l.Subr = "Detect operating system"
        uOp.Subr = l.Subr
        l.Step_ = "Set operating system version dependants"
        ' Each line reads a version property into l.Msg in turn, and only the last value remains.
        l.Msg = System.Environment.OSVersion.Version.Major.ToString
        l.Msg = System.Environment.OSVersion.Version.MajorRevision.ToString
        l.Msg = System.Environment.OSVersion.Version.Minor.ToString
        l.Msg = System.Environment.OSVersion.Version.MinorRevision.ToString
        l.Msg = System.Environment.OSVersion.Version.Build.ToString
        l.Msg = System.Environment.OSVersion.Version.Revision.ToString
        l.Msg = System.Environment.OSVersion.VersionString
        l.Msg = My.Computer.Info.OSVersion
        l.Msg = System.Environment.Is64BitOperatingSystem.ToString
        l.Msg = System.Environment.Is64BitProcess.ToString
        ' Branches on the OS major version. Below 5 warns and builds a legacy profile path.
        ' Versions 5 to 6 pick Default_top from the minor version. Versions 7 to 10 set
        ' Default_left to -8 and point My_dox at the OneDrive folder. Anything above 10 dumps the
        ' environment and emails the data.
        Select Case System.Environment.OSVersion.Version.Major
            Case Is < 5 'Below XP
                System.Diagnostics.Debugger.Break()
                uError.Message = "GalnoTor Systems " & uApp.App_name & " needs testing on this operating system."
                Msgbox_OBTELIO_top(uError.Message, enumAlert_types.Exclamation, enumDialogue_types.Okay_only, l.Subr)
                uUser.Appdata_path = Environ("windir") & "\Profiles\" & System.Environment.UserName & "\Application Data"
            Case Is <= 6 'XP, Vista, Windows 7
                System.Diagnostics.Debugger.Break() ' not tested on XP etc
                uMachine.Environment_known = True
                uUser.My_dox = Environ("Userprofile") & "\Documents"
                ' For example, major 6 with minor 1 gives Default_top 40, while minor 0 gives 25.
                Select Case System.Environment.OSVersion.Version.Minor
                    Case 0
                        uApp.Default_top = 25
                    Case Is >= 1
                        uApp.Default_top = 40
                    Case Else
                        System.Diagnostics.Debugger.Break() 'Unexpected
                End Select
                ' Removes "\Documents" from the Personal folder path. My_dox takes the result only
                ' if that directory exists, because Dir returns an empty string when it does not.
                Dim tReplacement As String = Replace(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "\Documents", "")
                If Dir(tReplacement, vbDirectory) <> "" Then uUser.My_dox = tReplacement
            Case Is <= 10 'Windows 10, 11
                uMachine.Environment_known = True
                uApp.Default_left = -8
                uUser.My_dox = Environ("Userprofile") & "\OneDrive"
                ' Builds of 22000 or above only trigger a debugger break here and change no
                ' settings.
                If System.Environment.OSVersion.Version.Build >= 22000 Then
                    System.Diagnostics.Debugger.Break()
                End If
            Case Else 'Unknown OS or error
                System.Diagnostics.Debugger.Break()
                uMachine.Environment_known = False
                ' The caller's name is saved in Called_from before the dump. uOp.Subr is set back
                ' to this routine after each call, so the final status is reported under this
                ' routine's name.
                uOp.Called_from = uOp.Subr
                Environment_dump(True)
                uOp.Subr = l.Subr
                uError.Message = "Operating system detection failue."
                Appdata_email()
                uOp.Subr = l.Subr
        End Select

        uOp.Subr = l.Subr
        ' Success_check's verdict is copied to uOp.Success after the status label is cleared.
        Success_check(l, True)
        frmMain.Statuslabel1_set("", False)
        If l.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            System.Diagnostics.Debugger.Break()
        End If

    End Sub

End Module
