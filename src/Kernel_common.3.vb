' Detects the machine's culture and region settings and runs the one-time start-up setup.
' Culture_detect reads the current culture's date formats. When uActive.Country is empty it calls
' Country_detect to fill the country and currency settings. It then keeps the short date pattern
' in uMachine.Date_format only if today's date survives a format-and-parse round trip.
' Country_detect gathers region values, fills gaps from a table of known regions and then from
' other sources, and can copy the result into uActive. First_run runs numbered setup steps in
' order and records a completion date only when every counted step succeeds; all three report
' their result through the shared uOp record.
Imports System.Globalization
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Devices
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Strings
Imports System.Data.OleDb
Imports System.Management

Partial Module Kernel_common

    ''' <summary>
    ''' Reads the current culture's date settings, fills in the active country when it is missing,
    ''' and checks that the short date pattern round-trips. tSet only enters the block that builds
    ''' sample patterns. The result goes to uOp.Success and, on failure, to the main form's status
    ''' label.
    ''' </summary>
    Public Sub Culture_detect(Optional tSet As Boolean = False)
        'Developed to determine the best settings for the spotty error-prone processes (like watir)

        Dim dDate As udtDate
        Dim sAbbreviated_era_name As String
        Dim sCalendar_name As String
        Dim sDateSeparator As String
        Dim sEra_name As String
        Dim sFirstDayOfWeek As String
        Dim sLongdateformat As String
        Dim sShortdateformat As String
        Dim sTimeSeparator As String
        Dim tThis As udtLocals

        ' Starts from an empty locals record so that error counts, Continue_ and Success hold no
        ' values from earlier use.
        tThis = Nothing

        tThis.Subr = "Culture detect"

        ' Culture and region values are read fresh on each call, so a change to the system culture
        ' is seen on the next call without restarting.
        tThis.Msg = System.Globalization.CultureInfo.CurrentCulture.Name
        sDateSeparator = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        Dim fullDatePattern = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FullDateTimePattern
        sAbbreviated_era_name = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.GetAbbreviatedEraName(0)
        sEra_name = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.GetEraName(0)
        sFirstDayOfWeek = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek.ToString 'DayOfWeek enumeration
        sLongdateformat = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern
        sCalendar_name = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.NativeCalendarName
        sShortdateformat = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        sTimeSeparator = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator

        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.CurrencyEnglishName
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.CurrencyNativeName
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.CurrencySymbol
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.DisplayName
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.EnglishName
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.GeoId.ToString
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.IsMetric.ToString
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.ISOCurrencySymbol
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.Name
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.NativeName
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.ThreeLetterISORegionName
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.ThreeLetterWindowsRegionName
        tThis.Msg = System.Globalization.RegionInfo.CurrentRegion.TwoLetterISORegionName

        'Return all country info if arguments are not passed
        If uActive.Country = "" Then
            ' Passes the two-letter region code, e.g. "AU", as the country. Because that argument
            ' is not empty, Country_detect keeps "AU" as tCountry, and the English region name
            ' becomes the stored country.
            tThis.Step_ = "Call Country detect"
            Country_detect(System.Globalization.RegionInfo.CurrentRegion.TwoLetterISORegionName, True)
            ' An empty uOp.Event_, a false uOp.Success or a non-zero Terminating all count as a
            ' failed call. The run goes on only when Continue_ has been set to True_.
            If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                Stop
                tThis.Error_count += 1
                tThis.Error_description = tThis.Step_ & " failed."
                tThis.Status = enumStatus.Failed
                tThis.Success = enumBoolean_extended.False_
                If tThis.Continue_ <> enumBoolean_extended.True_ Then GoTo Get_outta
            End If
            ' Resets the shared flag after reading it, so a stale True cannot pass off a later
            ' callee's failure as success.
            uOp.Success = False
        End If

        tThis.Step_ = "Check that operating system date format is valid"

        ' Clears the date record so that a String_ or Date_ left from an earlier use cannot
        ' satisfy the comparison below.
        dDate = Nothing
        Try
            ' If Format throws, String_ stays empty and the exception text is kept. The conversion
            ' below then runs on the empty string and the equality test decides the outcome.
            dDate.String_ = Format(Today, sShortdateformat)
        Catch ex As Exception
            tThis.Error_description = ex.Message
        End Try
        Date_convert_string_to_date(dDate)
        ' The pattern is accepted only when converting the formatted text back gives exactly
        ' Today. A pattern whose parse swaps day and month fails on most days.
        If IsDate(dDate.Date_) And dDate.Date_ = Today Then 'we are golden, exit stage left
            ' Stored for use elsewhere only after the round trip has matched.
            uMachine.Date_format = sShortdateformat
        ElseIf uMachine.Development_machine = True Or uMachine.Testing_machine = True Then
        Else
            Stop
            ' Tells other users the pattern is invalid and jumps to Check_success, which skips
            ' Error_process because no error was counted.
            tThis.Msg = "The current operating system date format (""" & sShortdateformat & """) is invalid. " & uApp.Name_short & " recommends fixing this before continuing."
            Msgbox_OBTELIO_top(tThis.Msg, enumAlert_types.Critical, enumDialogue_types.Okay_only, tThis.Subr)
            GoTo Check_success
        End If

        ' Each DateTimeFormatInfo setting below replaces the previous one on the same object built
        ' from a specific "en-US" culture.
        If tSet = True Then
            tSet = True
            tThis.Step_ = "Set"
            Stop
            Dim dtfi As DateTimeFormatInfo = CultureInfo.CreateSpecificCulture("en-US").DateTimeFormat
            dtfi = CultureInfo.CreateSpecificCulture("en-US").DateTimeFormat
            dtfi.ShortDatePattern = "dd.MM.yyyy"
            dtfi.LongDatePattern = "dddd, dd MMMM, yyyy"

            dtfi.ShortDatePattern = "dd-MM-yyyy"
            dtfi.LongDatePattern = "dddd, dd MMMM, yyyy"

            dtfi.ShortDatePattern = "dd/MM/yyyy"
            dtfi.LongDatePattern = "dddd, dd MMMM, yyyy"

            dtfi.ShortDatePattern = "MM/dd/yyyy"
            dtfi.LongDatePattern = "dddd, MMMM d, yyyy"

            dtfi.ShortDatePattern = "yyyy.MM.dd"
            dtfi.LongDatePattern = "yyyy MMMM dd, dddd"

        End If

' Reached by the jump after a failed country lookup and, on the normal path, by falling through.
Get_outta:

        Error_process(tThis)

Check_success:
        ' Success_check and Log_write run on every exit, including the invalid-date path.
        Success_check(tThis, True)
        Log_write(tThis, 0, False)

        ' Any failure signal still present on the shared records overrides this routine's own
        ' success.
        If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
            Stop
            tThis.Success = enumBoolean_extended.False_
        End If

        ' uOp.Subr is cleared and uOp.Success is rebuilt from tThis.Success alone, so the caller
        ' sees only this routine's verdict.
        uOp.Success = False
        uOp.Subr = ""
        If tThis.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(tThis.Subr)
        End If

    End Sub

    ''' <summary>
    ''' Builds country and currency settings from the current region, a table of known regions,
    ''' stored memory and a web lookup, in that order. With tSet_active True it writes any changed
    ''' values into uActive and marks preferences as changed.
    ''' </summary>
    Public Sub Country_detect(tCountry As String, Optional tSet_active As Boolean = False)

        Dim sAbbreviatedEra As String = Nothing
        Dim sCurrency_name As String
        Dim sCurrency_symbol As String
        Dim sCurrency_tla As String
        ' This starts as Nothing, which Visual Basic compares equal to "". That makes the test
        ' below true on every call, so the region table always runs.
        Dim sCurrency_format As String = Nothing
        Dim sEra As String = Nothing
        Dim sCountry As String
        Dim sCountry_short As String
        Dim sName As String
        Dim sNativeName As String
        Dim sCurrency_name_native As String
        Dim tThis As udtLocals

        sEra = ""

        tThis.Subr = "Country detect"
        ' Publishes the current routine name on the shared record. It is set again after each
        ' callee that may overwrite it.
        uOp.Subr = tThis.Subr

        tThis.Step_ = "Detect system values"
        sCurrency_name = System.Globalization.RegionInfo.CurrentRegion.CurrencyEnglishName
        sCurrency_name_native = System.Globalization.RegionInfo.CurrentRegion.CurrencyNativeName
        sCurrency_tla = System.Globalization.RegionInfo.CurrentRegion.ISOCurrencySymbol
        sCurrency_symbol = System.Globalization.RegionInfo.CurrentRegion.CurrencySymbol
        sCountry = System.Globalization.RegionInfo.CurrentRegion.DisplayName
        sCountry_short = System.Globalization.RegionInfo.CurrentRegion.EnglishName
        ' This two-letter code, not the tCountry argument, chooses the table entry below.
        sName = System.Globalization.RegionInfo.CurrentRegion.Name 'e.g. "AU" or "GB"
        sNativeName = System.Globalization.RegionInfo.CurrentRegion.NativeName

        ' Each known region sets a fixed currency name and code and a format with two decimals, or
        ' none for JP. The symbol always comes from RegionInfo. tCountry and the short name are
        ' filled only when empty.
        If tCountry = "" Or sCurrency_tla = "" Or sCurrency_format = "" Or sCurrency_symbol = "" Then
            Select Case sName
                Case "AU"
                    If tCountry = "" Then tCountry = "Australia"
                    If sCountry_short = "" Then sCountry_short = tCountry
                    sCurrency_name = "Au dollar"
                    sCurrency_name_native = sCurrency_name
                    sCurrency_tla = "AUd"
                    If sCurrency_format = "" Then sCurrency_format = "##,###,###,##0.00"

                Case "GB"
                    If tCountry = "" Then tCountry = "United Kingdom of Great Britain and Northern Ireland"
                    If sCountry_short = "" Then sCountry_short = tCountry
                    sCurrency_name = "G.B. pound"
                    sCurrency_name_native = sCurrency_name
                    sCurrency_tla = "GBp"
                    If sCurrency_format = "" Then sCurrency_format = "##,###,###,##0.00"

                Case "IE"
                    If tCountry = "" Then tCountry = "Ireland"
                    If sCountry_short = "" Then sCountry_short = tCountry
                    ' For IE the currency name is set but sCurrency_tla keeps the RegionInfo code.
                    sCurrency_name = "Euro"
                    sCurrency_name_native = sCurrency_name
                    ' The euro keeps the ISO code that RegionInfo gave above.
                    If sCurrency_format = "" Then sCurrency_format = "##,###,###,##0.00"

                Case "JP"
                    If tCountry = "" Then tCountry = "Japan"
                    If sCountry_short = "" Then sCountry_short = tCountry
                    sCurrency_name = "Japanese yen"
                    sCurrency_name_native = sCurrency_name
                    sCurrency_tla = "Jpy"
                    If sCurrency_format = "" Then sCurrency_format = "##,###,###,##0"

                Case "NZ"
                    If tCountry = "" Then tCountry = "New Zealand"
                    If sCountry_short = "" Then sCountry_short = tCountry
                    sCurrency_name = "N.Z. dollar"
                    sCurrency_name_native = sCurrency_name
                    sCurrency_tla = "NZd"
                    If sCurrency_format = "" Then sCurrency_format = "##,###,###,##0.00"

                Case "US"
                    If tCountry = "" Then tCountry = "United States"
                    If sCountry_short = "" Then sCountry_short = tCountry
                    sCurrency_name = "U.S. dollar"
                    sCurrency_name_native = sCurrency_name
                    sCurrency_tla = "USd"
                    If sCurrency_format = "" Then sCurrency_format = "##,###,###,##0.00"

                ' For an unknown region only the country, short name and format get defaults. The
                ' currency code and symbol stay as RegionInfo gave them.
                Case Else
                    Stop
                    tThis.Step_ = "Set default values"
                    If tCountry = "" Then tCountry = System.Globalization.RegionInfo.CurrentRegion.DisplayName
                    If sCountry_short = "" Then sCountry_short = tCountry
                    If sCurrency_format = "" Then sCurrency_format = "##,###,###,##0.00"

            End Select

        End If 'running country_detect because key variables haven't been set (e.g. when starting from First_run)

        ' The fallback sources are used only while the country, code or symbol is still empty, and
        ' the test is repeated after each source.
        If tCountry = "" Or sCurrency_tla = "" Or sCurrency_symbol = "" Then
            Stop
            ' A location that is empty or "Off" means no stored database, so that source is
            ' skipped.
            If uMemory_ProgFiles.Database_loc = "" Or uMemory_ProgFiles.Database_loc = "Off" Then
            Else
                Country_detect_from_uMemory_ProgFiles(tCountry, sName, sCurrency_tla, sCurrency_format, sCurrency_symbol, sAbbreviatedEra, sEra)
                uOp.Subr = tThis.Subr
            End If

            If tCountry = "" Or sCurrency_tla = "" Or sCurrency_symbol = "" Then
                Web_common.Country_settings_scrape()
                uOp.Subr = tThis.Subr
            End If

            ' Still missing after every source ends the routine as failed without touching
            ' uActive.
            If tCountry = "" Or sCurrency_tla = "" Or sCurrency_symbol = "" Then
                Stop
                tThis.Error_count += 1
                tThis.Error_description = tThis.Step_ & " failed."
                tThis.Status = enumStatus.Failed
                tThis.Success = enumBoolean_extended.False_
                GoTo Get_outta
            End If

        End If 'still can't get a value from anywhere, exit with an error. First_run will fix this

        ' Every field, including the format, must be non-empty before anything is written to the
        ' active settings.
        If tCountry = "" Or sCountry_short = "" Or sCurrency_tla = "" Or sCurrency_symbol = "" Or sCurrency_format = "" Or sCurrency_symbol = "" Then
            Stop
            tThis.Error_count += 1
            tThis.Error_description = tThis.Step_ & " failed."
            tThis.Status = enumStatus.Failed
            tThis.Success = enumBoolean_extended.False_
        ElseIf tSet_active Then
            ' Each field is compared before assigning, so Preferences_changed is raised only when
            ' a value really differs.
            If uActive.Country <> sCountry_short Then
                uActive.Country = sCountry_short
                uUser.Preferences_changed = True
            End If
            If uActive.Currency_tla <> sCurrency_tla Then
                uActive.Currency_tla = sCurrency_tla
                uUser.Preferences_changed = True
            End If
            If uActive.Currency_format <> sCurrency_format Then
                uActive.Currency_format = sCurrency_format
                uUser.Preferences_changed = True
            End If
            If uActive.Currency_symbol <> sCurrency_symbol Then
                uActive.Currency_symbol = sCurrency_symbol
                uUser.Preferences_changed = True
            End If
        End If

' Reached directly after the fallback sources fail and by falling through on the normal path.
' Errors are processed and the run is logged before the result is published.
Get_outta:
        Error_process(tThis)
        Success_check(tThis, True)
        Log_write(tThis, 0, False)

        ' The shared flag is rebuilt from this routine's own result, which is what Culture_detect
        ' reads after its call.
        uOp.Success = False
        uOp.Subr = ""
        If tThis.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If


    End Sub


    ''' <summary>
    ''' Runs the first-run setup steps until the completion date has been recorded. Each step
    ''' reports through uOp.Success. A failure jumps to Get_outta unless Continue_ allows going on,
    ''' and a visible dialogue jumps straight to Clean_up.
    ''' </summary>
    Public Sub First_run()
        'Developed to do the initial assignment of values to static variables (like programme directories) at runtime

        Dim sCalled_from As String
        Dim bCreate As Boolean = False
        Dim tfile As udtFile = Nothing
        Dim tThis As udtLocals = Nothing

        tThis.Subr = "First run"
        tThis.Status = enumStatus.Initiation
        ' Any runtime error from here on goes to Error_trap, which then falls through into
        ' Clean_up.
        On Error GoTo Error_trap
        ' The completion date is compared with a fixed sentinel value. Any other value means first
        ' run already finished, and the routine returns success without logging.
        If uApp.First_run_completed_date = #1/1/1904# Then
            ' Five base steps must all be counted. Development machines add a sixth below, and the
            ' completion date is recorded only if Steps_completed reaches this total.
            tThis.Steps_to_complete = 5

            sCalled_from = uOp.Called_from
            uOp.Subr = tThis.Subr
            uOp.Called_from = tThis.Subr

            ' A log write is tried only once Dir finds the Appdata_path folder. A failed write
            ' aborts before any step runs.
            If Dir(uApp.Appdata_path, FileAttribute.Directory) <> "" Then
                tThis.Step_ = "Call Log write"
                Log_write(tThis, 0, False)
                If uOp.Success = False Then
                    Stop
                    tThis.Error_count += 1
                    tThis.Error_description = tThis.Step_ & " failed."
                    tThis.Status = enumStatus.Failed
                    tThis.Success = enumBoolean_extended.False_
                    GoTo Get_outta
                End If
                uOp.Success = False
            End If

            frmMain.Statuslabel1_set(tThis.Subr & " check.", False)
            frmMain.txtDiagnostic_result_append(tThis.Subr & " check initiation." & vbNewLine)

            uApp.First_run_in_progress = True

            uApp.Progressbar_steps_total = uApp.Progressbar_steps_total + 5
            ' The progress total grows by the five steps plus one per resource and one more. For 3
            ' resources it grows by 5 + 4 = 9.
            If Not IsNothing(uApp.Resources) Then uApp.Progressbar_steps_total = uApp.Progressbar_steps_total + uApp.Resources.Length + 1
            tThis.Status = enumStatus.Null_

            tThis.Step_ = "Main start"
            '---------------------------------  make folders
            tThis.Step_ = "Step 1, call First run make folders"

            uOp.Called_from = tThis.Subr
            First_run_make_folders(tThis.Changed)
            If uOp.Success = False Then
                Stop
                tThis.Error_count += 1
                tThis.Error_description = tThis.Step_ & " failed."
                tThis.Status = enumStatus.Failed
                tThis.Success = enumBoolean_extended.False_
                GoTo Get_outta
            End If
            uOp.Success = False
            ' If the folder step has left a dialogue open, the remaining steps are skipped and the
            ' routine goes to Clean_up.
            If uDialogue.Active Then GoTo Clean_up 'exit if error
            tThis.Steps_completed += 1

            tThis.Step_ = "Step 2, check Memory"
            frmMain.txtDiagnostic_result_append(tThis.Subr & ": check memory exists.")

            bCreate = False
            ' An empty database location means memory has not been set up yet, so
            ' Memory_instantiate must run before the file checks below.
            If uMemory.Database_loc = "" Then 'instantiate the memory global and get the database name into uMemory
                tThis.Step_ = "Call Memory instantiate to get the database name"
                Memory_instantiate()
                If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Stop
                    tThis.Error_count += 1
                    tThis.Error_description = tThis.Step_ & " failed."
                    tThis.Status = enumStatus.Failed
                    tThis.Success = enumBoolean_extended.False_
                    GoTo Get_outta
                End If
                uOp.Success = False
            End If

            ' A create is needed when the memory database file is missing, or when a ProgFiles
            ' database location is set but that file is missing.
            If System.IO.File.Exists(uMemory.Database_loc) = False Then bCreate = True
            If uMemory_ProgFiles.Database_loc <> "" Then 'it's being relocated to uMemory
                If System.IO.File.Exists(uMemory_ProgFiles.Database_loc) = False Then bCreate = True 'not being relocated to uMemory
            End If
            If bCreate = True Then
                frmMain.txtDiagnostic_result_append(vbNewLine)

                uOp.Called_from = uOp.Subr
                Memory_create(tThis.Changed)
                uOp.Subr = tThis.Subr
                ' On a testing machine early in start-up with no My_dox folder, a failed create is
                ' tolerated. Continue_ is set, but the step is not counted, so the completion date
                ' cannot be recorded on this run.
                If uMachine.Testing_machine = True And uUser.My_dox = "" And uApp.Startup_sequence < 10 Then
                    tThis.Step_ = "Memory_create tried to copy a uMemory database from OneDrive, but failed because I don't know where OneDrive is yet."
                    tThis.Continue_ = enumBoolean_extended.True_
                Else
                    If uOp.Success = False Then
                        Stop
                        tThis.Error_count += 1
                        tThis.Error_description = tThis.Step_ & " failed."
                        tThis.Status = enumStatus.Failed
                        tThis.Success = enumBoolean_extended.False_
                        GoTo Get_outta
                    End If
                    uOp.Success = False
                    tThis.Steps_completed += 1
                    frmMain.Statuslabel1_set("", False)
                    frmMain.txtDiagnostic_result_append(" Passed." & vbNewLine)

                End If
            Else
                tThis.Steps_completed += 1
            End If
            uOp.Success = False

            frmMain.Statuslabel1_set("", False)

            tThis.Step_ = "Step 3, check resources"
            uOp.Called_from = tThis.Subr
            First_run_check_resources(tThis.Changed)
            uOp.Subr = tThis.Subr
            ' Besides Success, an empty Event_ also counts as failure here. Continue_, set only by
            ' the testing-machine branch above, lets the run go on anyway.
            If uOp.Event_ = "" Or Not uOp.Success Then
                Stop
                tThis.Error_count += 1
                tThis.Error_description = tThis.Step_ & " failed."
                tThis.Status = enumStatus.Failed
                tThis.Success = enumBoolean_extended.False_
                If tThis.Continue_ <> enumBoolean_extended.True_ Then GoTo Get_outta
            End If
            If uDialogue.Active Then GoTo Clean_up 'exit if error
            tThis.Steps_completed += 1
            uOp.Success = False

            '---------------------------------------------------
            tThis.Step_ = "Step 4, call First run local"
            First_run_local(tThis.Changed)
            uOp.Subr = tThis.Subr
            If uOp.Success = False Then
                Stop
                tThis.Error_count += 1
                tThis.Error_description = tThis.Step_ & " failed."
                tThis.Status = enumStatus.Failed
                tThis.Success = enumBoolean_extended.False_
                If tThis.Continue_ <> enumBoolean_extended.True_ Then GoTo Get_outta
            End If
            tThis.Steps_completed += 1
            uOp.Success = False
            '---------------------------------------------------
            tThis.Step_ = "Step 5, send appdata"
            ' The email is sent only once. The step is counted whatever the call reports, because
            ' uOp.Success is not checked.
            If uApp.Appdata_emailed = False Then
                Appdata_email()
            End If
            uOp.Success = False
            tThis.Steps_completed += 1

            '---------------------------------------------------
            If uMachine.Development_machine = True Then
                tThis.Steps_to_complete += 1
                tfile.File_name = "OBTELIO_memory_common.mdb"
                tThis.Step_ = "Step 6, check " & tfile.File_name
                frmMain.txtDiagnostic_result_append(tThis.Subr & ": check memory: " & tfile.File_name & ".")
                tfile.File_full_name = uOBTELIO.ProgrammeData & "\" & tfile.File_name

                ' A missing file sets Changed, which triggers the full re-check below.
                If Dir(tfile.File_full_name, FileAttribute.Normal) = "" Then
                    Stop
                    tThis.Changed = True
                End If
                tThis.Steps_completed += 1

                frmMain.txtDiagnostic_result_append(" Passed." & vbNewLine)
            End If
            '---------------------------------------------------

            If tThis.Changed = True Then
                tThis.Step_ = "Re-check all"
                uOp.Called_from = tThis.Subr
                uOp.Success = False
                frmMain.txtDiagnostic_result_append(tThis.Step_ & vbNewLine)
                First_run()
                uOp.Success = False
            End If

        Else
            tThis.Success = enumBoolean_extended.True_
            GoTo Finished
        End If

' Reached by jumps on failure and by falling through after the last step, so Error_process runs on
' both paths.
Get_outta:
        Error_process(tThis)

Error_trap:
        ' Err.Number is non-zero only after a runtime error. The display is left out while the
        ' application is terminating.
        If Err.Number <> 0 Then
            Error_captured(tThis, False)
            If uApp.Terminating = 0 Then
                Error_captured(tThis, True)
                Error_display(tThis)
            End If
        End If

Clean_up:

        ' The credentials are cleared on every path through Clean_up; the already-completed path
        ' jumps past this.
        uCrypt.User_name = ""
        uCrypt.Password = ""
        If uApp.Initialising And uUser.Speech = 0 Then uUser.Speech = 1
        Success_check(tThis, True)

        ' For example, a development machine needs all six counted steps, so the tolerated
        ' testing-machine branch or a skipped step leaves the date at its sentinel and first run
        ' will repeat next start.
        If tThis.Success = enumBoolean_extended.True_ And tThis.Steps_completed = tThis.Steps_to_complete Then
            uApp.First_run_completed_date = Today
            uUser.Preferences_changed = True
        End If
        Log_write(tThis, 0, False)

        uOp.Subr = tThis.Subr
        uOp.Success = False

        frmMain.ToolStripProgressBar1_set(True)
        frmMain.txtDiagnostic_result_append(tThis.Subr & " check completion." & vbNewLine & vbNewLine)


Finished:

        ' The final result on uOp comes only from tThis.Success. That includes the
        ' already-completed path, which set it to True_.
        uOp.Subr = ""
        If tThis.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub



End Module
