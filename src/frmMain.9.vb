' Drives the About, Diagnostic and Password tabs of the main form. Link labels pass their LinkData
' to Link_clicked. Hover handlers write a hint into txtCon_help, and leave handlers restore it
' through Context_sensitive_help_set. The diagnostic handlers share ownership of uOp.Event_: the
' first handler to find it empty claims it, and only that handler clears it and the progress flags
' at the end, so check-all can call the other three handlers in turn without any of them tearing
' down shared state. The Password tab compares the typed credentials with values produced by
' clsEncrypt and switches administrator mode, menu items and tabs on or off.
#If CONFIG = "Debug" Then
Imports System.Diagnostics.Debugger
#End If
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Management

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "Regions"
#Region "About tab"
    ''' <summary>
    ''' LinkData is an Object and is converted implicitly to String, so the link's data must be a
    ''' string for Link_clicked to receive it as-is.
    ''' </summary>
    Private Sub lblAbout_email_support_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Dim tStr As String = e.Link.LinkData
        Link_clicked(tStr)

        '20121007 Note:- The following isused to show in the link the visited state.
        lblAbout_email_support_link.LinkVisited = True
    End Sub

    ''' <summary>
    ''' The hint text includes the support address from uOBTELIO.Support_email, read on each hover,
    ''' so it always shows the current value.
    ''' </summary>
    Private Sub lblAbout_email_support_MouseHover(sender As Object, e As EventArgs)
        txtCon_help.Text = "Email GalnoTor Systems Limited support, at " & uOBTELIO.Support_email & "."
    End Sub

    Private Sub lblAbout_email_support_MouseLeave(sender As Object, e As EventArgs)
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the email link: Link_clicked opens whatever LinkData holds, then
    ''' the link is marked visited.
    ''' </summary>
    Private Sub lblAbout_support_web_page_link_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Dim tStr As String = e.Link.LinkData
        Link_clicked(tStr)

        lblAbout_support_web_page_link.LinkVisited = True
    End Sub

    Private Sub lblAbout_support_web_page_link_MouseHover(sender As Object, e As EventArgs)
        txtCon_help.Text = "Jump to the GalnoTor Systems Limited support web page."
    End Sub

    Private Sub lblAbout_support_web_page_link_MouseLeave(sender As Object, e As EventArgs)
        Context_sensitive_help_set()
    End Sub

    Private Sub btnAbout_okay_click(sender As Object, e As EventArgs) Handles btnAbout_okay.Click
        ' The guard skips SelectTab when no previous tab has been recorded, and the current tab
        ' stays selected.
        If uUser.Tab_last <> "" Then tabControl_main.SelectTab(uUser.Tab_last)
    End Sub
#End Region

#Region "Diagnostic tab"
    ''' <summary>
    ''' Appends the diagnostic tab to the end of the tab strip if it is missing, then selects it.
    ''' The status labels are filled only on the first visit, guarded by
    ''' uApp.tabDiagnostic_initialised. Later visits rely on the button handlers, which update the
    ''' same labels themselves.
    ''' </summary>
    Sub tabDiagnostic_preparation()

        Dim uLocals As New udtLocals With {
            .Subr = "tabDiagnostic preparation"
            }

        uOp.Subr = uLocals.Subr
        uLocals.Step_ = "Main start"

        If Not Me.tabControl_main.TabPages.Contains(Me.tabDiagnostic) Then
            Me.tabControl_main.TabPages.Insert(Me.tabControl_main.TabCount, Me.tabDiagnostic)
        End If
        Me.tabControl_main.SelectTab(Me.tabDiagnostic)

        If Not uApp.tabDiagnostic_initialised Then

            ' #1/1/1904# acts as the "never done" marker. Any other date is formatted by
            ' Date_format_fn.
            If uApp.Environment_dump_completed_date = #1/1/1904# Then
                lblDiagnostic_env_dump.Text = "Not done yet."
            Else
                lblDiagnostic_env_dump.Text = Date_format_fn(uApp.Environment_dump_completed_date, False)
            End If

            If uApp.First_run_completed_date = #1/1/1904# Then
                lblDiagnostic_first_run.Text = "Not done yet."
            Else
                lblDiagnostic_first_run.Text = Date_format_fn(uApp.First_run_completed_date, False)
            End If

            ' The memory check date also treats DateTime.MinValue, the default of an unset Date,
            ' as not done. Either marker gives "Not done yet."
            If uApp.Memory_check_completed_date = System.DateTime.MinValue Or uApp.Memory_check_completed_date = #1/1/1904# Then
                lblDiagnostic_memory_check.Text = "Not done yet."
            Else
                lblDiagnostic_memory_check.Text = Date_format_fn(uApp.Memory_check_completed_date, False)
            End If

            chkDiagnostic_development_machine.Checked = uMachine.Development_machine
            ' The back colour is only ever set to Okay here. An unchecked box keeps its designer
            ' colour.
            If chkDiagnostic_development_machine.Checked Then chkDiagnostic_development_machine.BackColor = uApp.Colours.Okay
            chkDiagnostic_testing_machine.Checked = uMachine.Testing_machine
            If chkDiagnostic_testing_machine.Checked Then chkDiagnostic_testing_machine.BackColor = uApp.Colours.Okay

            lblDiagnostic_run_count.Text = "Run count: " & uApp.Run_count.Count & " times."

            uApp.tabDiagnostic_initialised = True
        End If

        Success_check(uLocals, True)

        uOp.Subr = ""

        ' Collapses the tri-state local result into uOp.Success, so both Null_ and False_ report
        ' False to the caller.
        If uLocals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False

    End Sub

    ''' <summary>
    ''' When this handler is called from check-all, uOp.Event_ is already claimed. In that case the
    ''' progress step is not reset, and the teardown at the end of this handler is skipped.
    ''' </summary>
    Private Sub btnDiagnostic_environment_dump_Click(sender As Object, e As EventArgs) Handles btnDiagnostic_environment_dump.Click
        Dim uLocals As New udtLocals()

        If uOp.Event_ = "" Then
            uOp.Event_ = "btnDiagnostic_environment_dump_Click"
            uApp.Progressbar_step = 0
        End If

        uLocals.Subr = "Diagnostic environment dump"
        uLocals.Status = enumStatus.Initiation

        uOp.Subr = uLocals.Subr
        ' Records the claiming event as the caller, so the Log_write and error handling below can
        ' tell where the call came from.
        uOp.Called_from = uOp.Event_

        Log_write(uLocals, 2, False)

        uOp.Success = False
        uLocals.Success = enumBoolean_extended.Null_
        uOp.Diagnostics.In_progress = True
        uApp.Progressbar_show = True

        ' Sets the total only if no caller has set one. Under check-all the total is already 6, so
        ' this 5 is not applied.
        If uApp.Progressbar_steps_total = 0 Then uApp.Progressbar_steps_total = 5 'Estimate of a maximum as at this release.

        uLocals.Status = enumStatus.Null_

        '20120923 Note: I have moved the assignement of the name to be here, so that it is identifiable in the memory structure check in the error log; this is a bit more of an integral part of the memory structure check.
        uLocals.Step_ = "Main start"

        Me.txtDiagnostic_result.Focus()

        ' The dump is re-run only if it has not already completed today. Example: if it completed
        ' earlier today, Environment_dump is skipped and the stored dump file is shown again.
        If Not uApp.Environment_dump_completed_date = System.DateTime.Today Then

            uLocals.Step_ = "Call Environment dump"
            Environment_dump(True)

            ' Environment_dump overwrites uOp.Subr, so this handler's name is put back before the
            ' checks below.
            uOp.Subr = uLocals.Subr

            '20131101
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                ' The failure test above counts an unclaimed event, a false uOp.Success, a nonzero
                ' uError.Number or a termination in progress as failure. The debugger break
                ' happens only when a debugger is attached, and the jump skips the label update
                ' and the file read.
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                uLocals.Error_count = uLocals.Error_count + 1
                uLocals.Status = enumStatus.Failed
                uLocals.Success = enumBoolean_extended.False_
                GoTo Skip_ahead
            End If

            ' Clears the success flag left by Environment_dump, so it is not mistaken for this
            ' handler's own result, which is set near the end.
            uOp.Success = False
        End If

        lblDiagnostic_env_dump.Text = Date_format_fn(uApp.Environment_dump_completed_date, False)
        ' Expects the dump file at uMachine.Environment_dump_loc to exist, whether it was just
        ' written or kept from an earlier run today. Its whole text is appended to the results
        ' box.
        txtDiagnostic_result_append(System.IO.File.ReadAllText(uMachine.Environment_dump_loc))

Skip_ahead:

        ' Both the success and the failure paths meet here. The result branch below reads uLocals
        ' only after Error_process and Success_check have run on it.
        Error_process(uLocals)
        Success_check(uLocals, True)

        Log_write(uLocals, 2, False)

        uOp.Subr = uLocals.Subr

        If uLocals.Success = enumBoolean_extended.True_ Then
            txtDiagnostic_result_append(uLocals.Subr & " check completion." & vbNewLine)
        Else
            txtDiagnostic_result_append(uLocals.Subr & ", step " & uLocals.Step_ & " check failed.")
        End If

        uOp.Called_from = ""
        Statuslabel1_set("", False)

        uApp.Progressbar_show = False
        ' The progress bar is refreshed after Progressbar_show is cleared, so it reflects the
        ' hidden state.
        ToolStripProgressBar1_set(True)

        uOp.Subr = ""
        If uLocals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False

        ' Only the handler that claimed uOp.Event_ releases the in-progress flag and the event.
        ' When called from check-all, both stay set for the remaining checks.
        If uOp.Event_ = "btnDiagnostic_environment_dump_Click" Then
            uOp.Diagnostics.In_progress = False
            uOp.Event_ = ""
        End If

    End Sub

    Private Sub btnDiagnostic_environment_dump_MouseHover(sender As Object, e As EventArgs) Handles btnDiagnostic_environment_dump.MouseHover
        txtCon_help.Text = "The Windows operating system contains a lot of variables, some of which can be useful in diagnosing any problem of the operation of " & uApp.Name_short & ". This button will detect and display them all."
    End Sub

    Private Sub btnDiagnostic_environment_dump_MouseLeave(sender As Object, e As EventArgs) Handles btnDiagnostic_environment_dump.MouseLeave
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Same claim-and-release pattern as the environment dump, but First_run is always called.
    ''' There is no once-per-day skip.
    ''' </summary>
    Private Sub btnDiagnostic_first_run_Click(sender As Object, e As EventArgs) Handles btnDiagnostic_first_run.Click
        Dim uLocals As New udtLocals

        If uOp.Event_ = "" Then
            uOp.Event_ = "btnDiagnostic_first_run_Click"
            uApp.Progressbar_step = 0
        End If

        uLocals.Subr = "Diagnostic first run"
        uLocals.Status = enumStatus.Initiation
        Log_write(uLocals, 2, False)

        uOp.Success = False
        uLocals.Success = enumBoolean_extended.Null_
        uLocals.Continue_ = enumBoolean_extended.True_
        uOp.Diagnostics.In_progress = True
        ' Resets the completion date to the "never done" marker before the run. The label later
        ' shows whatever First_run leaves in this field.
        uApp.First_run_completed_date = #1/1/1904#
        uApp.Progressbar_show = True
        ' As with the dump, this total applies only when no caller has already set one.
        If uApp.Progressbar_steps_total = 0 Then uApp.Progressbar_steps_total = 6 'Estimate as at this release of a maximum loops that will be needed in all cases.

        uLocals.Status = enumStatus.Null_

        '20120923 Note: I have moved the assignement of the name to be here, so that it is identifiable in the memory structure check in the error log; this is a bit more of an integral part of the memory structure check.
        uLocals.Step_ = "Main start"

        Me.txtDiagnostic_result.Focus()

        ' Starts the first-run output on a new line, separating it from any earlier results.
        txtDiagnostic_result_append(vbNewLine)

        uLocals.Step_ = "Call First run"
        First_run()

        uOp.Subr = uLocals.Subr

        If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            uLocals.Error_count = uLocals.Error_count + 1
            uLocals.Status = enumStatus.Failed
            uLocals.Success = enumBoolean_extended.False_
            GoTo Skip_ahead
        End If

        ' Discards First_run's success flag before this handler's result is worked out below.
        uOp.Success = False

        lblDiagnostic_first_run.Text = Date_format_fn(uApp.First_run_completed_date, False)

Skip_ahead:

        Error_process(uLocals)
        Success_check(uLocals, True)

        If uLocals.Success = enumBoolean_extended.True_ Then
            txtDiagnostic_result_append(uLocals.Subr & " check completion." & vbNewLine)
        Else
            txtDiagnostic_result_append(uLocals.Subr & ", step " & uLocals.Step_ & " check failed.")
        End If

        Log_write(uLocals, 2, False)

        uOp.Subr = uLocals.Subr

        ' Clears the flag again before the final mirror, so nothing left over from the logging
        ' calls is reported.
        uOp.Success = False
        uOp.Called_from = ""
        Statuslabel1_set("", False)

        uApp.Progressbar_show = False
        ToolStripProgressBar1_set(True)

        uOp.Subr = ""
        If uLocals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False

        If uOp.Event_ = "btnDiagnostic_first_run_Click" Then
            uOp.Diagnostics.In_progress = False
            uOp.Event_ = ""
        End If

    End Sub

    Private Sub btnDiagnostic_first_run_MouseHover(sender As Object, e As EventArgs) Handles btnDiagnostic_first_run.MouseHover
        txtCon_help.Text = "When " & uApp.Name_short & " first runs, I will check that I am fully installed, such as, that files needed exist, and in the right place. You can re-check this here."
    End Sub

    Private Sub btnDiagnostic_first_run_MouseLeave(sender As Object, e As EventArgs) Handles btnDiagnostic_first_run.MouseLeave
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Runs Diagnostic_all_tables over every table. On success it stamps today as the memory check
    ''' date and marks preferences as changed.
    ''' </summary>
    Private Sub btnDiagnostic_check_memory_structure_Click(sender As Object, e As EventArgs) Handles btnDiagnostic_check_memory_structure.Click
        Dim uLocals As New udtLocals

        If uOp.Event_ = "" Then
            uOp.Event_ = "btnDiagnostic_check_memory_structure_Click"

            '20131106 Adding these two lines to indicate to the user that something is progressing (they are more likely to press the button again in frustration if nothing seems to be happening).
            uApp.Progressbar_step = 0
        End If

        uLocals.Subr = "Diagnostic check memory structure"
        uLocals.Status = enumStatus.Initiation

        '20131104 New.
        Statuslabel1_set("Running system wide memory diagnostic tests.", Color.Blue, FontStyle.Bold)

        Log_write(uLocals, 2, False)

        uOp.Success = False
        uLocals.Success = enumBoolean_extended.Null_
        uLocals.Continue_ = enumBoolean_extended.True_
        uOp.Diagnostics.In_progress = True

        '20131103
        uApp.Progressbar_show = True
        ' Unlike the other checks, this sets the total and resets the step every time, even under
        ' check-all. Example: check-all's total of 6 becomes 46, and the bar restarts from 0 for
        ' this phase.
        uApp.Progressbar_steps_total = 46 'Estimate of a maximum as at this release.
        uApp.Progressbar_step = 0

        uOp.Diagnostics.In_progress = True

        txtDiagnostic_result_append("Running system wide memory diagnostic tests." & vbNewLine & vbNewLine)

        uLocals.Status = enumStatus.Null_

        '20120923 Note: I have moved the assignement of the name to be here, so that it is identifiable in the memory structure check in the error log; this is a bit more of an integral part of the memory structure check.
        uLocals.Step_ = "Main start"

        ' These flags are raised before Diagnostic_all_tables runs and lowered only by the
        ' claiming handler at the end.
        uOp.Diagnostics.All_tables_in_progress = True
        uOp.Diagnostics.All_tables_done = False

        Me.txtDiagnostic_result.Focus()

        uLocals.Step_ = "Call Diagnostic all tables"
        ' The empty string is passed straight to Diagnostic_all_tables as its argument.
        Diagnostic_all_tables("")

        uOp.Subr = uLocals.Subr

        ' Uses the same failure test as the other checks, with uLocals.Error_count included as
        ' well.
        If uOp.Event_ = "" Or uLocals.Error_count > 0 Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            uLocals.Error_count = uLocals.Error_count + 1
            uLocals.Status = enumStatus.Failed
            uLocals.Success = enumBoolean_extended.False_
        Else
            uOp.Success = False
            uApp.Memory_check_completed_date = System.DateTime.Today 'This is not the date that the routine is completed, but is the date that the routine completed the codework requirements. The date however will become the date that the user accepts the result.
            ' Raises the preferences-changed flag, so the new date is treated as a change to the
            ' user's preferences.
            uUser.Preferences_changed = True

            lblDiagnostic_memory_check.Text = Date_format_fn(uApp.Memory_check_completed_date, False)
        End If

        Error_process(uLocals)
        Success_check(uLocals, True)

        If uLocals.Success = enumBoolean_extended.True_ Then
            txtDiagnostic_result_append(uLocals.Subr & " check completion." & vbNewLine)
        Else
            txtDiagnostic_result_append(uLocals.Subr & ", step " & uLocals.Step_ & " check failed.")
        End If

        Log_write(uLocals, 2, False)

        uOp.Success = False
        ' uOp.Subr is restored only when a caller was recorded. It is cleared again a few lines
        ' down in every case.
        If uOp.Called_from <> "" Then uOp.Subr = uLocals.Subr
        uOp.Called_from = ""
        Statuslabel1_set("", False)

        uApp.Progressbar_show = False

        ToolStripProgressBar1_set(True)

        uOp.Subr = ""
        If uLocals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False

        ' When this handler owns the event, it also lowers All_tables_in_progress along with the
        ' general in-progress flag.
        If uOp.Event_ = "btnDiagnostic_check_memory_structure_Click" Then
            uOp.Diagnostics.All_tables_in_progress = False
            uOp.Diagnostics.In_progress = False
            uOp.Event_ = ""
        End If

    End Sub

    Private Sub btnDiagnostic_check_memory_structure_MouseHover(sender As Object, e As EventArgs) Handles btnDiagnostic_check_memory_structure.MouseHover
        txtCon_help.Text = uApp.Name_short & " can do a detailed check of my own memory; the structure, and the contents, such as the sample data; and repair these."
    End Sub

    Private Sub btnDiagnostic_check_memory_structure_MouseLeave(sender As Object, e As EventArgs) Handles btnDiagnostic_check_memory_structure.MouseLeave
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Runs the environment dump, first run and memory checks in that order by calling their click
    ''' handlers directly with Nothing arguments; those handlers do not use their arguments. Because
    ''' this handler claims uOp.Event_ first, the three handlers leave the shared flags for it to
    ''' release.
    ''' </summary>
    Private Sub btnDiagnostic_check_all_Click(sender As Object, e As EventArgs) Handles btnDiagnostic_check_all.Click
        Dim uLocals As New udtLocals

        If uOp.Event_ = "" Then
            uOp.Event_ = "btnDiagnostic_check_all_Click"
            '20131107 Adding This line to indicate to the user that something is progressing (they are more likely to press the button again in frustration if nothing seems to be happening).
            uApp.Progressbar_step = 0
        End If

        uLocals.Subr = "Diagnostic check all"
        uLocals.Status = enumStatus.Initiation
        Log_write(uLocals, 2, False)

        uOp.Subr = uLocals.Subr

        uLocals.Success = enumBoolean_extended.Null_
        uLocals.Continue_ = enumBoolean_extended.True_
        uOp.Diagnostics.In_progress = True
        uApp.Progressbar_show = True
        ' The environment dump and first-run handlers keep this total because it is nonzero. The
        ' memory check replaces it with 46 when its turn comes.
        uApp.Progressbar_steps_total = 6 'Estimate of steps as at this release.

        txtDiagnostic_result_append("Running system wide all diagnostic tests." & vbNewLine & vbNewLine)
        uLocals.Status = enumStatus.Null_

        '20120923 Note: I have moved the assignement of the name to be here, so that it is identifiable in the memory structure check in the error log; this is a bit more of an integral part of the memory structure check.
        uLocals.Step_ = "Main start"

        Me.txtDiagnostic_result.Focus()

        ' Step_ is set to the name of the handler about to run. On failure, the closing message
        ' names the check that failed.
        uLocals.Step_ = "btnDiagnostic_environment_dump_Click"
        btnDiagnostic_environment_dump_Click(Nothing, Nothing)

        uOp.Subr = uLocals.Subr

        ' A sub-handler clears uOp.Event_ only when it owns it, so an empty value here means the
        ' event was released unexpectedly, and it counts as a failure.
        If uOp.Event_ = "" Or uLocals.Error_count > 0 Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            uLocals.Error_count = uLocals.Error_count + 1
            uLocals.Status = enumStatus.Failed
            uLocals.Success = enumBoolean_extended.False_
        Else
            ' Each later check runs only if the one before it passed. Example: if first run fails,
            ' the memory check is skipped and the message ends "step btnDiagnostic_first_run_Click
            ' check failed."
            uOp.Success = False
            txtDiagnostic_result_append(vbNewLine)

            uLocals.Step_ = "btnDiagnostic_first_run_Click"
            btnDiagnostic_first_run_Click(Nothing, Nothing)

            uOp.Subr = uLocals.Subr

            If uOp.Event_ = "" Or uLocals.Error_count > 0 Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                uLocals.Error_count = uLocals.Error_count + 1
                uLocals.Status = enumStatus.Failed
                uLocals.Success = enumBoolean_extended.False_
            Else
                uOp.Success = False
                txtDiagnostic_result_append(vbNewLine)

                uLocals.Step_ = "btnDiagnostic_check_memory_structure_Click"
                btnDiagnostic_check_memory_structure_Click(Nothing, Nothing)

                uOp.Subr = uLocals.Subr

                If uOp.Event_ = "" Or uLocals.Error_count > 0 Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                    uLocals.Error_count = uLocals.Error_count + 1
                    uLocals.Status = enumStatus.Failed
                    uLocals.Success = enumBoolean_extended.False_
                Else
                    uOp.Success = False
                    txtDiagnostic_result_append(vbNewLine)
                End If
            End If
        End If

        Error_process(uLocals)
        Success_check(uLocals, True)

        If uLocals.Success = enumBoolean_extended.True_ Then
            txtDiagnostic_result_append(uLocals.Subr & " check completion." & vbNewLine)
        Else
            txtDiagnostic_result_append(uLocals.Subr & ", step " & uLocals.Step_ & " check failed.")
        End If

        Log_write(uLocals, 2, False)

        uOp.Subr = uLocals.Subr
        uOp.Success = False
        Statuslabel1_set("", False)
        uOp.Called_from = ""

        uOp.Subr = ""
        If uLocals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False

        ' Each sub-handler has already hidden the bar. The claiming handler hides it once more and
        ' releases the shared event.
        If uOp.Event_ = "btnDiagnostic_check_all_Click" Then
            uApp.Progressbar_show = False
            uOp.Diagnostics.In_progress = False
            uOp.Event_ = ""
        End If

    End Sub

    Private Sub btnDiagnostic_check_all_MouseHover(sender As Object, e As EventArgs) Handles btnDiagnostic_check_all.MouseHover
        txtCon_help.Text = uApp.Name_short & " will each of the three above checks."
    End Sub

    Private Sub btnDiagnostic_check_all_MouseLeave(sender As Object, e As EventArgs) Handles btnDiagnostic_check_all.MouseLeave
        Context_sensitive_help_set()
    End Sub

    Private Sub btnDiagnostic_clear_results_Click(sender As Object, e As EventArgs) Handles btnDiagnostic_clear_results.Click
        txtDiagnostic_result.Clear()
    End Sub

    Private Sub btnDiagnostic_clear_results_MouseHover(sender As Object, e As EventArgs) Handles btnDiagnostic_clear_results.MouseHover
        txtCon_help.Text = "Clear the results box."
    End Sub

    Private Sub btnDiagnostic_clear_results_MouseLeave(sender As Object, e As EventArgs) Handles btnDiagnostic_clear_results.MouseLeave
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Text is appended only while a diagnostic is in progress; otherwise it is dropped, but the
    ''' form still repaints. Each handler writes its final message before it clears the flag.
    ''' </summary>
    Sub txtDiagnostic_result_append(tString As String)

        If uOp.Diagnostics.In_progress Then
            Me.txtDiagnostic_result.Text = Me.txtDiagnostic_result.Text & tString
            ' Putting the caret at the end and scrolling to it keeps the newest output in view.
            Me.txtDiagnostic_result.Select(Me.txtDiagnostic_result.Text.Length, 0)
            Me.txtDiagnostic_result.ScrollToCaret()
        End If

        ' Forces a repaint, because the handlers run on the UI thread without yielding.
        Me.Refresh()

    End Sub
#End Region

#Region "Password tab"
    ''' <summary>
    ''' Prepares the tab for a fresh entry by clearing both fields. The OK button is disabled only
    ''' when no administrator is logged in, so a logged-in administrator can still submit, for
    ''' example a logout.
    ''' </summary>
    Private Sub tabPassword_preparation()
        Dim uLocals As New udtLocals With {
            .Subr = "tabPassword preparation"
            }
        uLocals.Status = enumStatus.Initiation

        Statuslabel1_set("Loading...", False)
        Form_minimum_size()

        uOp.Subr = uLocals.Subr

        uUser.Cancel = False
        uLocals.Status = enumStatus.Null_

        '20120923 Note: I have moved the assignement of the name to be here, so that it is identifiable in the memory structure check in the error log; this is a bit more of an integral part of the memory structure check.
        uLocals.Step_ = "Main start"

        ' Sets the one-time initialisation flag; no other setup depends on it yet.
        If Not uApp.tabPassword_initialised Then

            uApp.tabPassword_initialised = True
        End If

        uLocals.Step_ = "Set form elements"

        txtPw_username.Enabled = True
        txtPw_username.Text = ""

        txtPw_password.Enabled = True
        txtPw_password.Text = ""

        If Not uOp.Administer Then
            btnPw_okay.BackColor = Color.Transparent
            btnPw_okay.Enabled = False
        End If

        btnPw_cancel.BackColor = uApp.Colours.Cancel

        txtPw_username.Focus()

        Success_check(uLocals, True)

        uOp.Subr = ""
        If uLocals.Success = enumBoolean_extended.True_ Then uOp.Success = True Else uOp.Success = False
    End Sub

    ''' <summary>
    ''' Entering "." or "logout", in any letter case, enables OK at once and clears administrator
    ''' mode before OK is pressed.
    ''' </summary>
    Private Sub txtPw_username_LostFocus(sender As Object, e As EventArgs) Handles txtPw_username.LostFocus

        If txtPw_username.Text <> "" Then
            txtPw_password.Enabled = True

            If txtPw_username.Text = "." Or LCase(txtPw_username.Text) = "logout" Then
                btnPw_okay.Enabled = True 'This allows an admin to logout (or not)
                btnPw_okay.Focus()
                uOp.Administer = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Any non-empty password enables OK and moves focus to it. The credentials are checked only in
    ''' the OK handler.
    ''' </summary>
    Private Sub txtPw_password_LostFocus(sender As Object, e As EventArgs) Handles txtPw_password.LostFocus
        'Show the administrator can login.
        If txtPw_password.Text <> "" Then
            btnPw_okay.BackColor = uApp.Colours.Okay
            btnPw_okay.Enabled = True
            btnPw_okay.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Compares the typed username and password with values computed at run time. A match turns on
    ''' administrator mode. Any mismatch, including a logout entry, turns it off and restores the
    ''' standard tabs.
    ''' </summary>
    Private Sub btnPw_okay_Click(sender As Object, e As EventArgs) Handles btnPw_okay.Click
        Dim uLocals As New udtLocals With {
            .Subr = "btnPw_okay_Click"
            }
        uOp.Event_ = uLocals.Subr

        uLocals.Msg = "12BF370A5FED37B44E27D703C7347C670EE9FA24CF5AD8BCE4E5C05099"
        ' The expected username is produced from the fixed string by clsEncrypt.Encrypt_it_fn with
        ' False and 0. It is held only in a local variable for the comparison.
        Dim uUsername As String = clsEncrypt.Encrypt_it_fn(uLocals.Msg, False, 0)
        '20120602 Note: The last line is act as the value of a subroutine name in the calling routine.
        uOp.Subr = uLocals.Subr
        '20131027
        uOp.Success = False

        uLocals.Msg = "13BF271B4DFC3E99516F"
        Dim uPassword As String = clsEncrypt.Encrypt_it_fn(uLocals.Msg, False, 0)
        '20120602 Note: The last line is act as the value of a subroutine name in the calling routine.
        uOp.Subr = uLocals.Subr
        '20131027
        uOp.Success = False

        ' The login succeeds only when both fields equal their expected values.
        If txtPw_username.Text = uUsername And txtPw_password.Text = uPassword Then

            uLocals.Step_ = "Enable administrator priveledges"
            tabPassword.ImageIndex = 9
            uOp.Administer = True
            ' Records this handler as the caller before tabControl_main_tabs_show runs, while
            ' administrator mode is on.
            uOp.Called_from = uLocals.Subr

            '20131202 Moving these lines to here may have an impact on th efunctionality in MenuAudit, Menubuilder and tabControl_Main_Show.
            uLocals.Step_ = "Show all menu items"
            EnterRegistrationCodeToolStripMenuItem.Visible = True

            uLocals.Step_ = "Call tabControl_main tabs show"
            tabControl_main_tabs_show()

            uOp.Subr = uLocals.Subr
            uOp.Success = False

            uLocals.Step_ = "Show form elements"
            btnSettings_diagnostic.Visible = True

            uLocals.Msg = "Administrator successfully logged in."
        Else
            uLocals.Step_ = "Hide all menu items"
            ' Outside administrator mode, the registration menu item stays visible only while the
            ' product is unregistered.
            EnterRegistrationCodeToolStripMenuItem.Visible = Not uReg.Registered

            ' VISIBLE/HIDDEN -----------------------

            uLocals.Step_ = "Hide form elements"
            btnSettings_diagnostic.Visible = False

            '20131202 Moving these lines to here may have an impact on th efunctionality in MenuAudit, Menubuilder and tabControl_Main_Show.
            uLocals.Step_ = "Call tabControl_main tabs hide"
            tabControl_main_tabs_hide()

            'with administrator rights removed, admin id is no longer valid
            uOp.Administer = False
            uLocals.Step_ = "Call tabControl_main tabs show"
            ' As at start-up, tabs show puts back the tabs a user who is not an administrator has.
            tabControl_main_tabs_show()

            uOp.Subr = uLocals.Subr
            uOp.Success = False

            '20130701 New
            If txtPw_username.Text = "." Or LCase(txtPw_username.Text) = "logout" Then
                uLocals.Msg = "Administrator successfully logged out."
            Else
                Beep()
                uLocals.Msg = "Administration login attempt failed."
            End If
        End If

        ' Both branches set a message, so the outcome is always shown in the status label.
        If uLocals.Msg <> "" Then Statuslabel1_set(uLocals.Msg, False)

        ' Both fields are cleared whatever the outcome, so neither value stays in the form.
        txtPw_username.Text = ""
        txtPw_password.Text = ""

        uLocals.Step_ = "Return to previous tab"
        If uUser.Tab_last <> "" Then tabControl_main.SelectTab(uUser.Tab_last)

        Success_check(uLocals, True)

        uOp.Subr = ""
        '20131101
        uOp.Event_ = ""

        ' uOp.Success mirrors the local result. On failure the code breaks into the debugger.
        If uLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            System.Diagnostics.Debugger.Break()
        End If
    End Sub

    ''' <summary>
    ''' Cancelling sets uUser.Cancel, clears both fields and returns to the last tab, but leaves
    ''' administrator mode unchanged.
    ''' </summary>
    Private Sub btnPw_cancel_Click(sender As Object, e As EventArgs) Handles btnPw_cancel.Click
        uUser.Cancel = True
        txtPw_username.Text = ""
        txtPw_password.Text = ""
        If uUser.Tab_last <> "" Then tabControl_main.SelectTab(uUser.Tab_last)
    End Sub

#End Region
#End Region

End Class
