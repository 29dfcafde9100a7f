' Stand-in for System.DirectoryServices.AccountManagement (not in Mono): the current user's display
' name, taken from the system's account record (the full-name field of /etc/passwd), else the
' user name.
Namespace Global.System.DirectoryServices.AccountManagement

    Public Class UserPrincipal
        Public Property DisplayName As String

        Public Shared ReadOnly Property Current As UserPrincipal
            Get
                Dim tName As String = Environment.UserName
                Dim tPrincipal As New UserPrincipal With {.DisplayName = tName}
                If IO.File.Exists("/etc/passwd") Then
                    For Each tLine As String In IO.File.ReadAllLines("/etc/passwd")
                        Dim tFields() As String = tLine.Split(":"c)
                        If tFields.Length > 4 AndAlso tFields(0) = tName AndAlso tFields(4).Split(","c)(0).Trim <> "" Then
                            tPrincipal.DisplayName = tFields(4).Split(","c)(0).Trim
                        End If
                    Next
                End If
                Return tPrincipal
            End Get
        End Property
    End Class

End Namespace
