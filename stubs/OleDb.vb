' Stand-in for the Microsoft Jet OLE DB provider (System.Data.OleDb), whose OleDbConnection Mono does
' not implement. It hands the work to SQLite through Mono.Data.Sqlite: "Data Source" in the connection
' string names a SQLite file, each Jet SQL statement is translated to SQLite's dialect, and SQLite's
' errors are reported with Jet's message texts, which the program's error handler matches.
' Types declared here bind over those of the same name in System.Data, so the calling code is unchanged.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.Data.Common
Imports System.Globalization
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>The OleDbType members the typed TableAdapters use, with the provider's values.</summary>
    Public Enum OleDbType
        [Integer] = 3
        [Double] = 5
        [Date] = 7
        [Boolean] = 11
        WChar = 130
        LongVarWChar = 203
    End Enum

    ''' <summary>An error raised with the text Jet gives for the same fault.</summary>
    Public Class OleDbException
        Inherits DbException

        Friend Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>A connection to the SQLite file named by Data Source. Open and Close are cheap.</summary>
    Public Class OleDbConnection
        Inherits DbConnection

        Private mConnectionString As String = ""
        Friend Sqlite As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return mConnectionString
            End Get
            Set(value As String)
                ' Any text is stored as given, Nothing as empty; the real OleDbConnection parses
                ' it at once and throws ArgumentException when it is malformed or names no
                ' Provider.
                mConnectionString = If(value, "")
            End Set
        End Property

        ''' <summary>The Data Source path with "\" turned to "/"; the password option is ignored.</summary>
        Public Overrides ReadOnly Property DataSource As String
            Get
                For Each part As String In mConnectionString.Split(";"c)
                    Dim pair As String() = part.Split(New Char() {"="c}, 2)
                    If pair.Length = 2 AndAlso String.Equals(pair(0).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) Then
                        Return pair(1).Trim().Trim(""""c).Replace("\"c, "/"c)
                    End If
                Next
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' This is a fixed value, returned even while closed; the real connection reads the
                ' version from the open provider and throws InvalidOperationException when closed.
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(Sqlite Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Overrides Sub Open()
            ' A second Open on an open connection does nothing here, whereas the real
            ' OleDbConnection throws InvalidOperationException.
            If Sqlite IsNot Nothing Then Return
            Dim path As String = DataSource
            ' Jet opens existing files only; SQLite would create an empty one.
            If Not IO.File.Exists(path) Then Throw New OleDbException("Could not find file '" & path & "'.")
            Dim connection As New SqliteConnection("Data Source=" & path)
            connection.Open()
            Sqlite = connection
        End Sub

        Public Overrides Sub Close()
            If Sqlite Is Nothing Then Return
            Sqlite.Dispose()
            Sqlite = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            ' Transactions are refused here; the real OleDbConnection starts one on the provider
            ' and returns an OleDbTransaction.
            Throw New NotSupportedException()
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function
    End Class

    ''' <summary>A Jet SQL statement run on an open OleDbConnection.</summary>
    Public Class OleDbCommand
        Inherits DbCommand

        Private mCommandText As String = ""
        Private mConnection As OleDbConnection
        Private ReadOnly mParameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(commandText As String, connection As OleDbConnection)
            Me.CommandText = commandText
            mConnection = connection
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return mCommandText
            End Get
            Set(value As String)
                mCommandText = If(value, "")
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean = True

        Public Shadows Property Connection As OleDbConnection
            Get
                Return mConnection
            End Get
            Set(value As OleDbConnection)
                mConnection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return mConnection
            End Get
            Set(value As DbConnection)
                mConnection = DirectCast(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                ' The transaction is never kept: the getter gives Nothing and the setter discards
                ' its value, where the real command stores it.
                Return Nothing
            End Get
            Set(value As DbTransaction)
            End Set
        End Property

        ''' <summary>Jet statements return no rows or output values to a row being updated, so the
        ''' data adapter always runs them through ExecuteNonQuery, which gives the exact count.</summary>
        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                ' This always reads None and drops assignments; the real command defaults to Both
                ' and keeps what is set.
                Return UpdateRowSource.None
            End Get
            Set(value As UpdateRowSource)
            End Set
        End Property

        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        ''' <summary>Runs the statement and returns the number of rows it changed.</summary>
        Public Overrides Function ExecuteNonQuery() As Integer
            Dim affected As Integer
            Execute(affected)
            Return affected
        End Function

        ''' <summary>The first column of the first row: Nothing when there is no row, DBNull.Value for NULL.</summary>
        Public Overrides Function ExecuteScalar() As Object
            Dim affected As Integer
            Dim result As DataTable = Execute(affected)
            If result Is Nothing OrElse result.Rows.Count = 0 OrElse result.Columns.Count = 0 Then Return Nothing
            Return result.Rows(0)(0)
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Dim affected As Integer
            ' The behavior flags are ignored, so CloseConnection does not close the connection
            ' with the reader as the real command does.
            Return If(Execute(affected), New DataTable()).CreateDataReader()
        End Function

        Private Function Execute(ByRef affected As Integer) As DataTable
            If mConnection Is Nothing OrElse mConnection.Sqlite Is Nothing Then
                ' The text names ExecuteNonQuery for every execute method, while the real command
                ' names the method called.
                Throw New InvalidOperationException("ExecuteNonQuery requires an open and available Connection. The connection's current state is Closed.")
            End If
            Return JetSql.Run(mCommandText, mParameters, mConnection.Sqlite, affected)
        End Function
    End Class

    ''' <summary>A positional parameter; the name is kept but Jet binds by order of the ? marks.</summary>
    Public Class OleDbParameter
        Inherits DbParameter

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Sub New(name As String, dataType As OleDbType, size As Integer, sourceColumn As String)
            ParameterName = name
            OleDbType = dataType
            Me.Size = size
            Me.SourceColumn = sourceColumn
        End Sub

        Public Sub New(name As String, dataType As OleDbType, size As Integer, direction As ParameterDirection,
                       isNullable As Boolean, precision As Byte, scale As Byte, sourceColumn As String,
                       sourceVersion As DataRowVersion, value As Object)
            ' Precision and scale are dropped here; the real parameter keeps them.
            Me.New(name, dataType, size, sourceColumn)
            Me.Direction = direction
            Me.IsNullable = isNullable
            Me.SourceVersion = sourceVersion
            Me.Value = value
        End Sub

        Public Property OleDbType As OleDbType = OleDbType.WChar
        ''' <summary>
        ''' DbType and OleDbType are set independently here; setting either on the real parameter
        ''' also sets the other.
        ''' </summary>
        Public Overrides Property DbType As DbType = DbType.Object
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub
    End Class

    ''' <summary>The parameters of a command, in the order of the ? marks they fill.</summary>
    Public Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly mItems As New List(Of OleDbParameter)()

        Default Public Shadows Property Item(index As Integer) As OleDbParameter
            Get
                Return mItems(index)
            End Get
            Set(value As OleDbParameter)
                mItems(index) = value
            End Set
        End Property

        Default Public Shadows Property Item(name As String) As OleDbParameter
            Get
                ' A name not in the collection gives IndexOf -1 and so
                ' ArgumentOutOfRangeException, where the real collection throws
                ' IndexOutOfRangeException.
                Return mItems(IndexOf(name))
            End Get
            Set(value As OleDbParameter)
                mItems(IndexOf(name)) = value
            End Set
        End Property

        Public Overloads Function Add(value As OleDbParameter) As OleDbParameter
            ' Nothing, and a parameter already in another collection, are accepted here; the real
            ' collection throws ArgumentNullException and ArgumentException for them.
            mItems.Add(value)
            Return value
        End Function

        Public Function AddWithValue(name As String, value As Object) As OleDbParameter
            Return Add(New OleDbParameter(name, value))
        End Function

        Public Overrides Function Add(value As Object) As Integer
            mItems.Add(DirectCast(value, OleDbParameter))
            Return mItems.Count - 1
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each value As Object In values
                Add(value)
            Next
        End Sub

        Public Overrides Sub Clear()
            mItems.Clear()
        End Sub

        Public Overrides Function Contains(value As Object) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            DirectCast(mItems, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return mItems
            End Get
        End Property

        Public Overrides Function GetEnumerator() As IEnumerator
            Return mItems.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return mItems(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            Return mItems(IndexOf(parameterName))
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return mItems.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return mItems.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            mItems.Insert(index, DirectCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            ' Removing a parameter not in the list does nothing here; the real collection throws
            ' ArgumentException.
            mItems.Remove(DirectCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            mItems.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            mItems.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            mItems(index) = DirectCast(value, OleDbParameter)
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            mItems(IndexOf(parameterName)) = DirectCast(value, OleDbParameter)
        End Sub
    End Class

    ''' <summary>Fill and Update come from DbDataAdapter, which calls the commands below. A command
    ''' that changes 0 rows gives DbDataAdapter's "Concurrency violation: the UpdateCommand affected 0
    ''' of the expected 1 records." DBConcurrencyException, as with Jet.</summary>
    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(selectCommandText As String, selectConnectionString As String)
            Me.New(selectCommandText, New OleDbConnection(selectConnectionString))
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property

        Public Shadows Property InsertCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.InsertCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.InsertCommand = value
            End Set
        End Property

        Public Shadows Property UpdateCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.UpdateCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.UpdateCommand = value
            End Set
        End Property

        Public Shadows Property DeleteCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.DeleteCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.DeleteCommand = value
            End Set
        End Property

        ''' <summary>Raised after each row's command has run in Update.</summary>
        Public Event RowUpdated As EventHandler(Of RowUpdatedEventArgs)

        Protected Overrides Sub OnRowUpdated(value As RowUpdatedEventArgs)
            RaiseEvent RowUpdated(Me, value)
        End Sub
    End Class

End Namespace
