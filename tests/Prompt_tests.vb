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
        P = tProgram
    End Sub

    ' Callers set uOp.Event_ before asking, as the key handler does ("Key handle").
    Private Function Ask(tType As enumDialogue_types, tButton As String) As DialogResult
        Dim tResult As DialogResult
        P.Answer_dialogue(Sub()
                              uOp.Event_ = "Prompt test"
                              tResult = Msgbox_OBTELIO("Do you want to go on?", enumAlert_types.Information, tType, P.Main.tabControl_main, enumDialogue_position.Top_right)
                              uOp.Event_ = ""
                          End Sub, tButton)
        Return tResult
    End Function

    Private Function Input(tButton As String, Optional tText As String = Nothing) As String
        Dim tResult As String = Nothing
        P.Answer_dialogue(Sub()
                              uOp.Event_ = "Prompt test"
                              tResult = Inputbox_OBTELIO("Please enter the name.", "", P.Main.tabSettings, enumDialogue_position.Bottom_right)
                              uOp.Event_ = ""
                          End Sub, tButton, tText)
        Return tResult
    End Function

    <Theory>
    <InlineData("Yes", DialogResult.OK)>
    <InlineData("No", DialogResult.No)>
    Public Sub A_yes_no_question_gives_back_the_answer_chosen(tButton As String, tExpected As DialogResult)
        Assert.Equal(tExpected, Ask(enumDialogue_types.Yes_no, tButton))
        Assert.False(uDialogue.Active)
        Assert.True(P.Read(Function() P.Main.tabControl_main.Enabled))
    End Sub

    <Fact>
    Public Sub An_input_box_gives_back_the_typed_text_and_nothing_on_cancel()
        Assert.Equal("Holiday account", Input("Okay", "Holiday account"))
        Assert.Equal("", Input("Cancel", "Holiday account"))
    End Sub
End Class
