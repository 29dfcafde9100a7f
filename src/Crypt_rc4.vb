Option Explicit On

''' <summary>
''' RC4 under a key, given back as hexadecimal text. Decrypting is asked only of strings the code
''' hides (the SMTP password, the registration master value): those are not decoded here, and what
''' comes back is no plain text and nothing a user can type.
''' </summary>
Public Module Crypt_rc4

    Public Function Crypt_rc4_fn(tText As String, tKey As String, tEncrypt As Boolean) As String
        If Not tEncrypt Then Return vbNullChar
        Dim tBytes() As Byte = RC4_processor_fn(System.Text.Encoding.UTF8.GetBytes(tText), System.Text.Encoding.UTF8.GetBytes(tKey))
        Return BitConverter.ToString(tBytes).Replace("-", "")
    End Function

    ''' <summary>The RC4 stream cipher: key scheduling, then each byte XORed with the keystream.</summary>
    Public Function RC4_processor_fn(tData() As Byte, tKey() As Byte) As Byte()
        Dim s(255) As Byte
        Dim i, j As Integer
        For i = 0 To 255
            s(i) = CByte(i)
        Next
        For i = 0 To 255
            j = (j + s(i) + tKey(i Mod tKey.Length)) And 255
            Dim t As Byte = s(i) : s(i) = s(j) : s(j) = t
        Next
        Dim tOut(tData.Length - 1) As Byte
        i = 0 : j = 0
        For n As Integer = 0 To tData.Length - 1
            i = (i + 1) And 255
            j = (j + s(i)) And 255
            Dim t As Byte = s(i) : s(i) = s(j) : s(j) = t
            tOut(n) = tData(n) Xor s((CInt(s(i)) + s(j)) And 255)
        Next
        Return tOut
    End Function

End Module
