' Keeps the set-aside grid (dgvSas), which is bound through FinancierSetasideBindingSource to the
' in-memory Financier_Setaside table, in step with the parallel gSas arrays of ids, names,
' balances and notes and the reserve index. Set_asides_load reads the selected account's
' set-asides from the database into those arrays and the running total, creates a reserve row when
' there is none, and refills the grid. Grid edits and row removals go through dgvSas_cell_edit,
' which grows or shrinks the arrays to the binding source count, copies the current cell into its
' array, stamps every row with the account and date, and recalculates totals with
' Set_Sas_total_diff. The routines talk through uOp: Called_from tells RowsRemoved to ignore
' removals made by loaders or by dgvSas_clear, so those must set it before touching the grid and
' clear it afterwards. Subr, Event_ and Success carry the current routine, the triggering event
' and the outcome back to callers.
Imports System.Data.OleDb
Imports Financier.Declarations
Imports Financier.Declarations_common
Imports Financier.Kernel_common
Imports Financier.Kernel

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the caption colour of both set-aside group boxes back to black when the grid loses
    ''' focus.
    ''' </summary>
    Private Sub dgvSas_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvSas.LostFocus
        grpSas_bas.ForeColor = Color.Black
        grpSas.ForeColor = Color.Black
    End Sub

#Region "Help procedures"
    ''' <summary>
    ''' The first assignment replaces any earlier help text, and each later line is appended after a
    ''' CRLF so the help box shows four separate lines.
    ''' </summary>
    Private Sub dgvSas_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvSas.MouseHover
        txtCon_help.Text = "Here you can edit your set-asides, the items that you're saving up for." & vbCrLf
        txtCon_help.Text &= "Use the navigation keys to move the current cell." & vbCrLf
        txtCon_help.Text &= "To edit any cell, click it, or navigate to it, and just start typing." & vbCrLf
        txtCon_help.Text &= "Click the navigator's + to add a new row."
    End Sub

    ''' <summary>
    ''' Hands the help box back to Context_sensitive_help_set once the pointer leaves the grid.
    ''' </summary>
    Private Sub dgvSas_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvSas.MouseLeave
        Context_sensitive_help_set()
    End Sub
#End Region

    ''' <summary>
    ''' Shrinks the gSas arrays after a user deletes a grid row. It relies on gSas.Row_being_deleted
    ''' holding the index of that row before the removal, because dgvSas_cell_edit uses it to choose
    ''' which entry to drop.
    ''' </summary>
    Public Sub dgvSas_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles dgvSas.RowsRemoved
        ' Removals made while loading, showing tabs, during first-run setup or by dgvSas_clear are
        ' not user edits and must not shrink the arrays; nor are those with no row being deleted by
        ' the navigator's delete, as Mono's grid makes when its handle is made or a row is added.
        If uApp.App_name = "" Or uApp.Initialising Or gSas.Row_being_deleted = -1 Or
            uOp.Called_from = "Bank accounts list load" Or
            uOp.Called_from = "TabControl_top tabs show" Or
            uOp.Called_from = "btnFirst_run_next_Click" Or
            uOp.Called_from = "First run wizard set" Or
            uOp.Called_from = "Set asides load" Or
            uOp.Called_from = "dgvSas Clear" Then Exit Sub

        ' Event_ is claimed only when empty, so the check at the end clears it only if this
        ' handler was the one that set it.
        uOp.Subr = "dgvSas_RowsRemoved"
        If uOp.Event_ = "" Then uOp.Event_ = uOp.Subr
        ' Records the remaining row count for debugging only; nothing reads it here.
        If uApp.Debug Then uOp.Result = dgvSas.RowCount

        ' Removing the reserve row does not resync the arrays: the reserve cannot be deleted, so the
        ' removal is undone.
        If gSas.Row_being_deleted <> gSas.Sas_reserve_id Then
            ' dgvSas_cell_edit sees a binding count lower than the array length and drops the
            ' deleted entry. It overwrites uOp.Subr, which is why the name is restored on the next
            ' line.
            dgvSas_cell_edit()
            uOp.Subr = "dgvSas_RowsRemoved"
        Else
            ' DataTable.RejectChanges rolls back every change since the table was loaded or last
            ' accepted, so the reserve row returns, along with any other unsaved edits.
            OBTELIO_memoryDataSet.Financier_Setaside.RejectChanges()
        End If
        ' Resetting to -1 makes the guard above skip any later removal that is not announced by a
        ' delete.
        gSas.Row_being_deleted = -1
        If uOp.Event_ = uOp.Subr Then uOp.Event_ = ""
        uOp.Subr = ""
    End Sub

    ''' <summary>
    ''' Brings the gSas arrays in line with the grid after an edit, addition or removal. The binding
    ''' source count is compared with the array length to choose between adding an entry, dropping
    ''' one, or neither. The current cell's value is then copied into its array, every listed row is
    ''' stamped, and totals are recalculated. Save and cancel are enabled afterwards.
    ''' </summary>
    Private Sub dgvSas_cell_edit()

        Dim i As Integer = 0
        Dim col_ As Color
        Dim udtLocals As udtLocals = Nothing
        udtLocals.Subr = "dgvSas cell edit"
        udtLocals.Status = enumStatus.Initiation
        udtLocals.Step_ = "Validity testing"
        ' No resync is done while the application or form is initialising or refreshing, because
        ' the grid is then being filled by code rather than edited.
        If uApp.Initialising Or
            uOp.Form_initialising Or
            uOp.Form_refreshing Then
            Stop
            udtLocals.Action = enumActions.Skip
            Exit Sub
        End If
        ' There is nothing to sync until Set_asides_load has sized the arrays, and a grid without
        ' rows has no cell to read.
        If IsNothing(gSas.Sas_balance) Then Exit Sub
        If dgvSas.RowCount < 1 Then Exit Sub

        udtLocals.Status = enumStatus.Null_
        udtLocals.Step_ = "Main start"
        udtLocals.Error_count = 0
        uOp.Subr = udtLocals.Subr
        ' From here on, any runtime error jumps to CaptureError.
        On Error GoTo CaptureError

        udtLocals.Step_ = "Main start"
        gSas.Sas_changed = True
        If uApp.Debug Then udtLocals.Msg = CStr(dgvSas.CurrentCellAddress.X)
        If uApp.Debug Then udtLocals.Msg = CStr(dgvSas.CurrentCellAddress.Y)

        ' When there is no current cell (column or row is -1), the first row's name cell is made
        ' current so that the update below has a cell to read. During a navigator delete the
        ' current cell is left as it is.
        If (dgvSas.CurrentCellAddress.X = -1 Or
            dgvSas.CurrentCellAddress.Y = -1) And
            uOp.Called_from <> "BindingNavigator_Sas_DeleteItem_Click" Then
            dgvSas.CurrentCell = dgvSas(Sas_NameDataGridViewTextBoxColumn.Index, 0)
        End If
        'Get number of items in grid
        udtLocals.Step_ = "Check that the number of dgvSas rows matches the number of elements in the gSas.Sas_balance array"
        If uApp.Debug Then udtLocals.Msg = "Number of dgvSas rows is " & (dgvSas.RowCount - 1).ToString & "."
        If uApp.Debug And gSas.Sas_balance IsNot Nothing Then udtLocals.Msg = "Number of elements in the gSas.Sas_balance array is " & (UBound(gSas.Sas_balance, 1) + 1).ToString & "."

        ' The grid's list holds the set-asides (its rows also count the blank new row, and under Mono
        ' a row of the grid's own for each new set-aside committed), and its count is compared with
        ' the number of entries. Example: 3 set-asides and a UBound of 1 mean one entry is added.
        If FinancierSetasideBindingSource.Count > UBound(gSas.Sas_balance, 1) + 1 Then
            udtLocals.Step_ = "Row added"
            If uApp.Debug Then udtLocals.Msg = UBound(gSas.Sas_id).ToString
            '   Add an entry to the set-aside arrays
            gSas_redim(UBound(gSas.Sas_id, 1) + 1, True)

        ElseIf FinancierSetasideBindingSource.Count < UBound(gSas.Sas_balance, 1) + 1 Then
            udtLocals.Step_ = "Update gSas arrays"

            udtLocals.Step_ = "Row removed"

            udtLocals.Msg = UBound(gSas.Sas_id).ToString
            ' Removal copies every entry except gSas.Row_being_deleted into arrays one shorter.
            ' Example: with four entries (UBound 3) and row 1 deleted, i=0 copies entry 0, i=1 and
            ' i=2 copy entries 2 and 3, and i=3 is past the temporary bound, so it is skipped.
            Dim udtSetasides As udtSetasides = Nothing

            'To temporarily save these gSas data, redim the temporary arrays to one element fewer.
            ReDim udtSetasides.Sas_id(0 To UBound(gSas.Sas_id) - 1)
            ReDim udtSetasides.Sas_balance(0 To UBound(gSas.Sas_id) - 1)
            ReDim udtSetasides.Sas_name(0 To UBound(gSas.Sas_id) - 1)
            ReDim udtSetasides.Sas_note(0 To UBound(gSas.Sas_id) - 1)

            For i = 0 To UBound(gSas.Sas_id)
                If i < gSas.Row_being_deleted Then
                    udtSetasides.Sas_id(i) = gSas.Sas_id(i)
                    udtSetasides.Sas_name(i) = gSas.Sas_name(i)
                    udtSetasides.Sas_balance(i) = gSas.Sas_balance(i)
                    udtSetasides.Sas_note(i) = gSas.Sas_note(i)
                    ' The reserve index is recomputed from the name "Reserve", not from the
                    ' Reserve column. If no surviving entry has that name, the structure's default
                    ' value is kept.
                    If udtSetasides.Sas_name(i) = "Reserve" Then udtSetasides.Sas_reserve_id = i
                Else
                    If i <= UBound(udtSetasides.Sas_id) Then
                        udtSetasides.Sas_id(i) = gSas.Sas_id(i + 1)
                        udtSetasides.Sas_name(i) = gSas.Sas_name(i + 1)
                        udtSetasides.Sas_balance(i) = gSas.Sas_balance(i + 1)
                        udtSetasides.Sas_note(i) = gSas.Sas_note(i + 1)
                        If udtSetasides.Sas_name(i) = "Reserve" Then udtSetasides.Sas_reserve_id = i
                    End If
                End If
            Next

            'Redim gSas arrays
            gSas_redim(FinancierSetasideBindingSource.Count - 1, False)

            'Copy the values back from the temporary arrays into gSas.
            Array.Copy(udtSetasides.Sas_id, gSas.Sas_id, UBound(gSas.Sas_id) + 1)
            ' gSas_redim was given the set-aside count less one as the upper bound, so each copy
            ' fills the whole resized array.
            Array.Copy(udtSetasides.Sas_balance, gSas.Sas_balance, UBound(gSas.Sas_id) + 1)
            Array.Copy(udtSetasides.Sas_name, gSas.Sas_name, UBound(gSas.Sas_id) + 1)
            Array.Copy(udtSetasides.Sas_note, gSas.Sas_note, UBound(gSas.Sas_id) + 1)
            ' The reserve index now refers to the position in the shortened list.
            gSas.Sas_reserve_id = udtSetasides.Sas_reserve_id
        End If
        'Update the set-aside array with the changed value (not from a row past the list, Mono's own)
        If dgvSas.CurrentCellAddress.Y > -1 And dgvSas.CurrentCellAddress.Y < FinancierSetasideBindingSource.Count Then
            udtLocals.Step_ = "Update the array with the values from the grid"
            If uApp.Debug Then udtLocals.Msg = dgvSas.Columns(dgvSas.CurrentCell.ColumnIndex).Name
            ' The current cell's column decides which array receives the value. DBNull is stored
            ' as an empty string for text and as 0 for the amount.
            Select Case dgvSas.Columns(dgvSas.CurrentCell.ColumnIndex).Name
                Case Sas_NameDataGridViewTextBoxColumn.Name
                    If IsDBNull(dgvSas.CurrentCell.Value) Then
                        gSas.Sas_name(dgvSas.CurrentCellAddress.Y) = ""
                    Else
                        gSas.Sas_name(dgvSas.CurrentCellAddress.Y) = CType(dgvSas.CurrentCell.Value, String)
                    End If
                Case Sas_AmountDataGridViewColumn.Name
                    If IsDBNull(dgvSas.CurrentCell.Value) Then
                        gSas.Sas_balance(dgvSas.CurrentCellAddress.Y) = 0
                    Else
                        ' A value that cannot be converted to Decimal raises an error that is
                        ' handled at CaptureError.
                        gSas.Sas_balance(dgvSas.CurrentCellAddress.Y) = CType(dgvSas.CurrentCell.Value, Decimal)
                    End If
                Case Sas_NoteDataGridViewColumn.Name
                    ' The note is read through the current row's note cell, and both Nothing and
                    ' DBNull are stored as an empty string.
                    If IsNothing(dgvSas.Item(Sas_NoteDataGridViewColumn.Index, dgvSas.CurrentRow.Index).Value) Or
                        IsDBNull(dgvSas.Item(Sas_NoteDataGridViewColumn.Index, dgvSas.CurrentRow.Index).Value) Then
                        gSas.Sas_note(dgvSas.CurrentCellAddress.Y) = ""
                    Else
                        gSas.Sas_note(dgvSas.CurrentCellAddress.Y) = CType(dgvSas.Item(Sas_NoteDataGridViewColumn.Index, dgvSas.CurrentRow.Index).Value, String)
                    End If
            End Select
        End If

        udtLocals.Step_ = "Update bank account identifier and updated date"
        ' Every set-aside is stamped with the selected account and today's date before the totals
        ' are recalculated; grid rows past the list (the blank new row, and the row Mono's grid adds
        ' when a new set-aside is committed) have none to stamp.
        For i = 0 To FinancierSetasideBindingSource.Count - 1
            dgvSas(Sas_Bank_accountIdDataGridViewColumn.Index, i).Value = gBas.Account_id
            dgvSas(Sas_UpdatedDataGridViewColumn.Index, i).Value = Today
        Next i
        udtLocals.Step_ = "Call Set setasides total difference"
        ' Totals are recalculated only after the arrays match the list, so the sums use the
        ' updated balances.
        Set_Sas_total_diff()

        uOp.Subr = udtLocals.Subr
        uOp.Success = False

        ' The edit leaves unsaved changes, so save and cancel become available.
        gSas.Sas_changed = True
        btnSas_save.Enabled = True
        btnSas_cancel.Enabled = True
        ' col_ is never assigned, so the empty Color value is passed.
        Statuslabel2_set("", col_)

' The normal path also falls through to this label with Err.Number 0, so the block acts only on a
' real error. Error_captured fills udtLocals. An Error_number of 0 is cleared and execution
' resumes after the failing statement; any other number is captured again and displayed.
CaptureError:
        If Err.Number <> 0 Then
            Call Error_captured(udtLocals, False)
            If uApp.Terminating = 0 Then
                Select Case udtLocals.Error_number
                    Case Is = 0
                        Call Error_clear(udtLocals, False)
                        Resume Next
                End Select
                Call Error_captured(udtLocals, True)
                Call Error_display(udtLocals)
            End If
        End If
        uOp.Subr = ""
    End Sub

    ''' <summary>
    ''' Empties the set-aside table, the dataset tables behind gSas.Db and the grid's rows.
    ''' Called_from is set to "dgvSas Clear" so that RowsRemoved ignores the removals this causes.
    ''' On exit it is cleared rather than restored, so a caller's own Called_from value is gone
    ''' afterwards.
    ''' </summary>
    Private Sub dgvSas_clear()
        Dim udtLocals As udtLocals = Nothing
        udtLocals.Subr = "dgvSas Clear"
        uOp.Called_from = udtLocals.Subr
        udtLocals.Step_ = "Main start"

        OBTELIO_memoryDataSet.Financier_Setaside.Clear()
        ' Msg records the row count between steps for diagnosis, and each step overwrites the
        ' previous value.
        udtLocals.Msg = dgvSas.RowCount
        gSas.Db.Dataset.Tables.Clear()
        udtLocals.Msg = dgvSas.RowCount
        dgvSas.CancelEdit()
        dgvSas.ClearSelection()
        ' The grid's uncommitted new row cannot be removed like a normal row, so its backing row's
        ' changes are rejected instead.
        If dgvSas.CurrentRow IsNot Nothing Then
            If dgvSas.CurrentRow.IsNewRow Then
                Me.OBTELIO_memoryDataSet.Financier_Setaside.Rows(dgvSas.CurrentRow.Index).RejectChanges()
            Else
                dgvSas.Rows.Remove(dgvSas.CurrentRow)
            End If
        End If

        Do
            Try
                dgvSas.Rows.RemoveAt(0)
            Catch ex As Exception
                udtLocals.Msg = ex.Message
            End Try
        Loop Until dgvSas.Rows.Count = 1 Or udtLocals.Msg <> ""
        udtLocals.Msg = dgvSas.RowCount
        dgvSas.Refresh()
        ' Success_check settles udtLocals.Success, which is then copied to uOp.Success for the
        ' caller.
        Call Success_check(udtLocals, True)

        uOp.Called_from = ""
        uOp.Subr = ""
        If udtLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Stop
        End If
    End Sub

#Region "Buttons"
#Region "Save"
    ''' <summary>
    ''' Event_ names the button so that routines called during the save can tell it came from this
    ''' click. Both Event_ and Subr are cleared afterwards.
    ''' </summary>
    Public Sub btnSas_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSas_save.Click

        uOp.Event_ = "btnSas_save_Click"
        uOp.Subr = uOp.Subr

        Call Set_asides_save(False)
        uOp.Subr = ""
        uOp.Event_ = ""
    End Sub

    Private Sub btnSas_save_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSas_save.MouseHover
        txtCon_help.Text = "Click me to save changes to the bank account balance or set-asides."
    End Sub

    Private Sub btnSas_save_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSas_save.MouseLeave
        Context_sensitive_help_set()
    End Sub
#End Region
    ''' <summary>
    ''' Discards edits by reloading the bank account list for the set-aside tab. It then shows
    ''' gBas's balance in the active currency format and puts focus on the balance box.
    ''' </summary>
    Private Sub btnSas_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSas_cancel.Click
        uOp.Event_ = "btnSas_cancel_Click"
        uOp.Subr = uOp.Event_
        Stop
        Call Bank_accounts_list_load(tabSas.Name, "")
        txtSas_bank_account_balance.Text = Format(gBas.Account_balance, uActive.Currency_format)
        txtSas_bank_account_balance.Focus()
        uOp.Subr = ""
        uOp.Event_ = ""
    End Sub

    Private Sub btnSas_cancel_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSas_cancel.MouseHover
        txtCon_help.Text = "Click me to ignore any changes made, and re-load the bank account and set-asides data."
    End Sub

    Private Sub btnSas_cancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSas_cancel.MouseLeave
        Call Context_sensitive_help_set()
    End Sub
#End Region

    ''' <summary>
    ''' Loads the selected account's set-asides into the gSas arrays, the total and the reserve
    ''' index, then refills the bound grid. An account with no set-asides first gets a reserve row
    ''' holding the whole balance. An account with rows but no reserve flag gets its single row
    ''' flagged, or a new reserve inserted.
    ''' </summary>
    Public Sub Set_asides_load()

        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim col_ As Color
        Dim udtLocals As udtLocals = Nothing
        udtLocals.Subr = "Set asides load"
        udtLocals.Status = enumStatus.Initiation

        On Error GoTo CaptureError
        'check to see if the sas_reserve_id needs to be reset.
        uOp.Subr = udtLocals.Subr
        ' Called_from is claimed only when empty. That way, RowsRemoved sees "Set asides load"
        ' while the grid is refilled, and GoExit clears it only if it still names this routine.
        If uOp.Called_from = "" Then uOp.Called_from = udtLocals.Subr

        ' These are reset before reading, so that -1 afterwards means no flagged reserve row was
        ' found and the total covers only this load.
        gSas.Sas_reserve_id = -1
        gSas.Sas_total = 0
        udtLocals.Status = enumStatus.Null_

        udtLocals.Step_ = "Main start"
        With gSas.Db
            ' The account id is concatenated into the query. Fill returns the number of rows
            ' loaded, which is kept in Rows_affected.
            .Cmd_str = "SELECT * FROM " & .Table_name & " WHERE Bank_accountId=" & gBas.Account_id

            Sql_write(.Cmd_str)

            .Data_adapter = New OleDbDataAdapter(.Cmd_str, .Conn)
            udtLocals.Step_ = "Dataset clear"
            .Dataset.Clear()
            udtLocals.Step_ = "Fill set-aside data adapter"
            .Rows_affected = .Data_adapter.Fill(.Dataset, .Table_name)
        End With

        ' With no rows, a reserve row holding the full account balance is inserted and the load
        ' runs again, now finding one row. GoTo GoExit skips the rest of this pass. The invariant
        ' culture fixes the decimal point, so a balance of 1234.5 is written as 1234.5 in any
        ' locale.
        Select Case gSas.Db.Rows_affected
            Case 0
                udtLocals.Step_ = "Sql build insert"
                With uMemory
                    .Table_name = gSas.Db.Table_name
                    .Cmd_str = "INSERT INTO " & .Table_name & " (Bank_accountId, [Name], Amount, [Note], Updated, Reserve) VALUES (" & vbCr
                    .Cmd_str &= gBas.Account_id & ", " & vbCr
                    .Cmd_str &= "'Reserve', " & vbCr
                    .Cmd_str &= gBas.Account_balance.ToString(Globalization.CultureInfo.InvariantCulture) & ", " & vbCr
                    .Cmd_str &= "'This is the default set-aside.', " & vbCr
                    .Cmd_str &= "'" & Format(DateTime.Today, uApp.Sql_date_format_for_insert) & "'" & vbCr
                    .Cmd_str &= ", True)"
                End With
                Database_general(uMemory)
                uOp.Success = False
                Call Set_asides_load()
                GoTo GoExit
            Case Is > 0

                udtLocals.Step_ = "Dataset read"
                ' Arrays are sized to the row count, and each non-null field is copied. Amounts
                ' are rounded to two places with Math.Round's default to-even rule, so 10.005
                ' becomes 10.00. If more than one row is flagged Reserve, the last one wins.
                gSas_redim(gSas.Db.Rows_affected - 1, False)
                For i = 0 To gSas.Db.Rows_affected - 1
                    If IsDBNull(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Id")) = False Then gSas.Sas_id(i) = CInt(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Id"))
                    If IsDBNull(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Name")) = False Then gSas.Sas_name(i) = CType(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Name"), String)
                    If IsDBNull(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Amount")) = False Then gSas.Sas_balance(i) = CDec(Math.Round(CType(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Amount"), Decimal), 2))
                    If IsDBNull(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Note")) = False Then gSas.Sas_note(i) = CType(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Note"), String)
                    If IsDBNull(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Reserve")) = False Then
                        If uApp.Debug Then udtLocals.Msg = CStr(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Reserve"))
                        If CBool(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Reserve")) = True Then gSas.Sas_reserve_id = i
                    End If
                    If IsDBNull(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Updated")) = False Then
                        If uApp.Debug Then udtLocals.Msg = CStr(gSas.Db.Dataset.Tables(gSas.Db.Table_name).Rows(i)("Updated"))
                    End If
                    ' The total is the sum of the rounded balances.
                    gSas.Sas_total += gSas.Sas_balance(i)
                Next
                udtLocals.Step_ = "Dataset clear"
                ' The bound table is cleared so that the grid shows only this account's rows after
                ' the fill.
                OBTELIO_memoryDataSet.Financier_Setaside.Clear()
                uOp.Success = False
                udtLocals.Step_ = "Clear set-aside table adapter"
                udtLocals.Msg = Financier_SetasideTableAdapter.ClearBeforeFill
                udtLocals.Step_ = "Sql build select"
                gSas.Db.Cmd_str = "SELECT * FROM " & gSas.Db.Table_name & " WHERE Bank_accountId=" & gBas.Account_id
                Sql_write(gSas.Db.Cmd_str)
                uOp.Success = False
                ' The table adapter reuses uMemory's connection, and its first command is replaced
                ' with the same select used for the arrays, so the grid and the arrays hold the
                ' same rows.
                Financier_SetasideTableAdapter.Connection = uMemory.Conn
                Financier_SetasideTableAdapter.InitCommandCollection()
                Financier_SetasideTableAdapter._commandCollection(0).CommandType = System.Data.CommandType.Text
                Financier_SetasideTableAdapter._commandCollection(0).CommandText = gSas.Db.Cmd_str
                udtLocals.Step_ = "Fill set-aside table adapter"
                ' Mono's grid breaks when rows come one by one into an empty bound list, so it is bound again after the fill.
                dgvSas.DataSource = Nothing
                j = Financier_SetasideTableAdapter.Fill(OBTELIO_memoryDataSet.Financier_Setaside)
                dgvSas.DataSource = FinancierSetasideBindingSource
                udtLocals.Msg = "Number of rows found: " & j.ToString & "."
                ' No row is flagged as reserve. With exactly one set-aside (UBound 0), every row
                ' of the account is flagged in the database, which is that single row, and it
                ' becomes index 0.
                If gSas.Sas_reserve_id = -1 Then
                    If Debugger.IsAttached Then Stop
                    udtLocals.Step_ = "Reserve set-aside not found"
                    udtLocals.Msg = UBound(gSas.Sas_id).ToString
                    If UBound(gSas.Sas_id) = 0 Then
                        uMemory.Table_name = gSas.Db.Table_name
                        If Debugger.IsAttached Then Stop
                        uMemory.Cmd_str = "UPDATE " & uMemory.Table_name & " SET Reserve=true WHERE Bank_accountId=" & gBas.Account_id
                        Call Database_general(uMemory)
                        gSas.Sas_reserve_id = 0
                        udtLocals.Step_ = "Call Set setasides total difference"
                        Set_Sas_total_diff()
                        uOp.Subr = udtLocals.Subr
                    Else
                        udtLocals.Step_ = "Sql build select"
                        ' With several set-asides, a new row is built with the account id, the
                        ' name "Reserve", today's date and True, then inserted. Sas_reserve_id
                        ' stays -1 for the rest of this load.
                        If gDef_Setaside.Length = 0 Then Call Memory_define_Setaside()
                        gDef_Setaside.Field_value(2) = gBas.Account_id
                        gDef_Setaside.Field_value(3) = "Reserve"
                        gDef_Setaside.Field_value(6) = DateTime.Today
                        gDef_Setaside.Field_value(7) = True
                        Call Sql_builder_insert(gSas.Db, gDef_Setaside)
                        uOp.Subr = udtLocals.Subr
                    End If
                Else
                    ' While the form is closing, totals are not recalculated and Sas_changed is
                    ' left as it was. Otherwise freshly loaded data counts as unchanged.
                    If uOp.Event_ <> "frmMain_FormClosing" Then
                        udtLocals.Step_ = "Call Set setasides total difference"
                        Set_Sas_total_diff()
                        uOp.Subr = udtLocals.Subr
                        gSas.Sas_changed = False
                    End If
                End If

                If gSas.Db.Rows_affected <> j Then
                    Stop
                    udtLocals.Msg = gSas.Db.Rows_affected.ToString
                    udtLocals.Msg = j.ToString
                End If

                Call Error_process(udtLocals)
        End Select

        GoTo GoExit

' Error 5 with a missing-parameter message runs Database_diagnostic_00 on the table, then retries
' the failing statement. The "does not belong to table" message runs the diagnostic and restarts
' the whole load. Every other error is captured and displayed.
CaptureError:
        If Err.Number <> 0 Then
            Call Error_captured(udtLocals, False)
            If uApp.Terminating = 0 Then
                Select Case udtLocals.Error_number
                    Case Is = 5
                        If InStr(uError.Description, "No value given for one or more required parameters.") > 0 Then
                            uMemory.Upgrade_table_name = uMemory.Table_name
                            Call Database_diagnostic_00(uMemory)
                            uOp.Subr = udtLocals.Subr
                            Resume
                        End If
                        If InStr(uError.Description, "does not belong to table") > 0 Then
                            uMemory.Upgrade_table_name = uMemory.Table_name
                            Call Database_diagnostic_00(uMemory)
                            uOp.Subr = udtLocals.Subr
                            Call Set_asides_load()
                            uOp.Subr = udtLocals.Subr
                        Else
                            Call Error_captured(udtLocals, True)
                            Call Error_display(udtLocals)
                        End If
                    Case Else
                        Call Error_captured(udtLocals, True)
                        Call Error_display(udtLocals)
                End Select
            End If
        End If

' Common exit: the status label is reset, and the outcome in udtLocals.Success is reported through
' uOp.Success.
GoExit:
        Call Success_check(udtLocals, True)
        If uOp.Called_from = uOp.Subr Then uOp.Called_from = ""
        Statuslabel2_set("", col_)
        uOp.Subr = ""
        If udtLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub
End Class
