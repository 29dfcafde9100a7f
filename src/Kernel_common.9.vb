Option Explicit On

Imports System.IO
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.IO.Compression

Partial Module Kernel_common


    ''' <summary>
    ''' Looks a value up in two hops. The default (unnamed) value of key tKey under the current
    ''' user's hive is read as a key path. That path is opened under the local machine hive, and its
    ''' default value is returned. An empty string comes back when either key is missing or the
    ''' first default value is empty, so callers must treat "" as not found.
    ''' </summary>
    Public Function Registry_get_value_fn(tKey As String) As String
        Dim L As udtLocals = Nothing

        ' These pauses take effect only when a debugger is attached; in a normal run they do
        ' nothing.
        If Debugger.IsAttached Then Debugger.Break()
        Dim tPath As String = String.Empty

        If Debugger.IsAttached Then Debugger.Break()
        ' Using disposes each opened key when its block ends, including when the second key cannot
        ' be found.
        Using tRKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(tKey)
            If tRKey IsNot Nothing Then
                Dim tSubKey As String = tRKey.GetValue("", String.Empty).ToString

                ' Only a non-empty default value is used as the second path; otherwise tPath stays
                ' empty.
                If tSubKey <> "" Then
                    Using RKey_subkey As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(tSubKey)
                        If RKey_subkey IsNot Nothing Then tPath = RKey_subkey.GetValue("", String.Empty).ToString
                    End Using
                End If
            End If
        End Using

        Return tPath
    End Function

    ''' <summary>
    ''' Zips the whole folder tPath into one archive in the roaming application data folder. It
    ''' returns the archive's full path, or "" when tPath is empty or zipping fails. The name begins
    ''' with today's date as formatted by Date_format_fn, so every call on the same day targets the
    ''' same file.
    ''' </summary>
    Public Function Compression_fn(tPath As String, Optional tCompress As Boolean = False) As String
        Dim L As udtLocals : L = Nothing
        Dim tCompressed_file_full_name As String = ""
        Dim tReturned As String = ""

        If tPath <> "" Then
            tCompressed_file_full_name = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            tCompressed_file_full_name &= "\" & Date_format_fn(Date.Today, False)
            tCompressed_file_full_name &= " GalnoTor Systems appdata.zip"

            ' An archive left by an earlier call on the same day is deleted first, because
            ' ZipFile.CreateFromDirectory throws if the destination file already exists.
            If Dir(tCompressed_file_full_name) <> "" Then
                Try
                    L.Step_ = "Kill " & tCompressed_file_full_name
                    Kill(tCompressed_file_full_name)
                Catch ex As Exception
                    L.Error_description = ex.Message
                    Debugger.Break()
                End Try
            End If

            ' The file is checked again rather than using Else, so a failed delete above leaves
            ' the file in place, skips zipping and makes the function return "".
            If Dir(tCompressed_file_full_name) = "" Then
                Try
                    L.Step_ = "Zip " & tCompressed_file_full_name
                    ZipFile.CreateFromDirectory(tPath, tCompressed_file_full_name)
                    ' The path is set only after CreateFromDirectory returns, so an exception
                    ' leaves the return value empty.
                    tReturned = tCompressed_file_full_name
                Catch ex As Exception
                    L.Error_description = ex.Message
                    Debugger.Break()
                End Try
            End If
        End If

        Return tReturned
    End Function

    ''' <summary>
    ''' Runs the registration and trial flow and reports its outcome through uOp.Success. A
    ''' development machine is marked registered at once. Otherwise a registered copy just hides the
    ''' menu item for entering a code. A copy in trial gets a reminder on days 20 to 29 and an
    ''' expiry notice from day 30. A copy not in trial is asked for its code if one was already
    ''' sent; if not, a registration request is started.
    ''' </summary>
    Public Sub Registration()
        Dim L As udtLocals : L = Nothing
        L.Subr = "Registration"
        L.Status = enumStatus.Initiation

        If uMachine.Development_machine Then
            ' Preferences are flagged as changed only on the first switch to registered, so later
            ' runs on a development machine do not flag them again.
            If Not uReg.Registered Then uUser.Preferences_changed = True
            uReg.Registered = True
            L.Success = enumBoolean_extended.True_
        Else
            Log_write(L, 0, False)
            uOp.Success = False

            L.Status = enumStatus.Null_
            L.Step_ = "Main start"

            L.Step_ = "Check registration"
            If uReg.Registered Then
                frmMain.Enter_registration_code_tool_strip_menu_item_visibility(False)
            Else
                L.Step_ = "Check 30 day trial"
                ' The copy counts as in trial when the trial flag is set or a start date other
                ' than the default Date value is stored. Registration_request_email sets both
                ' after a successful send.
                If uReg.Trial_30_day Or uReg.Trial_30_day_from_date <> Nothing Then
                    If uApp.Debug Then L.Msg = DateDiff(DateInterval.Day, uReg.Trial_30_day_from_date, Date.Today)
                    L.Step_ = "Check age of trial"
                    ' Days are counted as whole calendar days from the stored start date to today.
                    ' Example: a start 25 days ago gives 25, which is inside 20 to 29, so the
                    ' reminder is offered. A start 12 days ago gives no prompt. A count of 30 or
                    ' more goes to the expiry branch below.
                    If DateDiff(DateInterval.Day, uReg.Trial_30_day_from_date, Date.Today) >= 20 And
                       DateDiff(DateInterval.Day, uReg.Trial_30_day_from_date, Date.Today) < 30 Then
                        ' The reminder is skipped once the 20-day notice flag or Message_reported
                        ' is set, so the user is not prompted on every call.
                        If uReg.Trial_30_day_20_days_notified Then
                        Else
                            If Not uReg.Message_reported Then
                                L.Step_ = "Registration reminder"
                                L.Msg = uApp.App_name & " is not registered."
                                Speak_it(uOp.Subr, L.Msg, 2)
                                uOp.Subr = L.Subr
                                L.Msg &= vbCrLf
                                L.Msg &= "Your 30 day trial has nearly expired. Please enter a registration code in order to continue to use " & uApp.Name_short & "." & vbCrLf
                                L.Msg &= "This can be entered here, or in the Help menu." & vbCrLf
                                L.Msg &= "To request a registration code, enter 'request'."
                                ' Comparing with uDialogue.Prompt keeps the same reminder from
                                ' being raised again while it is already the current prompt.
                                If uDialogue.Prompt <> L.Msg Then
                                    L.Step_ = "Call Inputbox OBTELIO top"
                                    Inputbox_OBTELIO_top(L.Msg, "", uOp.Subr)
                                    uOp.Subr = L.Subr
                                End If
                                ' If the input box leaves a dialogue active, the remaining steps
                                ' are skipped and control jumps straight to the logging and status
                                ' handling.
                                If uDialogue.Active Then GoTo Registration_exit
                            End If
                        End If
                    Else
                        If DateDiff(DateInterval.Day, uReg.Trial_30_day_from_date, Date.Today) >= 30 Then
                            L.Step_ = "Registration expired"
                            If Not uReg.Message_reported Then
                                L.Msg = "Your 30 day trial has expired."
                                Speak_it(uOp.Subr, L.Msg, 2)
                                uOp.Subr = L.Subr
                                L.Msg &= vbCrLf
                                L.Msg &= "Please enter a registration code in order to continue to use " & uApp.Name_short & "." & vbCrLf
                                L.Step_ = "Call Inputbox OBTELIO top"
                                Inputbox_OBTELIO_top(L.Msg, "", uOp.Subr)
                                uOp.Subr = L.Subr
                                If uDialogue.Active Then GoTo Registration_exit
                            End If
                        End If
                    End If
                Else
                    L.Step_ = "Request registration code"
                    ' This copy is not in trial, but a code was already emailed, so the user is
                    ' asked to enter it. An empty answer closes the main form; any other answer is
                    ' passed to Register.
                    If uReg.Code_sent Then
                        L.Msg = "Please enter a registration code to continue to use " & uApp.Name_short & "."
                        Speak_it(L.Subr, L.Msg, 0)
                        uOp.Subr = L.Subr
                        L.Step_ = "Call Inputbox OBTELIO top"
                        Inputbox_OBTELIO_top(L.Msg, "", uOp.Subr)
                        uOp.Subr = L.Subr
                        If uDialogue.Active Then GoTo Registration_exit

                        If uOp.Result = "" Then
                            frmMain.Close()
                        Else
                            Register(uOp.Result)
                        End If
                    Else
                        If uApp.Debug Then L.Msg = DateDiff(DateInterval.Day, uReg.Trial_30_day_from_date, Date.Today)

                        ' This branch is reached only when the trial start date is still the
                        ' default Date value. The day count from year 1 is then far above 30, so
                        ' the request is made even when a code is stored.
                        If uReg.Code = "" Or
                           DateDiff(DateInterval.Day, uReg.Trial_30_day_from_date, Date.Today) >= 30 Then
                            L.Step_ = "Call Registration request"
                            Registration_request()
                            uOp.Subr = L.Subr
                            If uDialogue.Active Then GoTo Registration_exit
                        End If
                    End If
                End If
            End If

Registration_exit:
            Success_check(L, True)
            Log_write(L, 0, False)
            uOp.Success = False
            ' The status label is cleared only when its text lacks the word "registered" (InStr
            ' returns 0), so a registration message stays on screen.
            If InStr(frmMain.ToolStripStatusLabel1.Text, "registered") = 0 Then
                frmMain.Statuslabel1_set("", False)
            End If
        End If

        uOp.Subr = ""

        ' The shared uOp.Success is set from this call's L.Success as the last step, so callers
        ' read the outcome through uOp rather than through a return value.
        If L.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

    ''' <summary>
    ''' Builds the registration code and then emails the request. Each step follows the module's
    ''' convention. The callee reports through uOp.Success, and the caller checks uOp.Event_,
    ''' uOp.Success and uApp.Terminating. The caller then resets uOp.Success to False before the
    ''' next call, so a True left from an earlier call is not read as the next result.
    ''' </summary>
    Public Sub Registration_request()
        Dim L As udtLocals : L = Nothing
        Dim tSubmission As String = ""

        L.Subr = "Registration request"
        uOp.Subr = L.Subr
        uOp.Called_from = L.Subr

        L.Step_ = "Check uReg.Code"
        ' Registration_code_fn may first prompt for an email address; if that prompt is still
        ' open, the uDialogue.Active check below exits before any email is sent.
        uReg.Code = Registration_code_fn()
        uOp.Subr = L.Subr

        If uOp.Event_ = "" Or
           Not uOp.Success Or
           uApp.Terminating > 0 Then
            Debugger.Break()
            L.Error_count += tiN1
            L.Status = enumStatus.Failed
            L.Success = enumBoolean_extended.False_
        Else
            uOp.Success = False
            If uDialogue.Active Then GoTo Registration_request_exit
            uEmail_connection.Smtp_working = True

            L.Step_ = "Call Registration request email"
            Registration_request_email()
            uOp.Subr = L.Subr
            ' A blank uReg.Code also counts as a failure here, since the request email carries the
            ' code.
            If uOp.Event_ = "" Or
               Not uOp.Success Or
               uApp.Terminating > 0 Or
               uReg.Code = "" Then
                Debugger.Break()
                L.Error_count += tiN1
                L.Status = enumStatus.Failed
                L.Success = enumBoolean_extended.False_
            Else
                uOp.Success = False
            End If
        End If

        Error_process(L)

Registration_request_exit:
        Success_check(L, True)
        Log_write(L, 0, False)
        uOp.Subr = L.Subr

        uOp.Success = False
        uOp.Subr = ""
        If Not uDialogue.Active Then frmMain.Statuslabel1_set("Registration request sent.", False)
        If L.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(L.Subr)
        End If
    End Sub

    ''' <summary>
    ''' Sends the submission text to the support address, but only while uReg.Code_sent is False, so
    ''' a request goes out at most once. If the send fails, the user is told to mail the text
    ''' manually. The support address is copied to the clipboard, and the text is written to a file
    ''' in the user's documents folder, which is then opened. If the send succeeds, the 30-day trial
    ''' starts today and preferences are saved; Registration later measures the trial's age from
    ''' that date.
    ''' </summary>
    Public Sub Registration_request_email()
        Dim L As udtLocals : L = Nothing
        Dim tSubmission As String = ""

        L.Subr = "Registration request email"

        ' A blank event name is replaced with this routine's name, so the uOp.Event_ tests after
        ' the send and after the preferences write are not failed by a missing name alone.
        If uOp.Event_ = "" Then
            Debugger.Break()
            uOp.Event_ = L.Subr
        End If

        L.Step_ = "Sending registration request"
        frmMain.Statuslabel1_set(L.Step_, False)

        L.Step_ = "Call Registration request detail"
        ' tSubmission is filled by reference, and the code line is appended after the details.
        Registration_request_detail(tSubmission)
        If tSubmission = "" Then Debugger.Break()
        uOp.Success = False

        tSubmission &= "Submision code: " & uReg.Code & "."

        If Not uReg.Code_sent Then
            Dim tMsg As udtEmail_message : tMsg = Nothing

            L.Step_ = "Initialise email message"
            tMsg.Recipient_address = uOBTELIO.Support_email
            tMsg.Subject = "Registration submission from " & uReg.Email_address & "."
            tMsg.Body = tSubmission

            frmMain.Statuslabel1_set("Registering with GalnoTor Systems...", False)
            Email_smtp.Email_smtp_send(tMsg)
            If uOp.Event_ = "" Or
               Not uOp.Success Or
               uApp.Terminating > 0 Then
                Dim file As udtFile : file = Nothing

                L.Msg = "The GalnoTor Systems server could not be contacted. Please email the following file to " & vbCr
                L.Msg &= uOBTELIO.Support_email & ", in order to register " & uApp.App_name & "." & vbCrLf
                L.Msg &= "This address has been copied to the clipboard for you to paste into your email client."
                L.Step_ = "Call Msgbox OBTELIO top"
                Msgbox_OBTELIO_top(L.Msg, enumAlert_types.Information, enumDialogue_types.Okay_only, L.Subr)
                Clipboard_copy_to(uOBTELIO.Support_email)

                file.File_full_name = uUser.My_dox & "\" & uApp.App_name & " registration submission.txt"
                File_properties_determine_fn(file)
                file.Open_file = file.File_full_name
                ' Classic file I/O on file number tiN1: Output mode creates or overwrites the
                ' file, Print writes the whole submission, and FileClose frees the number for
                ' later use.
                FileOpen(tiN1, file.File_full_name, OpenMode.Output)
                Print(tiN1, tSubmission)
                FileClose(tiN1)
                file.Open_file = ""

                Try
                    ' ShellExecute with the "open" verb hands the written file to its associated
                    ' program. Its return value is kept as text in L.Response, and an exception
                    ' jumps to the exit label.
                    L.Response = CStr(CInt(ShellExecute(IntPtr.Zero,
                                            "open",
                                            file.File_name,
                                            3,
                                            file.File_path,
                                            1)))
                Catch ex As Exception
                    L.Msg = ex.Message
                    GoTo Registration_request_email_exit
                End Try
            Else
                uOp.Success = False
                ' Code_sent, the trial flag and today's start date are stored together, so the
                ' next Registration call sees an active trial at day 0.
                uReg.Code_sent = True
                uReg.Trial_30_day_from_date = Date.Today
                uReg.Trial_30_day = True
                uUser.Preferences_changed = True

                L.Step_ = "Call Preferences write"
                Preferences_write()
                If uOp.Event_ = "" Or
                   Not uOp.Success Or
                   uApp.Terminating > 0 Then
                    Debugger.Break()
                    L.Error_count += tiN1
                    L.Status = enumStatus.Failed
                    L.Success = enumBoolean_extended.False_
                    If L.Continue_ <> enumBoolean_extended.True_ Then GoTo Registration_request_email_exit
                End If
                uOp.Success = False
            End If
        End If

Registration_request_email_exit:
        Error_process(L)
        Success_check(L, True)

        If L.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(L.Subr)
        End If
    End Sub
    ''' <summary>
    ''' Fills tSubmission with one item per line, each ending in a period and vbCr: machine name,
    ''' motherboard id and Windows user name. The email address and application name are added only
    ''' when the stored address passes validation. The motherboard id is looked up only if it is not
    ''' known yet.
    ''' </summary>
    Public Sub Registration_request_detail(ByRef tSubmission As String)
        Dim L As udtLocals : L = Nothing

        L.Subr = "Registration request detail"
        If uMachine.Motherboard_id = "" Then
            L.Step_ = "Call Motherboard id"
            Motherboard_id_determine()
        End If

        L.Step_ = "Assemble tSubmission"
        tSubmission = "Machine name: " & uMachine.Name & "." & vbCr
        tSubmission &= "Motherboard id: " & uMachine.Motherboard_id & "." & vbCr
        tSubmission &= "User: " & Environment.UserName & "." & vbCr

        ' If the stored address is empty, validation opens the email prompt instead, and the
        ' submission is left without its email and software lines.
        If Not Registration_validate_email_fn(uReg.Email_address) Then
            Debugger.Break()
            L.Status = enumStatus.Failed
        Else
            uOp.Success = False
            tSubmission &= "Email: " & uReg.Email_address & "." & vbCr
            tSubmission &= "Software: " & uApp.App_name & "." & vbCr
        End If

        Error_process(L)
        Success_check(L, True)
        Log_write(L, 0, False)
        uOp.Subr = ""
    End Sub

    ''' <summary>
    ''' Joins the five values with "|" and adds a fixed closing phrase, then passes that text and
    ''' uCrypt.Private_key to Crypt_rc4_fn. The result is "" when the email check fails and
    ''' L.Continue_ is not True_.
    ''' </summary>
    Public Function Registration_code_submission_fn(tMachine As String,
                                                    tMotherboard_id As String,
                                                    tUser_name As String,
                                                    tEmail As String,
                                                    tApp_name As String) As String
        Dim L As udtLocals : L = Nothing

        L.Subr = "Registration code submission"

        Registration_code_submission_fn = ""

        L.Step_ = "Test tEmail"
        If Not Registration_validate_email_fn(tEmail) Then
            Debugger.Break()
            L.Error_count += tiN1
            L.Status = enumStatus.Failed
            L.Success = enumBoolean_extended.False_
            If L.Continue_ <> enumBoolean_extended.True_ Then GoTo Registration_code_submission_exit
        End If

        L.Response = tMachine & "|" &
                     tMotherboard_id & "|" &
                     tUser_name & "|" &
                     tEmail & "|" &
                     tApp_name & "|" & "GalnoTor Systems registration code."
        Registration_code_submission_fn = Crypt_rc4.Crypt_rc4_fn(L.Response, uCrypt.Private_key, True)

Registration_code_submission_exit:
        Error_process(L)
        Success_check(L, True)
        Log_write(L, 0, False)

        If L.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(L.Subr)
        End If
    End Function
    ''' <summary>
    ''' Derives the registration code from the machine name, motherboard id, application name,
    ''' Windows user name and email address. These are joined with "!" and encrypted by
    ''' clsEncrypt.Encrypt_it_fn. If the result differs from uReg.Code, it is stored and preferences
    ''' are written. An invalid or missing email returns "".
    ''' </summary>
    Public Function Registration_code_fn() As String
        Dim L As udtLocals : L = Nothing
        Dim Encrypted_text As String = ""

        Registration_code_fn = ""

        L.Subr = "Registration code"
        uOp.Subr = L.Subr

        L.Step_ = "Validate email address"
        If Not Registration_validate_email_fn(uReg.Email_address) Then
            ' When validation has left a dialogue open (the email prompt), this is not counted as
            ' an error; Registration_request checks uDialogue.Active before emailing.
            If uDialogue.Active Then
                uOp.Success = False
            Else
                Debugger.Break()
                L.Error_count += tiN1
                L.Success = enumBoolean_extended.False_
            End If
        Else
            uOp.Subr = L.Subr
            uOp.Success = False

            ' The motherboard id is determined lazily and reused on later calls.
            If uMachine.Motherboard_id = "" Then
                L.Step_ = "Call Motherboard id"
                Motherboard_id_determine()
            End If

            Encrypted_text = uMachine.Name
            Encrypted_text &= "!" & uMachine.Motherboard_id
            uOp.Subr = L.Subr
            Encrypted_text &= "!" & uApp.App_name
            Encrypted_text &= "!" & Environment.UserName
            Encrypted_text &= "!" & uReg.Email_address

            L.Step_ = "Encrypt it"
            Registration_code_fn = clsEncrypt.Encrypt_it_fn(Encrypted_text, True, tiN4)
            uOp.Subr = L.Subr

            If uReg.Code <> Registration_code_fn Then
                uUser.Preferences_changed = True
                uReg.Code = Registration_code_fn

                L.Step_ = "Call Preferences write"
                Preferences_write()
                uOp.Subr = L.Subr
            End If
        End If

        Success_check(L, True)
        Log_write(L, 0, False)

        uOp.Success = False
        uOp.Subr = ""
        If L.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(L.Subr)
        End If
    End Function
    Public Function Registration_validate_email_fn(tEmail As String) As Boolean
        Dim L As udtLocals : L = Nothing

        L.Subr = "Registration validate email"
        uOp.Subr = L.Subr

        Registration_validate_email_fn = False

        If tEmail = "" Then
            L.Step_ = "Request email registration"
            ' While the email prompt is shown, the main form is widened and a first run is flagged
            ' as in progress.
            frmMain.Width = 1240
            uApp.First_run_in_progress = True
            L.Msg = uApp.App_name & " is not registered. Please enter your email address to register " & uApp.Name_short & "."
            L.Step_ = "Announce it"
            Speak_it(L.Subr, L.Msg, 2)
            uOp.Subr = L.Subr
            uOp.Called_from = L.Subr
            uOp.Success = False
            L.Msg = uApp.App_name & " is not registered." & vbCrLf
            L.Msg &= "Please enter your email address to register " & uApp.Name_short & "."
            uDialogue.Called_from = uOp.Subr
            L.Step_ = "Call Inputbox OBTELIO top"
            Inputbox_OBTELIO_top(L.Msg, "", L.Subr)
            uOp.Subr = L.Subr
            If uOp.Event_ = "" Or
               Not uOp.Success Or
               uError.Number <> 0 Then
                Debugger.Break()
                L.Error_count += tiN1
                L.Success = enumBoolean_extended.False_
                GoTo Registration_validate_email_exit
            End If
            uOp.Success = False

            If uDialogue.Active Then GoTo Registration_validate_email_exit
        Else
            L.Step_ = "Validate email"
            If InStr(1, tEmail, "@") > tiN0 And InStr(1, tEmail, ".") > tiN0 Then
                Registration_validate_email_fn = True
                ' These two callers only validate, so the stored address is left unchanged for
                ' them.
                If uOp.Called_from = "tabClient registration preparation" Or
                   uOp.Called_from = "txtReg_rcv_code_LostFocus" Then
                Else
                    If tEmail <> uReg.Email_address Then
                        uReg.Email_address = tEmail
                        uUser.Preferences_changed = True
                        uOp.Subr = L.Subr
                    End If
                End If
            Else
                L.Msg = "The submitted email ('" & uReg.Email_address & "') was determined to be invalid."
                L.Step_ = "Call Msgbox OBTELIO top"
                Msgbox_OBTELIO_top(L.Msg, enumAlert_types.Critical, enumDialogue_types.Okay_only, L.Subr)
                uOp.Subr = L.Subr

                ' With the stored address cleared, the next validation of uReg.Email_address takes
                ' the empty-address path and prompts again.
                uReg.Email_address = ""
                If uDialogue.Active Then GoTo Registration_validate_email_exit

                ' If a dialogue is still open after the message box, the flag is not raised here,
                ' so no preferences write happens in this call.
                uUser.Preferences_changed = True

                uError.Message = L.Msg
            End If
        End If

        ' Preferences_changed may already have been raised by earlier code, in which case the
        ' write still happens here.
        If uUser.Preferences_changed Then
            L.Step_ = "Call Preferences write"
            Preferences_write()
            If uOp.Event_ = "" Or
               Not uOp.Success Or
               uError.Number <> 0 Then
                Debugger.Break()
                L.Error_count += tiN1
                L.Success = enumBoolean_extended.False_
            Else
                uOp.Success = False
            End If
        End If

Registration_validate_email_exit:
        Success_check(L, True)
        Log_write(L, 0, False)

        ' The shared result is reset and then set from L.Success, so callers read the validation
        ' outcome through uOp.Success as well as through the return value.
        uOp.Success = False
        uOp.Subr = ""
        If L.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Function
End Module
