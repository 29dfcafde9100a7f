' Shared helper routines for text clean-up, clipboard copying, alert sounds, status-bar messages,
' taskbar detection, date conversion and outcome checking. They report through module-level state
' (uOp, uError, uApp, uUser, uDialogue) and the main form's status labels, not through return
' codes. Routines that track an outcome build a local udtLocals record, set its Subr and Step_,
' and finish by passing it to Success_check, which folds global error state, error counts, status
' and step progress into one Success value. Callers then often copy that value into uOp.Success.
' Date_convert_date_to_string uses Date_convert_string_to_date to validate its fallback output.
Imports Financier.SQL_fn
Imports System
Imports System.ComponentModel
Imports System.Data.SQLClient
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Management
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.Win32

Partial Friend Module Kernel_common
    ''' <summary>
    ''' Converts US English into Aus English
    ''' </summary>
    Function English_convert_fn(ByRef tString As String, Optional tSilent As Boolean = False, Optional tSource_is_scn As Boolean = False) As String
        ' Logged at initiation, then Status is reset and Step_ is filled in, so that the later
        ' Success_check does not fail for an empty step.
        Dim uLocals As New udtLocals With {.Subr = "Convert to English", .Status = enumStatus.Initiation} : Log_write(uLocals, 1, False) : uLocals.Status = enumStatus.Null_ : uLocals.Step_ = "Main start"


        
        ' Unless tSilent, the status label is cleared here and set again at the end with True as
        ' the second argument.
        If Not tSilent Then frmMain.Statuslabel1_set("", False)


        ' The replacements run in this order on the ByRef argument, so the caller's variable
        ' changes as well as being returned. Replace compares case-sensitively by default and
        ' matches anywhere in the text, unless the pattern includes a space or a \b boundary. The
        ' double-space rule runs once, so three spaces become two.
        tString = Replace(tString, "  ", " ") : tString = Replace(tString, "&", "and") : tString = Replace(tString, "acqua", "aqua") : tString = Replace(tString, "anti ", "anti-")
        ' Rules guarded by tSource_is_scn expand abbreviations only for text flagged as coming
        ' from that source. The unguarded rules apply to every string.
        If tSource_is_scn Then tString = Replace(tString, "bklt", "booklet")
        If tSource_is_scn Then tString = Replace(tString, "c/s", "C.S.")
        If tSource_is_scn Then tString = Replace(tString, "cass ", "cassette ")
        If tSource_is_scn Then tString = Replace(tString, "cass)", "cassette)")
        tString = Replace(tString, "center", "centre") : tString = Replace(tString, "check #", "cheque #") : tString = Replace(tString, "color", "colour") : tString = Replace(tString, "counseling", "counselling") : tString = Replace(tString, "formulas", "formulae")
        If tSource_is_scn Then tString = Replace(tString, "HNDBK", "handbook")
        If tSource_is_scn Then tString = Replace(tString, "Hndbk", "handbook")
        tString = Replace(tString, "honor", "honour")
        If tSource_is_scn Then tString = Replace(tString, "i/c", "I.C.")
        ' The "ize" rule needs at least three word characters before "ize". It skips a word
        ' character followed by "s" just before it, and skips a following "n". So "organize"
        ' becomes "organise", while "size" (too short), "downsize" ("ns" before it) and "citizen"
        ' (followed by "n") are left alone.
        tString = Replace(tString, " ive ", " I've ") : tString = Regex.Replace(tString, "(?<=\w{3})(?<!\ws)ize(?!n)", "ise") : tString = Replace(tString, "jewelry", "jewellery")
        If tSource_is_scn Then tString = Replace(tString, "LATAM", "LatAm")
        tString = Replace(tString, "ltd ", "Ltd. ") : tString = Replace(tString, "mag ", "magazine ") : tString = Replace(tString, "mens", "men's") : tString = Replace(tString, "mold", "mould") : tString = Replace(tString, "non ", "non-")
        tString = Replace(tString, "pkg", "package")
        If tSource_is_scn Then tString = Replace(tString, "pts/sp", "PTS-SP")
        tString = Replace(tString, "pty ", "Pty. ") : tString = Replace(tString, "p/l", "Pty. Ltd. ")
        If tSource_is_scn Then tString = Replace(tString, "r/d", "rundown")
        ' The \b boundaries limit this to "rons" as a whole word, so words that contain it are
        ' untouched.
        If tSource_is_scn Then tString = Regex.Replace(tString, "\brons\b", "Ron's")
        ' The misspelling is corrected before the "SCN"/"Scn" expansions, which work on different
        ' letters and do not interact with it.
        If tSource_is_scn Then tString = Replace(tString, "Scientoloy", "Scientology")
        If tSource_is_scn Then tString = Replace(tString, "SCN", "Scientology")
        If tSource_is_scn Then tString = Replace(tString, "Scn", "Scientology")
        tString = Replace(tString, "theater", "theatre")
        If tSource_is_scn Then tString = Replace(tString, "TROUBLESHOOTER", "trouble-shooter")
        ' A standalone " trs " is handled by this rule first and becomes " TR's ", so the next
        ' rule no longer finds " trs" in it.
        If tSource_is_scn Then tString = Replace(tString, "trs ", "TR's ")
        If tSource_is_scn Then tString = Replace(tString, " trs", " TR's")
        tString = Replace(tString, "vol ", "volume ")
        If tSource_is_scn Then tString = Regex.Replace(tString, "\bwth\b", "TWTH")

        ' Outcome is evaluated with completion, so Status ends as Completion or Failed before the
        ' closing log entry.
        Success_check(uLocals, True) : Log_write(uLocals, 0, False)

        English_convert_fn = tString

        If Not tSilent Then frmMain.Statuslabel1_set("", True)
        uOp.Subr = ""

    End Function
    ''' <summary>
    ''' Ensure that string is sentence case
    ''' </summary>
    Function Sentence_case_fn(ByRef tString As String) As String
        uOp.Subr = "Sentence case fn"
        ' Only the first character is upper-cased and the rest is lower-cased, so "hELLO World"
        ' gives "Hello world". An empty string returns empty because Left and Mid return empty
        ' past the end.
        Dim Temp = UCase(Left(tString, 1)) & LCase(Mid(tString, 2))
        uOp.Subr = ""
        Return Temp
    End Function
    ''' Title case conversion
    Function Title_case_fn(ByRef tString As String) As String
        ' ProperCase upper-cases the first letter of each word and lower-cases the rest, so
        ' "mcDONALD" becomes "Mcdonald".
        Return StrConv(tString, VbStrConv.ProperCase)
    End Function
    ''' <summary>
    ''' Copies supplied text to the clipboard
    ''' </summary>
    Sub Clipboard_copy_to(tText As String)
        ' Empty text is ignored. A clipboard failure is recorded in uError.Description instead of
        ' being raised to the caller.
        If tText <> "" Then
            Try
                My.Computer.Clipboard.SetText(tText)
            Catch ex As Exception
                Stop
                uError.Description = ex.Message
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Plays the alert sound. Warns user if the sound file is not found
    ''' </summary>
    Sub Sound_alert(Optional tWait_to_complete As Boolean = False)

        ' The file is looked for first under the uOBTELIO resources path. If it is missing, the
        ' uUser resources path is tried and a red status message is shown.
        Dim File_name = uOBTELIO.Resources_path & "\" & "Alert.wav"
        If Dir(File_name) = "" Then
            Stop
            File_name = uUser.Resources_path & "\" & "Alert.wav"
            uError.Source = Reflection.MethodBase.GetCurrentMethod.Name
            uError.Message = "Sound alert file not found."
            frmMain.Statuslabel2_set(uError.Message, Color.Red)
            ' First_run is called only once the startup sequence counter is past 20.
            If uApp.Startup_sequence > 20 Then First_run()
        End If

        ' Re-checked after the fallback, so playback happens only if one of the two locations
        ' holds the file.
        If Dir(File_name) <> "" Then
            Try
                ' Blocking playback is used when the caller asks for it or when the dialogue was
                ' raised from "Version check". Otherwise the sound plays in the background and
                ' control returns at once.
                If tWait_to_complete Or uDialogue.Called_from = "Version check" Then
                    My.Computer.Audio.Play(File_name, AudioPlayMode.WaitToComplete)
                Else
                    My.Computer.Audio.Play(File_name, AudioPlayMode.Background)
                End If
            Catch ex As Exception
                uError.Description = ex.Message
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Indicator of activity completion
    ''' </summary>
    Sub Ready(tPlay_sound As Boolean, Optional tText As String = "")
        Dim uLocals As New udtLocals
        ' Err_ is also reached by normal flow, so the handler block acts only when Err.Number is
        ' non-zero.
        On Error GoTo Err_
        
        If tText = "" Then tText = uApp.App_name & ": ready."

        frmMain.ToolStripStatusLabel1.Text = tText

        If tPlay_sound Then
            ' Uses the same two-location lookup as Sound_alert, but with no status message when
            ' both are missing.
            Dim File_name As String = uOBTELIO.Resources_path & "\" & "Ready.wav"
            If Dir(File_name) = "" Then
                Stop
                File_name = uUser.Resources_path & "\" & "Ready.wav"
                If Dir(File_name) = "" Then Stop
            End If

            If Dir(File_name) <> "" Then My.Computer.Audio.Play(File_name, AudioPlayMode.Background)
        End If

Err_:
        If Err.Number <> 0 Then
            Error_captured(uLocals, False)
            ' The full capture and display of an error happen only while the application is not
            ' terminating.
            If uApp.Terminating = 0 Then
                Dim ErrNum As Decimal = uLocals.Error_number
                Error_captured(uLocals, True)
                Error_display(uLocals)
            End If
        End If
        uOp.Subr = ""

    End Sub
    ''' <summary>
    ''' Identifies Windows taskbar location
    ''' </summary>
    Sub Get_taskbar_location()
        ' Only the primary screen is examined. The taskbar side is inferred from how the working
        ' area is smaller than the full bounds.
        Dim Screens As Rectangle = Screen.PrimaryScreen.Bounds, WorkingArea As Rectangle = Screen.PrimaryScreen.WorkingArea

        ' A shorter working area means a horizontal taskbar, and a non-zero Y means it sits above.
        ' For example, a 1080-high screen with a working area at Y=40 and height 1040 gives Top,
        ' and the same area at Y=0 gives Bottom.
        If WorkingArea.Height < Screens.Height And WorkingArea.Y > 0 Then
            uUser.Taskbar_location = enumTaskbar_Location.Top
        ElseIf WorkingArea.Height < Screens.Height And WorkingArea.Y = 0 Then
            uUser.Taskbar_location = enumTaskbar_Location.Bottom
        ElseIf WorkingArea.Width < Screens.Width And WorkingArea.X > 0 Then
            uUser.Taskbar_location = enumTaskbar_Location.Left
        ElseIf WorkingArea.Width < Screens.Width And WorkingArea.X = 0 Then
            uUser.Taskbar_location = enumTaskbar_Location.Right
        Else
            ' When the working area equals the full bounds (no taskbar space reserved), Top is
            ' assumed.
            uUser.Taskbar_location = enumTaskbar_Location.Top
        End If
        uOp.Success = True
    End Sub
    ''' <summary>
    ''' Formats the passed date
    ''' </summary>
    Function Date_format_fn(tDate As Date, Optional tLong As Boolean = False) As String
        Dim uLocals As New udtLocals With {.Subr = "Format date"}, Temp As String = Nothing

        ' In debug mode the culture's short date patterns are captured only for inspection. They
        ' do not affect the output.
        If uApp.Debug Then uLocals.Msg = CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
        If uApp.Debug Then uLocals.Msg = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        ' The short form uses a fixed year.month.day pattern whatever the regional settings. The
        ' long form adds the full month name and the weekday, taken from the current culture.
        Temp = Format(tDate, "yyyy.MM.dd")
        If tLong Then Temp = Format(tDate, "yyyy MMMM dd, dddd")

        Return Temp
    End Function
    ''' <summary>
    ''' Attempts to convert string to date
    ''' </summary>
    Sub Date_convert_string_to_date(ByRef tDate As udtDate)

        'Convert text to date
        Dim uLocals As udtLocals
        Try
            ' DateValue is tried first. Each later ParseExact attempt runs only while Date_ still
            ' holds the default Date value (Nothing).
            tDate.Date_ = DateValue(tDate.String_)
        Catch ex As Exception
            uLocals.Error_description = ex.Message
        End Try
        ' The error text is cleared after each attempt, so a failed parser does not count against
        ' a later one that succeeds.
        uLocals.Error_description = ""

        If tDate.Date_ = Nothing Then
            Try
                Dim tCulture_current As New CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name)
                tDate.Date_ = Date.ParseExact(tDate.String_, "d", tCulture_current)
            Catch ex As Exception
                uLocals.Error_description = ex.Message
            End Try
            uLocals.Error_description = ""
        End If

        If tDate.Date_ = Nothing Then
            Try
                Dim tCulture_en_GB As New CultureInfo("en-GB")
                ' The "d" standard pattern under en-GB reads day before month, which covers text
                ' that the current culture rejects.
                tDate.Date_ = Date.ParseExact(tDate.String_, "d", tCulture_en_GB)
            Catch ex As Exception
                uLocals.Error_description = ex.Message
            End Try
            uLocals.Error_description = ""
        End If

        If tDate.Date_ = Nothing Then
            Try
                Dim tCulture_current As New CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name)
                tDate.Date_ = Date.ParseExact(tDate.String_, CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern, tCulture_current)
            Catch ex As Exception
                uLocals.Error_description = ex.Message
            End Try
            uLocals.Error_description = ""
        End If
        ' uLocals is local and is discarded, so the caller sees a failure only as Date_ left at its
        ' default value.
        If tDate.Date_ = Nothing Or Not IsDate(tDate.Date_) Then
            Stop
            uLocals.Error_count += 1 : uLocals.Error_description = uLocals.Step_ & " failed." : uLocals.Status = enumStatus.Failed : uLocals.Success = enumBoolean_extended.False_
        End If
    End Sub
    ''' <summary>
    ''' Converts date to string
    ''' </summary>
    Sub Date_convert_date_to_string(ByRef tDate As udtDate)

        Dim uLocals As New udtLocals, Regional_setting As String = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern : uLocals.Subr = "Convert date to string"

        If IsDate(tDate.Date_) Then

            Try

                ' Output depends on the current short date pattern. An exact dotted year-first
                ' pattern is written with dashes in place of the dots.
                If Regional_setting = "yyyy.MM.dd" Then                                                 ' European format with dot delimiters
                    tDate.String_ = tDate.Date_.ToString("yyyy.MM.dd")
                    tDate.String_ = Replace(tDate.String_, ".", "-")                                    ' Replace dot delimiters with dash

                ElseIf InStr(Regional_setting, "yyyy/MM/d") > 0 Or
                       InStr(Regional_setting, "yyyy/M/d") > 0 Or
                       InStr(Regional_setting, "d-M-yy") > 0 Or
                       InStr(Regional_setting, "d-MM-yy") > 0 Or
                       InStr(Regional_setting, "d-MM-yyyy") > 0 Or
                       InStr(Regional_setting, "d-M-yyyy") > 0 Or
                       InStr(Regional_setting, "d/M/yyyy") > 0 Or
                       InStr(Regional_setting, "d/MM/yyyy") > 0 Or
                       InStr(Regional_setting, "M/d/yy") > 0 Or
                       Regional_setting = "M/dd/yy" Then
                    ' Tests use InStr, so substrings match. A regional "dd/MM/yyyy" contains
                    ' "d/MM/yyyy" and takes this branch, writing the date in the culture's own
                    ' pattern.
                    tDate.String_ = tDate.Date_.ToString(CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)

                ElseIf InStr(Regional_setting, "d.M.yy") > 0 Or                                         ' European format with dot delimiters
                       InStr(Regional_setting, "d.MM.yy") > 0 Or
                       InStr(Regional_setting, "dd.M.yy") > 0 Then
                    ' Dotted day-first patterns are written in the culture's pattern, then the
                    ' dots are changed to dashes.
                    tDate.String_ = tDate.Date_.ToString(CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
                    tDate.String_ = Replace(tDate.String_, ".", "-")                                    ' Replace dot delimiters with dash

                ElseIf Regional_setting = "dd-MMM-yy" Then
                    ' A regional pattern with a month abbreviation is written as numeric
                    ' day/month/year with slashes instead.
                    tDate.String_ = tDate.Date_.ToString("dd/MM/yyyy")

                Else
                                                                                                        ' Everything else, lets make a guess and defer validation
                    tDate.String_ = tDate.Date_.ToString("yyyy.MM.dd") : tDate.String_ = Replace(tDate.String_, ".", "-") : uLocals.Step_ = "Validate it"
                    ' The year-month-day fallback is validated by parsing it back. A result equal
                    ' to the default Date or the 1904 epoch counts as failure.
                    Dim uDate_ As New udtDate With {.String_ = tDate.String_} : Date_convert_string_to_date(uDate_)
                    If uDate_.Date_ = #1/1/1904# Or uDate_.Date_ = #1/1/0001# Then Stop : uLocals.Error_count += 1 : uLocals.Error_description = "Date supplied was not valid" : uLocals.Status = enumStatus.Failed : uLocals.Success = enumBoolean_extended.False_
                End If

                uLocals.Step_ = "Remove any time component"
                ' Everything from the first space onward is dropped, so a time part appended by a
                ' pattern does not reach the caller.
                If InStr(tDate.String_, " ") > 0 Then tDate.String_ = Left(tDate.String_, (InStr(tDate.String_, " ") - 1))

            Catch ex As Exception
                Stop : uLocals.Error_description = ex.Message
            End Try

        Else
            Stop
            ' Date_ is reset to its default, so callers see the failure the same way as in the
            ' parse routine. Step_ is still empty here, which also makes Success_check fail.
            uLocals.Error_count += 1 : uLocals.Error_description = "Date supplied was not valid" : uLocals.Status = enumStatus.Failed : uLocals.Success = enumBoolean_extended.False_ : tDate.Date_ = Nothing
        End If

        Success_check(uLocals, True)
        If uLocals.Success = enumBoolean_extended.True_ Then
            ' The evaluated outcome is copied into the shared uOp.Success. On failure, the status
            ' label shows the routine name as failed.
            uOp.Success = True                                                                          ' Set to appropriate default
        Else
            uOp.Success = False : Stop : frmMain.Statuslabel1_failed(uLocals.Subr)
        End If

    End Sub
    ''' <summary>
    ''' Ensures that success criteria are met before exiting. Note: No error reporting below here, as it is called from the error reporting sub
    ''' </summary>
    Sub Success_check(ByRef tLocals As udtLocals, Optional tCompletion As Boolean = True)

        ' Global error state is checked only when no routine has recorded an error, or when this
        ' routine itself recorded it. That keeps one routine's failure from marking every later
        ' caller as failed.
        If uError.Last_error_sub = "" Or uError.Last_error_sub = tLocals.Subr Then
            If Err.Number <> 0 Then tLocals.Success = enumBoolean_extended.False_ : Stop
            ' An empty uOp.Event_ counts as failure, so callers must have an event set before
            ' reaching here.
            If uOp.Event_ = "" Then tLocals.Success = enumBoolean_extended.False_ : Stop
            If uError.Number <> 0 Then tLocals.Success = enumBoolean_extended.False_ : Stop
            If uApp.Terminating > 0 Then tLocals.Success = enumBoolean_extended.False_ : Stop
        End If
        If tLocals.Error_count > 0 Then tLocals.Success = enumBoolean_extended.False_ : Stop
        If tLocals.Error_description <> "" Then tLocals.Success = enumBoolean_extended.False_
        If tLocals.Subr = "" Then tLocals.Error_description = "tLocals.Subr was not populated" : tLocals.Success = enumBoolean_extended.False_
        If tLocals.Status = enumStatus.Failed Then tLocals.Success = enumBoolean_extended.False_ : Stop
        If tLocals.Step_ = "" Then
            ' An earlier error description is kept; only an empty one is replaced by the
            ' missing-step note.
            If tLocals.Error_description = "" Then tLocals.Error_description = "tLocals.Step_ was not populated"
            tLocals.Success = enumBoolean_extended.False_ : Stop
        End If
        ' Routines that set Steps_to_complete must raise Steps_completed to at least that count,
        ' or they are marked as failed.
        If tLocals.Steps_completed < tLocals.Steps_to_complete Then tLocals.Success = enumBoolean_extended.False_ : Stop
        ' A False_ already set by the caller survives too, since every check above only ever sets
        ' False_. tCompletion controls whether Status is finalised.
        If tLocals.Success = enumBoolean_extended.False_ Then
            If tCompletion Then tLocals.Status = enumStatus.Failed
        Else
            If tCompletion Then
                ' For a skipped action, Step_ is replaced by the enum name, so the record shows
                ' "Skip".
                If tLocals.Action = enumActions.Skip Then tLocals.Step_ = tLocals.Action.ToString
                ' A Cancelled status is preserved. Any other status becomes Completion.
                If tLocals.Status <> enumStatus.Cancelled Then tLocals.Status = enumStatus.Completion
            End If
            ' Any other starting value, including an unset one, becomes True_ when no check
            ' failed.
            tLocals.Success = enumBoolean_extended.True_
        End If

    End Sub
    ''' <summary>
    ''' Displays message box at top of screen
    ''' </summary>
    Sub Msgbox_OBTELIO_top(tPrompt As String, tAlert As enumAlert_types, tType As enumDialogue_types, tCalled_from As String)

        Dim uLocals As New udtLocals With {.Subr = "Msgbox OBTELIO top"}
        ' Refuses to open while another dialogue is active or when any argument is empty or Null,
        ' and jumps straight to Finalise as a failure.
        If uDialogue.Active Or tPrompt = "" Or tAlert = enumAlert_types.Null Or tType = enumDialogue_types.Null Or tCalled_from = "" Then Stop : uLocals.Success = enumBoolean_extended.False_ : GoTo Finalise
        ' The shared dialogue record is cleared before the prompt, alert, type and caller are
        ' loaded, so no fields are left over from a previous dialogue.
        Dialogue_clear() : uLocals.Step_ = "Main start"
        uDialogue.Alert = tAlert : uDialogue.Called_from = tCalled_from : uDialogue.Dialogue_type = tType : uDialogue.Prompt = tPrompt
        ' The main form builds the dialogue from uDialogue. Afterwards, the shared event, success,
        ' error and termination state decide whether to abort.
        frmMain.Top_dialogue_preparation() : If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then Stop : uLocals.Success = enumBoolean_extended.False_ : GoTo Finalise
        uOp.Success = False
        ' If the dialogue has already closed, its result is expected to be None or Cancel, and the
        ' record is cleared again.
        If uDialogue.Active = False Then
            If uDialogue.Dialogue_result = DialogResult.None Or uDialogue.Dialogue_result = DialogResult.Cancel Then Else Stop
            Dialogue_clear()
        End If

Finalise:
        ' Error_process runs before Success_check, so any error it handles is reflected in the
        ' final outcome copied to uOp.Success.
        Error_process(uLocals)
        Success_check(uLocals, True)
        If uLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True                                                                          ' Set to appropriate default
        Else
            uOp.Success = False
        End If

    End Sub

End Module
