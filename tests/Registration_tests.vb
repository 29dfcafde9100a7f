Imports System.IO
Imports System.Text.RegularExpressions
Imports Financier

''' <summary>
''' Registration and the 30-day trial: a request e-mails the submission code to support, a made-up
''' code is refused, and the trial's prompts and refusals follow the stored trial start date. The
''' program stays unregistered: no code is made for it.
''' </summary>
<Collection("Program")>
Public Class Registration_tests
    Private Const Made_up_code As String = "0123456789ABCDEF"
    Private ReadOnly P As Program_fixture

    Public Sub New(tProgram As Program_fixture)
        P = tProgram : P.Reset()
    End Sub

    ''' <summary>Help › Enter Registration Code…, answered in the top prompt.</summary>
    Private Sub Enter_code_from_the_help_menu(tCode As String)
        P.Run(Sub() P.Main.EnterRegistrationCodeToolStripMenuItem.PerformClick())
        Assert.Equal("Enter registration code", uDialogue.Called_from)
        P.Answer_top_prompt(tCode)
    End Sub

    ''' <summary>
    ''' Register's refusals, counted in the program's log: the top prompt's Okay ends by resuming
    ''' start-up, whose "ready" replaces the refusal on the status line.
    ''' </summary>
    Private Function Refusals_logged() As Integer
        Return Regex.Matches(File.ReadAllText(uApp.Log_loc), "Sub-routine: Register\..*Step: Submitted registration code does not match").Count
    End Function

    <Fact>
    Public Sub Request_emails_the_submission_code_to_support()
        Dim tMaildir As String = Path.Combine(Environment.GetEnvironmentVariable("FINANCIER_TEST_MAILDIR"), "new")
        Dim tBefore As String() = Directory.GetFiles(tMaildir)

        Enter_code_from_the_help_menu("request")

        Dim tMail As String = File.ReadAllText(Directory.GetFiles(tMaildir).Except(tBefore).Single())
        Assert.Contains("Subject: Registration submission from tester@mail.example.", tMail)
        Assert.Contains("Machine name: " & uMachine.Name & ".", tMail)
        Assert.Contains("User: " & Environment.UserName & ".", tMail)
        Assert.Contains("Submision code: " & uReg.Code & ".", tMail)
        ' The code hides its text, which ends with the e-mail address.
        Assert.DoesNotContain(BitConverter.ToString(Text.Encoding.UTF8.GetBytes("tester@mail.example")).Replace("-", ""), uReg.Code)
        Assert.True(uReg.Code_sent)
        Assert.Equal(Date.Today, uReg.Trial_30_day_from_date)
    End Sub

    ''' <summary>
    ''' Help › Enter Registration Code… refuses a made-up code as Register does for the trial's day:
    ''' within the trial on the status line; after it by Register's prompt, whose Okay goes on.
    ''' </summary>
    <Theory>
    <InlineData(0, Nothing)>
    <InlineData(35, "Your 30 day trial ended 35 days ago.")>
    Public Sub A_made_up_code_from_the_help_menu_is_refused(tDays As Integer, tRefusal As String)
        Dim tRefusals As Integer = Refusals_logged()
        Try
            P.Run(Sub() uReg.Trial_30_day_from_date = Date.Today.AddDays(-tDays))
            Enter_code_from_the_help_menu(Made_up_code)
            Assert.False(uReg.Registered)
            If tRefusal Is Nothing Then
                Assert.Equal(tRefusals + 1, Refusals_logged())
            Else
                Assert.Equal("Register", uDialogue.Called_from)
                Assert.Contains(tRefusal, uDialogue.Prompt)
                P.Answer_top_prompt("")
                Assert.True(P.Read(Function() P.Main.top_split_container.Panel1Collapsed))
                Assert.Equal(0, uApp.Terminating)
            End If
        Finally
            P.Run(Sub() uReg.Trial_30_day_from_date = Date.Today)
        End Try
    End Sub

    ''' <summary>
    ''' Start-up's registration check on a trial begun tDays ago prompts for a code; a made-up code
    ''' is then refused quietly up to day 30, by a Critical prompt to day 40, and after that by
    ''' quitting.
    ''' </summary>
    <Theory>
    <InlineData(25, "Your 30 day trial has nearly expired.", Nothing)>
    <InlineData(35, "Your 30 day trial has expired.", "Your 30 day trial ended 35 days ago.")>
    <InlineData(45, "Your 30 day trial has expired.", "will now quit.")>
    Public Sub The_trial_prompt_and_refusal_follow_the_trial_start_date(tDays As Integer, tPrompt As String, tRefusal As String)
        Dim tMessage_reported As Boolean = uReg.Message_reported
        Try
            P.Run(Sub()
                      uReg.Trial_30_day_from_date = Date.Today.AddDays(-tDays)
                      uReg.Message_reported = False
                      uOp.Event_ = "frmMain_Load"
                      Registration()
                      uOp.Event_ = ""
                  End Sub)
            Assert.Contains(tPrompt, uDialogue.Prompt)
            Assert.Equal("Registration", uDialogue.Called_from)

            Dim tRefusals As Integer = Refusals_logged()
            P.Answer_top_prompt(Made_up_code)
            Assert.False(uReg.Registered)
            If tRefusal Is Nothing Then
                Assert.Equal(tRefusals + 1, Refusals_logged())
                Assert.False(uDialogue.Active)
                Assert.Equal(0, uApp.Terminating)
            Else
                Assert.Equal("Register", uDialogue.Called_from)
                Assert.Contains(tRefusal, uDialogue.Prompt)
                Assert.Equal(If(tDays > 40, 1, 0), uApp.Terminating)
            End If
        Finally
            ' Okay would close the program once it is terminating; the shared program stays.
            P.Run(Sub()
                      uApp.Terminating = 0
                      uReg.Trial_30_day_from_date = Date.Today
                  End Sub)
            If uDialogue.Active Then P.Answer_top_prompt("")
            uReg.Message_reported = tMessage_reported
        End Try
    End Sub
End Class
