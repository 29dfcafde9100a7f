' Builds and stores a detailed diagnostic report when an error occurs, and picks a recovery action
' for errors raised by text-file operations. Error_write_mega reads the current error from the
' global uError record and the VB Err object. It adds machine, culture, application, database,
' user, operation, registration and locale state to make one multi-line text, hands that text to
' Error_write_micron and, unless the error came from logging itself, also records it through
' Log_write. Error_handler_for_text_file maps a few file error numbers to an Action written back
' into the caller's record, then sets uOp.Success from Success_check. Both routines read and
' change shared module state, mainly uError, uOp and uApp.Terminating.
Imports System
Imports System.Data.SqlClient
Imports System.Management
Imports System.Globalization
Imports System.Math
Imports System.Xml
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Security
Imports System.Security.AccessControl
Imports System.DirectoryServices.AccountManagement
Imports System.IO.Compression

Partial Module Kernel_common

#Region "Error handlers"

    ''' <summary>
    ''' 1  Write the error to the error log.
    ''' 2  Write the error to the internal error table.
    ''' </summary>
    Public Sub Error_write_mega(tLocals_external As udtLocals,
                           Optional tMessage As String = "",
                           Optional tTable_name As String = "")
        '    Tables affected:    error log, internal error
        '    Functions called:   Date_format_fn, Get_system_metrics_fn
        '    Forms affected:    none.

        '----------Error capture---------
        Dim tLocals As New udtLocals
        ' tStatus_string collects the whole report; each numbered item is appended as its own line
        ' ending in vbCr, and blank vbCr lines separate the sections.
        Dim tStatus_string As String = ""
        ' tName_string fills every report slot that no longer carries a value, so each lettered
        ' code still appears in sequence with the same text.
        Dim tName_string As String = "Not used."
        ' tLocals is this routine's own record and is separate from the caller's tLocals_external;
        ' the report describes the caller through tLocals_external, while tLocals only tracks this
        ' routine's own Subr and Step_.
        tLocals.Subr = "Error write mega"

        ' While a dialogue is active the routine returns before writing anything. uOp.Called_from
        ' is still cleared, as it is on the normal exit at the end, so a stale caller name does
        ' not carry into the next call.
        With uDialogue
            If .Active = True Then
                'Do not record dialogue errors in the log table as this will result in excessive writes to the file!
                uOp.Called_from = TEXT_BLANK
                Exit Sub
            End If
        End With

        'Status report log and SQL start as for a normal error. 

        If uMachine.Motherboard_id = TEXT_BLANK Then
            ' Missing machine details are worked out lazily, only when still blank, before the
            ' report uses them; the motherboard id appears as item 3i.
            Motherboard_id_determine()
        End If

        ' Culture_detect(False) runs only when no date format is known yet; the result is reported
        ' as item 3k.
        If uMachine.Date_format = TEXT_BLANK Then
            Culture_detect(False)
        End If

        ' The country is derived from the current region's display name and reported as item 11a.
        If uActive.Country = TEXT_BLANK Then
            Country_detect(RegionInfo.CurrentRegion.DisplayName, True)
        End If

        ' Values set on uError by the caller take precedence: a field from Err() is copied in only
        ' when the matching uError field is still empty. For example, uError.Description "Disk
        ' full" with Err().Description "Overflow" keeps "Disk full".
        If uError.Description = TEXT_BLANK And Err().Description <> TEXT_BLANK Then
            uError.Description = Err().Description
            tLocals.Error_description = Err().Description
        End If

        ' The same precedence rule applies to the number: a zero uError.Number takes Err().Number.
        ' The local copy is converted with CDec to fit tLocals.Error_number.
        If uError.Number = 0 And Not Err().Number = 0 Then
            uError.Number = Err().Number
            tLocals.Error_number = CDec(Err().Number)
        End If

        If uError.Source = TEXT_BLANK And Err().Source <> TEXT_BLANK Then
            uError.Source = Err().Source
        End If

        ' The header carries the application name, today's date formatted by Date_format_fn and
        ' the current time from TimeString.
        tStatus_string = tStatus_string & _
            "Error status detailed report for " & uApp.App_name & "." & vbCr
        tStatus_string = tStatus_string & _
            "Date: " & Date_format_fn(Date.Today, False) & ", "
        tStatus_string = tStatus_string & _
            "time: " & TimeString & "."
        tStatus_string = tStatus_string & vbCr

        tStatus_string = tStatus_string & _
            "Computer name: " & uMachine.Name & "." & vbCr
        tStatus_string = tStatus_string & _
            "User name: " & Environment.UserName & "." & vbCr

        ' The caller's Subr and Step_ show where the error was raised and what it was doing at the
        ' time.
        tStatus_string = tStatus_string & _
            "Sub-routine: " & tLocals_external.Subr & "." & vbCr
        tStatus_string = tStatus_string & _
            "User corporation: " & uActive.Corporation_name & "." & vbCr
        tStatus_string = tStatus_string & _
            "User branch: " & uActive.Branch_name & "." & vbCr
        tStatus_string = tStatus_string & _
            "Action: " & tLocals_external.Step_ & "." & vbCr
        tStatus_string = tStatus_string & _
            "Error source: " & uError.Source & "." & vbCr
        tStatus_string = tStatus_string & _
            "Error description: " & uError.Description

        With uError
            ' A full stop is added only when the description does not already end with one, so
            ' "Access denied." is not printed with a doubled stop. An empty description gives
            ' Right("", 1) = "", so a lone full stop is written.
            If Not Right(.Description, 1) = FULL_STOP Then
                tStatus_string = tStatus_string & FULL_STOP
            End If

            tStatus_string = tStatus_string & vbCr
            tStatus_string = tStatus_string & _
                "Error number:" & Str(.Number) & "." & vbCr
            tStatus_string = tStatus_string & _
                "1a: " & tName_string & vbCr
            tStatus_string = tStatus_string & _
                "1b: " & .Count & vbCr
            tStatus_string = tStatus_string & _
                "1c: " & .Extra & vbCr
            If Not .Message = TEXT_BLANK Then
                ' A message starting with the 16 characters "An error occured" increments
                ' uApp.Terminating. Error_handler_for_text_file only acts while Terminating is 0,
                ' so this stops its recovery attempts.
                If Left(.Message, 16) = "An error occured" Then
                    If System.Diagnostics.Debugger.IsAttached Then Stop 'Non-standard error message.
                    uApp.Terminating = uApp.Terminating + 1
                End If
            End If

            tStatus_string = tStatus_string & "1d: " & .Message & vbCr
            tStatus_string = tStatus_string & "1e: " & tName_string & vbCr
            tStatus_string = tStatus_string & "1f: " & .Speech_error_reported & vbCr
            tStatus_string = tStatus_string & "1g: " & tName_string & vbCr
            tStatus_string = tStatus_string & "1h: " & 20 & vbCr
            tStatus_string = tStatus_string & "1i: " & .Last_error_sub & vbCr
            tStatus_string = tStatus_string & "1j: " & .Reported & vbCr
        End With


        ' The optional extra message goes into the report only when it is not blank and follows
        ' the same full-stop rule. tMessage is passed ByVal, so adding the stop does not change
        ' the caller's string.
        If Not tMessage = TEXT_BLANK Then
            If Not Right(tMessage, 1) = FULL_STOP Then
                tMessage = tMessage & FULL_STOP
            End If
            tStatus_string = tStatus_string & "Extra message: " & tMessage & vbCr
        End If

        tStatus_string = tStatus_string & vbCr
        ' Section 2 lists configuration, program, profile and resource paths from uOBTELIO, mixed
        ' with fixed literal entries.
        tStatus_string = tStatus_string & _
            "2a: " & uOBTELIO.Config_loc & vbCr
        tStatus_string = tStatus_string & _
            "2b: " & "GalnoTor Systems" & vbCr
        tStatus_string = tStatus_string & _
            "2c: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "2d: " & uOBTELIO.Prog_file_path & vbCr
        tStatus_string = tStatus_string & _
            "2e: " & uOBTELIO.Profile_path & vbCr
        tStatus_string = tStatus_string & _
            "2f: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "2g: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "2h: " & uOBTELIO.Resources_path & vbCr
        tStatus_string = tStatus_string & _
            "2i: " & "GalnoTor Systems Limited" & vbCr
        tStatus_string = tStatus_string & _
            "2j: OBTELIO_memory.mdb" & vbCr
        tStatus_string = tStatus_string & _
            "2k: OBTELIO_memory_populated_password.mdb" & vbCr
        tStatus_string = tStatus_string & _
            "2l: OBTELIO_memory_populated_no_password.mdb" & vbCr

        tStatus_string = tStatus_string & vbCr
        ' Section 3 records machine identity and flags from uMachine. It also gives the OS version
        ' both as major and minor numbers and as the full Environment.OSVersion string, followed
        ' by the current culture's date and time settings.
        tStatus_string = tStatus_string & _
            "3a: " & uMachine.Name & vbCr
        tStatus_string = tStatus_string & _
            "3b: " & uMachine.Environment_known & vbCr
        tStatus_string = tStatus_string & _
            "3c: " & Environment.OSVersion.Version.Major & vbCr
        tStatus_string = tStatus_string & _
            "3d: " & Environment.OSVersion.Version.Minor & vbCr
        tStatus_string = tStatus_string & _
                "3e: " & Environment.OSVersion.ToString() & vbCr
        tStatus_string = tStatus_string & _
                "3f: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "3g: " & uMachine.Environment_dump_loc & vbCr
        tStatus_string = tStatus_string & _
            "3h: " & uMachine.Development_machine & vbCr
        tStatus_string = tStatus_string & _
            "3i: " & uMachine.Motherboard_id & vbCr
        tStatus_string = tStatus_string & _
            "3j: " & uMachine.Testing_machine & vbCr
        tStatus_string = tStatus_string & _
            "3k: " & uMachine.Date_format & vbCr

        '3l.0 style of date time formatting used.
        '    a Date separator: /.
        tStatus_string = tStatus_string & _
            "3.1a, Date separator: " & _
             CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator & vbCr
        'b Full date time pattern. dd MMMM yyyy HH:mm:ss.
        tStatus_string = tStatus_string & _
            "3.1b, Full date time pattern: " & _
             CultureInfo.CurrentCulture.DateTimeFormat.FullDateTimePattern & vbCr
        'c Abbreviated era name. blank.
        tStatus_string = tStatus_string & _
            "3.1c, Abbreviated era name: " & _
             CultureInfo.CurrentCulture.DateTimeFormat.GetAbbreviatedEraName(0) & vbCr
        'd Era name. blank.
        tStatus_string = tStatus_string & _
            "3.1d, Era name: " & _
            CultureInfo.CurrentCulture.DateTimeFormat.GetEraName(0) & vbCr
        'e Long date pattern. dd MMMM yyyy
        tStatus_string = tStatus_string & _
            "3.1e, Long date pattern: " & _
             CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern & vbCr
        'f Native calendar name. Gregorian Calendar.
        tStatus_string = tStatus_string & _
            "3.1f, Native calendar name: " & _
             CultureInfo.CurrentCulture.DateTimeFormat.NativeCalendarName & vbCr
        'g Time separator. :
        tStatus_string = tStatus_string & _
            "3.1g, Time separator: " & _
             CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator & vbCr
        'h Short date pattern. dd/MM/yyyy
        tStatus_string = tStatus_string & _
            "3.1h, Short date pattern: " & _
             CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & vbCr

        ' Era index 0 in the culture lines above asks DateTimeFormatInfo for the current era of
        ' the current calendar.
        tStatus_string = tStatus_string & _
            vbCr
        ' Section 4 dumps application state from uApp. Items 4a to 4f end with FULL_STOP and the
        ' later items do not.
        tStatus_string = tStatus_string & _
            "4a: " & uApp.App_name & FULL_STOP & vbCr
        tStatus_string = tStatus_string & _
            "4b: " & uApp.Internal_name & FULL_STOP & vbCr
        tStatus_string = tStatus_string & _
            "4c: " & uApp.Name_short & FULL_STOP & vbCr
        tStatus_string = tStatus_string & _
            "4d: " & uApp.App_build_number & FULL_STOP & vbCr
        tStatus_string = tStatus_string & _
            "4e: " & uApp.App_revision_date & FULL_STOP & vbCr
        tStatus_string = tStatus_string & _
            "4f: " & uApp.Appdata_path & FULL_STOP & vbCr
        tStatus_string = tStatus_string & _
            "4g: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "4h: " & uApp.Default_left & vbCr
        tStatus_string = tStatus_string & _
            "4i: " & uApp.Default_top & vbCr
        tStatus_string = tStatus_string & _
                "4j: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "4k: " & uApp.First_run_in_progress & vbCr
        tStatus_string = tStatus_string & _
                "4l: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "4m: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "4n: " & uApp.Error_log_loc & vbCr
        tStatus_string = tStatus_string & _
                "4o: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "4p: " & uApp.Log_loc & vbCr
        tStatus_string = tStatus_string & _
            "4q: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "4r: " & uApp.Prog_file_path & vbCr
        tStatus_string = tStatus_string & _
            "4s: " & uApp.Initialising & vbCr
        tStatus_string = tStatus_string & _
            "4t: " & uApp.Me_ & vbCr
        tStatus_string = tStatus_string & _
            "4u: " & uApp.End_game & vbCr
        ' 4v shows the Terminating count after the possible increment made above for a
        ' non-standard message.
        tStatus_string = tStatus_string & _
            "4v: " & uApp.Terminating & vbCr
        tStatus_string = tStatus_string & _
            "4w: " & uApp.Debug & vbCr
        tStatus_string = tStatus_string & _
            "4x: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "4y: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "4z: " & uApp.Run_count.Count & vbCr
        tStatus_string = tStatus_string & _
            "4aa: " & uApp.Environment_dump_completed_date & vbCr
        tStatus_string = tStatus_string & _
            "4ab: " & uApp.First_run_completed_date & vbCr
        tStatus_string = tStatus_string & _
            "4ac: " & uApp.First_run_in_progress & vbCr
        tStatus_string = tStatus_string & _
             "4ad: " & uApp.Memory_check_completed_date & vbCr
        tStatus_string = tStatus_string & _
             "4ae: " & uApp.Startup_sequence & vbCr
        tStatus_string = tStatus_string & _
             "4af: " & uApp.Shutdown & vbCr
        tStatus_string = tStatus_string & _
            "4ag: " & uApp.Sql_last_loc & vbCr
        tStatus_string = tStatus_string & _
                "4ah: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "4ai: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "4aj: " & uApp.Appdata_emailed & vbCr

        tStatus_string = tStatus_string & vbCr
        ' Section 5 holds database state from uMemory; slots 5a to 5g are fillers.
        tStatus_string = tStatus_string & _
                "5a: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "5b: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "5c: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "5d: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "5e: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "5f: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "5g: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "5h: " & uMemory.Database_loc & vbCr
        tStatus_string = tStatus_string & _
            "5i: " & uMemory.Table_name & vbCr
        ' Item 5j only shows whether the connection string contains "Password". InStr returns 0
        ' when it is absent, which gives a bare "5j:" line; otherwise a row of asterisks is
        ' written. The command text in 5k is written in full.
        If InStr(uMemory.Conn_str, "Password") = 0 Then
            tStatus_string = tStatus_string & _
                "5j:" & vbCr
        Else
            'The password itself is never written to the log.
            tStatus_string = tStatus_string & _
                "5j: " & "********" & vbCr
        End If
        tStatus_string = tStatus_string & _
            "5k: " & uMemory.Cmd_str & vbCr
        tStatus_string = tStatus_string & _
                "5l: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "5m: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "5n: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "5o: " & uMemory.Rows_affected & vbCr
        tStatus_string = tStatus_string & _
            "5p: " & uMemory.Upgrade_table_name & vbCr
        tStatus_string = tStatus_string & _
            "5q: " & uMemory.Changed & vbCr
        tStatus_string = tStatus_string & _
            "5r: " & uMemory.Indent & vbCr
        tStatus_string = tStatus_string & _
                "5s: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "5t: " & tName_string & vbCr

        ' Section 6 begins with filler slots, then lists speech and profile, window and first-run
        ' wizard settings from uUser.
        tStatus_string = tStatus_string & vbCr
        'Local variables: uLocals.
        tStatus_string = tStatus_string & _
            "6a: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "6b: " & tName_string & vbCr 'Depreciated to save space.
        tStatus_string = tStatus_string & _
            "6c: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "6d: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "6e: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "6f: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "6g: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "6h: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "6i: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "6j: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "6k: " & tName_string & vbCr

        tStatus_string = tStatus_string & _
            "6l: " & uUser.Speech & vbCr

        'Local variables: uUser.
        tStatus_string = tStatus_string & _
                "6m: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "6n: " & uUser.Appdata_path & vbCr
        tStatus_string = tStatus_string & _
            "6o: " & uUser.Cancel & vbCr
        tStatus_string = tStatus_string & _
            "6p: " & uUser.My_dox & vbCr
        tStatus_string = tStatus_string & _
                "6q: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "6r: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "6s: " & uUser.Preferences_changed & vbCr
        tStatus_string = tStatus_string & _
            "6t: " & uUser.Profile_path & vbCr
        tStatus_string = tStatus_string & _
            "6u: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "6v: " & uUser.First_name & vbCr
        tStatus_string = tStatus_string & _
            "6w: " & uUser.First_run_wizard & vbCr
        tStatus_string = tStatus_string & _
            "6x: " & uUser.First_run_wizard_max & vbCr
        tStatus_string = tStatus_string & _
            "6y: " & uUser.First_run_wizard_step & vbCr
        tStatus_string = tStatus_string & _
            "6z: " & uUser.First_run_wizard_loading & vbCr
        tStatus_string = tStatus_string & _
            "6aa: " & uUser.Main_top & vbCr
        tStatus_string = tStatus_string & _
            "6ab: " & uUser.Main_left & vbCr
        tStatus_string = tStatus_string & _
            "6ac: " & uUser.Main_width & vbCr
        tStatus_string = tStatus_string & _
            "6ad: " & uUser.Main_height & vbCr
        tStatus_string = tStatus_string & _
            "6ae: " & uUser.Min_sys_tray & vbCr
        tStatus_string = tStatus_string & _
                "6af: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "6ag: " & uUser.Start_maximised & vbCr
        tStatus_string = tStatus_string & _
            "6ah: " & uUser.Tab_last & vbCr
        tStatus_string = tStatus_string & _
            "6ai: " & uUser.First_run_wizard_completed & vbCr
        tStatus_string = tStatus_string & _
            "6aj: " & uUser.Preferences_loaded & vbCr
        tStatus_string = tStatus_string & _
            "6ak: " & uUser.Database_loc & vbCr

        'Local variables: uOp.
        tStatus_string = tStatus_string & vbCr
        ' Section 7 records operation state from uOp, including the current caller name in 7c.
        ' Screen size comes live from Get_system_metrics_fn, and the current year comes from Now.
        tStatus_string = tStatus_string & _
            "7a: " & uOp.Subr & vbCr
        tStatus_string = tStatus_string & _
            "7b: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "7c: " & uOp.Called_from & vbCr
        tStatus_string = tStatus_string & _
            "7d: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "7e: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "7f: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "7g: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "7h: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "7i: " & uOp.Result & vbCr
        tStatus_string = tStatus_string & _
                "7j: " & Get_system_metrics_fn(SystemMetrics.SM_CXSCREEN) & vbCr 'Screen width.
        tStatus_string = tStatus_string & _
                "7k: " & Get_system_metrics_fn(SystemMetrics.SM_CYSCREEN) & vbCr 'Screen height.
        tStatus_string = tStatus_string & _
                "7l: " & uOp.Success & vbCr
        tStatus_string = tStatus_string & _
                "7m: " & Year(Now) & vbCr 'This year.
        tStatus_string = tStatus_string & _
                "7n: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "7o: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "7p: " & uOp.Event_ & vbCr
        tStatus_string = tStatus_string & _
                "7q: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "7r: " & uOp.Administer & vbCr
        tStatus_string = tStatus_string & _
                "7s: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
            "7t: " & uOp.Diagnostics.All_tables_done & vbCr
        tStatus_string = tStatus_string & _
            "7u: " & uOp.Diagnostics.All_tables_in_progress & vbCr
        tStatus_string = tStatus_string & _
            "7v: " & uOp.Diagnostics.In_progress & vbCr
        tStatus_string = tStatus_string & _
                "7w: " & uOp.Form_initialising & vbCr
        tStatus_string = tStatus_string & _
                "7x: " & uOp.Form_updating & vbCr
        tStatus_string = tStatus_string & _
                "7y: " & uOp.Form_refreshing & vbCr
        tStatus_string = tStatus_string & _
                "7z: " & uOp.Form_loaded & vbCr
        tStatus_string = tStatus_string & _
                "7aa: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "7ab: " & tName_string & vbCr 'Form_loading - depreciated.

        'Last error local variables.
        tLocals.Step_ = "tLocals_external:"

        ' Items 7ac to 7ap are a snapshot of the caller's record. Its Error_number and
        ' Error_description are whatever the caller captured, which can differ from the uError
        ' values reported above.
        tStatus_string = tStatus_string & _
                "7ac: " & tLocals_external.Subr & vbCr
        tStatus_string = tStatus_string & _
                "7ad: " & tLocals_external.Step_ & vbCr
        tStatus_string = tStatus_string & _
                "7ae: " & tLocals_external.Changed & vbCr
        tStatus_string = tStatus_string & _
                "7af: " & tLocals_external.Status & vbCr
        tStatus_string = tStatus_string & _
                "7ag: " & tLocals_external.Success & vbCr
        tStatus_string = tStatus_string & _
                "7ah: " & tLocals_external.Continue_ & vbCr
        tStatus_string = tStatus_string & _
                "7ai: " & tLocals_external.Msg & vbCr
        tStatus_string = tStatus_string & _
                "7aj: " & tLocals_external.Response & vbCr
        tStatus_string = tStatus_string & _
                "7ak: " & tLocals_external.Steps_completed & vbCr
        tStatus_string = tStatus_string & _
                "7al: " & tLocals_external.Steps_to_complete & vbCr
        tStatus_string = tStatus_string & _
                "7am: " & tLocals_external.Error_number & vbCr
        tStatus_string = tStatus_string & _
                "7an: " & tName_string & vbCr
        tStatus_string = tStatus_string & _
                "7ao: " & tLocals_external.Error_description & vbCr
        tStatus_string = tStatus_string & _
                "7ap: " & tLocals_external.Error_count & vbCr

        'Registration info.
        tStatus_string = tStatus_string & vbCr
        ' Section 10 writes the registration, trial and code values from uReg as they stand.
        tStatus_string = tStatus_string & _
                "10a: " & uReg.Email_address & vbCr
        tStatus_string = tStatus_string & _
                "10b: " & uReg.Trial_30_day & vbCr
        tStatus_string = tStatus_string & _
                "10c: " & uReg.Trial_30_day_from_date & vbCr
        tStatus_string = tStatus_string & _
            "10d: " & uReg.Trial_30_day_20_days_notified & vbCr
        tStatus_string = tStatus_string & _
                "10e: " & uReg.Code & vbCr
        tStatus_string = tStatus_string & _
                "10f: " & uReg.Code_sent & vbCr
        tStatus_string = tStatus_string & _
                "10g: " & uReg.Registered & vbCr

        'Active info.
        tStatus_string = tStatus_string & vbCr
        ' Section 11 gives locale, currency and organisation values from uActive; the country was
        ' filled in earlier if it was blank.
        tStatus_string = tStatus_string & _
                "11a: " & uActive.Country & vbCr
        tStatus_string = tStatus_string & _
                "11b: " & uActive.Currency_tla & vbCr
        tStatus_string = tStatus_string & _
                "11c: " & uActive.Currency_symbol & vbCr
        tStatus_string = tStatus_string & _
                "11d: " & uActive.Currency_format & vbCr
        tStatus_string = tStatus_string & _
            "11e: " & uActive.Corporation_name & vbCr
        tStatus_string = tStatus_string & _
            "11f: " & uActive.Branch_name & vbCr

        'Export every error associated variable.

        tStatus_string = tStatus_string & vbCr
        tStatus_string = tStatus_string & _
            "End of report."
        tStatus_string = tStatus_string & vbCr

        tLocals.Step_ = "Call Error write micron"

        ' Error_write_micron receives the finished text on every path that gets this far, whether
        ' or not Log_write runs below.
        Error_write_micron(tStatus_string)

        'If an error occurs in the log table then don't try to save it in there.
        If Not tTable_name = uTables.Log And Not uOp.Called_from = "Log write memory" Then
            ' Log_write is skipped for errors about the log table or raised from "Log write
            ' memory", so a failing log write does not call itself again. tLocals.Success is set
            ' to True_ before the call. uOp.Success is forced to False afterwards, so the failed
            ' operation stays marked as failed.
            tLocals.Success = enumBoolean_extended.True_
            Log_write(tLocals, 0, False)
            uOp.Success = False
        End If

        ' Clearing Called_from means a "Log write memory" marker affects only the one report it
        ' was set for.
        uOp.Called_from = TEXT_BLANK

    End Sub


    ''' <summary>
    ''' Turns the caller's Error_number into a recovery action written back into the ByRef record.
    ''' Errors 55, 75 and 76 retry until uError.Count goes above 5 and then increment
    ''' uApp.Terminating; for example, a count of 5 still retries and 6 gives up. Most paths finish
    ''' at L0, where Success_check decides uOp.Success. The two Exit Sub give-up paths leave
    ''' uOp.Success as it was, except that error 76 has already set it to False.
    ''' </summary>
    Public Sub Error_handler_for_text_file(ByRef tLocals_external As udtLocals)
        '    Subroutines called: Msgbox_OBTELIO_top, Error_clear, First_run_make_folders, Success_check
        '    Summary: Text file functions. Errors are handled by this subroutine.

        Dim tLocals As New udtLocals

        tLocals.Subr = "Error handler for text file"
        tLocals.Step_ = "Begin error selection"

        ' A zero error number selects nothing, so control goes straight to Success_check.
        If Not tLocals_external.Error_number = 0 Then

            ' No recovery is attempted once Terminating is nonzero, for example after a
            ' non-standard message counted in Error_write_mega.
            If uApp.Terminating = 0 Then
                With tLocals_external
                    Select Case .Error_number
                        Case 0
                            Stop
                        Case 52
                            Stop
                        Case 53

                            'File Not Found.

                            If System.Diagnostics.Debugger.IsAttached Then Stop
                            ' File-not-found is not retried: the caller is told to continue, and
                            ' Msg carries a file-not-found text with the number taken from Err()
                            ' at this moment.
                            .Action = enumActions.Continue_
                            .Msg = "File Not Found." & _
                            vbCr & vbCr & _
                            "Error number " & Str(Err().Number) & "."
                        Case 55 'File already open.

                            Dim FileNumber(0) As Integer
                            ' FreeFile returns the lowest unused file number, so FreeFile() - 1
                            ' points at the number just below it. With handles 1 and 2 open,
                            ' FreeFile gives 3 and handle 2 is closed before the retry.
                            FileNumber(0) = FreeFile() - 1
                            FileClose(FileNumber)
                            ' Giving up increments Terminating and leaves at once, skipping
                            ' Success_check.
                            If uError.Count > 5 Then
                                uApp.Terminating = uApp.Terminating + 1
                                Exit Sub
                            Else
                                .Action = enumActions.Retry
                            End If

                        Case 75 'Path/file access error.
                            ' The same handle-closing step is used for path or file access errors.
                            Dim FileNumber(0) As Integer
                            FileNumber(0) = FreeFile() - 1
                            FileClose(FileNumber)
                            ' After more than five errors this branch does not simply exit. It
                            ' shows a critical OK-only alert, marks the operation failed, clears
                            ' this routine's own local record through Error_clear and jumps to L0.
                            If uError.Count > 5 Then
                                uApp.Terminating = uApp.Terminating + 1
                                uError.Message = "Error logging is un-available, due to a computer session error. Please restart this machine as soon as possible."
                                tLocals.Step_ = "Call Msgbox OBTELIO top"
                                Msgbox_OBTELIO_top(uError.Message, _
                                              enumAlert_types.Critical, _
                                              enumDialogue_types.Okay_only, _
                                              tLocals_external.Subr)
                                uOp.Success = False
                                Error_clear(tLocals, False)
                                GoTo L0
                            Else
                                .Action = enumActions.Retry
                            End If

                        Case 76 'Path not found.

                            Stop
                            ' For a missing path, the caller's error state and Err are cleared
                            ' first and the folders are recreated with
                            ' First_run_make_folders(False). The operation is marked failed, then
                            ' retried or abandoned on the same count of 5.
                            Error_clear(tLocals_external, False)
                            Err.Clear()
                            tLocals.Step_ = "Call First run make folders"
                            First_run_make_folders(False)
                            uOp.Success = False
                            If uError.Count > 5 Then
                                uApp.Terminating = uApp.Terminating + 1
                                Exit Sub
                            Else
                                .Action = enumActions.Retry
                            End If

                    End Select

                End With
            End If

        End If

L0:
        ' Success_check works on this routine's local record, not the caller's. Only a result of
        ' True_ sets uOp.Success to True; any other value marks it False.
        Success_check(tLocals, True)

        If tLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            If System.Diagnostics.Debugger.IsAttached Then Stop
        End If

        Exit Sub

    End Sub


#End Region 'Error handlers



End Module
