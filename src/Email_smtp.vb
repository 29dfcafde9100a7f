''' <summary>
''' Sends email over SMTP through one shared connection record, uEmail_connection, which is built
''' once and then reused. Email_smtp_send drives the path: it skips sending when Smtp_working is
''' False, sets up the connection through uEmail_connection_set, and rejects a message with no
''' recipient or subject. It then lets Email_prepare_message turn the fields into a MailMessage and
''' tries the send. Results come back through the shared uOp.Success flag, not return values, so
''' callers read uOp after each call.
''' </summary>
Module Email_smtp
    Public Const cEmail_smtp_version As Date = #2/11/2022#

    Public Sub Email_smtp_test()

        Dim uEMsg As udtEmail_message
        Dim uL As udtLocals = Nothing

        ' Stop breaks into the debugger, so this routine is only for manual runs.
        Stop
        uEMsg = Nothing

        uOp.Subr = "Email smtp test"
        uOp.Called_from = uOp.Subr

        ' Forced on so that Email_smtp_send does not jump straight to wrap_up.
        uEmail_connection.Smtp_working = True
        uEMsg.Recipient_address = "recipient@mail.example"
        uEMsg.Subject = "Test subject."
        uEMsg.Body = "Test body."
        uEMsg.Attachment_loc = Nothing
        Email_smtp_send(uEMsg)
        ' Any sign of failure from the send is folded into this routine's own locals, so
        ' Success_check and Log_write report it here.
        If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then Stop : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_

        Success_check(uL, True)
        Log_write(uL, 0, False)
        uOp.Subr = "Email smtp test"
        uOp.Called_from = ""
        uOp.Subr = ""
    End Sub

    ''' <summary>
    ''' Fills the shared connection only once, guarded by Initialised, so later calls reuse the same
    ''' SmtpClient and credentials.
    ''' </summary>
    Public Sub uEmail_connection_set()

        Dim uL As udtLocals = Nothing

        With uEmail_connection
            If .Initialised = True Then Exit Sub

            ' The key must exist before the stored password is run through Crypt_rc4_fn below.
            If uCrypt.Private_key = "" Then uCrypt_populate()

            .From_address = "sender@mail.example"
            uCrypt.Plaintext = "<ENCRYPTED_SMTP_PASSWORD>"
            .From_password = Crypt_rc4.Crypt_rc4_fn(uCrypt.Plaintext, uCrypt.Private_key, False)
            ' Financier.exe.config (App.config) may point the server elsewhere with the appSettings
            ' Smtp_server, Smtp_port and Smtp_ssl; without them these literals are used.
            .Smtp_server = If(System.Configuration.ConfigurationManager.AppSettings("Smtp_server"), "smtp-mail.outlook.com")
            .Smtp_client = New System.Net.Mail.SmtpClient
            With .Smtp_client
                .Host = uEmail_connection.Smtp_server
                ' CBool and CInt throw on values they cannot parse, so a malformed Smtp_ssl or
                ' Smtp_port setting fails here.
                .EnableSsl = CBool(If(System.Configuration.ConfigurationManager.AppSettings("Smtp_ssl"), "True"))
                .Credentials = New System.Net.NetworkCredential(uEmail_connection.From_address, uEmail_connection.From_password)
                .Port = CInt(If(System.Configuration.ConfigurationManager.AppSettings("Smtp_port"), "587"))
            End With
            ' Set last, so an exception above leaves the record uninitialised and the next call
            ' tries again.
            uEmail_connection.Initialised = True
        End With
    End Sub

    Public Sub Email_prepare_message(ByRef tEmail_message As udtEmail_message)

        Dim uL As udtLocals = Nothing

        uL.Subr = "Email prepare message"
        uL.Step_ = "Main start"

        tEmail_message.Mail_message = New System.Net.Mail.MailMessage
        With tEmail_message.Mail_message
            .From = New System.Net.Mail.MailAddress(uEmail_connection.From_address, "GalnoTor Systems")
            .To.Add(tEmail_message.Recipient_address)
            .Subject = tEmail_message.Subject
            ' An attachment is optional; with no path, only the body is sent.
            If tEmail_message.Attachment_loc IsNot Nothing AndAlso tEmail_message.Attachment_loc <> "" Then
                'validate in case: attachment is not a file
                If Dir(tEmail_message.Attachment_loc) = "" Then
                    Stop
                    uL.Msg = "File not found"
                Else
                    tEmail_message.Attachment = New System.Net.Mail.Attachment(tEmail_message.Attachment_loc)
                    .Attachments.Add(tEmail_message.Attachment)
                End If
            End If
            .Body = tEmail_message.Body
        End With
        Success_check(uL, True)

        ' Passes the outcome through uOp.Success, which Email_smtp_send checks right after this
        ' call.
        If uL.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Stop
        End If
    End Sub

    Public Sub Email_smtp_send(ByRef tEmail_message As udtEmail_message)

        Dim iLoops_n As Integer
        Dim oE As Exception
        Dim uL As udtLocals = Nothing

        uL.Subr = "Email smtp send"
        uL.Status = enumStatus.Initiation
        uL.Step_ = "Validity testing"

        ' Once a send has failed and cleared Smtp_working, later calls go straight to wrap_up
        ' without touching the network.
        If uEmail_connection.Smtp_working = False Then
            GoTo wrap_up
        End If
        Log_write(uL, 0, False)
        uOp.Subr = uL.Subr
        uL.Status = enumStatus.Null_

        uL.Step_ = "Email connection setup"
        uEmail_connection_set()

        uL.Step_ = "Test email structure"
        ' An empty recipient or subject stops the send before any MailMessage is built.
        If tEmail_message.Recipient_address = "" Then uL.Continue_ = enumBoolean_extended.False_
        If tEmail_message.Subject = "" Then uL.Continue_ = enumBoolean_extended.False_
        If uL.Continue_ = enumBoolean_extended.False_ Then
            Stop
            uL.Error_count += 1
            uL.Error_description = "Email structure not initialised."
            uDialogue.Dialogue_result = Msgbox_OBTELIO(uL.Error_description, enumAlert_types.Critical, enumDialogue_types.Okay_only, frmMain, enumDialogue_position.Top_right)
            GoTo clean_up
        End If

        uL.Step_ = "Call Prepare Email_message"
        Email_prepare_message(tEmail_message)
        If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Then Stop : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : GoTo clean_up

        ' Reset so that only a successful attempt below can report success.
        uOp.Success = False

        With tEmail_message.Mail_message

            uL.Step_ = "Form smtp structure"
            With uEmail_connection.Smtp_client

                ' Up to three attempts; the loop leaves early as soon as Success_check marks uL a
                ' success.
                For iLoops_n = 0 To 2
                    uL.Step_ = "Send the message"
                    Try
                        .Send(tEmail_message.Mail_message)
                        tEmail_message.Sent = True

                        Success_check(uL, False)
                    Catch ex As Exception
                        ' Any exception marks the connection as not working, and the inner
                        ' exception's text is kept in place of the outer message when there is
                        ' one.
                        uEmail_connection.Smtp_working = False
                        oE = ex
                        uL.Error_description = oE.Message
                        If IsNothing(oE.InnerException) = False Then uL.Error_description = oE.InnerException.ToString
                        ' Outside preferences loading, the error is cleared and connectivity to
                        ' the SMTP host is checked, and then uOp.Subr is set back to this routine.
                        If uOp.Called_from <> "Preferences load" Then Error_clear(uL, False) : Err.Clear() : Internet_connection_check(uEmail_connection.Smtp_server) : uOp.Subr = uL.Subr
                    End Try

                    If uL.Success = enumBoolean_extended.True_ Or iLoops_n >= 3 Then Exit For
                Next
            End With

            If uL.Success = enumBoolean_extended.True_ Then
                ' A success after an earlier failed attempt turns the working flag back on.
                uEmail_connection.Smtp_working = True
            Else
                uL.Error_description = "Failure sending email. Please check that this computer is connected to the internet."
                frmMain.Statuslabel1_set(uL.Error_description, True)
            End If
        End With

        clean_up:
        Error_process(uL)

        wrap_up:
        Success_check(uL, True)
        Log_write(uL, 0, False)
        ' Status is cleared and then uOp.Success is set again from uL alone, so callers see only
        ' this final result.
        uOp.Success = False
        frmMain.Statuslabel1_set("", True)
        If uL.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            frmMain.Statuslabel1_failed(uL.Subr)
        End If
    End Sub
End Module
