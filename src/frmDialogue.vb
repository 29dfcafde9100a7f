Option Explicit On

''' <summary>
''' Borderless pop-up that takes its settings from the shared uDialogue object and writes the user's
''' answer back to it in Dialogue_result, Response_str and Response_num. Both tab controls on
''' frmMain are disabled during the load; the Okay and Cancel handlers, or the load when it closes
''' the form itself, enable them again.
''' </summary>
Public Class frmDialogue
    Public Const cfrmDialogue_version As Date = #2/15/2022#
    ''' <summary>
    ''' Places the dialogue by uDialogue.Position and sets up its controls by
    ''' uDialogue.Dialogue_type. The only thing passed back from here is uOp.Success, because the
    ''' user's answer arrives later through the button handlers.
    ''' </summary>
    Private Sub frmDialogue_Load(sender As Object, e As EventArgs) Handles Me.Load

        'PURPOSE: Display the new dialogue form onto the main form. The purpose and other relevant details of the dialogue are set in Kernel_dialogue_display.
        ' NOTE: Not sure, but I think I am currently using button-parent colours.

        Dim udtLocals As New udtLocals
        ' These hold the dialogue's own bounds at load start, before any repositioning, and not
        ' the owner's. Of these, only sOwner_left is read later, to tell whether the dialogue
        ' starts beyond the primary screen's width.
        Dim sOwner_top As Short = Me.Top
        Dim sOwner_left As Short = Me.Left
        Dim sOwner_width As Short = Me.Width
        Dim sOwner_height As Short = Me.Height
        Dim Owner_name As String = ""
        Dim Owner_parent As String = ""
        Dim sScreen_height As Short
        Dim sScreen_width As Short
        Dim sScreen_workingarea_height As Short
        Dim sScreen_workingarea_width As Short
        Dim sForm_main_left As Short

        udtLocals.Subr = "frmDialogue_Load"

        udtLocals.Step_ = "Main start"

        'NOTE: uDialogue.Maximise_ might not be working properly. For this reason I am currently using frmMain for the main form coordinates, because the maximised state is desirable for the dialogue

        If Not IsNothing(uDialogue.Parent) Then

            Owner_parent = uDialogue.Parent.ToString

            Try
                ' If reading the name fails, all positioning and control setup is skipped and the
                ' load reports failure.
                Owner_name = uDialogue.Parent.Name.ToString
            Catch excError As Exception
                Stop

                With udtLocals

                    .Error_description = excError.Message
                    .Error_count += 1
                    .Success = enumBoolean_extended.False_

                End With

                GoTo Exit_point

            End Try

            Dim sOwner_type As String = uDialogue.Parent.GetType.ToString
            Dim sOwner_top_ As Short = uDialogue.Parent.Top
            Dim sOwner_left_ As Short = uDialogue.Parent.Left
            Dim sOwner_Height_ As Short = uDialogue.Parent.height

            If uApp.Debug Then udtLocals.Msg = uDialogue.Parent.GetType.ToString
            If uApp.Debug Then udtLocals.Msg = uDialogue.Parent.name

        End If

        '---------------------------------------------------
        'Get details of the screen items. frmMain presently remains always in the same position and does not move windows as the programme is used.
        'My.Computer.Screen.Bounds.Height represents the total available screen space, as when the screen is shown in Windows display settings
        'My.Computer.Screen.Bounds.Width represents the total available screen space, as when the screen is shown in Windows display settings
        'My.Computer.Screen.WorkingArea.Height represents that part of the screen not occupied by non-maximised windows
        'My.Computer.Screen.WorkingArea.Width represents that part of the screen not occupied by non-maximised windows

        sScreen_height = CShort(My.Computer.Screen.Bounds.Height)                                                      '  SOURCE:  This line uses the Screen class, which has properties that can be used to obtain information about the screen.
        ' CShort raises OverflowException for any size above 32767 pixels. My.Computer.Screen
        ' describes the primary screen only.
        sScreen_width = CShort(My.Computer.Screen.Bounds.Width)                                                        '  SOURCE:  This line uses the Screen class, which has properties that can be used to obtain information about the screen.
        sScreen_workingarea_height = CShort(My.Computer.Screen.WorkingArea.Height)                                     '  SOURCE:  This line uses the Screen class, which has properties that can be used to obtain information about the screen.
        sScreen_workingarea_width = CShort(My.Computer.Screen.WorkingArea.Width)                                       '  SOURCE:  This line uses the Screen class, which has properties that can be used to obtain information about the screen.

        sForm_main_left = CShort(frmMain.Left)

        ' Set the common items that are to appear regardless of whether Model or Spawned forms will be displayed. Set load priority and place items.   '
        '''''''' NOTE !! IMPORTANT: The top and left properties for a maximised form are negative!
        'NOTE: ClientSize is the inside size of the form, not including the border or the title.
        'NOTE: The sizes we use are sized for a small low resolution screen and this should normally be improved upon as not every screen is the same.
        'NOTE: The form won't be seen until the frmDialog.Show command is issued back in the Kernel_error_handler.  !!!!!

        '------------------------------------------------
        'Set form parameters based on estimated positions

        udtLocals.Step_ = "Check or set form parameters"

        'We'll disable tab access so mouse clicks don't go there, but the keyboard tab key might work for the background tabs 
        frmMain.tabControl_top.Enabled = False
        frmMain.btnFirst_run_back.BackColor = Color.Transparent
        frmMain.btnFirst_run_next.BackColor = Color.Transparent
        frmMain.btnFirst_run_cancel.BackColor = Color.Transparent
        frmMain.tabControl_main.Enabled = False

        ' An empty prompt is taken as a file-selection request. On this path none of the
        ' positioning, the alert and type checks or the control setup below runs, and
        ' uDialogue.Active is not set.
        If uDialogue.Prompt = "" Then
            Stop
            uDialogue.Dialogue_result = System.Windows.Forms.DialogResult.None
            uDialogue.Response_str = Get_file_name()
            ' None means no button has recorded a result, so the form closes itself and the load
            ' is marked unsuccessful.
            If uDialogue.Dialogue_result = DialogResult.None Then
                ' Okay_only dialogue. 
                udtLocals.Success = enumBoolean_extended.False_
                Me.Close()
                frmMain.tabControl_top.Enabled = True
                frmMain.tabControl_main.Enabled = True
            End If

        Else

            udtLocals.Msg = TopLevel

            Me.TopMost = False

            ' Every position branch reads uDialogue.Parent, so a Nothing parent with a non-empty
            ' prompt raises NullReferenceException here.
            Select Case uDialogue.Position

                Case enumDialogue_position.Centre

                    Stop

                    Me.Top = uDialogue.Parent.top
                    Me.Left = uDialogue.Parent.left
                    Me.Width = uDialogue.Parent.width
                    Me.Height = uDialogue.Parent.height

                    ' Example: a 600 x 400 parent gives a 597 x 397 group box.
                    GroupBox1.Width = Me.Width - 3
                    GroupBox1.Height = Me.Height - 3

                Case enumDialogue_position.Below, enumDialogue_position.Top_left
                    ' Position below the last made dialogue. This will be usually when a dialogue has to be clicked and removed before some additional onscreen element can be notified. 
                    Me.Top = uDialogue.Parent.Top - 10

                    udtLocals.Msg = uDialogue.Parent.GetType.ToString
                    ' The parent's kind is judged by a substring of its full type name, tested in
                    ' order. A name containing "frm" always takes the first branch, even if it
                    ' also contains "Tab" or "MenuStrip".
                    If InStr(uDialogue.Parent.GetType.ToString, "frm") > 0 Then

                        '' Settings for forms with a visible header including the close and maximise buttons
                        Me.Top = uDialogue.Parent.top + 55

                    ElseIf InStr(uDialogue.Parent.GetType.ToString, "Tab") > 0 Then

                        ' Settings for tabpages. We put everything at the top of the NoRecords check form so nothing gets overlapped by hiding the patent details form which normally occupies the output panel front and centre

                        Me.Top = uDialogue.Parent.Top + frmMain.frmMain_splitcontainer.SplitterDistance + 100
                        ' When the dialogue starts to the right of the primary screen's width, for
                        ' example on a second monitor, its top drops to a fixed 265 px (85 + 180)
                        ' below the parent's top.
                        If sOwner_left > sScreen_width Then Me.Top = uDialogue.Parent.Top + 85 + 180
                        Me.Left = frmMain.Left + uDialogue.Parent.Left + 8

                    ElseIf InStr(uDialogue.Parent.GetType.ToString, "MenuStrip") > 0 Then

                        ' Settings for a MenuStrip item, in other words, the dialogue appears in response to a click on the Menustrip
                        Me.Top = uDialogue.Parent.Top + 96

                    Else

                        ' The unspecified alternative.
                        Me.Top = uDialogue.Parent.top + frmMain.frmMain_splitcontainer.SplitterDistance + 115

                    End If

                    ' Left is measured from frmMain. Example: frmMain.Left 100 and parent Left 20
                    ' give 100 + 20 + 4 = 124.
                    Me.Left = frmMain.Left + uDialogue.Parent.Left + 4

                Case enumDialogue_position.Beside, enumDialogue_position.Top_right
                    ' Position beside the last made dialogue. This will be usually when a dialogue has to be clicked and removed before some additional onscreen element will be displayed with a subsequent dialogue. 

                    'Beside. Position to right hand side of the parent.
                    If uApp.App_name = "Financier Personal Edition" Or uApp.App_name = "Financier Commercial Edition" Then
                    Else
                        Stop
                    End If
                    Me.Top = uDialogue.Parent.Top

                    If InStr(uDialogue.Parent.GetType.ToString, "frm") > 0 Then

                        '' Settings for forms with a visible header including the close and maximise buttons
                        Me.Top = uDialogue.Parent.top + 55

                    ElseIf InStr(uDialogue.Parent.GetType.ToString, "Tab") > 0 Then

                        ' Settings for main top level tabs
                        Me.Top = frmMain.MainMenu1.Height + frmMain.top_split_container.Top + frmMain.top_split_container.Height + 90

                    ElseIf InStr(uDialogue.Parent.GetType.ToString, "MenuStrip") > 0 Then

                        ' Settings for a MenuStrip item, in other words, the dialogue appears in response to a click on the Menustrip
                        Me.Top = uDialogue.Parent.Top + 96

                    Else

                        ' The unspecified alternative.
                        Me.Top = uDialogue.Parent.top + frmMain.frmMain_splitcontainer.SplitterDistance + 115

                    End If

                    ' Right-aligns the dialogue with the parent. Example: frmMain.Left 0, parent
                    ' width 800 and dialogue width 450 give 0 + 800 - 450 + 8 = 358.
                    Me.Left = frmMain.Left + uDialogue.Parent.Width - Me.Width + 8

                Case enumDialogue_position.Bottom
                    ' Position at the bottom of the parent element.
                    Stop
                    udtLocals.Msg = uDialogue.Parent.Top
                    udtLocals.Msg = uDialogue.Parent.Height

                    ' Lines the dialogue's bottom up with the parent's bottom. The Tab branch
                    ' below shifts this value, and the other branches replace it.
                    Me.Top = uDialogue.Parent.Top + uDialogue.Parent.Height - Me.Height

                    If InStr(uDialogue.Parent.GetType.ToString, "frm") > 0 Then

                        '' Settings for forms with a visible header including the close and maximise buttons
                        Stop
                        Me.Top = uDialogue.Parent.Top + 55

                    ElseIf InStr(uDialogue.Parent.GetType.ToString, "Tab") > 0 Then

                        ' Settings for tabpages.
                        udtLocals.Msg = frmMain.MainMenu1.Height
                        udtLocals.Msg = frmMain.grpCon_help.Height
                        ' Adds to the bottom-aligned value rather than replacing it.
                        Me.Top = Me.Top + frmMain.MainMenu1.Height + 44
                        If sOwner_left > sScreen_width Then Me.Top = uDialogue.Parent.Top + 85 + 180

                    ElseIf InStr(uDialogue.Parent.GetType.ToString, "MenuStrip") > 0 Then

                        ' Settings for a MenuStrip item, in other words, the dialogue appears in response to a click on the Menustrip
                        Me.Top = uDialogue.Parent.Top + 96

                    Else

                        ' The unspecified alternative.
                        Me.Top = frmMain.MainMenu1.Height + frmMain.tabControl_main.Top + uDialogue.Parent.Top + 62

                    End If

                    Me.Left = frmMain.Left + uDialogue.Parent.Left + 8

                Case enumDialogue_position.Over, enumDialogue_position.Bottom_right
                    ' Position over the last made dialogue. This will be usually when the main form is in the process of being loaded up and we can't quite predict where the parent element will be as it hasn't loaded yet.
                    If uApp.Debug Then udtLocals.Msg = uDialogue.Parent.Top
                    If uApp.Debug Then udtLocals.Msg = uDialogue.Parent.Height

                    ' Example: tabControl_top height 25, parent top 100, parent height 300 and
                    ' dialogue height 218 give 25 + 100 + 300 - 218 = 207.
                    Me.Top = frmMain.tabControl_top.Height + uDialogue.Parent.Top + uDialogue.Parent.Height - Me.Height

                    If InStr(uDialogue.Parent.GetType.ToString, "frm") > 0 Then

                        '' Settings for forms with a visible header including the close and maximise buttons
                        Me.Top = uDialogue.Parent.top + 55

                    ElseIf InStr(uDialogue.Parent.GetType.ToString, "Tab") > 0 Then

                        ' Settings for tabpages. We put everything at the top of the NoRecords check form so nothing gets overlapped by hiding the patent details form which normally occupies the output panel front and centre

                        If uApp.Debug Then udtLocals.Msg = frmMain.MainMenu1.Height
                        ' Adds to the value from the line above the If, not to the parent's top.
                        Me.Top = Me.Top + frmMain.MainMenu1.Height + 83
                        If sOwner_left > sScreen_width Then Me.Top = uDialogue.Parent.Top + 85 + 180

                    ElseIf InStr(uDialogue.Parent.GetType.ToString, "MenuStrip") > 0 Then

                        ' Settings for a MenuStrip item, in other words, the dialogue appears in response to a click on the Menustrip
                        Me.Top = uDialogue.Parent.Top + 96

                    Else

                        ' The unspecified alternative.
                        Me.Top = frmMain.MainMenu1.Height + frmMain.tabControl_main.Top + uDialogue.Parent.Top + 62

                    End If

                    ' Same as Beside but 8 px further right. Example: 0 + 800 - 450 + 16 = 366.
                    Me.Left = frmMain.Left + uDialogue.Parent.Width - Me.Width + 16

                ' An unrecognised Position ends the load as failed before any alert, type or
                ' control setup.
                Case Else
                    udtLocals.Msg = CStr(uDialogue.Position)
                    Stop
                    udtLocals.Error_count += 1
                    udtLocals.Status = enumStatus.Failed
                    udtLocals.Success = enumBoolean_extended.False_
                    GoTo Exit_point

            End Select

            '-----------------------
            'Some extra basic checks
            udtLocals.Step_ = "Check basics"

            ' A Null alert or type is replaced by a Critical, Okay-only dialogue whose prompt
            ' names the missing setting, so the caller still gets a dialogue it can close.
            If uDialogue.Alert = enumAlert_types.Null Then
                Stop
                uDialogue.Prompt = "Please ensure that uDialogue.Alert is set."
                uDialogue.Alert = enumAlert_types.Critical
                uDialogue.Dialogue_type = enumDialogue_types.Okay_only
            End If

            ' If both are Null, this prompt replaces the one set just above.
            If uDialogue.Dialogue_type = enumDialogue_types.Null Then
                Stop
                uDialogue.Prompt = "Please ensure that uDialogue.Dialogue_type is set."
                uDialogue.Alert = enumAlert_types.Critical
                uDialogue.Dialogue_type = enumDialogue_types.Okay_only
            End If

            ' Reset before any button can set it, so an earlier dialogue's result cannot be read
            ' as this one's answer.
            uDialogue.Dialogue_result = System.Windows.Forms.DialogResult.None

            '-----------------
            udtLocals.Step_ = "Set form items"

            'I need to find a way to remove this dialogue once the return value has been read by the calling routine.
            ' We don't need to add a form to our Forms list because it remains custom to the main form and is regularly updated for any changes to the main form position.

            '' NOTE: frmDiaglogue is being closed and dispposed off when used.
            ''This is important because it prevents the dialogue box being modal:

            If Me.Modal = False Then Me.Parent = uDialogue.Parent

            ' This isn't being displayed as long as the red transparent rectangle is covering it in a modal form.

            ' NOTE: Here I am assuming that means spawned forms at present. I may be wrong
            If InStr(uDialogue.Parent.GetType.ToString, "frm") > 0 Then Me.Owner = CType(uDialogue.Parent, Form)

            ' NOTE: We don't want to see this dialogue box in the taskbar

            Me.ShowInTaskbar = False

            ' NOTE: All forms have the same color, notice the display text properties:
            ' NOTE: Every spawned form and main form should have the backcolor it requires and especially invitation, refill and log back in forms should behave appropriately to the identical input form that precedes this form.
            Me.Text = uApp.App_name & ": " & "Dialogue:"
            lblPrompt.Text = uDialogue.Prompt

            'Common reset items
            txtDialogue_response.Visible = False
            ' Each dialogue type below turns on only what it needs and relies on these defaults:
            ' text box and list hidden, Cancel hidden, Okay enabled.
            cboDialogue_response.SelectedIndex = -1
            cboDialogue_response.Text = ""
            cboDialogue_response.Visible = False
            btnDialogue_okay_button.Enabled = True
            btnDialogue_okay_button.BackColor = uApp.Colours.Okay
            btnDialogue_cancel_button.Visible = False
            btnDialogue_cancel_button.BackColor = uApp.Colours.Cancel

            '--------------------------
            udtLocals.Step_ = "Apply dialogue type logo"

            Select Case uDialogue.Alert

                Case enumAlert_types.Critical
                    PictureBox1.Image = My.Resources.Critical
                    ' Callers tagged "Error display" get the Critical icon without the sound
                    ' alert.
                    If Not uDialogue.Called_from = "Error display" Then Sound_alert(False)

                Case enumAlert_types.Exclamation
                    PictureBox1.Image = My.Resources.Exclamation

                Case Else
                    PictureBox1.Image = My.Resources.Information

            End Select

            ' Stretches any resource image to fill the 100 x 100 picture box.
            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

            ' Captions are reset here because Yes_no renames both buttons.
            btnDialogue_okay_button.Text = "&Okay"
            btnDialogue_cancel_button.Text = "&Cancel"

            Select Case uDialogue.Dialogue_type

                ' Okay stays disabled until the SelectedIndexChanged handler sees an index other
                ' than -1. This form neither fills nor clears the list for this type.
                Case enumDialogue_types.Combobox_list
                    cboDialogue_response.Visible = True
                    btnDialogue_okay_button.Enabled = False             'Disable until user makes selection.
                    btnDialogue_cancel_button.Visible = True
                    cboDialogue_response.Focus()

                Case enumDialogue_types.Okay_only
                    cboDialogue_response.SelectedIndex = -1
                    btnDialogue_okay_button.Focus()

                Case enumDialogue_types.Yes_no_cancel
                    cboDialogue_response.Items.Clear()
                    cboDialogue_response.SelectedIndex = -1
                    btnDialogue_cancel_button.Visible = True
                    btnDialogue_okay_button.Focus()

                ' Yes goes through the Okay handler and No through the Cancel handler, so the
                ' caller tells them apart by Dialogue_result being OK or Cancel.
                Case enumDialogue_types.Yes_no
                    txtDialogue_response.Visible = False
                    cboDialogue_response.Items.Clear()
                    cboDialogue_response.Visible = False
                    cboDialogue_response.SelectedIndex = -1
                    btnDialogue_okay_button.Text = "&Yes"
                    btnDialogue_cancel_button.Visible = True
                    btnDialogue_cancel_button.Text = "&No"

                Case enumDialogue_types.Text_entry
                    txtDialogue_response.Enabled = True
                    txtDialogue_response.Visible = True
                    ' The text box starts with the existing Response_str, so a caller can supply a
                    ' default answer.
                    txtDialogue_response.Text = uDialogue.Response_str
                    cboDialogue_response.Visible = False
                    btnDialogue_cancel_button.Visible = True
                    txtDialogue_response.Focus()

                ' An unknown type keeps the defaults set above: Okay only, with no list or text
                ' box.
                Case Else
                    Stop

            End Select

            '------------------------
            'Set toggle for main form state. If one does not exist for this function, create it.
            ' If uDialogue doesn't have this property for a function, add it here.
            uDialogue.Active = True

        End If

Exit_point:

        ' Reached on every path, including the GoTo jumps from failures.
        Error_process(udtLocals)

        Me.Refresh()

        ' No results at this point.

        Success_check(udtLocals, True)
        uOp.Subr = ""

        ' Control should return immediately, so we just provide the success that the dialogue is returned.

        If udtLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Shows an Excel or CSV open dialog, owned by a hidden borderless child form of this dialogue,
    ''' and returns the chosen path. Cancel returns an empty string.
    ''' </summary>
    Public Function Get_file_name() As String

        'PURPOSE gets the patent input file name from the user and returns it if one is found.
        'NOTE: Procedure is borrowed from Visual Basic 2010 How to programme by Deitel pages 319 - 320

        Dim OpenFileDialogue As New OpenFileDialog
        Dim FormModal = New Form

        Stop

        With FormModal
            ' A form must have TopLevel False before another control can be set as its parent.
            .TopLevel = False
            .Parent = Me
            .StartPosition = FormStartPosition.Manual
            .FormBorderStyle = FormBorderStyle.None
            .Visible = False
            .Show()

        End With

        OpenFileDialogue.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)      ' SOURCE:  This line uses the Environment class, which has properties that can be used to obtain information about the operating environment.

        With OpenFileDialogue

            ' FilterIndex is 1-based, so 1 selects the Excel pair. The pattern *.xls* matches
            ' .xls, .xlsx and .xlsm.
            .Filter = "Excel files (*.xls*)|*.xls*|CSV Files (*.csv)|*.csv"
            .FilterIndex = 1
            ' Puts the process's current directory back after the dialog closes.
            .RestoreDirectory = True
            .AutoUpgradeEnabled = False
            .ShowHelp = True
            .FileName = ""
            .SupportMultiDottedExtensions = False
            .Title = "Select an Excel or .csv file containing patent data or list of publication numbers for your project."

        End With

        '  File open section
        If Not OpenFileDialogue.ShowDialog(FormModal) = DialogResult.OK Then
            ' The message goes to the console only; the user sees nothing.
            Console.WriteLine("No file was selected. Please try again.")
            OpenFileDialogue.Dispose()
            Return ""
        End If

        FormModal.Close()
        FormModal.Dispose()

        Get_file_name = OpenFileDialogue.FileName
        OpenFileDialogue.Dispose()

    End Function

    Private Sub cboDialogue_response_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDialogue_response.SelectedIndexChanged

        ' -1 means no item is chosen. This handler only ever enables Okay and never disables it.
        If cboDialogue_response.SelectedIndex = -1 Then
            ' Do nothing
        Else
            btnDialogue_okay_button.Enabled = True     ' In this instance we won't let you move on until you have made a valid choice.
        End If

    End Sub

    Private Sub Okay_button_click(sender As Object, e As EventArgs) Handles btnDialogue_okay_button.Click

        Dim utlLocals As New udtLocals

        utlLocals.Subr = "Okay_button_click"

        ' uOp.Event_ is claimed only when it is empty, and released at the end only if this
        ' handler claimed it, so an event name set by the caller is left in place.
        If uOp.Event_ = "" Then
            If Debugger.IsAttached Then Stop
            uOp.Event_ = utlLocals.Subr
        End If

        ' On a modal form, setting DialogResult also closes it. The shared copy is what callers
        ' read.
        Me.DialogResult = DialogResult.OK
        uDialogue.Dialogue_result = DialogResult.OK

        Select Case uDialogue.Dialogue_type

            Case enumDialogue_types.Combobox_list
                uDialogue.Response_str = cboDialogue_response.Text
                uDialogue.Response_num = cboDialogue_response.SelectedIndex

                ' Or evaluates both sides, so either empty text or index -1 counts as no
                ' selection.
                If uDialogue.Response_str = "" Or uDialogue.Response_num = -1 Then
                    Stop
                    ' Do not need to handle further here as the Okay button on the sub menu is not enabled until there is a valid response selected.
                End If

            Case enumDialogue_types.Okay_only
                uDialogue.Response_str = Nothing

            Case enumDialogue_types.Yes_no_cancel
                uDialogue.Response_str = Nothing

            Case enumDialogue_types.Text_entry
                uDialogue.Response_str = txtDialogue_response.Text

            ' Yes_no stores no response, so the caller reads Dialogue_result alone.
            Case enumDialogue_types.Yes_no

            Case Else
                Stop
                ' Don't do anything.

        End Select

        Me.Close()
        ' Clears the flag set at the end of the load and re-enables the tabs that the load
        ' disabled.
        uDialogue.Active = False
        frmMain.tabControl_top.Enabled = True
        frmMain.tabControl_main.Enabled = True

        ' Let the parent calling program know what was clicked on.
        ' Should have a way of automatically adding this code to forms that are created. If it forgets, it forgets.

        If uOp.Event_ = utlLocals.Subr Then
            Stop
            uOp.Event_ = ""
        End If

        Exit Sub

    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles btnDialogue_cancel_button.Click

        Dim utlLocals As New udtLocals

        utlLocals.Subr = "Cancel_Button_Click"


        If uOp.Event_ = "" Then
            If Debugger.IsAttached Then Stop
            uOp.Event_ = utlLocals.Subr
        End If

        ' This form sets uUser.Cancel but never clears it.
        uUser.Cancel = True

        Me.DialogResult = DialogResult.Cancel

        ' uOp.Success is set True again below, so after Cancel callers see True. The cancel itself
        ' is reported through uUser.Cancel and Dialogue_result.
        uOp.Success = False
        uDialogue.Dialogue_result = DialogResult.Cancel

        Me.Close()
        uDialogue.Active = False
        frmMain.tabControl_top.Enabled = True
        frmMain.tabControl_main.Enabled = True

        uOp.Success = True

        ' Let the parent calling program know what was clicked on.
        ' Should have a way of automatically adding this code to forms that are created. If it forgets, it forgets.

        If uOp.Event_ = utlLocals.Subr Then
            Stop
            uOp.Event_ = ""
        End If

    End Sub

End Class
