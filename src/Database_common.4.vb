' Runs one-time data upgrades on the Log table and inserts the first Preference row. Each routine
' follows the same pattern: it logs an Initiation entry through Log_write and runs SQL through
' Database_general or Sql_builder_insert. After every call it tests the shared uOp, uError, uApp
' and uDialogue state, then finishes with Success_check, Log_write and a final uOp.Success that
' callers read. Column renames go through Data_fix_field_rename, which adds the new column, copies
' data when the old column had rows, and drops the old one; the Date, Time and Action wrappers
' only pass the table, the names and the SQL type. Data_fix_status filters on Step_, which is the
' column Data_fix_action_to_step_ creates from Action.
Imports System.IO.Compression
Imports Microsoft.VisualBasic.FileIO

Partial Module Database_common

   ''' <summary>
   ''' Rewrites Status in Log so that rows whose Step_ holds a status name, with or without a
   ''' trailing period, get that name with a period appended. For example, a row with Step_ 'Failed'
   ''' or 'Failed.' ends with Status 'Failed.'. Two UPDATE statements each handle Initiation,
   ''' Failed, Cancelled and Completion.
   ''' </summary>
   Public Sub Data_fix_status(ByRef tUpgraded As Boolean)
      '-------------------------------------------------------------------------------------------------------------------
      'called from clsDatabase_upgrade_OLEDB (Object_Initialize_)

      'Notes:
      '   Fixes the status field

      Dim uL As New udtLocals
      Dim uDb As New udtDatabase_oledb

      uL.Subr = "Data fix Log.Status"
      uL.Status = enumStatus.Initiation
      Log_write(uL)

      ' Records the caller's routine name from uOp.Subr at entry, before any step runs.
      uOp.Called_from = uOp.Subr

      uL.Step_ = "Call tDb point to uMemory"
      ' The local uDb must be prepared by tDb_point_to_uMemory_fn before Database_general receives
      ' it, and this call is checked by the same failure test as every later step.
      tDb_point_to_uMemory_fn(uDb)
      ' The failure test treats an empty uOp.Event_, a false uOp.Success or a pending termination
      ' as failure. Unless uL.Continue_ is True_, it then jumps to _abort, skipping every
      ' remaining UPDATE.
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : If uL.Continue_ <> enumBoolean_extended.True_ Then GoTo _abort

      ' Reset so the next test reads only what Database_general reports, not the success of the
      ' previous step.
      uOp.Success = False

      '--updates

      uL.Status = enumStatus.Null_

      uL.Step_ = "Main start"

      uDb.Table_name = uTables.Log
      ' The first statement of each pair matches Step_ without the period; for Initiation it
      ' builds UPDATE on the Log table name with SET Status='Initiation.' WHERE Step_
      ' ='Initiation'.
      uDb.Cmd_str = "UPDATE " & uDb.Table_name & vbNewLine
      uDb.Cmd_str &= "SET   Status='" & enumStatus.Initiation.ToString & ".'" & vbNewLine '.reserved
      uDb.Cmd_str &= "WHERE Step_ ='" & enumStatus.Initiation.ToString & "'"
      uL.Step_ = "Call Database general"
      Database_general(uDb)
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : If uL.Continue_ <> enumBoolean_extended.True_ Then GoTo _abort
      uOp.Success = False
      ' Clearing uOp.Result keeps one statement's result from being read as the next one's.
      uOp.Result = vbNullString

      uDb.Table_name = uTables.Log
      ' The second statement of each pair matches Step_ that already ends in a period, so those
      ' rows get the same Status 'Initiation.' as the rows of the first statement.
      uDb.Cmd_str = "UPDATE " & uDb.Table_name & vbNewLine
      uDb.Cmd_str &= "SET   Status='" & enumStatus.Initiation.ToString & ".'" & vbNewLine
      uDb.Cmd_str &= "WHERE Step_ ='" & enumStatus.Initiation.ToString & ".'"
      uL.Step_ = "Call Database general"
      Database_general(uDb)
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : If uL.Continue_ <> enumBoolean_extended.True_ Then GoTo _abort
      uOp.Success = False
      uOp.Result = vbNullString

      uDb.Table_name = uTables.Log
      uDb.Cmd_str = "UPDATE " & uDb.Table_name & vbNewLine
      uDb.Cmd_str &= "SET   Status='" & enumStatus.Failed.ToString & ".'" & vbNewLine '.reserved
      uDb.Cmd_str &= "WHERE Step_ ='" & enumStatus.Failed.ToString & "'"
      uL.Step_ = "Call Database general"
      Database_general(uDb)
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : If uL.Continue_ <> enumBoolean_extended.True_ Then GoTo _abort
      uOp.Success = False
      uOp.Result = vbNullString

      uDb.Table_name = uTables.Log
      uDb.Cmd_str = "UPDATE " & uDb.Table_name & vbNewLine
      uDb.Cmd_str &= "SET   Status='" & enumStatus.Failed.ToString & ".'" & vbNewLine
      uDb.Cmd_str &= "WHERE Step_ ='" & enumStatus.Failed.ToString & ".'"
      ' uL.Step_ is not set here, so it still reads "Call Database general" from the previous
      ' step, which is the same text.
      Database_general(uDb)
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : If uL.Continue_ <> enumBoolean_extended.True_ Then GoTo _abort
      uOp.Success = False
      uOp.Result = vbNullString

      uDb.Table_name = uTables.Log
      uDb.Cmd_str = "UPDATE " & uDb.Table_name & vbNewLine
      uDb.Cmd_str &= "SET   Status='" & enumStatus.Cancelled.ToString & ".'" & vbNewLine '.reserved
      uDb.Cmd_str &= "WHERE Step_ ='" & enumStatus.Cancelled.ToString & "'"
      uL.Step_ = "Call Database general"
      Database_general(uDb)
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : If uL.Continue_ <> enumBoolean_extended.True_ Then GoTo _abort
      uOp.Success = False
      uOp.Result = vbNullString

      uDb.Table_name = uTables.Log
      uDb.Cmd_str = "UPDATE " & uDb.Table_name & vbNewLine
      uDb.Cmd_str &= "SET   Status='" & enumStatus.Cancelled.ToString & ".'" & vbNewLine
      uDb.Cmd_str &= "WHERE Step_ ='" & enumStatus.Cancelled.ToString & ".'"
      uL.Step_ = "Call Database general"
      Database_general(uDb)
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : If uL.Continue_ <> enumBoolean_extended.True_ Then GoTo _abort
      uOp.Success = False
      uOp.Result = vbNullString

      uDb.Table_name = uTables.Log
      uDb.Cmd_str = "UPDATE " & uDb.Table_name & vbNewLine
      uDb.Cmd_str &= "SET   Status='" & enumStatus.Completion.ToString & ".'" & vbNewLine '.reserved
      uDb.Cmd_str &= "WHERE Step_ ='" & enumStatus.Completion.ToString & "'"
      uL.Step_ = "Call Database general"
      Database_general(uDb)
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : If uL.Continue_ <> enumBoolean_extended.True_ Then GoTo _abort
      uOp.Success = False
      uOp.Result = vbNullString

      uDb.Table_name = uTables.Log
      uDb.Cmd_str = "UPDATE " & uDb.Table_name & vbNewLine
      uDb.Cmd_str &= "SET   Status='" & enumStatus.Completion.ToString & ".'" & vbNewLine
      uDb.Cmd_str &= "WHERE Step_ ='" & enumStatus.Completion.ToString & ".'"
      uL.Step_ = "Call Database general"
      Database_general(uDb)
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : If uL.Continue_ <> enumBoolean_extended.True_ Then GoTo _abort
      uOp.Success = False
      uOp.Result = vbNullString

' Reached after the last UPDATE or from any failure test. Error_process, Success_check and
' Log_write run in every case, and uOp.Success ends True only if uL.Success is True_.
_abort:

      '---------------------------------------------------------------------------------------------------------------------------------------
      Error_process(uL)
      Success_check(uL)
      Log_write(uL)

      uOp.Success = False
      If uL.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
      '---------------------------------------------------------------------------------------------------------------------------------------

   End Sub

   ''' <summary>
   ''' Renames the Date column of Log to Date_ with SQL type Date by delegating to
   ''' Data_fix_field_rename. It sets tUpgraded on success and reports failure on the main form's
   ''' status label.
   ''' </summary>
   Public Sub Data_fix_date_to_date_(ByRef tUpgraded As Boolean)
      '------------------------------------------------------------------------
      'called from clsDatabase_upgrade_oledb

      'Notes:
      '   Fixes Date field rename to Date_

      Dim uL As New udtLocals

      uL.Subr = "Data fix date to date_"
      uL.Status = enumStatus.Initiation
      Log_write(uL)

      uOp.Called_from = uOp.Subr
      Error_clear(uL)
      ' uOp.Subr names this routine while it runs; Data_fix_field_rename overwrites it and clears
      ' it on exit, which is why it is assigned again after the call.
      uOp.Subr = uL.Subr

      uL.Status = enumStatus.Null_
      uL.Step_ = "Call Data fix field rename"
      Data_fix_field_rename(uTables.Log, "Date", "Date_", "Date", tUpgraded)
      uOp.Subr = uL.Subr
      ' Success is judged from the state the rename left behind: it sets uOp.Success True only
      ' when its own uL.Success ended True_, and any nonzero uError.Number also counts as failure.
      ' tUpgraded is set here only on that success.
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uError.Number <> 0 Then System.Diagnostics.Debugger.Break() : uL.Success = enumBoolean_extended.False_ Else tUpgraded = True

      '---------------------------------------------------------------------------------------------------------------------------------------
      Success_check(uL)
      Log_write(uL)
      ' Cleared so the next routine does not pick up this name as its Called_from.
      uOp.Subr = vbNullString

      If uL.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False : Call frmMain.Statuslabel1_failed(uL.Subr)
      '---------------------------------------------------------------------------------------------------------------------------------------

   End Sub

   ''' <summary>
   ''' Works like Data_fix_date_to_date_ but for the Time column, which becomes Time_ with SQL type
   ''' Time.
   ''' </summary>
   Public Sub Data_fix_time_to_time_(ByRef tUpgraded As Boolean)
      '-------------------------------------------------------------------------
      'called from clsDatabase_upgrade_oledb

      'Notes:
      '   Fixes Time field rename to Time_

      Dim uL As New udtLocals

      uL.Subr = "Data fix time to time_"
      uL.Status = enumStatus.Initiation
      Log_write(uL)

      uOp.Called_from = uOp.Subr
      Error_clear(uL)
      uOp.Subr = uL.Subr

      uL.Status = enumStatus.Null_
      uL.Step_ = "Call Data fix field rename"
      Data_fix_field_rename(uTables.Log, "Time", "Time_", "Time", tUpgraded)
      uOp.Subr = uL.Subr
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uError.Number <> 0 Then System.Diagnostics.Debugger.Break() : uL.Success = enumBoolean_extended.False_ Else tUpgraded = True

      '---------------------------------------------------------------------------------------------------------------------------------------
      Success_check(uL)
      Log_write(uL)
      uOp.Subr = vbNullString

      If uL.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False : Call frmMain.Statuslabel1_failed(uL.Subr)
      '---------------------------------------------------------------------------------------------------------------------------------------

   End Sub

   ''' <summary>
   ''' Renames a column through uMemory in three or four SQL steps: probe the old column, add the
   ''' new one with tType, copy the values if the probe returned rows, then drop the old one. For
   ''' the Log table with Date, Date_ and Date, the statements are SELECT Id, Date FROM Log; ALTER
   ''' TABLE Log ADD Date_ Date; UPDATE Log SET Date_ = Date; ALTER TABLE Log DROP COLUMN [Date].
   ''' </summary>
   Public Sub Data_fix_field_rename(tTable_name As String,
                                    tField_name_old As String,
                                    tField_name_new As String,
                                    tType As String,
                                    ByRef tUpgraded As Boolean)
      '-------------------------------------------------------------------------------------------------------------------------
      'called from Data_fix_date_to_date_, Data_fix_Description, Data_fix_Memo_to_notes, Main form upgrade subroutine

      'Notes:
      '   Don't use oDb in this subroutine as it may not be defined and opened at the time of this upgrade.

      Dim uL As New udtLocals

      uL.Subr = "Data fix field rename"
      uL.Status = enumStatus.Initiation
      Log_write(uL)

      uOp.Success = False

      uOp.Called_from = uL.Subr
      Error_clear(uL)
      uOp.Subr = uL.Subr

      uL.Status = enumStatus.Null_
      uL.Step_ = "Test if field " & tField_name_old & " exists"

      uMemory.Table_name = tTable_name
      uMemory.Cmd_str = "SELECT Id, " & tField_name_old & " FROM " & uMemory.Table_name
      uL.Step_ = "Call Database general"
      ' If the probe fails, for instance because the old column is no longer there, the routine
      ' goes to _abort and no column is added or dropped.
      Database_general(uMemory)
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : GoTo _abort
      ' An open dialogue counts as failure, raises uApp.Terminating and jumps to _cleanup, so
      ' Error_process is skipped; the same test follows the add and copy steps.
      If uDialogue.Active = True Then uL.Success = enumBoolean_extended.False_ : uApp.Terminating += 1 : GoTo _cleanup
      uOp.Success = False

      ' The new column is always added. Filling it happens only when the SELECT on the old field
      ' returned rows.
      Dim lOld_has_rows As Boolean = uMemory.Rows_affected > 0

         ' lOld_has_rows is taken from the probe's Rows_affected before this ALTER reuses uMemory.
         uL.Step_ = "Create the new field, " & tField_name_new
         uMemory.Table_name = tTable_name
         uMemory.Cmd_str = "ALTER TABLE " & uMemory.Table_name & vbNewLine
         uMemory.Cmd_str &= "ADD " & tField_name_new & " " & tType
         uL.Step_ = "Call Database general"
         Database_general(uMemory)
         If uOp.Event_ = vbNullString Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : GoTo _abort
         If uDialogue.Active = True Then uL.Success = enumBoolean_extended.False_ : uApp.Terminating += 1 : GoTo _cleanup
         uOp.Success = False

         ' tUpgraded is set as soon as the new column exists, so the caller sees it True even if
         ' the copy or drop step later fails.
         tUpgraded = True

      If lOld_has_rows Then 'the old field holds rows
         uL.Step_ = "Copy all data from " & tField_name_old & " to " & tField_name_new
         uMemory.Table_name = tTable_name
         uMemory.Cmd_str = "UPDATE " & uMemory.Table_name & vbNewLine
         ' Copies every row in one statement with no WHERE clause, so the old values must fit the
         ' type given in tType.
         uMemory.Cmd_str &= "SET " & tField_name_new & " = " & tField_name_old
         uL.Step_ = "Call Database general"
         Database_general(uMemory)
         If uOp.Event_ = vbNullString Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : GoTo _abort
         If uDialogue.Active = True Then uL.Success = enumBoolean_extended.False_ : uApp.Terminating += 1 : GoTo _cleanup

      End If
      uOp.Success = False

      uL.Step_ = "Delete the old field, " & tField_name_old
      uMemory.Table_name = tTable_name
      uMemory.Cmd_str = "ALTER TABLE " & uMemory.Table_name & vbNewLine
      ' Only the drop puts brackets around the old name; the SELECT and UPDATE use it bare.
      uMemory.Cmd_str &= "DROP COLUMN [" & tField_name_old & "]"
      uL.Step_ = "Call Database general"
      Database_general(uMemory)
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_ : GoTo _abort
      ' Unlike the earlier dialogue tests, this one falls through to _abort, so Error_process runs
      ' as well.
      If uDialogue.Active = True Then uL.Success = enumBoolean_extended.False_ : uApp.Terminating += 1
      uOp.Success = False

_abort:

      '---------------------------------------------------------------------------------------------------------------------------------------
      Error_process(uL)

' Success_check and Log_write run on every path, and a failure also shows the routine name through
' frmMain.Statuslabel1_failed.
_cleanup:

      '---------------------------------------------------------------------------------------------------------------------------------------
      Success_check(uL)
      Log_write(uL)
      uOp.Subr = vbNullString

      If uL.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False : Call frmMain.Statuslabel1_failed(uL.Subr)
      '---------------------------------------------------------------------------------------------------------------------------------------

   End Sub

   ''' <summary>
   ''' Renames the Action column of Log to Step_ with SQL type Text through Data_fix_field_rename;
   ''' Step_ is the column Data_fix_status filters on.
   ''' </summary>
   Public Sub Data_fix_action_to_step_(ByRef tUpgraded As Boolean)
      '---------------------------------------------------------------------------
      'called from clsDatabase_upgrade_OLEDB (Object_Initialize_)

      'Notes:
      '   Fixes move field rename from "action" to "step" in Log

      Dim uL As New udtLocals

      uL.Subr = "Data fix action to step_"
      uL.Status = enumStatus.Initiation
      Log_write(uL)

      uOp.Success = False
      uOp.Called_from = uOp.Subr
      Error_clear(uL)
      uOp.Subr = uL.Subr

      uL.Status = enumStatus.Null_
      uL.Step_ = "Call Data fix field rename"
      Data_fix_field_rename(uTables.Log, "Action", "Step_", "Text", tUpgraded)
      uOp.Subr = uL.Subr
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uError.Number <> 0 Then System.Diagnostics.Debugger.Break() : uL.Success = enumBoolean_extended.False_ Else tUpgraded = True

      '---------------------------------------------------------------------------------------------------------------------------------------
      Success_check(uL)
      Log_write(uL)
      uOp.Subr = vbNullString

      If uL.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False : Call frmMain.Statuslabel1_failed(uL.Subr)
      '---------------------------------------------------------------------------------------------------------------------------------------

   End Sub

   ''' <summary>
   ''' Inserts the first Preference row from the uDef_Preference field set. If that set is empty it
   ''' is defined first; slot 2 gets uApp.Name_for_preferences and slot 4 gets
   ''' uApp.App_revision_date formatted with uApp.Sql_date_format_for_insert.
   ''' </summary>
   Public Sub Preferences_insert_first()
      '-----------------------------------------------------------------------------------------------------------------------
      'called from modStaging Preferences_insert_first_main

      Dim uL As New udtLocals

      uL.Subr = "Preferences insert first"

      ' Marks the first run as in progress before the insert; this routine does not set it back.
      uApp.First_run_in_progress = True
      uL.Step_ = "Main start"

      If uDef_Preference.Length = 0 Then Call Memory_define_Preference()

      uDef_Preference.Field_value(2) = uApp.Name_for_preferences
      uDef_Preference.Field_value(4) = Format(uApp.App_revision_date, uApp.Sql_date_format_for_insert)

      uL.Step_ = "Call Sql builder insert"
      uMemory.Table_name = "Preference"
      Sql_builder_insert(uMemory, uDef_Preference)
      ' A failed insert is recorded in uL here, and the outcome is only acted on after
      ' Success_check and logging.
      If uOp.Event_ = vbNullString Or uOp.Success = False Or uApp.Terminating > 0 Then System.Diagnostics.Debugger.Break() : uL.Error_count += 1 : uL.Status = enumStatus.Failed : uL.Success = enumBoolean_extended.False_

      '---------------------------------------------------------------------------------------------------------------------------------------
      Success_check(uL)
      Log_write(uL)

      uOp.Success = False
      uOp.Subr = vbNullString
      ' On failure the Stop statement halts execution in the debugger after uOp.Success has been
      ' set to False.
      If uL.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False : Stop
      '---------------------------------------------------------------------------------------------------------------------------------------

   End Sub

End Module
