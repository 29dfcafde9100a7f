' Handles the main form's tray-icon restore, the three status-bar labels and progress bar, link
' opening, minimum sizes per tab, and window resizing. The saved window bounds in uUser.Main_top,
' Main_left, Main_height and Main_width are written by Form_resize while the window is in the
' normal state, and NotifyIcon1_DoubleClick reads them back when the window is restored from the
' tray. uOp.Subr is set on entry and cleared on exit by several handlers, and Statuslabel1_set
' reads it to show "working..." text. Every Statuslabel1_set call also runs
' ToolStripProgressBar1_set, so the progress counters in uApp advance with each status update
' while the bar is shown. Form_resize does nothing until uApp.App_name is set and initialisation
' has finished.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "NotifyIcon1"
    ''' <summary>
    ''' Hides the tray icon and shows the form again. When all four saved bounds are zero, this is
    ''' treated as having no saved placement and the form is maximised. Otherwise Start_maximised
    ''' chooses between maximising and restoring the saved bounds.
    ''' </summary>
    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        uOp.Subr = "NotifyIcon1_DoubleClick"

        NotifyIcon1.Visible = False
        Me.Show()
        If uUser.Main_top = 0 And uUser.Main_left = 0 And uUser.Main_height = 0 And uUser.Main_width = 0 Then
            WindowState = FormWindowState.Maximized
        Else
            If uUser.Start_maximised Then
                WindowState = FormWindowState.Maximized
            Else
                ' The state is set to Normal before the bounds are applied, so the saved values go
                ' to a restored window, matching how Form_resize records them.
                WindowState = FormWindowState.Normal
                Top = uUser.Main_top
                Left = uUser.Main_left
                Height = uUser.Main_height
                Width = uUser.Main_width
            End If
        End If

        uOp.Subr = ""
    End Sub
#End Region

#Region "Statusbar"
    ''' <summary>
    ''' Resets the label to black regular text, then chooses its text. Text containing "Diagnostic"
    ''' is shown as given. During start-up, detail is shown only on development or testing machines,
    ''' in debug mode or to administrators. After start-up, an empty status with no running Subr
    ''' goes to Ready; otherwise the text is "Name: Subr: working...". For example, English_name
    ''' "App" and Subr "Load" give "App: Load: working...".
    ''' </summary>
    Public Sub Statuslabel1_set(Optional ByVal tStatus As String = "", Optional ByVal tSilent As Boolean = False)
        Dim sSubr As String = "Set status label 1"
        ' ======================================================
        ' For use wherever you don't want to reset tSilent.
        ' ======================================================

        ToolStripStatusLabel1.ForeColor = Color.Black
        ToolStripStatusLabel1.Font = New Font(ToolStripStatusLabel1.Font, FontStyle.Regular)
        ' The False argument only suppresses that method's own refresh. Whether the bar advances a
        ' step or is hidden is decided by uApp.Progressbar_show, so each status update here counts
        ' as one progress step while the bar is shown.
        ToolStripProgressBar1_set(False)

        ' This test comes before the initialising checks, so diagnostic text is shown unchanged
        ' even during start-up.
        If InStr(tStatus, "Diagnostic") > 0 Then
            ToolStripStatusLabel1.Text = tStatus
        ElseIf uApp.Initialising Or uOp.Form_initialising Then
            If uMachine.Development_machine Or uMachine.Testing_machine Or uApp.Debug Or uOp.Administer Then
                If tStatus = "" Then
                    ' Administrators always get the "working..." form, even when no Subr is
                    ' recorded.
                    If uOp.Subr = "" And Not uOp.Administer Then
                        ToolStripStatusLabel1.Text = uApp.English_name & " is starting up..."
                    Else
                        ToolStripStatusLabel1.Text = uApp.English_name & ": " & uOp.Subr & ": working..."
                    End If
                Else
                    ' Without an application name, the caller's text stands alone; otherwise it is
                    ' prefixed with "Name: ".
                    If IsNothing(uApp.English_name) Or uApp.English_name = "" Then
                        ToolStripStatusLabel1.Text = tStatus
                    Else
                        ToolStripStatusLabel1.Text = uApp.English_name & ": " & tStatus
                    End If
                    If InStr(ToolStripStatusLabel1.Text, "working") > 0 Then ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text
                End If
            Else
                If uApp.English_name = "" Then
                    ToolStripStatusLabel1.Text = "Starting up..."
                Else
                    ToolStripStatusLabel1.Text = uApp.English_name & " is starting up..."
                End If
            End If
        Else
            If tStatus = "" Then
                If uOp.Subr = "" Then
                    ' Hands the label to Ready when nothing is running and no text was given;
                    ' tSilent is inverted to become Ready's first argument.
                    Ready(Not tSilent, "")
                Else
                    ToolStripStatusLabel1.Text = uApp.English_name & ": " & uOp.Subr & ": working..."
                End If
            Else
                If IsNothing(uApp.English_name) Or uApp.English_name = "" Then
                    ToolStripStatusLabel1.Text = tStatus
                Else
                    ToolStripStatusLabel1.Text = uApp.English_name & ": " & tStatus
                    If InStr(ToolStripStatusLabel1.Text, "working") > 0 Then ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text
                End If
            End If
        End If
        ' In debug mode, the text finally shown is copied into uOp.Result.
        If uApp.Debug Then uOp.Result = ToolStripStatusLabel1.Text

        Refresh()
    End Sub

    ''' <summary>
    ''' An empty message becomes "&lt;Internal_name&gt; status: Ready.". The requested style is
    ''' applied, but the Alert colour forces bold whatever tStyle says. tStyle is ByRef, yet it is
    ''' never assigned here.
    ''' </summary>
    Public Sub Statuslabel1_set(ByVal tStatus1 As String, ByVal tColour As System.Drawing.Color, Optional ByRef tStyle As FontStyle = Drawing.FontStyle.Regular)
        Dim sSubr As String = "Set status label 1"
        ' ======================================================
        ' Used by other modules for displaying recurring, urgent status messages.
        ' ======================================================

        ToolStripProgressBar1_set(False)

        If tStatus1 = "" Then
            ToolStripStatusLabel1.Text = uApp.Internal_name & " status: Ready."
        Else
            ToolStripStatusLabel1.Text = tStatus1
        End If
        ToolStripStatusLabel1.ForeColor = tColour

        ToolStripStatusLabel1.Font = New Font(ToolStripStatusLabel1.Font, tStyle)
        ' Colour comparison against uApp.Colours.Alert decides bolding, so callers get bold simply
        ' by passing that colour.
        If ToolStripStatusLabel1.ForeColor = uApp.Colours.Alert Then ToolStripStatusLabel1.Font = New Font(ToolStripStatusLabel1.Font, FontStyle.Bold)

        If uApp.Debug Then uOp.Result = ToolStripStatusLabel1.Text
        Refresh()
    End Sub

    ''' <summary>
    ''' Shows "&lt;tSubr&gt; failed." in red bold through the coloured overload, which also hides or
    ''' advances the progress bar.
    ''' </summary>
    Public Sub Statuslabel1_failed(ByVal tSubr As String)
        Statuslabel1_set(tSubr & " failed.", Color.Red, FontStyle.Bold)
    End Sub

    ''' <summary>
    ''' While Progressbar_show is set, each call advances the step by one and raises the total to
    ''' match whenever the step passes it, so Value never exceeds Maximum. When the bar is hidden,
    ''' all counters return to zero. For example, with total 5 and step 4, a call gives step 5 and
    ''' remaining 0; the next call gives step 6, which pushes the total to 6.
    ''' </summary>
    Public Sub ToolStripProgressBar1_set(Optional ByVal tRefresh As Boolean = True)
        Dim udtLocals As New udtLocals With {.Subr = "ToolStripProgressBar1 set"}
        ' ==============================================================================================================================
        ' Notes:
        ' 1. A progress bar is simply a litle graphical
        ' representation of the progress to the statusbar. 
        ' ==============================================================================================================================

        If uApp.Progressbar_show Then

            ' Progress bar is to be shown.
            uApp.Progressbar_step = uApp.Progressbar_step + 1
            If uApp.Progressbar_step > uApp.Progressbar_steps_total Then
                uApp.Progressbar_steps_total = uApp.Progressbar_step
            End If

            ToolStripProgressBar1.Enabled = True
            ToolStripProgressBar1.Visible = True
            ' Maximum is set before Value so that the new Value is already within range when it is
            ' assigned.
            If uApp.Progressbar_steps_total > 0 Then ToolStripProgressBar1.Maximum = uApp.Progressbar_steps_total
            ToolStripProgressBar1.Value = uApp.Progressbar_step

        Else
            ' Progress bar is to be hidden.
            uApp.Progressbar_step = 0
            uApp.Progressbar_steps_difference = 0
            uApp.Progressbar_steps_total = 0
            ToolStripProgressBar1.Enabled = False
            ToolStripProgressBar1.Visible = False
        End If
        ' The remaining-steps figure is computed after both branches: it is zero while the bar is
        ' hidden, and zero whenever the step has just raised the total.
        uApp.Progressbar_steps_difference = uApp.Progressbar_steps_total - uApp.Progressbar_step

        If tRefresh Then Refresh()
    End Sub

    ''' <summary>
    ''' Builds a version string and then picks the label text from the initialising state, the
    ''' first-run wizard, or the selected tab. For example, ProductVersion "1.2" with build 7 during
    ''' initialisation and no revision date gives "Version 1.2, build: 7.".
    ''' </summary>
    Public Sub Statuslabel2_set(Optional ByVal tStatus As String = "", Optional ByVal tColour As System.Drawing.Color = Nothing)
        Dim udtLocals As New udtLocals With {.Subr = "Set status label 2"}
        Dim sVersion As String = ""

        ' Color is a structure, so an omitted argument arrives as an empty Color, which equals
        ' Nothing and selects black.
        If tColour = Nothing Then
            ToolStripStatusLabel2.ForeColor = Color.Black
        Else
            ToolStripStatusLabel2.ForeColor = tColour
        End If
        ToolStripStatusLabel2.Font = New Font(ToolStripStatusLabel1.Font, FontStyle.Regular)

        sVersion = "Version " & Application.ProductVersion

        If uOp.Form_initialising Then
            If uApp.App_build_number > 0 Then sVersion = sVersion & ", build: " & uApp.App_build_number
        End If
        If uApp.App_revision_date = Nothing Then
        Else
            sVersion = sVersion & ", " & Format(uApp.App_revision_date, "yyyy.MM.dd") & "."
        End If
        ' Adds a full stop only when the string does not already end in one, since the
        ' revision-date branch already supplies one.
        If Strings.Right(sVersion, 1) <> "." Then sVersion = sVersion & "."

        ' "Upgrading..." passes through unchanged, because this branch is empty.
        If tStatus = "Upgrading..." Then


        ElseIf uOp.Form_initialising Then
            tStatus = sVersion

            ' The wizard step is appended to the version only while no dialogue is active.
            If uUser.First_run_wizard And Not uDialogue.Active Then
                tStatus = tStatus & " First run wizard step " & uUser.First_run_wizard_step & " of " & uUser.First_run_wizard_max & "."
            End If

        ElseIf uUser.First_run_wizard Then
            ' Outside initialisation, the wizard prefix goes in front of the caller's text. The
            ' colour is then forced to blue, overriding tColour.
            tStatus = "First run wizard step " & uUser.First_run_wizard_step & " of " & uUser.First_run_wizard_max & ". " & tStatus
            Select Case tabControl_main.SelectedTab.Name

                Case tabSas.Name
                    If gSas.Sas_changed Then
                        ' The InStr check stops the unsaved note from being appended twice when
                        ' the caller's text already carries it.
                        If InStr(tStatus, "Set-aside changes not saved") = 0 Then
                            tStatus = tStatus & " Set-aside changes not saved."
                        End If
                    End If
            End Select
            ToolStripStatusLabel2.ForeColor = Color.Blue
        Else
            ' Only the financial-plan and set-aside tabs change the text; the other listed tabs
            ' keep the caller's text. An unlisted tab records its name in udtLocals.Msg and
            ' reaches Stop.
            Select Case tabControl_main.SelectedTab.Name

                Case tabHome.Name

                Case tabAbout.Name

                Case tabDiagnostic.Name

                Case tabPassword.Name

                Case tabSettings.Name

                Case tabSystem_information.Name

                Case tabFinPlan.Name
                    ' Text mentioning "previous" is kept as given. Otherwise, a default message is
                    ' supplied only when the status is empty, except when no plans are saved,
                    ' which always replaces the text.
                    If InStr(tStatus, "previous") = 0 Then
                        If cboFp_week_ending.Items.Count = 0 Then
                            tStatus = "No financial plans saved for this bank account yet."
                        Else
                            If gFp.Fp_activated Then
                                If tStatus = "" Then tStatus = "Financial plan saved and activated."
                            ElseIf tStatus = "" Then
                                If gFp.Fp_changed Then
                                    tStatus = "The changes to this financial plan are not saved."
                                Else
                                    tStatus = "This financial plan is saved."
                                End If
                            End If

                            ' While a save is in progress, both strings are cleared, so the
                            ' fallback at the end yields an empty text and the label shows a
                            ' single space.
                            If gFp.Fp_saving_ip Then
                                tStatus = ""
                                sVersion = ""
                            End If

                            ' A changed or new plan gets the Alert colour, which is made bold near
                            ' the end of the method.
                            If gFp.Fp_changed Or gFp.Fp_new_fp Then
                                ToolStripStatusLabel2.ForeColor = uApp.Colours.Alert
                            Else
                                ToolStripStatusLabel2.ForeColor = Color.Black
                                ToolStripStatusLabel2.Font = New Font(ToolStripStatusLabel2.Font, FontStyle.Regular)
                            End If
                        End If
                    End If

                Case tabSas.Name
                    If gSas.Sas_changed Then
                        tStatus = tStatus & "Set-asides changes not saved."
                        ToolStripStatusLabel2.ForeColor = uApp.Colours.Alert
                        ToolStripStatusLabel2.Font = New Font(ToolStripStatusLabel2.Font, FontStyle.Bold)
                    Else
                        ' The record count comes from gSas.Db.Rows_affected as it stands at this
                        ' call.
                        tStatus = tStatus & " Set-aside records found: " & gSas.Db.Rows_affected & "."
                    End If

                Case Else
                    udtLocals.Msg = tabControl_main.SelectedTab.Name
                    Stop
            End Select
        End If

        ' An empty status falls back to the version string. The leading space pads the text away
        ' from the label's edge.
        If tStatus = "" Then tStatus = sVersion
        ToolStripStatusLabel2.Text = " " & tStatus
        If uApp.Debug Then udtLocals.Msg = Len(ToolStripStatusLabel2.Text)

        ' The width comes from the character count of the padded text. For example, 35 characters
        ' gives 250 and anything over 80 gives 490.
        If Len(ToolStripStatusLabel2.Text) <= 30 Then
            ToolStripStatusLabel2.Width = 210
        ElseIf Len(ToolStripStatusLabel2.Text) <= 40 Then
            ToolStripStatusLabel2.Width = 250
        ElseIf Len(ToolStripStatusLabel2.Text) <= 60 Then
            ToolStripStatusLabel2.Width = 400
        ElseIf Len(ToolStripStatusLabel2.Text) <= 70 Then
            ToolStripStatusLabel2.Width = 430
        ElseIf Len(ToolStripStatusLabel2.Text) <= 80 Then
            ToolStripStatusLabel2.Width = 450
        ElseIf Len(ToolStripStatusLabel2.Text) <= 100 Then
            ToolStripStatusLabel2.Width = 490
        Else
            ToolStripStatusLabel2.Width = 490
        End If

        ' Any path that ends in the Alert colour, whether set above or passed in by the caller, is
        ' shown bold.
        If ToolStripStatusLabel2.ForeColor = uApp.Colours.Alert Then ToolStripStatusLabel2.Font = New Font(ToolStripStatusLabel2.Font, FontStyle.Bold)

        If uApp.Debug Then uOp.Result = ToolStripStatusLabel2.Text
        Refresh()
    End Sub

    ''' <summary>
    ''' Sets both labels in one call. An empty first message uses App_name rather than
    ''' Internal_name. uOp.Result is always set here to label 2's text, not only in debug mode.
    ''' </summary>
    Public Sub Statusbar_set(ByVal tStatus1 As String, ByRef tColour1 As System.Drawing.Color, ByRef tStyle1 As FontStyle, ByRef tStatus2 As String, ByRef tColour2 As System.Drawing.Color, ByRef tStyle2 As FontStyle)

        uOp.Subr = "Set statusbar"

        If tStatus1 = "" Then
            ToolStripStatusLabel1.Text = uApp.App_name & " status: Ready."
        Else
            ToolStripStatusLabel1.Text = tStatus1
        End If
        ToolStripStatusLabel1.ForeColor = tColour1

        ' Label 1's font is built from label 2's font with tStyle1, so label 1 takes label 2's
        ' family and size.
        ToolStripStatusLabel1.Font = New Font(ToolStripStatusLabel2.Font, tStyle1)
        If ToolStripStatusLabel1.ForeColor = uApp.Colours.Alert Then ToolStripStatusLabel1.Font = New Font(ToolStripStatusLabel1.Font, FontStyle.Bold)

        Statuslabel2_set(tStatus2, tColour2)
        ' The style is applied after Statuslabel2_set, so tStyle2 overrides whatever that method
        ' chose. The Alert check then restores bold.
        ToolStripStatusLabel2.Font = New Font(ToolStripStatusLabel2.Font, tStyle2)
        If ToolStripStatusLabel2.ForeColor = uApp.Colours.Alert Then ToolStripStatusLabel2.Font = New Font(ToolStripStatusLabel2.Font, FontStyle.Bold)

        Refresh()
        uOp.Result = ToolStripStatusLabel2.Text
        uOp.Subr = ""
    End Sub

    Private Sub StatusStrip1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Shows an explanation in the help box followed by the current text of label 1.
        txtCon_help.Text = "The Status Strip gives the current status of " & uApp.App_name & "." & vbNewLine
        txtCon_help.Text = txtCon_help.Text & "The current status is:" & vbNewLine
        txtCon_help.Text = txtCon_help.Text & ToolStripStatusLabel1.Text
    End Sub

    Private Sub StatusStrip1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Context_sensitive_help_set()
    End Sub

    Private Sub ToolStripStatusLabel2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel2.MouseHover
        txtCon_help.Text = "This section of the status bar shows the version of " & uApp.App_name & ", or something about the contents of the current tab."
    End Sub

    Private Sub ToolStripStatusLabel2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel2.MouseLeave
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Opens the label's own text as an address and marks the link visited.
    ''' </summary>
    Private Sub ToolStripStatusLabel3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel3.Click
        uOp.Subr = "ToolStripStatusLabel3_Click"

        Link_clicked(ToolStripStatusLabel3.Text)
        ToolStripStatusLabel3.LinkVisited = True

        uOp.Subr = ""
    End Sub

    Private Sub ToolStripStatusLabel3_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel3.MouseHover
        txtCon_help.Text = "Click here to jump to the GalnoTor Systems web site."
    End Sub

    Private Sub ToolStripStatusLabel3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel3.MouseLeave
        Context_sensitive_help_set()
    End Sub

    ''' <summary>
    ''' Only text starting with "http" or "www" (case-sensitive) or "mailto" (any case) is opened;
    ''' anything else is just echoed in a message box.
    ''' </summary>
    Public Sub Link_clicked(ByVal tAddress As String)
        If tAddress.StartsWith("http") Or tAddress.StartsWith("www") Or LCase(tAddress).StartsWith("mailto") Then
            ' Mono's Process.Start of an address finds no opener; xdg-open is the desktop's opener there.
            If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", tAddress) Else Process.Start(tAddress)
        Else
            MessageBox.Show("Item clicked: " & tAddress & ".")
        End If
    End Sub
#End Region

#Region "Form resized"
    ''' <summary>
    ''' Only the financial-plan and set-aside tabs change MinimumSize. Other tabs keep whatever
    ''' minimum is already set, so after visiting the financial-plan tab its 952×735 minimum stays
    ''' in force. Unlisted tabs reach Stop.
    ''' </summary>
    Public Sub Form_minimum_size()
        Dim iminHeight, iminWidth As Integer

        iminHeight = MinimumSize.Height
        iminWidth = MinimumSize.Width

        uOp.Subr = "Me minimum size"
        Select Case tabControl_main.SelectedTab.Name
            Case tabHome.Name

            Case tabAbout.Name

            Case tabDiagnostic.Name

            Case tabPassword.Name

            Case tabSettings.Name

            Case tabSystem_information.Name

            Case tabFinPlan.Name
                MinimumSize = New System.Drawing.Size(952, 735)

            Case tabSas.Name
                MinimumSize = New System.Drawing.Size(900, 600)

            Case Else
                Stop
        End Select

        uOp.Subr = ""
    End Sub

    ''' <summary>
    ''' Returns early during silent start-up or initialisation. When minimised with Min_sys_tray
    ''' set, the window moves to the tray. When normal, the window is kept on screen and its bounds
    ''' are saved.
    ''' </summary>
    Private Sub Form_resize()
        Dim udtLocals As New udtLocals
        Dim iScreen_height As Integer = My.Computer.Screen.Bounds.Height
        Dim iScreen_width As Integer = My.Computer.Screen.Bounds.Width
        Dim iWAScreen_height As Integer = My.Computer.Screen.WorkingArea.Height
        Dim iWAScreen_width As Integer = My.Computer.Screen.WorkingArea.Width
        Dim iWindowState As Integer = Me.WindowState
        Dim iMain_top As Integer = Me.Top
        Dim iMain_left As Integer = Me.Left
        Dim iMain_height As Integer = Me.Height
        Dim iMain_width As Integer = Me.Width

        ' ========================================================================================================================================================
        ' This event is triggered by resize events, and by the minimise, maximise, and close buttons.
        ' ========================================================================================================================================================

        If uApp.App_name = "" Then
            ' Startup silent load - do not do anything.
            Exit Sub
        ElseIf uApp.Initialising Then
            Exit Sub
        ElseIf uOp.Form_initialising Then
            Exit Sub
        End If

        udtLocals.Subr = "frmMain_Resize"

        Select Case Me.WindowState
            Case Is = FormWindowState.Minimized
                ' Window is minimised.
                If uUser.Min_sys_tray Then
                    ' Hiding the form and showing the icon is undone by NotifyIcon1_DoubleClick.
                    Hide()
                    NotifyIcon1.Visible = True
                End If

            Case Is = FormWindowState.Maximized
                ' Window is maximised.
                NotifyIcon1.Visible = False
                If Me.Left < 10 Or Me.Left > My.Computer.Screen.Bounds.Width - 10 Then
                End If

            Case Is = FormWindowState.Normal
                ' Window is normal.
                If uOp.Form_initialising Then
                    Top = uUser.Main_top
                    Left = uUser.Main_left
                    Height = uUser.Main_height
                    Width = uUser.Main_width
                Else
                    ' Any top above Default_top plus 10, including a negative one, snaps to
                    ' Default_top; a left edge of 2 or less snaps to Default_left.
                    If Me.Top < uApp.Default_top + 10 Then Me.Top = uApp.Default_top
                    If Me.Left <= 2 Then Me.Left = uApp.Default_left
                    ' When the bottom edge is within 10 pixels of the screen bottom, or past it,
                    ' the height is trimmed to reach the bottom exactly. For example, on a 1080
                    ' screen with Top 100 and Height 975, 1075 exceeds 1070, so the height becomes
                    ' 980.
                    If Me.Top + Me.Height > My.Computer.Screen.Bounds.Height - 10 Then Me.Height = My.Computer.Screen.Bounds.Height - Me.Top
                    ' The width is trimmed only when the right edge lies between 10 pixels inside
                    ' and 20 pixels outside the screen. For example, on a 1920 screen with Left
                    ' 100 and Width 1815, the width becomes 1820; a window further off-screen is
                    ' left alone.
                    If Me.Left + Me.Width > My.Computer.Screen.Bounds.Width - 10 And Me.Left + Me.Width < My.Computer.Screen.Bounds.Width + 20 Then Me.Width = My.Computer.Screen.Bounds.Width - Me.Left
                    ' Finally, the height is capped at the screen height minus Default_top.
                    If Me.Height > My.Computer.Screen.Bounds.Height - uApp.Default_top Then Me.Height = My.Computer.Screen.Bounds.Height - uApp.Default_top

                    ' The bounds are saved after clamping; these are the values
                    ' NotifyIcon1_DoubleClick restores.
                    uUser.Main_top = Me.Top
                    uUser.Main_left = Me.Left
                    uUser.Main_height = Me.Height
                    uUser.Main_width = Me.Width
                End If
        End Select
        ' In debug mode, the final window state and bounds are re-read into the locals for
        ' inspection.
        If uApp.Debug Then
            udtLocals.Msg = NotifyIcon1.Visible
            iWindowState = Me.WindowState
            iMain_top = Me.Top
            iMain_left = Me.Left
            iMain_height = Me.Height
            iMain_width = Me.Width
        End If

        uOp.Subr = ""
    End Sub
#End Region

End Class
