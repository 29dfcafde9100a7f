Imports System.Windows.Forms
Imports Financier

''' <summary>
''' The program's two ways of asking: the modal frmDialogue (Msgbox_OBTELIO, Inputbox_OBTELIO) and
''' the top prompt answered by its Okay handler. Each gives back what the user answered.
''' </summary>
<Collection("Program")>
Public Class Prompt_tests
    Private ReadOnly P As Program_fixture

    Public Sub New(tProgram As Program_fixture)
        P = tProgram : P.Reset()
    End Sub

    ' Callers set uOp.Event_ before asking, as the key handler does ("Key handle").
    Private Function Ask(tType As enumDialogue_types, tButton As String) As DialogResult
        ' Set inside the action that runs on the UI thread; Answer_dialogue only returns after
        ' EndInvoke, so the value is in place by the Return.
        Dim tResult As DialogResult
        P.Answer_dialogue(Sub()
                              uOp.Event_ = "Prompt test"
                              ' The call blocks in the modal frmDialogue until Answer_dialogue
                              ' presses the button, then gives back the DialogResult.
                              tResult = Msgbox_OBTELIO("Do you want to go on?", enumAlert_types.Information, tType, P.Main.tabControl_main, enumDialogue_position.Top_right)
                              uOp.Event_ = ""
                          End Sub, tButton)
        Return tResult
    End Function

    Private Function Input(tButton As String, Optional tText As String = Nothing) As String
        Dim tResult As String = Nothing
        P.Answer_dialogue(Sub()
                              uOp.Event_ = "Prompt test"
                              ' The answer is whatever the box holds when its button is pressed:
                              ' the typed text, or else the suggestion "Savings".
                              tResult = Inputbox_OBTELIO("Please enter the name.", "Savings", P.Main.tabSettings, enumDialogue_position.Bottom_right)
                              uOp.Event_ = ""
                          End Sub, tButton, tText)
        Return tResult
    End Function

    ''' <summary>
    ''' Answer_dialogue presses the visible okay or cancel button whose caption, without "&amp;",
    ''' matches. Yes is the okay button, so "Yes" yields OK, not DialogResult.Yes.
    ''' </summary>
    <Theory>
    <InlineData("Yes", DialogResult.OK)>
    <InlineData("No", DialogResult.No)>
    Public Sub A_yes_no_question_gives_back_the_answer_chosen(tButton As String, tExpected As DialogResult)
        Assert.Equal(tExpected, Ask(enumDialogue_types.Yes_no, tButton))
        ' Once answered, no dialogue is active and the main tabs are enabled again.
        Assert.False(uDialogue.Active)
        Assert.True(P.Read(Function() P.Main.tabControl_main.Enabled))
    End Sub

    ' The box opens with the caller's suggestion ("Savings"), as renaming a bank account uses it.
    <Fact>
    Public Sub An_input_box_gives_back_the_typed_text_the_suggestion_or_nothing_on_cancel()
        ' Typed text replaces the suggestion.
        Assert.Equal("Holiday account", Input("Okay", "Holiday account"))
        ' With nothing typed, the suggestion comes back unchanged.
        Assert.Equal("Savings", Input("Okay"))
        ' Cancel gives an empty string even when text was typed.
        Assert.Equal("", Input("Cancel", "Holiday account"))
    End Sub

    ' The top prompt as start-up raises it: shown by Msgbox_OBTELIO_top, answered by its buttons.
    Private Sub Answer_top(tPrompt As String, tType As enumDialogue_types, tCalled_from As String, tButton As Button)
        ' The top prompt is not modal: Run returns while it is still open, so it can be asserted
        ' active and then answered.
        P.Run(Sub()
                  uOp.Event_ = "Prompt test"
                  Msgbox_OBTELIO_top(tPrompt, enumAlert_types.Information, tType, tCalled_from)
                  uOp.Event_ = ""
              End Sub)
        Assert.True(uDialogue.Active)
        P.Run(Sub() tButton.PerformClick())
        Assert.False(uDialogue.Active)
        ' Answering collapses the prompt's panel.
        Assert.True(P.Read(Function() P.Main.top_split_container.Panel1Collapsed))
    End Sub

    <Fact>
    Public Sub Okay_on_the_date_format_notice_at_start_up_goes_on()
        ' Okay_only shows the okay button alone; answering it must leave the program running, not
        ' terminating.
        Answer_top("GalnoTor Systems recommends not using a date format of 'd.M.yyyy' for your computer.", enumDialogue_types.Okay_only, "Sql date format for insert set", P.Main.Top_dialogue_okay_button)
        Assert.Equal(0, uApp.Terminating)
        Assert.True(P.Read(Function() P.Main.tabControl_main.Enabled))
    End Sub

    <Theory>
    <InlineData(True, enumStandard_off_on.On_)>
    <InlineData(False, enumStandard_off_on.Off)>
    Public Sub The_run_count_question_on_the_top_prompt_takes_the_answer(tYes As Boolean, tExpected As enumStandard_off_on)
        ' The okay button answers Yes and turns the home tab at start on (On_); the cancel button
        ' answers No and turns it off.
        Answer_top(uApp.Run_count.Iteration_message(1), enumDialogue_types.Yes_no, "Check run count",
                   If(tYes, P.Main.Top_dialogue_okay_button, P.Main.Top_dialogue_cancel_button))
        Assert.Equal(tExpected, uUser.Start_home_tab)
        Assert.Equal(0, uApp.Terminating)
    End Sub
End Class
