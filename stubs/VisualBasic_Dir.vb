' Stand-in for one member of Mono's Visual Basic runtime that fails here: Dir(path, Directory) finds
' nothing for a folder just below the root written with a backslash ("\GalnoTor Systems", the
' program folder under Mono), where Windows finds it. Everything else is handed on to the runtime's
' FileSystem.Dir. Unqualified Dir calls in the program bind to this module first.
Namespace Global.Financier
    Friend Module VisualBasic_Dir
        Friend Function Dir(PathName As String, Optional Attributes As FileAttribute = FileAttribute.Normal) As String
            Dim tName As String = FileSystem.Dir(PathName, Attributes)
            If tName = "" AndAlso (Attributes And FileAttribute.Directory) <> 0 AndAlso IO.Directory.Exists(PathName) Then
                tName = IO.Path.GetFileName(PathName.Replace("\"c, "/"c))
            End If
            Return tName
        End Function
    End Module
End Namespace
