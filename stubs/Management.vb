' Stand-in for System.Management's WMI queries (Mono's throws NotImplementedException): a query of
' Win32_BaseBoard answers SerialNumber from this machine (/sys/class/dmi/id/board_serial where
' readable, else /etc/machine-id). Only the members the program calls.
Namespace Global.System.Management

    Public Class SelectQuery
        Public ReadOnly Property ClassName As String

        Public Sub New(className As String)
            Me.ClassName = className
        End Sub
    End Class

    Public Class ManagementObject
        Private ReadOnly mProperties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return mProperties(propertyName)
            End Get
        End Property

        Friend Sub Add(propertyName As String, value As Object)
            mProperties(propertyName) = value
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Private ReadOnly mQuery As SelectQuery

        Public Sub New(query As SelectQuery)
            mQuery = query
        End Sub

        Public Function [Get]() As List(Of ManagementObject)
            Dim tResult As New List(Of ManagementObject)
            ' Any class other than Win32_BaseBoard yields an empty list in this stub, where WMI
            ' would return that class's instances. The board object here carries only
            ' SerialNumber.
            If String.Equals(mQuery.ClassName, "Win32_BaseBoard", StringComparison.OrdinalIgnoreCase) Then
                Dim tBoard As New ManagementObject
                tBoard.Add("SerialNumber", Machine_serial_fn())
                tResult.Add(tBoard)
            End If
            Return tResult
        End Function

        Private Shared Function Machine_serial_fn() As String
            For Each tPath As String In {"/sys/class/dmi/id/board_serial", "/etc/machine-id"}
                Try
                    Dim tText As String = IO.File.ReadAllText(tPath).Trim
                    If tText <> "" Then Return tText
                Catch ex As Exception
                End Try
            Next
            Return ""
        End Function
    End Class

End Namespace
