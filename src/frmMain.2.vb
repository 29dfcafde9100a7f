Imports System.IO
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Physical form

    Private Sub frmMain_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' The shared uOp fields are what every step check reads, so Event_ must be non-empty here
        ' or the first check after a call fails.
        Dim locals As New udtLocals : locals.Subr = "frmMain_Load" : uOp.Event_ = locals.Subr : uOp.Subr = locals.Subr
        'Purpose: Initialiser. Initialise where necessary.

        'Note: Global data type variables can be set here.
        locals.Status = enumStatus.Initiation
        uApp.Initialising = True : uOp.Form_initialising = True
        locals.Status = enumStatus.Null_

        locals.Step_ = "Main start"

        ' Each block runs only while Startup_sequence is below its number and then raises it, so
        ' calling Load again resumes after the last finished stage instead of repeating earlier
        ' ones.
        If uApp.Startup_sequence < 1 Then
            uApp.Progressbar_show = True
            ' The first pass sets the progress bar to 25 steps.
            uApp.Progressbar_steps_total = 25
            If uApp.Startup_sequence < 1 Then uApp.Startup_sequence = 1
        End If

        If uApp.Startup_sequence < 2 Then
            locals.Step_ = "Set form objects visibility, defaults, or as needed"
            NotifyIcon1.Visible = False

            'Taskbar size and placement
            Call Get_taskbar_location()

            ' A step counts as done only if Event_ is still set, the callee set uOp.Success to
            ' True, no error number is pending and no termination has begun. Success is reset to
            ' False so the next call must set it afresh.
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                locals.Error_count += 1 : locals.Status = enumStatus.Failed : locals.Success = enumBoolean_extended.False_ : GoTo CleanFailure
            Else : uOp.Success = False
            End If

            Me.ShowInTaskbar = True

            locals.Step_ = "Set form objects visibility, defaults, or as needed: Menu bar"

            locals.Step_ = "Hide menu items"
            locals.Step_ = "Set form objects visibility, defaults, or as needed: File menu"
            Me.NewToolStripMenuItem.Visible = False ' <--- Disabled
            Me.OpenToolStripMenuItem.Visible = False ' <--- Disabled
            Me.toolStripSeparator.Visible = False
            Me.SaveToolStripMenuItem.Visible = False ' <--- Disabled
            Me.SaveAsToolStripMenuItem.Visible = False ' <--- Disabled
            Me.toolStripSeparator1.Visible = False
            Me.PrintToolStripMenuItem.Visible = False ' <--- Disabled
            Me.PrintPreviewToolStripMenuItem.Visible = False ' <--- Disabled
            Me.toolStripSeparator2.Visible = False

            locals.Step_ = "Set form objects visibility, defaults, or as needed"
            If uApp.Startup_sequence < 2 Then uApp.Startup_sequence = 2
        End If

        If uApp.Startup_sequence < 3 Then
            locals.Step_ = "Set form objects visibility, defaults, or as needed: Edit menu"
            Me.UndoToolStripMenuItem.Visible = False ' <--- Disabled
            Me.RedoToolStripMenuItem.Visible = False ' <--- Disabled
            Me.toolStripSeparator3.Visible = False
            Me.CutToolStripMenuItem.Visible = False ' <--- Disabled
            Me.CopyToolStripMenuItem.Visible = False ' <--- Disabled
            Me.PasteToolStripMenuItem.Visible = False ' <--- Disabled
            Me.toolStripSeparator4.Visible = False
            Me.SelectAllToolStripMenuItem.Visible = False ' <--- Disabled
            Me.ToolStripSeparator6.Visible = False
            Me.SettingsToolStripMenuItem.Text = "Settings..."

            locals.Step_ = "Set form objects visibility, defaults, or as needed: View menu"

            locals.Step_ = "Set form objects visibility, defaults, or as needed: Window menu"
            mnuWindow.Visible = False ' <--- Disabled

            locals.Step_ = "Set form objects visibility, defaults, or as needed: Help menu"
            Me.ContentsToolStripMenuItem.Visible = False ' <--- Disabled
            Me.IndexToolStripMenuItem.Visible = False ' <--- Disabled
            Me.SearchToolStripMenuItem.Visible = False ' <--- Disabled

            locals.Step_ = "Set form objects visibility, defaults, or as needed"
            If uApp.Startup_sequence < 3 Then uApp.Startup_sequence = 3
        End If

        If uApp.Startup_sequence < 4 Then
            locals.Step_ = "Set TabControl_top appearance"
            tabControl_top.Appearance = TabAppearance.FlatButtons
            ' A 1-pixel-high fixed tab size with flat buttons hides the tab headers, so pages are
            ' switched only from code.
            tabControl_top.ItemSize = New Size(0, 1)
            tabControl_top.SizeMode = TabSizeMode.Fixed

            If uApp.Startup_sequence < 4 Then uApp.Startup_sequence = 4
        End If

        If uApp.Startup_sequence < 5 Then
            locals.Step_ = "Set or hide form elements, part 1"

            locals.Step_ = "Set top dialogue elements"
            top_split_container.Panel1Collapsed = True

            locals.Step_ = "Set or hide form elements, part 1"
            ' The help box is kept 10 pixels narrower than its group. For example, a 300-pixel
            ' group gives a 290-pixel box.
            txtCon_help.Width = grpCon_help.Width - 10

            txtCon_help.Text = "Welcome to Financier Personal Edition™! The financial planning programme." & vbCrLf
            ' Part 2 replaces this text with the application name and the default home help.
            txtCon_help.Text = txtCon_help.Text & "Brought to you by GalnoTor Systems." 'Global default.

            locals.Step_ = "Call TabControl_top tabs hide"
            Call tabControl_top_tabs_hide()
            ' Subr is restored after each call so later status and error reports name this
            ' routine.
            uOp.Subr = locals.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                locals.Error_count += 1 : locals.Status = enumStatus.Failed : locals.Success = enumBoolean_extended.False_ : GoTo CleanFailure
            Else : uOp.Success = False
            End If

            locals.Step_ = "Call tabControl_main tabs hide"
            Call tabControl_main_tabs_hide()
            uOp.Subr = locals.Subr
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                locals.Error_count += 1 : locals.Status = enumStatus.Failed : locals.Success = enumBoolean_extended.False_ : GoTo CleanFailure
            Else : uOp.Success = False
            End If

            txtHome_description.Text = "Finance: The branch of economics that studies the management of money and other assets." & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "Financier: A person skilled in large scale financial transactions." & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "Many people are familiar with accounting being a record of what happened. That's the past; and gives us a picture of our financial position then." & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "Financial planning is taking the income received from last week, and working out how to spend or save it. That's planning for the future." & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "Financial planning advances on the idea of 'budgeting.'" & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "Financial planning is also working with expected or scheduled income, and expected or scheduled expenditure." & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "Financial planning is using finances to achieve your goals." & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "Do you have a standardised method of financial planning? No? Now you do." & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "Do you have a way of tracking your money while you save for your goals? Now you do." & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "Do you know how to USE finances to achieve your goals?" & vbCrLf
            txtHome_description.Text = txtHome_description.Text & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "Financial planning uses the following data:" & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "- Bank account balances," & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "- Income from the previous week," & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "- The amount of money you are owed," & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "- The amount of money you owe," & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "- With known and expected expenses," & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "to put together a plan of how much to spend and on what items; and how much to save and for what items." & vbCrLf
            txtHome_description.Text = txtHome_description.Text & vbCrLf
            txtHome_description.Text = txtHome_description.Text & "Financier will increase your ability to do this step by step."

            If uApp.Startup_sequence < 5 Then uApp.Startup_sequence = 5
        End If

        If uApp.Startup_sequence < 6 Then
            locals.Step_ = "Set initial form position"
            uUser.Main_top = 0 'This way there are no errors in the math.
            ' This moves the window below a top taskbar by the taskbar's height. For example, 1080
            ' screen height minus 1040 working height gives 40.
            If uUser.Taskbar_location = enumTaskbar_Location.Top Then uUser.Main_top = My.Computer.Screen.Bounds.Height - My.Computer.Screen.WorkingArea.Height
            uUser.Main_left = 0 'This way there are no errors in the math.
            ' On Windows 10 and later the window is moved 8 pixels left to cover the invisible
            ' border.
            If Environment.OSVersion.Version.Major >= 10 And uUser.Main_left = 0 Then uUser.Main_left = -8 ' Make room for the disappeared border.
            Me.Top = uUser.Main_top
            Me.Left = uUser.Main_left
            If Environment.OSVersion.Version.Major >= 10 Then Me.Left = -8
            locals.Step_ = "Me show"
            ' The form is shown before part 2 so the status text and progress can be seen while
            ' loading continues.
            Me.Show()

            uOp.Subr = locals.Subr
            Statuslabel1_set("Status: perceiving environment...", False)
            Statuslabel2_set("", Nothing)
            ' Refresh forces a repaint now, because loading still holds the UI thread.
            Me.Refresh()

            If uApp.Startup_sequence < 6 Then uApp.Startup_sequence = 6
        End If

        If uApp.Startup_sequence < 37 Then
            ' When part 2 opens a dialogue, the error processing and Form_loaded below are skipped
            ' and the Initialising flags stay True, so startup resumes after the dialogue closes.
            locals.Step_ = "Call Form load, part 2" : frmMain_Load_part_02() : If uDialogue.Active = True Then GoTo Dialogue
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                locals.Error_count += 1 : locals.Status = enumStatus.Failed : locals.Success = enumBoolean_extended.False_ : GoTo CleanFailure
            Else : uOp.Success = False
            End If

            ' Stage 37 is recorded only when part 2 returned without a dialogue and passed the
            ' check.
            If uApp.Startup_sequence < 37 Then uApp.Startup_sequence = 37
        End If

' This label is also reached by falling through on success, so Error_process always runs. Only the
' failure paths set Success to False_.
CleanFailure:

        Call Error_process(locals)

        If locals.Success = enumBoolean_extended.False_ Then
            locals.Step_ = "Report error to GalnoTor Systems"
            Appdata_email()
            locals.Msg = uApp.App_name & " failed to load fully and properly."
            Msgbox_OBTELIO_top(locals.Msg, enumAlert_types.Critical, enumDialogue_types.Okay_only, locals.Subr)
        Else : uOp.Form_loaded = True
        End If
Dialogue:

        ' Initialising stays True while a dialogue is open. Resize handling remains suppressed
        ' until startup finishes.
        If uDialogue.Active = False Then
            uApp.Initialising = False : uOp.Form_initialising = False : uApp.First_run_in_progress = False
        End If

CleanExit:
        uOp.Subr = "" : uOp.Success = False : uOp.Event_ = ""

    End Sub
    Sub frmMain_Load_part_02()
        Dim locals As New udtLocals : Dim Message As String = "" : Dim defaultColor As New Color
        ' Once startup has finished, a later call does nothing.
        If uApp.Initialising = False And uApp.Startup_sequence >= 37 Then
            Exit Sub
        End If

        ' Event_ is set here as well, so the step checks pass when this routine is entered on its
        ' own after a dialogue.
        uOp.Event_ = "frmMain_Load" : locals.Subr = "Form load, part 2" : locals.Status = enumStatus.Initiation : uOp.Subr = locals.Subr

        ' Any runtime error below jumps to ExitSub. Normal completion also falls into ExitSub,
        ' where Err.Number is 0.
        On Error GoTo ExitSub
        locals.Status = enumStatus.Null_

        locals.Step_ = "Main start"

        If uApp.Startup_sequence < 27 Then
            locals.Step_ = "Call Detect environment"
            Call Environment_determine() : If uDialogue.Active = True Then GoTo Dialogue
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                locals.Error_count += 1 : locals.Status = enumStatus.Failed : locals.Success = enumBoolean_extended.False_ : GoTo CleanFailure
            Else : uOp.Success = False
            End If

            If uApp.Startup_sequence < 27 Then uApp.Startup_sequence = 27
        End If

        If uApp.Startup_sequence < 28 Then
            locals.Step_ = "Set form elements"

            Me.Text = uApp.App_name
            Statuslabel1_set("", False)
            'NotifyIcon1.text may not take more than 63 characters.
            NotifyIcon1.Text = uApp.App_name
            NotifyIcon1.Visible = False
            txtCon_help.Text = "Welcome to " & uApp.App_name & "™! The financial planning programme." & vbCrLf
            txtCon_help.Text = txtCon_help.Text & uCon_help.Home_default
            Statuslabel2_set("", defaultColor)

            If uApp.Startup_sequence < 28 Then uApp.Startup_sequence = 28
        End If

        If uApp.Startup_sequence < 29 Then
            locals.Step_ = "Set form position"
            Me.Top = uUser.Main_top
            If Environment.OSVersion.Version.Major >= 10 And uUser.Main_left = 0 Then uUser.Main_left = -8 ' Make room for the disappeared border.
            Me.Left = uUser.Main_left
            ' A stored height or width of zero means no size has been stored yet (the first run): the
            ' window keeps its designed size rather than passing through zero before it is maximised.
            If uUser.Main_height <> 0 Then Me.Height = uUser.Main_height
            locals.Step_ = "Resize"
            If uUser.Main_width <> 0 Then Me.Width = uUser.Main_width
            ' The window starts maximised on the first run or when the user prefers it.
            If uUser.Start_maximised = True Or uApp.First_run_in_progress Then Me.WindowState = FormWindowState.Maximized
            locals.Step_ = "Set form position"
            If uApp.Startup_sequence < 29 Then uApp.Startup_sequence = 29
        End If

        If uApp.Startup_sequence < 30 Then
            locals.Step_ = "Set or hide form elements, part 2"

            'Enter Registration Code menu tool strip item
            EnterRegistrationCodeToolStripMenuItem.Visible = Not uReg.Registered

            If uApp.Startup_sequence < 30 Then uApp.Startup_sequence = 30
        End If

        If uApp.Startup_sequence < 31 Then
            locals.Step_ = "Call TabControl_top tabs show"
            Call tabControl_top_tabs_show()
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                locals.Error_count += 1 : locals.Status = enumStatus.Failed : locals.Success = enumBoolean_extended.False_ : GoTo CleanFailure
            Else : uOp.Success = False
            End If

            locals.Step_ = "Call tabControl_main tabs show"
            Call tabControl_main_tabs_show() : If uDialogue.Active = True Then GoTo Dialogue
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                locals.Error_count += 1 : locals.Status = enumStatus.Failed : locals.Success = enumBoolean_extended.False_ : GoTo CleanFailure
            Else : uOp.Success = False
            End If

            If uApp.Startup_sequence < 31 Then uApp.Startup_sequence = 31
        End If

        If uApp.Startup_sequence < 32 Then
            locals.Step_ = "Call Speak greeting"
            Call Speak_greeting() : If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                Stop
                locals.Error_count += 1 : locals.Status = enumStatus.Failed : locals.Success = enumBoolean_extended.False_ : GoTo CleanFailure
            Else : uOp.Success = False
            End If

            Statuslabel1_set("", False)

            If uApp.Startup_sequence < 32 Then uApp.Startup_sequence = 32
        End If

        If uApp.Startup_sequence < 33 Then
            locals.Step_ = "Greeting, part 2"
            If uApp.Upgraded Then
                ' Only an upgrade is spoken. Otherwise the version appears in the status text
                ' only.
                Message = uApp.Name_short & " has been upgraded to version " & Date_format_fn(uApp.App_revision_date, False) & "."
                Call Speak_it(locals.Subr, Message, 2) : If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Stop
                    locals.Error_count += 1 : locals.Status = enumStatus.Failed : locals.Success = enumBoolean_extended.False_ : GoTo CleanFailure
                Else : uOp.Success = False
                End If
            Else
                Message = uApp.Name_short & " version: " & uApp.App_revision_date & "."
            End If

            ' The status is built as "Ready. " plus the version line, followed by any warnings. An
            ' example is "Ready. X version: d. Email is unavailable."
            Message = "Ready. " & Message

            ' An empty log location means the text log could not be set up.
            If uApp.Log_loc = "" Then Message += " Text memory is not available. Please restart this computer as soon as possible."

            If uReg.Registered Then
                Message += " " & uApp.Name_short & " is registered."
            Else
                ' The trial warning appears only for an unregistered copy once the 20-day notice
                ' has been given.
                If uReg.Trial_30_day_20_days_notified Then Message += " Your 30 day trial has nearly expired."
            End If

            If uError.Speech_error_reported Then Message += " " & uUser.First_name & ", speech is unavailable."

            If uEmail_connection.Smtp_working = False Then Message += " Email is unavailable."

            locals.Step_ = "Status welcome"
            Statuslabel1_set(Message, False)

            If uApp.Startup_sequence < 33 Then uApp.Startup_sequence = 33
        End If


ExitSub:
        If Err.Number <> 0 Then
            Error_captured(locals, False)

            If uApp.Terminating = 0 Then
                ' Error_captured sets locals.Error_number. With 0 the error is cleared and the
                ' failing statement is retried. With 51 execution continues at the next statement.
                ' Anything else is displayed and execution falls through to Dialogue.
                Select Case locals.Error_number
                    Case Is = 0
                        Call Error_clear(locals, False) : Resume
                        Resume Next
                    Case Is = 51
                        Call Error_captured(locals, True) : Resume Next
                    Case Else
                        Call Error_captured(locals, True) : Call Error_display(locals) 'No need for a resume here.
                End Select
            End If
        End If
Dialogue:

        ' This runs on both the dialogue path and the normal path.
        uApp.Progressbar_show = False

        'Deferred because of the time taken to load it. First, to prevent flicker.
        ToolStripProgressBar1_set(True)

        Context_sensitive_help_set()

CleanFailure:

        uOp.Subr = locals.Subr
        Call Success_check(locals, False)

        ' With a dialogue open, the Initialising flags, the log entry and Ready are all skipped,
        ' so startup can resume later.
        If uDialogue.Active = True Then locals.Step_ = "Dialogue active" : GoTo CleanExit

        locals.Step_ = "Start-up sequence completion"
        uApp.Initialising = False : uOp.Form_initialising = False : uOp.Form_loaded = True

CleanExit2:
        'Log message
        Call Log_write(locals, 0, False)

        uOp.Subr = locals.Subr
        uOp.Success = False
        ' Message is reused so the final status and Ready show the welcome text.
        If uDialogue.Active = False Then Statuslabel1_set(Message, False)
        uOp.Subr = ""
        If uDialogue.Active = False Then Ready(True, Message)

CleanExit:
        Statuslabel2_set("", defaultColor)

        ' Event_ is cleared only for these two callers. Every other caller gets it back as
        ' "frmMain_Load".
        If uOp.Called_from = "Top dialogue_okay_button_Click_handler" Or uOp.Called_from = _
            "Top dialogue_cancel_button_Click" Then
            uOp.Event_ = ""
        End If

        ' The caller's step check reads uOp.Success, so any value other than True_, including
        ' Null_, reports failure.
        If locals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else : uOp.Success = False
        End If
        Exit Sub
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, _
        e As System.Windows.Forms.FormClosingEventArgs) _
    Handles Me.FormClosing

        uOp.Event_ = "frmMain_FormClosing"
        Dim locals As New udtLocals : locals.Subr = uOp.Event_
        ' Closing sets the Shutdown flag.
        uApp.Shutdown = True
        ToolStripStatusLabel1.Text = "Status: Shutting down."
        'PURPOSE: Globally initiate a shut down in an orderly manner, closing logs etc.

        If uOp.Called_from <> "End game" Then
            ' When closing was started by End game, this log entry and the End_game call below are
            ' skipped, so End_game is not called a second time.
            locals.Step_ = "Shut-down sequence begins"
            locals.Success = enumBoolean_extended.True_
            Call Log_write(locals, 0, False)
            uOp.Success = False : uOp.Subr = locals.Subr : locals.Success = enumBoolean_extended.Null_
        End If
        ' The tray icon is disposed here because End below does not run Dispose on objects.
        NotifyIcon1.Visible = False : NotifyIcon1.Dispose()
        If uOp.Called_from <> "End game" Then uApp.Progressbar_step = 0
        ' Eleven shut-down steps are added to the progress total.
        uApp.Progressbar_steps_total += 11
        uApp.Progressbar_show = True
        'Deferred because of the time taken to load it. First, to prevent flicker.
        ToolStripProgressBar1_set(True)

CallEndGame:

        If uOp.Called_from <> "End game" Then
            ' The version-check callers keep their Called_from value. Other callers are replaced
            ' with this event so End_game sees where closing began.
            If uOp.Called_from = "Version check" Or uOp.Called_from = "Version check after dialogue tab" Then


            Else
                uOp.Called_from = locals.Subr
            End If

            locals.Step_ = "CallEnd game"
            End_game()
        End If

        locals.Step_ = "Shut-down sequence completion"
        Success_check(locals, False)
        Log_write(locals, 0, False)
        uOp.Success = False : locals.Success = enumBoolean_extended.Null_
        ' An empty App_name makes the Move and Resize handlers return early during teardown.
        uApp.App_name = ""

        'Application end. When End game's Application.Exit raises this event, End is left to End game:
        ' Application.Exit holds its forms list meanwhile, and Mono's End waits on finalizers that need it.
        Try : If e.CloseReason <> CloseReason.ApplicationExitCall Then End
        Catch ex As Exception : Stop : locals.Error_description = ex.Message : locals.Error_count += 1 : locals.Success = enumBoolean_extended.False_ : End Try

        uOp.Event_ = ""
    End Sub

    Private Sub frmMain_KeyUp(sender As Object, k As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        'Purpose: Globally detects any key press and acts upon it:

        Me.Key_handle(k)
        uOp.Success = False : Exit Sub
    End Sub

    Private Sub frmMain_Move(sender As Object, e As System.EventArgs) Handles Me.Move
        ' Moves before the application name is set are ignored.
        If uApp.App_name = "" Then Exit Sub
        Me.Form_resize()
    End Sub

    Private Sub frmMain_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        If uApp.App_name = "" Then Exit Sub
        ' Load positions and sizes the window itself, so resizes during initialisation are
        ' ignored.
        If uApp.Initialising = True Then Exit Sub
        Call Form_resize()
    End Sub


    'MENU BAR
    Private Sub MainMenu1_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainMenu1.MouseHover
        txtCon_help.Text = "This is the Menu Bar." & vbCrLf
        txtCon_help.Text = txtCon_help.Text & "Most of the functions of " & uApp.App_name & " are in the tabs you see below me." &
            " Some additional functions are available in the menus." &
            " One useful example is Settings, in the Edit Menu, where you can select your preferences."
    End Sub
    Private Sub MainMenu1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainMenu1.MouseLeave
        ' This restores the help text for the current context.
        Call Context_sensitive_help_set()
    End Sub

    'FILE MENU
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        uOp.Subr = "ExitToolStripMenuItem_Click"

        Me.Close()
    End Sub


    'EDIT MENU
    Sub SettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.Click
        If tabControl_main.TabPages.Contains(tabSettings) = False Then
            ' The Settings tab is appended only once. Adding it marks the preferences as changed.
            tabControl_main.TabPages.Insert(tabControl_main.TabPages.Count, tabSettings)
            uUser.Preferences_changed = True
        End If
        ' SelectedTab must not be Nothing. The current tab is stored in Tab_last before switching.
        uUser.Tab_last = tabControl_main.SelectedTab.Name : tabControl_main.SelectedIndex = tabControl_main.TabPages.IndexOf(tabSettings)
    End Sub

    'VIEW MENU
    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripMenuItem.Click
        uOp.Event_ = "RefreshToolStripMenuItem_Click"
        Form_refresh(True)

        uOp.Event_ = ""
    End Sub
    Private Sub FirstRunWizardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstRunWizardToolStripMenuItem.Click
        btnSettings_first_run_wizard_Click(Nothing, Nothing)
    End Sub
    'HELP MENU
    Private Sub SearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchToolStripMenuItem.Click
    End Sub
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        uOp.Subr = "AboutToolStripMenuItem_Click"
        If tabControl_main.TabPages.Contains(tabAbout) = False Then
            ' The About tab is appended only once, in the same way as Settings.
            tabControl_main.TabPages.Insert(tabControl_main.TabPages.Count, tabAbout)
            uUser.Preferences_changed = True
        End If
        uUser.Tab_last = tabControl_main.SelectedTab.Name : tabControl_main.SelectedIndex = tabControl_main.TabPages.IndexOf(tabAbout)

        uOp.Subr = ""
    End Sub

    Private Sub EnterRegistrationCodeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnterRegistrationCodeToolStripMenuItem.Click
        uOp.Subr = "EnterRegistrationCodeToolStripMenuItem_Click"

        Call Enter_registration_code()

        uOp.Subr = ""
    End Sub
    'Enter registration code
    Sub Enter_registration_code_tool_strip_menu_item_visibility(tVisibility As Boolean)
        EnterRegistrationCodeToolStripMenuItem.Visible = tVisibility
    End Sub
    Sub Enter_registration_code()
        uOp.Event_ = "Enter registration code" : uOp.Subr = uOp.Event_ 'For the sake of error reporting brevity.

        Inputbox_OBTELIO_top("Please enter a registration code.", "", uOp.Subr)

        ' The shared operation state is cleared so the next operation starts empty.
        uOp.Result = Nothing : uOp.Subr = "" : uOp.Event_ = ""
    End Sub
    Private Sub AdministratorLoginToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AdministratorLoginToolStripMenuItem.Click
        'Passcode to enter into system: Ensure that necessary developer tabs are set visible.
        If tabControl_main.TabPages.Contains(tabPassword) = False Then tabControl_main.TabPages.Insert(tabControl_main.TabCount, tabPassword)
        ' The password tab is added at the end only if it is absent, then selected.
        tabControl_main.SelectedIndex = tabControl_main.TabPages.IndexOf(tabPassword)

    End Sub

    Private Sub NotifyIcon1_Click(sender As System.Object, e As System.EventArgs) Handles NotifyIcon1.Click
        ' A single click is handled the same way as a double click.
        NotifyIcon1_DoubleClick(sender, e)
    End Sub

End Class
