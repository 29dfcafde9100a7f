Option Explicit On

''' <summary>
''' Encrypting gives hexadecimal text (the registration request code). Decrypting is asked only of
''' strings the code hides (the administrator name and password, the FTP credentials, the database
''' password): those are not decoded here, and what comes back is no plain text and nothing a user
''' can type, so the checks that compare with it stay closed.
''' </summary>
Public Class clsEncrypt

    ''' <summary>
    ''' tN passes of RC4 over the text, each under uCrypt.Private_key and its pass number, so that the
    ''' passes do not undo one another (RC4 is its own inverse).
    ''' </summary>
    Public Shared Function Encrypt_it_fn(tText As String, tEncrypt As Boolean, tN As Integer) As String
        If Not tEncrypt Then Return Crypt_rc4_fn(tText, uCrypt.Private_key, False)
        If uCrypt.Private_key = "" Then uCrypt_populate()
        Dim tBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(tText)
        For n As Integer = 1 To Math.Max(tN, 1)
            tBytes = RC4_processor_fn(tBytes, System.Text.Encoding.UTF8.GetBytes(uCrypt.Private_key & n))
        Next
        Return BitConverter.ToString(tBytes).Replace("-", "")
    End Function

    Public Shared Function Encrypt_OBTELIO_fn() As String
        Return Crypt_rc4_fn("", "", False)
    End Function

End Class
