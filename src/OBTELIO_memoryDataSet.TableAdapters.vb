Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Namespace OBTELIO_memoryDataSetTableAdapters

    ''' <summary>
    ''' What the DataSet designer writes for each table adapter: a SELECT in _commandCollection(0)
    ''' for Fill, and INSERT, UPDATE and DELETE commands with positional ? parameters mapped by
    ''' source column for Update. The connection is the program's memory database (uMemory).
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code")>
    Partial Public MustInherit Class Table_adapter_base
        Inherits Global.System.ComponentModel.Component

        Private _adapter As OleDbDataAdapter
        Private _connection As OleDbConnection
        Friend _commandCollection() As OleDbCommand
        Private _clearBeforeFill As Boolean = True
        Private ReadOnly _table_name As String
        Private ReadOnly _columns() As String
        Private ReadOnly _types() As OleDbType

        ''' <summary>
        ''' tColumns and tTypes are read as parallel arrays, so tTypes(i) is the OleDbType of
        ''' tColumns(i). Element 0 must be the Id key, because InitAdapter leaves column 0 out of
        ''' INSERT and SET and every UPDATE and DELETE matches on Id.
        ''' </summary>
        Protected Sub New(tTable_name As String, tColumns() As String, tTypes() As OleDbType)
            _table_name = tTable_name
            _columns = tColumns
            _types = tTypes
        End Sub

        Friend ReadOnly Property Adapter() As OleDbDataAdapter
            Get
                If (Me._adapter Is Nothing) Then
                    Me.InitAdapter()
                End If
                Return Me._adapter
            End Get
        End Property

        ''' <summary>
        ''' The first read takes uMemory.Conn and keeps it. Setting a new connection also repoints
        ''' every command already built. Commands built later read this property through Command_new
        ''' and InitCommandCollection.
        ''' </summary>
        Friend Property Connection() As OleDbConnection
            Get
                If (Me._connection Is Nothing) Then
                    Me._connection = uMemory.Conn
                End If
                Return Me._connection
            End Get
            Set(value As OleDbConnection)
                Me._connection = value
                If (Me._adapter IsNot Nothing) Then
                    Me.Adapter.InsertCommand.Connection = value
                    Me.Adapter.DeleteCommand.Connection = value
                    Me.Adapter.UpdateCommand.Connection = value
                End If
                If (Me._commandCollection IsNot Nothing) Then
                    Me._commandCollection(0).Connection = value
                End If
            End Set
        End Property

        Public Property ClearBeforeFill() As Boolean
            Get
                Return Me._clearBeforeFill
            End Get
            Set(value As Boolean)
                Me._clearBeforeFill = value
            End Set
        End Property

        ''' <summary>
        ''' OleDb parameters are positional, so they are added in the same order as the ? marks: one
        ''' per column from index tFrom, bound to the row's current value. When tVersion is
        ''' Original, a last parameter is bound to the row's original Id for the WHERE clause. For
        ''' Financier_Setaside (7 columns), INSERT gets 6 parameters, UPDATE gets 6 plus Original_Id
        ''' = 7, and DELETE with tFrom = 7 gets only Original_Id.
        ''' </summary>
        Private Function Command_new(tSql As String, tFrom As Integer, tVersion As DataRowVersion) As OleDbCommand
            Dim tCommand As New OleDbCommand
            tCommand.Connection = Me.Connection
            tCommand.CommandText = tSql
            tCommand.CommandType = CommandType.Text
            For i As Integer = tFrom To _columns.Length - 1
                ' The arguments are size 0, nullable, precision and scale 0, and the source column
                ' name, so DataAdapter.Update fills each value from the row column with the same
                ' name.
                tCommand.Parameters.Add(New OleDbParameter(_columns(i), _types(i), 0, ParameterDirection.Input, True, 0, 0, _columns(i), DataRowVersion.Current, Nothing))
            Next
            If tVersion = DataRowVersion.Original Then
                tCommand.Parameters.Add(New OleDbParameter("Original_Id", OleDbType.Integer, 0, ParameterDirection.Input, False, 0, 0, "Id", DataRowVersion.Original, Nothing))
            End If
            Return tCommand
        End Function

        Private Sub InitAdapter()
            ' Id is left out of the INSERT columns and the SET list, so the database supplies it;
            ' Row_updated then copies it back into the row.
            Dim tNames() As String = _columns.Skip(1).ToArray
            Me._adapter = New OleDbDataAdapter
            ' For Financier_Setaside this gives INSERT INTO `Financier_Setaside`
            ' (`Bank_accountId`, …, `Reserve`) VALUES (?, ?, ?, ?, ?, ?), with 6 marks for the 6
            ' parameters Command_new adds from index 1.
            Me._adapter.InsertCommand = Command_new("INSERT INTO `" & _table_name & "` (" & String.Join(", ", tNames.Select(Function(c) "`" & c & "`")) & ") VALUES (" & String.Join(", ", tNames.Select(Function(c) "?")) & ")", 1, DataRowVersion.Current)
            Me._adapter.UpdateCommand = Command_new("UPDATE `" & _table_name & "` SET " & String.Join(", ", tNames.Select(Function(c) "`" & c & "` = ?")) & " WHERE (`Id` = ?)", 1, DataRowVersion.Original)
            ' Passing tFrom = _columns.Length makes the column loop in Command_new add nothing, so
            ' the only parameter is Original_Id.
            Me._adapter.DeleteCommand = Command_new("DELETE FROM `" & _table_name & "` WHERE (`Id` = ?)", _columns.Length, DataRowVersion.Original)
            AddHandler Me._adapter.RowUpdated, AddressOf Row_updated
        End Sub

        ''' <summary>An inserted row takes the Id the database gave it, so a later save's UPDATE or
        ''' DELETE of that row finds it.</summary>
        Private Sub Row_updated(sender As Object, e As Global.System.Data.Common.RowUpdatedEventArgs)
            ' Only an insert that succeeded is read back. SELECT @@IDENTITY runs on the same
            ' connection as the insert, so it must come before any other insert on that connection
            ' to return this row's Id.
            If e.StatementType = StatementType.Insert AndAlso e.Status = UpdateStatus.Continue Then
                Using tCommand As New OleDbCommand("SELECT @@IDENTITY", DirectCast(e.Command.Connection, OleDbConnection))
                    e.Row("Id") = tCommand.ExecuteScalar()
                End Using
            End If
        End Sub

        Friend Sub InitCommandCollection()
            ' The array holds a single command, the SELECT that Fill_table uses.
            Me._commandCollection = New OleDbCommand(0) {}
            Me._commandCollection(0) = New OleDbCommand
            Me._commandCollection(0).Connection = Me.Connection
            Me._commandCollection(0).CommandText = "SELECT " & String.Join(", ", _columns) & " FROM " & _table_name
            Me._commandCollection(0).CommandType = CommandType.Text
        End Sub

        ''' <summary>
        ''' The SELECT is built on the first call and set as the adapter's SelectCommand on every
        ''' call. The return value is the number of rows Fill added or refreshed.
        ''' </summary>
        Protected Function Fill_table(dataTable As DataTable) As Integer
            If (Me._commandCollection Is Nothing) Then
                Me.InitCommandCollection()
            End If
            Me.Adapter.SelectCommand = Me._commandCollection(0)
            If (Me.ClearBeforeFill = True) Then
                ' With ClearBeforeFill set to False, the rows already in the table stay, and Fill
                ' adds or merges the fetched ones.
                dataTable.Clear()
            End If
            Return Me.Adapter.Fill(dataTable)
        End Function

        ''' <summary>
        ''' The table is looked up by _table_name, so the dataset's table must carry the database
        ''' table's name. The adapter sends an INSERT, UPDATE or DELETE for each changed row,
        ''' according to its row state, and returns the number of rows affected.
        ''' </summary>
        Public Overridable Function Update(dataSet As OBTELIO_memoryDataSet) As Integer
            Return Me.Adapter.Update(dataSet.Tables(_table_name))
        End Function
    End Class

    Partial Public Class Financier_Fp_lineTableAdapter
        Inherits Table_adapter_base

        ''' <summary>
        ''' There are 9 columns here, so INSERT and UPDATE each take 8 column values, and UPDATE
        ''' also takes Original_Id.
        ''' </summary>
        Public Sub New()
            MyBase.New("Financier_Fp_line",
                       {"Id", "FP_Id", "Item_", "Creditor", "Description", "Payment_Type", "Fp1_amount", "Actual_Amount", "Note_"},
                       {OleDbType.Integer, OleDbType.Integer, OleDbType.Integer, OleDbType.LongVarWChar, OleDbType.LongVarWChar, OleDbType.LongVarWChar, OleDbType.Double, OleDbType.Double, OleDbType.WChar})
        End Sub

        ''' <summary>
        ''' This is a typed entry point that hands over to Fill_table.
        ''' </summary>
        Public Overridable Function Fill(dataTable As OBTELIO_memoryDataSet.Financier_Fp_lineDataTable) As Integer
            Return Fill_table(dataTable)
        End Function
    End Class

    Partial Public Class Financier_SetasideTableAdapter
        Inherits Table_adapter_base

        ''' <summary>
        ''' There are 7 columns here, with Id first as Table_adapter_base requires.
        ''' </summary>
        Public Sub New()
            MyBase.New("Financier_Setaside",
                       {"Id", "Bank_accountId", "Name", "Amount", "Note", "Updated", "Reserve"},
                       {OleDbType.Integer, OleDbType.Integer, OleDbType.WChar, OleDbType.Double, OleDbType.LongVarWChar, OleDbType.Date, OleDbType.Boolean})
        End Sub

        Public Overridable Function Fill(dataTable As OBTELIO_memoryDataSet.Financier_SetasideDataTable) As Integer
            Return Fill_table(dataTable)
        End Function
    End Class

End Namespace
