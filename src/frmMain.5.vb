' The top dialogue panel's OK and Cancel handlers store the user's answer in the shared uDialogue
' state, collapse the dialogue panel and re-enable the main tabs. They then branch on
' uDialogue.Called_from to resume whatever step raised the dialogue. Many branches add one to
' uApp.Terminating; after the branch, a count of zero resumes startup through
' frmMain_Load_part_02, while any other count closes the form. Context_sensitive_help_set fills
' the help box for the selected tab and widens the outer splitter when the text is long, and the
' hover and leave handlers switch between a default text and the tab's text. The first-run wizard
' preparation shows the wizard buttons, runs the tab-change handler and then sets up the wizard,
' unless uOp.Called_from already names it.
#Region " Options and Imports "

Option Explicit On
Option Strict On
Option Infer Off

Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Management
Imports System.Security.Cryptography

#End Region

Partial Public Class frmMain

  Inherits System.Windows.Forms.Form

#Region ""

#Region "GUI"


  ''' <summary>
  ''' Reads the response for the dialogue type before the panel is hidden, then branches on
  ''' Called_from; branches whose called method leaves uDialogue.Active True again jump to Sub_exit,
  ''' so the new dialogue is neither cleared nor followed by the load continuation.
  ''' </summary>
  Public Sub Top_dialogue_okay_button_Click_handler()
    Const THIS_SUB As String = "Top dialogue_okay_button_Click_handler"
    Dim uLoc As New udtLocals : uLoc.Subr = THIS_SUB : uOp.Subr = uLoc.Subr 'For call stack and error handling
    uDialogue.Active = False
    uDialogue.Dialogue_result = System.Windows.Forms.DialogResult.OK

    Select Case uDialogue.Dialogue_type
      Case enumDialogue_types.Choice
        ' A Choice dialogue keeps both the trimmed combo text and its index; an empty text or an
        ' index of -1 means nothing was chosen and halts in the debugger.
        uDialogue.Response_str = Trim$(Top_dialogue_cboResponse.Text)
        uDialogue.Response_num = Top_dialogue_cboResponse.SelectedIndex
        If uDialogue.Response_str = "" Or uDialogue.Response_num = (-1) Then Stop
      ' These types carry no text answer, so Response_str is cleared and only Dialogue_result,
      ' which is OK here, tells the outcome.
      Case enumDialogue_types.Ok, enumDialogue_types.Yes_no
        uDialogue.Response_str = Nothing
      Case enumDialogue_types.Ok_cancel
        uDialogue.Response_str = Nothing
      Case enumDialogue_types.Input
        uDialogue.Response_str = Trim$(Top_dialogue_txtResponse.Text)

      ' input_protected leaves Response_str holding whatever it held before.
      Case enumDialogue_types.input_protected

      Case Else
        Stop
    End Select

    uLoc.Step_ = "Hide top dialogue"
    ' Hides the dialogue and gives the tabs back before Context_sensitive_help_set runs, because
    ' that method picks its length thresholds from the collapsed state.
    top_split_container.Panel1Collapsed = True
    tabControl_main.Enabled = True
    uDialogue.Active = False

    Context_sensitive_help_set()
    ' Restored because Context_sensitive_help_set can clear uOp.Subr to an empty string.
    uOp.Subr = uLoc.Subr
    'Invoke called from method (if any)
    uLoc.Step_ = "Some question"
    ' Each string here must match the one the raising code put in Called_from exactly; an
    ' unmatched string falls to Case Else.
    Select Case uDialogue.Called_from
      Case "uApp initialise", "Sql date format for insert set"
        ' Do nothing for the moment.
      Case "Detect operating system" : uApp.Terminating += 1
      Case "App_revision upgrade" : Stop
      Case "Check run count" : Run_count_check_after_dialogue_tab()
      Case "Check run count local" : Run_count_check_local_after_dialogue_tab()
      Case "Culture detect" : uApp.Terminating += 1
      Case "Database general" : uApp.Terminating += 1
      Case "Environment dump"

      Case "Error display" : uApp.Terminating += 1
      Case "First run check resources" : uApp.Terminating += 1
      Case "First run make folders" : uApp.Terminating += 1
      Case "Preferences load"
        If InStr(uDialogue.Prompt, "This is not the latest version of ") > 0 Then
          uApp.Terminating += 1
        Else
          Stop
        End If
      ' Register may open another dialogue, which sets uDialogue.Active again; the GoTo then skips
      ' Dialogue_clear so that new dialogue's state survives.
      Case "Registration"
        uReg.Message_reported = True
        Register(uDialogue.Response_str)
        If uDialogue.Active Then GoTo Sub_exit

      Case "Register"
        uReg.Message_reported = True
      Case "Registration request email"

      Case "Registration validate email"

        ' And binds tighter than Or, so this reads as (both invalid-email phrases are in the
        ' prompt) Or (the response is empty); either case terminates, otherwise the address is
        ' stored and a registration request is sent.
        If InStr(uDialogue.Prompt, "The submitted email") > 0 And InStr(uDialogue.Prompt, "was determined to be invalid.") > 0 Or uDialogue.Response_str = "" Then
          uApp.Terminating += 1
        Else
          uReg.Email_address = uDialogue.Response_str
          Registration_request()
          ' Restored because Registration_request may overwrite uOp.Subr.
          uOp.Subr = uLoc.Subr
          If uDialogue.Active Then GoTo Sub_exit
        End If
      Case "Version check" : Version_check_after_dialogue_tab()
      Case "Enter registration code"
        uReg.Message_reported = True
        Register(uDialogue.Response_str)
        If uDialogue.Active Then GoTo Sub_exit
      Case "frmMain_Load" : uApp.Terminating += 1
      Case "Financial plan save" : uApp.Terminating += 1 : gFp.Fp_changed = False
      Case Else
        If uDialogue.Prompt = "Please ensure that uDialogue.Called_from is set." Then
          uApp.Terminating += 1 : Close()
        Else
          uLoc.Msg = uDialogue.Called_from
        End If
        ' Copies the unmatched Called_from name to the clipboard before halting, so it can be
        ' pasted into a new Case.
        If uDialogue.Called_from <> "" Then Clipboard_copy_to(uDialogue.Called_from)
        Stop
    End Select

    ' uOp.Success is reset on both sides of Dialogue_clear and Preferences_write, so a True left
    ' by either call is not read by later checks.
    uOp.Success = False
    Dialogue_clear()
    If uUser.Preferences_changed Then Preferences_write()
    uOp.Success = False

    uOp.Subr = uLoc.Subr
    ' Zero means no branch asked to stop: three more steps are added to the progress bar total and
    ' startup continues; otherwise the form closes.
    If uApp.Terminating = 0 Then
      uApp.Progressbar_steps_total += 3
      uOp.Called_from = uLoc.Subr
      frmMain_Load_part_02()
      uOp.Success = False

      uOp.Subr = uLoc.Subr
    Else
      Close()
    End If
' Reached directly when a called method opened another dialogue; uOp.Subr is cleared on the way
' out.
Sub_exit:
    uOp.Subr = uLoc.Subr
    uOp.Subr = ""
  End Sub

  ''' <summary>
  ''' Follows the OK handler's sequence but records Cancel and has its own branches; here an
  ''' unmatched Called_from terminates and closes instead of halting.
  ''' </summary>
  Public Sub Top_dialogue_cancel_button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Top_dialogue_cancel_button.Click
    'In order to pass back the reesponse to the dialogue the following needs to be set up:
    '   uDialogue.Dialogue_result = System.Windows.Forms.DialogResult.Cancel
    '   uDialogue.Response_str = Nothing
    Const THIS_SUB As String = "Top dialogue_cancel_button_Click"
    Dim uLoc As New udtLocals : uOp.Event_ = THIS_SUB : uLoc.Subr = uOp.Event_ : uOp.Subr = uLoc.Subr 'For call stack and error handling
    uDialogue.Active = False
    uDialogue.Dialogue_result = DialogResult.Cancel
    uDialogue.Response_str = Nothing

    top_split_container.Panel1Collapsed = True
    tabControl_main.Enabled = True
    Context_sensitive_help_set()
    uOp.Subr = uLoc.Subr
    uDialogue.Active = False

    'Invoke called from method (if any)
    'This code as called in the event there is no selection code provided as a result of user query.
    uLoc.Step_ = "Do something..."
    Select Case uDialogue.Called_from
      Case "Detect environment"
        ' Cancelling the environment dialogue ends the app only when its alert was critical.
        If uDialogue.Alert = enumAlert_types.Critical Then uApp.Terminating += 1
      Case "Check run count" : Run_count_check_after_dialogue_tab()
      Case "Check run count local" : Run_count_check_local_after_dialogue_tab()
      Case "Error display"

      Case "Registration"
        uReg.Message_reported = True
        ' Closes once 30 or more days have passed since Trial_30_day_from_date; a start 31 days
        ' ago gives 31 and closes, while 29 days lets startup continue.
        If DateDiff(DateInterval.Day, uReg.Trial_30_day_from_date, Date.Today) >= 30 Then Close()
      Case "Enter registration code"
        uReg.Message_reported = True

      Case "Registration validate email"

        ' Close is called here and again after the branch, since Terminating is now above zero.
        uApp.Terminating += 1 : Close()
      Case Else
        uLoc.Msg = uDialogue.Called_from
        uApp.Terminating += 1 : Close()
    End Select
    Dialogue_clear()
    If uUser.Preferences_changed Then Preferences_write()

    uOp.Subr = uLoc.Subr
    If uApp.Terminating = 0 Then
      uApp.Progressbar_steps_total += 3
      uOp.Called_from = uLoc.Subr
      frmMain_Load_part_02()
    Else
      Close()
    End If
    uOp.Subr = uLoc.Subr 'Is over written after call to Form_load.

    uOp.Subr = uLoc.Subr
    uOp.Subr = ""

    uOp.Event_ = ""
  End Sub

  Private Sub Top_dialogue_cancel_button_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Top_dialogue_cancel_button.MouseHover
    txtCon_help.Text = "Click the Cancel button to cancel this choice."
  End Sub

  Private Sub Top_dialogue_cancel_button_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Top_dialogue_cancel_button.MouseLeave
    Context_sensitive_help_set()
  End Sub

  Private Sub grpCon_help_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grpCon_help.MouseHover
    txtCon_help.Text = uCon_help.Default_
  End Sub

  Private Sub grpCon_help_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grpCon_help.MouseLeave
    Context_sensitive_help_set()
  End Sub

  Private Sub txtCon_help_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCon_help.MouseHover
    txtCon_help.Text = uCon_help.Default_
  End Sub

  Private Sub txtCon_help_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCon_help.MouseLeave
    Context_sensitive_help_set()
  End Sub

  Private Sub txtCon_help_MouseWheel(sender As Object, e As MouseEventArgs) Handles txtCon_help.MouseWheel
    'Fonts.
    If Control.ModifierKeys = Keys.Control Then
      Try
        ' Ctrl plus wheel changes the size by one point per scroll direction: Math.Sign turns any
        ' Delta into +1 or -1 and Int truncates, so 9.75 pt scrolled up gives Int(10.75) = 10 pt.
        ' A size at or below zero makes the Font constructor throw, and the empty Catch leaves the
        ' font as it was.
        txtCon_help.Font = New System.Drawing.Font(txtCon_help.Font.Name, Int(txtCon_help.Font.Size + Math.Sign(e.Delta)))
      Catch ex As Exception

      End Try
    End If
  End Sub

  Public Sub Context_sensitive_help_set()
    Const THIS_SUB As String = "Context sensitive help set"
    Dim uLoc As New udtLocals : uLoc.Subr = THIS_SUB
    ' With no tab selected, SelectedTab would be Nothing, so the method leaves before reading its
    ' Name.
    If tabControl_main.SelectedIndex = -1 Then Exit Sub
    If uApp.Debug Then uLoc.Msg = tabControl_main.SelectedTab.Name
    If IsNothing(tabControl_main.SelectedTab.Name) Then Exit Sub
    If uApp.Initialising Or uOp.Form_initialising Then Exit Sub 'No context sensitive help when initialising.
    txtCon_help.Text = ""

    Select Case tabControl_main.SelectedTab.Name
      Case tabHome.Name : txtCon_help.Text = uCon_help.Home_default
      Case tabAbout.Name : txtCon_help.Text = uCon_help.About_default
      Case tabDiagnostic.Name : txtCon_help.Text = uCon_help.Diagnostic_default
      Case tabPassword.Name : txtCon_help.Text = uCon_help.Password_default
      Case tabSettings.Name : txtCon_help.Text = uCon_help.Settings_default
      Case tabSystem_information.Name : txtCon_help.Text = uCon_help.System_information_default
      Case tabFinPlan.Name : txtCon_help.Text = gCon_help.Fp_default
      ' Sas help is assembled from parts: 1 and 2 always, 3 once the first-run wizard is off, and
      ' 4 as well when the last database operation affected more than one row.
      Case tabSas.Name
        txtCon_help.Text = gCon_help.Sas_default(1)
        txtCon_help.Text += gCon_help.Sas_default(2)
        If Not uUser.First_run_wizard Then
          txtCon_help.Text += gCon_help.Sas_default(3)
          If gBas.Db.Rows_affected > 1 Then txtCon_help.Text += gCon_help.Sas_default(4)
        End If
      ' A tab not listed halts in the debugger and marks the local status as failed.
      Case Else
        uLoc.Msg = tabControl_main.SelectedTab.Name
        Stop : uLoc.Error_count += 1 : uLoc.Status = enumStatus.Failed : uLoc.Success = enumBoolean_extended.False_
    End Select

    ' With the dialogue hidden, text over 520 characters raises the splitter to at least 150, and
    ' text over 700 raises it to at least 165 when Get_system_metrics_fn(1) exceeds 768; with the
    ' dialogue shown the threshold is 330 characters. Larger distances are never reduced, so 750
    ' characters, a metric of 1024 and a distance of 120 end at 165.
    If top_split_container.Panel1Collapsed Then
      If Len(txtCon_help.Text) > 520 Then
        If frmMain_splitcontainer.SplitterDistance < 150 Then frmMain_splitcontainer.SplitterDistance = 150
      End If
      If Len(txtCon_help.Text) > 700 And Get_system_metrics_fn(1) > 768 Then
        If frmMain_splitcontainer.SplitterDistance < 165 Then frmMain_splitcontainer.SplitterDistance = 165
      End If
    Else
      If Len(txtCon_help.Text) > 330 Then
        If frmMain_splitcontainer.SplitterDistance < 150 Then frmMain_splitcontainer.SplitterDistance = 150
      End If
    End If


    uOp.Subr = ""
  End Sub

  Private Sub tabFirst_run_wizard_preparation()
    Const THIS_SUB As String = "tabFirst_run_wizard preparation"
    Dim uLoc As New udtLocals : uLoc.Subr = THIS_SUB : uLoc.Status = enumStatus.Initiation : uOp.Subr = uLoc.Subr 'For call stack and error handling

    Statuslabel1_set("Loading...", False)
    Form_minimum_size()
    uLoc.Status = enumStatus.Null_

    uLoc.Step_ = "Main start"
    ' Sizes the text box's height to the group box less a fixed margin, so it follows the group's
    ' current height; its width follows the group through its anchors.
    txtFRW.Height = grpFRW.Height - 21
    btnFirst_run_back.Visible = True
    btnFirst_run_next.Visible = True
    btnFirst_run_cancel.Visible = True

    uOp.Called_from = uLoc.Subr 'Specifies procedure to be called from trap error if called immediately below.
    uLoc.Step_ = "Call tabControl_main_SelectedIndexChanged"
    tabControl_top_SelectedIndexChanged(Nothing, Nothing) 'This must be before call to First_run_wizard_set()

    ' After the tab-change handler, a Called_from other than "First run wizard set" means the
    ' wizard still needs setting up, with 44 more progress steps. Afterwards an empty uOp.Event_,
    ' a false uOp.Success, a non-zero error number or a termination request halts and marks
    ' failure.
    If uOp.Called_from <> "First run wizard set" Then
      uApp.Progressbar_steps_total += 44
      uLoc.Step_ = "Call First run wizard set"
      First_run_wizard_set(True)
      If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
        Stop : uLoc.Success = enumBoolean_extended.False_
      End If
      uOp.Success = False
    End If

    ' uOp.Success is then set True only when uLoc.Success ends as True_, so the caller sees this
    ' method's outcome.
    Success_check(uLoc, True)

    uOp.Subr = ""
    If uLoc.Success = enumBoolean_extended.True_ Then
      uOp.Success = True
    Else
      uOp.Success = False
    End If
  End Sub

#End Region

#End Region

End Class
