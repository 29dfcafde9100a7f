Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Settings tab - tabSettings"
    Private Sub tabSettings_preparation()
        'Form.
        'SQL.
        'Settings.
        '   Common.
        '   Specific.
        'Colours.
        'Registration.
        'Controls.
        'Finalise.
        '---------------------------

        'Form.
        '-----
        'tabSettings_preparation - Form elements - Local declarations.
        '----------------------------------------
        Const THIS_SUB_ As String = "tabSettings preparation"
        Dim uLoc_common As udtLocals = Nothing
        With uLoc_common
            .Subr = THIS_SUB_
            .Status = enumStatus.Initiation
        End With
        '----------------------------------------------------

        '----------------------------
        Statuslabel1_set("Loading...", False)
        Form_minimum_size()

        'Set failure error message component.
        '------------------------------------
        uOp.Subr = uLoc_common.Subr
        ' Cleared on every entry; only the Cancel button sets it True.
        uUser.Cancel = False
        uLoc_common.Status = enumStatus.Null_
        '----------------------------------

        'Main start.
        '----------
        'Only populate the tab with values the first time we are called.
        '---------------------------------------------------------------
        uLoc_common.Step_ = "Main start"
        ' The first-time guard means user edits in the controls survive leaving and re-entering
        ' the tab. The flag is set only at the end of this block, so a run that stops part way
        ' leaves it False and the tab is filled again next time.
        If Not uApp.tabSettings_initialised Then
            'first time called.

            'Set form common elements.
            '-------------------------
            uLoc_common.Step_ = "Set form common elements"
            txtCon_help.Text = "Please set your desired settings:"
            tabSettings.Text = uApp.Name_short & " Settings and Status"

            'Settings tab.
            txtSettings_first_name.Text = uUser.First_name
            chkSettings_min_sys_tray.Checked = uUser.Min_sys_tray
            ' Setting Checked above raises CheckedChanged only when the value really changes, and
            ' that handler sets the colour. This line covers the unchecked case, where no event
            ' may fire.
            If Not uUser.Min_sys_tray Then chkSettings_min_sys_tray.ForeColor = uApp.Colours.Off_
            'default is minimise to taskbar.
            '------------------------------

            'Set settings common.
            '--------------------
            uLoc_common.Step_ = "Set settings common"

            'Set speech value.
            '-----------------
            uLoc_common.Step_ = "Set speech value"
            If uUser.Speech <> -1 Then scrolSettings_speech.Value = uUser.Speech
            ' -1 means no speech level is stored; the fallback below then uses 2, verbose.
            If uUser.Speech = -1 Then
                'not set.
                Stop
                scrolSettings_speech.Value = 2
            End If
            'ascending order (zero based) from mute (lesser speech) to verbose (greater speech).
            '-----------------------------------------------------------------------------------
            scrolSettings_speech_Scroll(Nothing, Nothing)
            ' Restores uOp.Subr to this routine's name after the call above.
            uOp.Subr = uLoc_common.Subr

            'Start home tab.
            '---------------
            uLoc_common.Step_ = "Set start home tab"
            ' With Null, both radios keep their designer state. The Okay handler writes this
            ' setting only when one radio is checked.
            Select Case uUser.Start_home_tab
                Case enumStandard_off_on.Null
                    'n/a
                Case enumStandard_off_on.On_
                    'start home tab.
                    '---------------
                    rdoSettings_start_home_tab.Checked = True
                    rdoSettings_start_last_tab.Checked = False
                Case enumStandard_off_on.Off
                    'start last tab.
                    '---------------
                    rdoSettings_start_home_tab.Checked = False
                    rdoSettings_start_last_tab.Checked = True
            End Select

            'Error reporting.
            '----------------
            uLoc_common.Step_ = "Set error reporting"
            ' The checkbox both shows and sets uEmail_connection.Smtp_working, because the Okay
            ' handler writes the checked state straight back to it.
            chkSettings_error_reporting.Checked = uEmail_connection.Smtp_working
            If uEmail_connection.Smtp_working Then
                chkSettings_error_reporting.ForeColor = uApp.Colours.On_
            Else
                chkSettings_error_reporting.ForeColor = uApp.Colours.Off_
            End If

            'Remaining regional settings.
            '----------------------------
            uLoc_common.Step_ = "Set regional settings"

            'Operating system values.
            '------------------------
            uLoc_common.Step_ = "Operating system values"
            ' The operating system values are shown for reference only; the Okay handler never
            ' reads them back.
            lblSettings_system_country_value.Text = Globalization.RegionInfo.CurrentRegion.DisplayName & "."
            lblSettings_system_date_format_value.Text = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern

            'User set values.
            '----------------
            uLoc_common.Step_ = "User set values"
            ' Country_detect runs only when Country is empty. An empty currency symbol or format
            ' is shown empty.
            If uActive.Country = "" Or uActive.Currency_symbol = "" Or uActive.Currency_format = "" Then
                'not set.
                If uActive.Country = "" Then Country_detect(uActive.Country, True)
                ' not set, so gets automatically detected here.
                uOp.Subr = uLoc_common.Subr
            End If

            'Do not display: txtSettings_country_name.Text = uActive.Country, just the human friendly country name.
            txtSettings_currency_symbol.Text = uActive.Currency_symbol
            ' The boxes hold the stored strings unchanged, so an untouched box matches in the Okay
            ' handler and does not mark preferences changed.
            txtSettings_currency_format.Text = uActive.Currency_format

            'Theme.
            '------
            uLoc_common.Step_ = "Set theme"

            'Registration.
            '-------------
            uLoc_common.Step_ = "Set registration status"
            lblSettings_registration_status.Text = "Registration status: "
            ' The free edition check comes first, so that edition never shows registered or trial
            ' text. Registered is tested before trial.
            If uApp.App_name = "Seer" Then
                'free.
                '-----
                lblSettings_registration_status.Text = lblSettings_registration_status.Text & "Seer is free. No registration is required."
            ElseIf uReg.Registered Then
                'registered.
                '-----------
                lblSettings_registration_status.Text = lblSettings_registration_status.Text & uApp.App_name & " is registered with GalnoTor Systems."
            Else
                'not registered.
                '---------------
                If uReg.Trial_30_day Then
                    'trial.
                    '------
                    lblSettings_registration_status.Text = lblSettings_registration_status.Text & "This is a trial. You have 30 days from " & Format(uReg.Trial_30_day_from_date, "yyyy MMMM dd, dddd")
                    lblSettings_registration_status.Text = lblSettings_registration_status.Text & ", to register " & uApp.App_name & " with GalnoTor Systems."
                Else
                    'not trial.
                    '----------
                    lblSettings_registration_status.Text = lblSettings_registration_status.Text & "This copy of " & uApp.App_name & " is not registered with GalnoTor Systems."
                End If
            End If
            ' These buttons are set only during first-time preparation, so registering later
            ' through the Enter code button does not change them here.
            If uReg.Registered Then
                'not applicable.
                '---------------
                btnSettings_request_registration.Enabled = False
            End If
            btnSettings_enter_registration_code.Enabled = Not uReg.Registered
            'Enable administration.
            '----------------------
            If uOp.Administer Or uMachine.Development_machine Or uMachine.Testing_machine Then btnSettings_diagnostic.Visible = True

            'Set application specific settings.
            '----------------------------------
            uLoc_common.Step_ = "Set application specific settings"

            'start new financial account from previous time.
            '-----------------------------------------------
            uLoc_common.Step_ = "Set copy financial plan from previous"
            ' Three states: Null_ leaves both radios unchecked, so the Okay handler writes nothing
            ' for this setting. Any other value stops in the Else branch.
            If gUser.New_fp_copy_from_previous = enumBoolean_extended.Null_ Then
                rdoSettings_new_fp_from_blank.Checked = False
                rdoSettings_new_fp_copy_from_previous.Checked = False
            ElseIf gUser.New_fp_copy_from_previous = enumBoolean_extended.False_ Then
                rdoSettings_new_fp_from_blank.Checked = True
                rdoSettings_new_fp_copy_from_previous.Checked = False
            ElseIf gUser.New_fp_copy_from_previous = enumBoolean_extended.True_ Then
                rdoSettings_new_fp_from_blank.Checked = False
                rdoSettings_new_fp_copy_from_previous.Checked = True
            Else
                uLoc_common.Msg = CStr(uUser.Theme)
                Stop
            End If

            'personal or small business.
            '---------------------------
            uLoc_common.Step_ = "Set personal or small business"
            txtSettings_personal.Text = "Optimise suggestions for personal use, or for small business use?"
            ' There is no Else here, so a value other than the three states leaves the radios as
            ' they are.
            If gUser.Personal = enumBoolean_extended.Null_ Then
                rdoSettings_personal.Checked = False
                rdoSettings_small_business.Checked = False
            ElseIf gUser.Personal = enumBoolean_extended.False_ Then
                rdoSettings_personal.Checked = False
                rdoSettings_small_business.Checked = True
            ElseIf gUser.Personal = enumBoolean_extended.True_ Then
                rdoSettings_personal.Checked = True
                rdoSettings_small_business.Checked = False
            End If

            'Buttons.
            '--------
            uLoc_common.Step_ = "Buttons"
            ' The ampersand makes D the access key, Alt+D.
            btnSettings_diagnostic.Text = "&Diagnostics."

            'Colours.
            btnSettings_okay.BackColor = uApp.Colours.Okay
            btnSettings_cancel.BackColor = uApp.Colours.Cancel

            ' Set last, so only a complete first pass stops later repopulation.
            uApp.tabSettings_initialised = True
        End If

        'ALWAYS:
        '-------
        'Finalise.
        '---------
        AcceptButton = btnSettings_okay
        ' Set outside the first-time guard, so Enter and Escape go to this tab's Okay and Cancel
        ' each time the tab is prepared.
        CancelButton = btnSettings_cancel

        'Set focus.
        '----------
        txtSettings_first_name.SelectAll()
        ' SelectAll before Focus, so typing replaces the whole name.
        txtSettings_first_name.Focus()

        ' Any Success value other than True_, including Null_, is reported as failure.
        Success_check(uLoc_common, True)
        uOp.Subr = ""
        If uLoc_common.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If
    End Sub
    ''' <summary>
    ''' Each MouseHover in this region writes txtCon_help, and its MouseLeave calls
    ''' Context_sensitive_help_set. The name label and name box share the same message.
    ''' </summary>
    Private Sub lblSettings_first_name_MouseHover(sender As Object, e As EventArgs) Handles lblSettings_first_name.MouseHover
        'Event handler - activated - mouse hover - label - name.
        'Context sensitive help label - sets the help message.
        '-----------------------------------------------------
        txtCon_help.Text = uApp.Name_short & " will address you by name. Enter your desired name here."
    End Sub
    Private Sub lblSettings_first_name_MouseLeave(sender As Object, e As EventArgs) Handles lblSettings_first_name.MouseLeave
        'Event handler - activated - mouse leave - label - name.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub

    Private Sub txtSettings_first_name_MouseHover(sender As Object, e As EventArgs) Handles txtSettings_first_name.MouseHover
        'Event handler - activated - mouse hover - text box - name.
        'Context sensitive help label - sets the help message.
        '----------------------------------------------------
        txtCon_help.Text = uApp.Name_short & " will address you by name. Enter your desired name here."
    End Sub
    Private Sub txtSettings_first_name_MouseLeave(sender As Object, e As EventArgs) Handles txtSettings_first_name.MouseLeave
        'Event handler - activated - mouse leave - text box - name.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Colour only; the preference itself is saved only by the Okay handler.
    ''' </summary>
    Private Sub chkSettings_min_sys_tray_CheckedChanged(sender As Object, e As EventArgs) Handles chkSettings_min_sys_tray.CheckedChanged
        'No internal event processing.
        '-----------------------------

        'Change the text colour.
        '-----------------------
        If chkSettings_min_sys_tray.Checked Then
            chkSettings_min_sys_tray.ForeColor = uApp.Colours.On_
        Else
            chkSettings_min_sys_tray.ForeColor = uApp.Colours.Off_
        End If
    End Sub
    Private Sub chkSettings_min_sys_tray_MouseHover(sender As Object, e As EventArgs) Handles chkSettings_min_sys_tray.MouseHover
        'Event handler - activated - mouse hover - checkbox - minimise system tray.
        'Context sensitive help label - sets the help message.
        '-----------------------------------------------------
        txtCon_help.Text = "When this is selected, and you click or tap the application minimise button (in the top right corner), " & uApp.App_name & " will minimise to the System Tray (next to the clock)." & vbCrLf
        txtCon_help.Text = txtCon_help.Text & "When this is not selected, and you click or tap the application minimise button " & uApp.App_name & " will minimise to the Task Bar." & vbCrLf
    End Sub
    Private Sub chkSettings_min_sys_tray_MouseLeave(sender As Object, e As EventArgs) Handles chkSettings_min_sys_tray.MouseLeave
        'Event handler - activated - mouse leave - checkbox - minimise system tray.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Maximum + 1 is the number of levels: with levels 0 to 2, Maximum is 2 and this gives 3.
    ''' </summary>
    Private Sub grpSettings_speech_level_MouseHover(sender As Object, e As EventArgs) Handles grpSettings_speech_level.MouseHover
        'Event handler - activated - mouse hover - group - speech level.
        'Context sensitive help label - sets the help message.
        '----------------------------------------------------
        txtCon_help.Text = uApp.Name_short & " has " & CStr(scrolSettings_speech.Maximum + 1) & " levels of speech available; mute, some speech, or verbose." & vbCrLf
        txtCon_help.Text = txtCon_help.Text & "The voice you hear is set in Windows Settings: Time and Language: Speech."
    End Sub
    Private Sub grpSettings_speech_level_MouseLeave(sender As Object, e As EventArgs) Handles grpSettings_speech_level.MouseLeave
        'Event handler - activated - mouse leave - group - speech level.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub

    Private Sub scrolSettings_speech_MouseHover(sender As Object, e As EventArgs) Handles scrolSettings_speech.MouseHover
        'Event handler - activated - mouse hover - scroll bar - speech.
        'Context sensitive help label - sets the help message.
        '----------------------------------------------------
        txtCon_help.Text = uApp.Name_short & " has " & CStr(scrolSettings_speech.Maximum + 1) & " levels of speech available; mute, some speech, or verbose." & vbCrLf
        txtCon_help.Text = txtCon_help.Text & "The voice you hear is set in Windows Settings: Time and Language: Speech."
    End Sub
    Private Sub scrolSettings_speech_MouseLeave(sender As Object, e As EventArgs) Handles scrolSettings_speech.MouseLeave
        'Event handler - activated - mouse leave - scroll bar - speech.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub
    ''' <summary>
    ''' Math.Sign turns any wheel delta into one step of +1 or -1, so a 120 or -240 delta moves
    ''' exactly one level. The result is clamped to Minimum..Maximum before it is assigned, so the
    ''' assignment never falls outside the bar's range. For example, at value 2 with Maximum 2 and
    ''' delta 120, Min(2, 3) keeps it at 2.
    ''' </summary>
    Private Sub scrolSettings_speech_MouseWheel(sender As Object, e As MouseEventArgs) Handles scrolSettings_speech.MouseWheel
        'Even handler - activated - mouse wheel - scroll bar - speech.
        'Increment or decrement scroll bar - speech.
        '-------------------------------------------
        'Negative delta is deemed to be a positive move, but it represents a negative movement.
        scrolSettings_speech.Value = Math.Max(scrolSettings_speech.Minimum, Math.Min(scrolSettings_speech.Maximum, scrolSettings_speech.Value + CInt(Int(Math.Sign(e.Delta)))))
    End Sub
    ''' <summary>
    ''' Maps speech levels 0, 1 and 2 to the result label. It is called directly with Nothing for
    ''' both arguments, so it must never read sender or e. Any value outside 0 to 2 reaches Stop.
    ''' </summary>
    Private Sub scrolSettings_speech_Scroll(sender As Object, e As ScrollEventArgs) Handles scrolSettings_speech.Scroll
        'No recursive event processing.
        '------------------------------

        'Set speech level result.
        '------------------------
        Select Case scrolSettings_speech.Value
            Case 0
                'mute.
                lblSettings_speech_level_result.Text = "Mute."
            Case 1
                'some speech.
                lblSettings_speech_level_result.Text = "Some speech."
            Case 2
                'verbose.
                lblSettings_speech_level_result.Text = "Verbose."
            Case Else
                Stop
        End Select
    End Sub
    ''' <summary>
    ''' Scroll fires only for user drags, so this handler routes programmatic Value changes, from
    ''' the wheel handler and from preparation, through the same label update.
    ''' </summary>
    Private Sub scrolSettings_speech_ValueChanged(sender As Object, e As EventArgs) Handles scrolSettings_speech.ValueChanged
        'Event handler - activated - value changed - scrollbar - speech level.
        'Cascade redirection.
        '--------------------
        scrolSettings_speech_Scroll(Nothing, Nothing)
    End Sub
    Private Sub lblSettings_speech_level_result_MouseHover(sender As Object, e As EventArgs) Handles lblSettings_speech_level_result.MouseHover
        'Event handler - activated - mouse hover - label - speech level result.
        'Context sensitive help label - sets the help message.
        '----------------------------------------------------
        txtCon_help.Text = uApp.Name_short & " has " & CStr(scrolSettings_speech.Maximum + 1) & " levels of speech available; mute, some speech, or verbose." & vbCrLf
        txtCon_help.Text = txtCon_help.Text & "The voice you hear is set in Windows Settings: Time and Language: Speech."
    End Sub
    Private Sub lblSettings_speech_level_result_MouseLeave(sender As Object, e As EventArgs) Handles lblSettings_speech_level_result.MouseLeave
        'Event handler - activated - mouse leave - label - speech level result.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub

    Private Sub grpSettings_start_home_MouseHover(sender As Object, e As EventArgs) Handles grpSettings_start_home.MouseHover
        'Event handler - activated - mouse hover - group - start home.
        'Context sensitive help label - sets the help message.
        '-----------------------------------------------------
        txtCon_help.Text = "When " & uApp.Name_short & " runs, I can start with the Home tab displayed, or I can return you to the last tab you used."
    End Sub
    Private Sub grpSettings_start_home_MouseLeave(sender As Object, e As EventArgs) Handles grpSettings_start_home.MouseLeave
        'Event handler - activated - mouse leave - group - start home.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Colour only; the connection flag changes only when Okay is pressed.
    ''' </summary>
    Private Sub chkSettings_error_reporting_CheckedChanged(sender As Object, e As EventArgs) Handles chkSettings_error_reporting.CheckedChanged
        'No internal event processing.
        '-----------------------------

        'Change the text colour.
        '-----------------------
        If chkSettings_error_reporting.Checked Then
            chkSettings_error_reporting.ForeColor = uApp.Colours.On_
        Else
            chkSettings_error_reporting.ForeColor = uApp.Colours.Off_
        End If
    End Sub
    Private Sub chkSettings_error_reporting_MouseHover(sender As Object, e As EventArgs) Handles chkSettings_error_reporting.MouseHover
        'Event handler - activated - mouse hover - checkbox - error reporting.
        'Context sensitive help label - sets the help message.
        '-----------------------------------------------------
        txtCon_help.Text = "If an programme error occurs, it can be reported to GalnoTor Systems Limited, at your discretion."
    End Sub
    Private Sub chkSettings_error_reporting_MouseLeave(sender As Object, e As EventArgs) Handles chkSettings_error_reporting.MouseLeave
        'Event handler - activated - mouse leave - checkbox - error reporting. 
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub

    Private Sub grpSettings_new_fp_copy_previous_MouseHover(sender As Object, e As EventArgs) Handles grpSettings_new_fp_copy_previous.MouseHover
        'Even handler - activated - mouse hover - group - copy previous budget to new budget.
        'Context sensitive help label - sets the help message.
        '----------------------------------------------------
        txtCon_help.Text = "When you start a new financial plan, you can start with a blank financial plan, " &
            "but this would mean re-entering each of the lines each time, which is extra work. " &
            "You can have the complete financial plan copied from last week to the new financial plan (recommended)."
    End Sub
    Private Sub grpSettings_new_fp_copy_previous_MouseLeave(sender As Object, e As EventArgs) Handles grpSettings_new_fp_copy_previous.MouseLeave
        'Even handler - activated - mouse leave - group - copy previous budget to new budget.
        'Remove context sensitive help message.
        '--------------------------------------
        Context_sensitive_help_set()
    End Sub

    Private Sub grpSettings_personal_MouseHover(sender As Object, e As EventArgs) Handles grpSettings_personal.MouseHover
        'Event handler - activated - mouse hover - group - personal.
        'Context sensitive help label - sets the help message.
        '-----------------------------------------------------
        txtCon_help.Text = uApp.Name_short & " can be used for personal use, or for a small business; and the suggestions for each are slightly different. Choose between the two options here."
    End Sub
    Private Sub grpSettings_personal_MouseLeave(sender As Object, e As EventArgs) Handles grpSettings_personal.MouseLeave
        'Event handler - activated - mouse leave - group - personal.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Preferences are written immediately, before the wizard tab is prepared, so the wizard flag
    ''' and step 1 are saved even if settings Okay is never pressed.
    ''' </summary>
    Private Sub btnSettings_first_run_wizard_Click(sender As Object, e As EventArgs) Handles btnSettings_first_run_wizard.Click
        'Event handler - activated - click - button - first run wizard.
        'Run first run wizard.
        '---------------------
        uOp.Event_ = "btnSettings_first_run_wizard_Click"
        ' uOp.Subr is restored after each call so it names this handler again.
        uOp.Subr = uOp.Event_
        uUser.First_run_wizard = True
        uUser.First_run_wizard_step = 1
        uUser.Preferences_changed = True
        Preferences_write()
        uOp.Subr = uOp.Event_

        tabFirst_run_wizard_preparation()
        uOp.Subr = uOp.Event_

        uOp.Subr = ""
        uOp.Event_ = ""
    End Sub
    Private Sub btnSettings_first_run_wizard_MouseHover(sender As Object, e As EventArgs) Handles btnSettings_first_run_wizard.MouseHover
        'Event handler - activated - mouse hover - button - first run wizard.
        'Context sensitive help label - sets the help message.
        '-----------------------------------------------------
        txtCon_help.Text = "You can run the First Run Wizard again to review the theory given there, and how to use " & uApp.Name_short & "." & vbCrLf
        txtCon_help.Text = txtCon_help.Text & "Running the First Run Wizard again will not change any of the information you have entered into " & uApp.Name_short & "."
    End Sub
    Private Sub btnSettings_first_run_wizard_MouseLeave(sender As Object, e As EventArgs) Handles btnSettings_first_run_wizard.MouseLeave
        'Event handler - activated - mouse leave - button - first run wizard.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub
    Private Sub btnSettings_request_registration_Click(sender As Object, e As EventArgs) Handles btnSettings_request_registration.Click
        'Event handler - activated - click - button - settings - request registration code.
        'Get a registration code.
        '------------------------
        uOp.Event_ = "btnSettings_request_registration_Click"

        'Call Code library to do the work.
        '---------------------------------
        Registration_request()

        uOp.Event_ = ""
    End Sub

    Private Sub btnSettings_request_registration_MouseHover(sender As Object, e As EventArgs) Handles btnSettings_request_registration.MouseHover
        'Event handler - activated - mouse hover - button - settings - request registration code.
        'Context sensitive help label - sets the help message.
        '----------------------------------------------------
        txtCon_help.Text = "You may request a registration code from GalnoTor Systems Limited."
    End Sub
    Private Sub btnSettings_request_registration_MouseLeave(sender As Object, e As EventArgs) Handles btnSettings_request_registration.MouseLeave
        'Event handler - activated - mouse leave - button - request registration code.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub
    Private Sub btnSettings_enter_registration_code_Click(sender As Object, e As EventArgs) Handles btnSettings_enter_registration_code.Click
        'Event handler - activated - click - button - register.

        'Local declarations.
        '------------------------
        Dim uLoc_common As udtLocals = Nothing
        With uLoc_common
        End With
        '------------------------------------------

        'Unique local declarations.
        '--------------------------

        'Main start.
        '-----------
        uOp.Event_ = "btnSettings_enter_registration_code_Click"
        uLoc_common.Subr = uOp.Event_

        uLoc_common.Msg = "Please enter a registration code."

        ' An empty response, from a blank entry or a cancelled dialogue, skips Register.
        uLoc_common.Response = Inputbox_OBTELIO(uLoc_common.Msg, "",
                                            tabSettings, enumDialogue_position.Bottom_right)
        If uLoc_common.Response <> "" Then
            Register(uLoc_common.Response)
        End If
        uOp.Event_ = ""
    End Sub
    Private Sub btnSettings_enter_registration_code_MouseHover(sender As Object, e As EventArgs) Handles btnSettings_enter_registration_code.MouseHover
        'Event handler - activated - mouse hover - button - settings - register.
        'Context sensitive help label - sets the help message.
        '----------------------------------------------------
        txtCon_help.Text = "When you receive a registration code back from GalnoTor Systems Limited by email, enter it here."
    End Sub
    Private Sub btnSettings_enter_registration_code_MouseLeave(sender As Object, e As EventArgs) Handles btnSettings_enter_registration_code.MouseLeave
        'Event handler - activated - mouse leave - button - enter registration code.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub
    Private Sub btnSettings_update_me_Click(sender As Object, e As EventArgs) Handles btnSettings_update_me.Click
        'Event handler - activated - click - button - settings - get me.
        'Update to the the latest version.
        '---------------------------------
        uOp.Event_ = "btnSettings_update_me_Click"

        'Call Code library to do the work.
        '---------------------------------
        Me_update()

        uOp.Event_ = ""
    End Sub

    Private Sub btnSettings_update_me_MouseHover(sender As Object, e As EventArgs) Handles btnSettings_update_me.MouseHover
        'Event handler - activated - mouse hover - button - settings - get me.
        'Context sensitive help label - sets the help message.
        '----------------------------------------------------
        txtCon_help.Text = "Live updates are not implemented yet."
    End Sub
    Private Sub btnSettings_update_me_MouseLeave(sender As Object, e As EventArgs) Handles btnSettings_update_me.MouseLeave
        'Event handler - activated - mouse leave - button - update me.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub
    Private Sub btnSettings_diagnostic_Click(sender As Object, e As EventArgs) Handles btnSettings_diagnostic.Click
        'Event handler - activated - click - button - settings - tab diagnostics.
        'Diagnostic tab to do my diagnostics.
        '------------------------------------
        uOp.Event_ = "btnSettings_diagnostic_Click"
        uOp.Subr = uOp.Event_

        ' The Contains check stops the diagnostic page being added twice. Inserting at index
        ' TabCount appends it as the last page.
        If Not tabControl_main.TabPages.Contains(tabDiagnostic) Then tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabDiagnostic)
        tabControl_main.SelectTab(tabDiagnostic)

        uOp.Subr = uOp.Event_

        uOp.Subr = ""
        Statuslabel1_set("", False)
        uOp.Event_ = ""
    End Sub
    Private Sub btnSettings_diagnostic_MouseHover(sender As Object, e As EventArgs) Handles btnSettings_diagnostic.MouseHover
        'Event handler - activated - mouse hover - button - diagnostic.
        'Context sensitive help label - sets the help message.
        '-----------------------------------------------------
        txtCon_help.Text = uApp.Name_short & " can check a number of internal things, in particular, do a detailed check of my own memory. This will open a new tab."
    End Sub
    Private Sub btnSettings_diagnostic_MouseLeave(sender As Object, e As EventArgs) Handles btnSettings_diagnostic.MouseLeave
        'Event handler - activated - mouse leave - button - diagnostic.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub

    Private Sub btnSettings_repeat_last_announcement_Click(sender As Object, e As EventArgs) Handles btnSettings_repeat_last_announcement.Click
        'Event handler - activated - click - button - settings - repeat last announcement.
        '------------------------------------------------
        'Local declarations.
        '------------------------
        Dim uLoc_common As udtLocals = Nothing
        With uLoc_common
        End With
        '-------------------------------------------

        'Start.
        '------
        uOp.Event_ = "btnSettings_repeat_last_announcement_Click"
        uLoc_common.Subr = uOp.Event_

        Repeat_last_announcement()

        uOp.Success = False
        uOp.Event_ = ""
    End Sub
    ''' <summary>
    ''' Each setting is compared with its stored value, and Preferences_changed is set only on a
    ''' difference. All changes are written once, by the single Preferences_write below. This
    ''' routine never clears Preferences_changed, so a True left from earlier, such as the first run
    ''' wizard, also causes a write.
    ''' </summary>
    Private Sub btnSettings_okay_click(sender As Object, e As EventArgs) Handles btnSettings_okay.Click
        'Event handler - activated - click - button - settings - okay.
        'Set user values, okay, and return to previous tab.
        '--------------------------------------------------
        'Local declarations.
        '----------------------------------------------------
        Dim uLoc_common As udtLocals = Nothing
        '-----------------------------

        'Main start.
        '-----------
        uOp.Event_ = "btnSettings_okay_click"
        uLoc_common.Subr = uOp.Event_

        uOp.Subr = uLoc_common.Subr
        uOp.Called_from = uLoc_common.Subr

        'Set where we are.
        '-----------------
        Statuslabel1_set("Saving settings...", False)
        DialogResult = Windows.Forms.DialogResult.OK

        'Check settings common.
        '----------------------
        uLoc_common.Step_ = "Check settings common"

        'First name.
        '-----------
        If txtSettings_first_name.Text <> "" And uUser.First_name <> txtSettings_first_name.Text Then
            'changed.
            uUser.First_name = txtSettings_first_name.Text
            ' An empty name box keeps the stored name rather than clearing it, and no greeting is
            ' spoken.
            uUser.Preferences_changed = True
            Speak_it(uOp.Subr, "Hello " & uUser.First_name, 2)
        End If
        'Default is the same is saved in the preferences file.
        '-----------------------------------------------------

        'Minimise to the system tray.
        '----------------------------
        uLoc_common.Step_ = "Check minimise to system tray"
        If uUser.Min_sys_tray <> chkSettings_min_sys_tray.Checked Then
            uUser.Min_sys_tray = chkSettings_min_sys_tray.Checked
            uUser.Preferences_changed = True
        End If
        'Default is the same is saved in the preferences file.
        '-----------------------------------------------------

        'Speech value.
        '-------------
        uLoc_common.Step_ = "Check speech value"
        If uUser.Speech <> scrolSettings_speech.Value Then
            'changed.
            uUser.Speech = scrolSettings_speech.Value
            uUser.Preferences_changed = True
        End If
        'Default is the same is saved in the preferences file.
        '-----------------------------------------------------

        'Start home tab.
        '---------------
        uLoc_common.Step_ = "Check start home tab"
        ' With neither radio checked, the stored value is left as it is, so Null stays Null until
        ' the user picks one. The change flag is tested before the new value is assigned, so it is
        ' raised only on a real difference.
        If rdoSettings_start_home_tab.Checked Or rdoSettings_start_last_tab.Checked = True Then
            If rdoSettings_start_home_tab.Checked Then
                If uUser.Start_home_tab <> enumStandard_off_on.On_ Then uUser.Preferences_changed = True
                uUser.Start_home_tab = enumStandard_off_on.On_
            ElseIf rdoSettings_start_last_tab.Checked Then
                If uUser.Start_home_tab <> enumStandard_off_on.Off Then uUser.Preferences_changed = True
                uUser.Start_home_tab = enumStandard_off_on.Off
            End If
        End If
        'Default is the same is saved in the preferences file.
        '-----------------------------------------------------

        'Error reporting.
        '----------------
        uLoc_common.Step_ = "Check error reporting"
        ' Writes the checkbox straight into the connection state; it is not held in a separate
        ' user preference.
        If uEmail_connection.Smtp_working <> chkSettings_error_reporting.Checked Then
            'changed
            uEmail_connection.Smtp_working = chkSettings_error_reporting.Checked
            uUser.Preferences_changed = True
        End If
        'Default is the same is saved in the preferences file.
        '-----------------------------------------------------

        'Remaining regional settings.
        '----------------------------
        uLoc_common.Step_ = "Check regional settings"
        ' The currency strings are compared exactly, so case and spaces count. Any text, including
        ' empty, is stored as typed.
        If uActive.Currency_symbol <> txtSettings_currency_symbol.Text Then
            uUser.Preferences_changed = True
            uActive.Currency_symbol = txtSettings_currency_symbol.Text
        End If
        If uActive.Currency_format <> txtSettings_currency_format.Text Then
            uUser.Preferences_changed = True
            uActive.Currency_format = txtSettings_currency_format.Text
        End If

        'Theme name.
        '-----------
        uLoc_common.Step_ = "Check theme"

        'Set application specific settings.
        '----------------------------------
        uLoc_common.Step_ = "Set application specific settings"

        'start new financial account from previous time.
        '-----------------------------------------------
        uLoc_common.Step_ = "Check start new financial plan from previous"
        If rdoSettings_new_fp_from_blank.Checked Or rdoSettings_new_fp_copy_from_previous.Checked = True Then
            If rdoSettings_new_fp_from_blank.Checked Then
                If gUser.New_fp_copy_from_previous <> enumBoolean_extended.False_ Then uUser.Preferences_changed = True
                gUser.New_fp_copy_from_previous = enumBoolean_extended.False_
            ElseIf rdoSettings_new_fp_copy_from_previous.Checked Then
                If gUser.New_fp_copy_from_previous <> enumBoolean_extended.True_ Then uUser.Preferences_changed = True
                gUser.New_fp_copy_from_previous = enumBoolean_extended.True_
            End If
        End If
        'Default is the same is saved in the preferences file.
        '-----------------------------------------------------

        'personal or small business.
        '---------------------------
        uLoc_common.Step_ = "Check personal"
        ' The outer test guarantees one radio is checked, so the Else branch means small business
        ' is checked.
        If rdoSettings_personal.Checked Or rdoSettings_small_business.Checked = True Then
            If rdoSettings_personal.Checked Then
                If gUser.Personal <> enumBoolean_extended.True_ Then uUser.Preferences_changed = True
                gUser.Personal = enumBoolean_extended.True_
            Else
                If gUser.Personal <> enumBoolean_extended.False_ Then uUser.Preferences_changed = True
                gUser.Personal = enumBoolean_extended.False_
            End If
        End If
        'Default is the same is saved in the preferences file.
        '-----------------------------------------------------

        'save if anything has changed.
        '-----------------------------
        If uUser.Preferences_changed Then
            ' Called_from is set to this routine just before Preferences_write is called.
            uOp.Called_from = uLoc_common.Subr
            Preferences_write()
        End If

        'Return to the last tab.
        '-----------------------
        If uUser.Tab_last <> "" Then tabControl_main.SelectTab(uUser.Tab_last)

        uOp.Subr = ""
        Statuslabel1_set("", False)
        uOp.Event_ = ""
    End Sub
    Private Sub btnSettings_okay_MouseHover(sender As Object, e As EventArgs) Handles btnSettings_okay.MouseHover
        'Event handler - activated - mouse hover - button - settings - okay.
        'Context sensitive help label - sets the help message.
        '----------------------------------------------------
        txtCon_help.Text = "Click the Okay button when you are happy with the settings, and they will be saved; then you will be returned to the tab you came from."
    End Sub
    Private Sub btnSettings_okay_MouseLeave(sender As Object, e As EventArgs) Handles btnSettings_okay.MouseLeave
        'Event handler - activated - mouse leave - button - settings - okay.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub
    Private Sub btnSettings_cancel_click(sender As Object, e As EventArgs) Handles btnSettings_cancel.Click
        'Event handler - activated - click - button - settings - cancel.
        '---------------------------------------------------------------
        DialogResult = Windows.Forms.DialogResult.Cancel
        ' Cancel only flags and leaves the tab; the controls keep whatever the user typed.
        ' Preparation fills them only the first time, so those unsaved edits are shown again the
        ' next time the tab opens.
        uUser.Cancel = True
        'Return to the last tab.
        '-----------------------
        If uUser.Tab_last <> "" Then tabControl_main.SelectTab(uUser.Tab_last)
    End Sub
    Private Sub btnSettings_cancel_MouseHover(sender As Object, e As EventArgs) Handles btnSettings_cancel.MouseHover
        'Event handler - activated - mouse hover - button - settings - cancel.
        'Context sensitive help label - sets the help message.
        '----------------------------------------------------
        txtCon_help.Text = "Click the Cancel button to not save any changes to the settings; you will be returned to the tab you came from."
    End Sub
    Private Sub btnSettings_cancel_MouseLeave(sender As Object, e As EventArgs) Handles btnSettings_cancel.MouseLeave
        'Event handler - activated - mouse leave - button - settings - cancel.
        'Context sensitive help message.
        '-------------------------------
        Context_sensitive_help_set()
    End Sub
#End Region 'Settings tab - tabSettings

#Region "System information tab - tabSystem_information"
    ''' <summary>
    ''' Fills the environment dump and the SystemInformation property list once, advancing the
    ''' progress bar as it goes.
    ''' </summary>
    Private Sub tabSystem_information_preparation()
        'Form.
        'Populate Environment dump.
        'Populate System information list.
        'Selection handler for the list box.
        '-----------------------------------

        'Set form elements.
        '------------------
        Const THIS_SUB_ As String = "tabSystem_information preparation"
        Dim uLoc_common As udtLocals = Nothing
        With uLoc_common
            .Subr = THIS_SUB_
            .Status = enumStatus.Initiation
        End With
        '-----------------------------------------------------

        uOp.Subr = uLoc_common.Subr
        Statuslabel1_set("Loading...", False)
        Form_minimum_size()

        'Unique local declarations.
        '--------------------------

        'Main start.
        '-----------
        uOp.Subr = uLoc_common.Subr
        uOp.Called_from = uLoc_common.Subr

        uLoc_common.Status = enumStatus.Null_
        'Only populate the tab with values the first time we are called.
        '---------------------------------------------------------------
        uLoc_common.Step_ = "Main start"
        If Not uApp.tabSystem_information_initialised Then
            'first time called.

            'Set form elements.
            '------------------
            uLoc_common.Step_ = "Set form elements"

            'Define the progress bar - This tab will dominate the progress bar when it loads first time; so rather overstate than understate.
            '-------------------------------------------------------------------------------------------------------------------------------
            uApp.Progressbar_show = True
            ' During form initialising, this tab's steps are added to the running startup total.
            ' Otherwise the bar restarts with its own total.
            If uOp.Form_initialising Then
                'add on.
                '-------
                uApp.Progressbar_steps_total += 7
            Else
                'fresh progress bar.
                '-------------------
                uApp.Progressbar_steps_total = 7 ' 1 + 1 + 2 + 1 + 1
            End If
            ToolStripProgressBar1_set(True)

            'Populate Environment dump.
            '--------------------------
            uLoc_common.Step_ = "Populating environment dump"
            ' Dir returns an empty string when the file is missing, so the dump is generated only
            ' once and afterwards read back from the file. An existing file is never regenerated
            ' here.
            If Dir(uMachine.Environment_dump_loc) = "" Then
                'not populated.
                '--------------
                'add on.
                '-------
                uApp.Progressbar_steps_total += 1
                Environment_dump(False)
                ToolStripProgressBar1_set(True)
            End If
            ' Environment_dump must have created the file at Environment_dump_loc by this point,
            ' otherwise ReadAllText throws.
            txtSystem_information_environment_dump.Text = IO.File.ReadAllText(uMachine.Environment_dump_loc)
            ' Puts the caret at the start with nothing selected, so the text is not shown
            ' highlighted when it gets focus below.
            txtSystem_information_environment_dump.Select(0, 0)

            'Populate System Information list.
            '---------------------------------
            uLoc_common.Step_ = "Populating System Information list"
            Statuslabel1_set(uLoc_common.Subr & ", " & uLoc_common.Step_ & "...", False)
            ' The Count = 0 guard keeps property names from being added twice.
            If lstvSystem_information.Items.Count = 0 Then
                'Each property name is added to the list box as an item, retrieved using Reflection.
                uLoc_common.Step_ = "Add each property of the SystemInformation class to the list box:"
                Dim oClass As Type
                Dim oInfo As System.Reflection.PropertyInfo
                oClass = GetType([SystemInformation])
                ' GetProperties returns the public properties in no guaranteed order, hence the
                ' sort that follows.
                For Each oInfo In oClass.GetProperties
                    lstvSystem_information.Items.Add(oInfo.Name)
                Next
            End If

            ToolStripProgressBar1_set(True)
            lstvSystem_information.Sort()
            ' Resized after sorting, once every name is in place.
            lstvSystem_information.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
            uLoc_common.Msg = CStr(lstvSystem_information.Items.Count)

            'Now populate the column of values, i.e. the value of each of the listed SystemInformation class properties.
            '----------------------------------------------------------------------------------------------------------
            Dim oListView_item As ListViewItem
            ' A value subitem is added on every pass; only the first-time guard keeps items from
            ' gaining a second value column.
            For Each oListView_item In lstvSystem_information.Items
                ' ToString is called on the returned value, so the function must not return
                ' Nothing.
                oListView_item.SubItems.Add(System_information_get_property_value_fn(oListView_item.Text).ToString)
            Next

            ' Resized only after the values are added, so the width fits the longest value.
            lstvSystem_information.Columns(1).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
            ToolStripProgressBar1_set(True)

            'Configure the list item selected handler for the list box to invoke a method that displays the value of each property
            '---------------------------------------------------------------------------------------------------------------------
            uLoc_common.Step_ = "Configure the list item selected handler for the list box to invoke a method that displays the value of each property"

            ToolStripProgressBar1_set(True)
            ' Set last, so only a complete first pass stops later repopulation.
            uApp.tabSystem_information_initialised = True
        End If

        'ALWAYS things to do.
        '--------------------
        txtSystem_information_environment_dump.Focus()

        Success_check(uLoc_common, True)
        uOp.Subr = ""
        Statuslabel1_set("", False)
        uOp.Success = True
    End Sub
#End Region 'System info tab - tabSystem_information


End Class
