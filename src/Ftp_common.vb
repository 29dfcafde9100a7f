Module Ftp_common

    Public Const cFtp_common_version As Date = #12/30/2021# ' Date this version was created.

    Public Sub Ftp_download_prep(ByRef tFile As udtFile)
        '
        ' Password is encrypted
        '
        uOp.Subr = "Ftp download preparation"

        uCrypt.Test = False

        If uCrypt.User_name = "" Then
            uCrypt.User_name = clsEncrypt.Encrypt_it_fn("FTP_USER_NAME_ENCRYPTED", False, 0)
        End If

        If uCrypt.Password = "" Then
            uCrypt.Password = clsEncrypt.Encrypt_it_fn("FTP_PASSWORD_ENCRYPTED", False, 0)
        End If

        uOp.Subr = "Ftp download preparation"

        If InStr(tFile.Copy_source, "ftp://") = 0 Then
            tFile.Copy_source = "ftp://ftp.vendor-downloads.example/public_html/download/resources/" & tFile.Copy_source
        End If

        Ftp_download(tFile, uCrypt.User_name, uCrypt.Password)

        uOp.Subr = "Ftp download preparation"

        uOp.Subr = ""

    End Sub

    Public Sub Ftp_download(ByRef tFile As udtFile, tUser_name As String, tPw As String)

        Dim Local As udtLocals
        Dim CancelToken As Boolean = False

        Local.Subr = "Ftp download"

        On Error GoTo L0
        Local.Step_ = "Main start"

        If Dir(tFile.Copy_destination) = "" Then
            My.Computer.Network.DownloadFile(tFile.Copy_source, tFile.Copy_destination, tUser_name, tPw, True, 100000, CancelToken, FileIO.UICancelOption.DoNothing)
        Else
Stop
            Local.Success = enumBoolean_extended.False_
        End If

        Local.Step_ = "Check it"

        If Dir(tFile.Copy_destination) = "" Then
Stop
            Local.Error_count = Local.Error_count + 1
            Local.Status = enumStatus.Failed
            Local.Success = enumBoolean_extended.False_
        Else
            uError.Count -= 1
        End If

L0:
        If Err.Number <> 0 Then
            Error_captured(Local, False)
            If uApp.Terminating Then
                GoTo end_without_do
            End If
            Select Case Local.Error_number
                Case 5
                    If InStr(Err.Description, "Access to the path") > 0 And InStr(Err.Description, "denied") > 0 Then
Stop
                    ElseIf InStr(Err.Description, "The remote server returned an error") > 0 Then
                        Error_clear(Local, False)
                        CancelToken = True
                        Resume Next
                    ElseIf Err.Description = "An exception occurred during a WebClient request." Then
Stop
                    Else
                        Error_captured(Local, True)
                        Error_display(Local)
                    End If
                Case 57
Stop
                Case Else
                    Error_captured(Local, True)
                    Error_display(Local)
            End Select
        End If

end_without_do:
        ' End of routine processing
        Error_process(Local)
        Success_check(Local, True)
        uOp.Subr = ""
        If Local.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

End Module
