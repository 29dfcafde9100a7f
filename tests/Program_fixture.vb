Imports System.IO
Imports System.Windows.Forms
Imports Financier

''' <summary>
''' Starts the program once for all tests, as its start script and a new user do: a fresh profile
''' folder, the Resources folder installed where the program looks for it, the main window run on
''' its own UI thread (its Load runs start-up), and the registration prompt of a new user answered.
''' Tests act on the program through Run, on that thread, as the program's own handlers do.
''' </summary>
Public Class Program_fixture
    Implements IDisposable

    Private ReadOnly mUi As Threading.Thread
    Private mContext As ApplicationContext
    Public ReadOnly Profile As String = Path.Combine(Path.GetTempPath(), "financier-test-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Start_sequence_reached As Integer
    Public ReadOnly Start_status As String
    Public Main As frmMain
    ' Where the program looks for its Resources under Mono (start.sh installs them there too).
    Private Const Resources As String = "/GalnoTor Systems/Resources"
    Private ReadOnly Resources_found As String = Path.Combine(Profile, "Resources found")

    Public Sub New()
        Directory.CreateDirectory(Profile)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Profile)
        Environment.SetEnvironmentVariable("APPDATA", Profile)
        Environment.SetEnvironmentVariable("USERPROFILE", Profile)
        Environment.SetEnvironmentVariable("USERNAME", "tester")
        Environment.SetEnvironmentVariable("COMPUTERNAME", "testpc")
        ' Installed afresh each run: the structure check writes to the template database there.
        ' What the machine had installed is kept and put back when the tests end (Dispose).
        If Directory.Exists(Resources) Then Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(Resources, Resources_found)
        Directory.CreateDirectory(Resources)
        For Each f As String In Directory.GetFiles(Path.Combine(Repo_root, "src/bin/Debug/net48/Resources"))
            File.Copy(f, Path.Combine(Resources, Path.GetFileName(f)), True)
        Next

        mUi = New Threading.Thread(Sub()
                                       Main = Global.Financier.My.MyProject.Forms.frmMain
                                       mContext = New ApplicationContext(Main)
                                       Application.Run(mContext)
                                   End Sub)
        mUi.SetApartmentState(Threading.ApartmentState.STA)
        mUi.IsBackground = True
        mUi.Start()
        ' A new user is asked for an e-mail address to register with.
        Wait_until(Function() uDialogue.Active)
        ' Mono takes the form's thread only once its handle is made, after the Load has run: until
        ' then Invoke runs the action on the calling thread, beside the Load still running.
        Wait_until(Function() Main.InvokeRequired)
        Answer_top_prompt("tester@mail.example")
        ' Start-up resumed by a prompt ends with part 2 of the Load, stage 33.
        Wait_until(Function() (uApp.Startup_sequence >= 33 And Not uApp.Initialising) Or uApp.Terminating > 0)
        Start_sequence_reached = uApp.Startup_sequence
        ' The status line says Ready once the last stages (greeting, sound) are through.
        Wait_until(Function() Read(Function() Main.ToolStripStatusLabel1.Text).ToLower.Contains("ready") Or uApp.Terminating > 0, 10)
        Start_status = Read(Function() Main.ToolStripStatusLabel1.Text)
    End Sub

    ''' <summary>
    ''' Ends the program's message loop without closing its window: closing ends the process (End,
    ''' in frmMain_FormClosing), and the test run with it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If mUi.IsAlive Then Main.BeginInvoke(Sub() mContext.ExitThread())
        mUi.Join(TimeSpan.FromSeconds(30))
        ' The machine's Resources as the tests found them: none, or what was installed.
        Directory.Delete(Resources, True)
        If Directory.Exists(Resources_found) Then Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(Resources_found, Resources)
    End Sub

    Public Shared ReadOnly Property Repo_root As String
        Get
            Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            Do Until File.Exists(Path.Combine(d.FullName, "test.sh"))
                d = d.Parent
            Loop
            Return d.FullName
        End Get
    End Property

    ''' <summary>
    ''' Clears what an earlier test left, through the program's own routines: errors and the
    ''' termination count (Error_clear with initialise, whose count of 20 ends the program as a
    ''' probable infinite loop) and an open top prompt.
    ''' </summary>
    Public Sub Reset()
        Run(Sub()
                Error_clear(New udtLocals, True)
                If uDialogue.Active Then Dialogue_clear()
                uOp.Event_ = ""
            End Sub)
    End Sub

    ''' <summary>Runs the action on the program's UI thread and waits for it.</summary>
    Public Sub Run(tAction As Action)
        Main.Invoke(tAction)
    End Sub

    ''' <summary>Reads a value on the program's UI thread.</summary>
    Public Function Read(Of T)(tValue As Func(Of T)) As T
        Return CType(Main.Invoke(tValue), T)
    End Function

    ''' <summary>Types into the top prompt and presses its Okay, as a user does.</summary>
    Public Sub Answer_top_prompt(tText As String)
        Run(Sub() Main.Top_dialogue_txtResponse.Text = tText)
        Run(Sub() Main.Top_dialogue_okay_button.PerformClick())
    End Sub

    ''' <summary>
    ''' Starts on the UI thread an action that raises the modal frmDialogue, answers it as a user
    ''' does (types tText into its text box when given, presses the button whose caption is tButton,
    ''' e.g. "Yes", "No", "Okay", "Cancel") and waits for the action to finish. The modal loop still
    ''' serves Invoke, so the dialogue is read and answered through Run.
    ''' </summary>
    Public Sub Answer_dialogue(tAction As Action, tButton As String, Optional tText As String = Nothing)
        Dim tDone As IAsyncResult = Main.BeginInvoke(tAction)
        Dim tDialogue As frmDialogue = Nothing
        Wait_until(Function()
                       tDialogue = Read(Function() Application.OpenForms.OfType(Of frmDialogue)().FirstOrDefault(Function(f) f.Visible))
                       Return tDialogue IsNot Nothing Or tDone.IsCompleted
                   End Function)
        If tDialogue Is Nothing Then
            Main.EndInvoke(tDone)
            Throw New InvalidOperationException("The action raised no dialogue.")
        End If
        Run(Sub()
                If tText IsNot Nothing Then tDialogue.txtDialogue_response.Text = tText
                Dim tPress As Button = {tDialogue.btnDialogue_okay_button, tDialogue.btnDialogue_cancel_button}.
                    First(Function(b) b.Visible And b.Text.Replace("&", "") = tButton)
                tPress.PerformClick()
            End Sub)
        Main.EndInvoke(tDone)
    End Sub

    ''' <summary>
    ''' Presses the first-run wizard through to Start, as a new user does: Next to step 7, an
    ''' account of the user's own added there ("Everyday account"; with the sample account alone,
    ''' Start turns the wizard on again), then Next until Start, and Start. Next is clicked as a user
    ''' does, the focus moving to it first (the balance box's LostFocus then runs before the step).
    ''' </summary>
    Public Sub Past_the_wizard()
        If Not Read(Function() uUser.First_run_wizard Or Not uUser.First_run_wizard_completed) Then Exit Sub
        Run(Sub()
                Main.FirstRunWizardToolStripMenuItem.PerformClick()
                Do While uUser.First_run_wizard_step < 7 And uApp.Terminating = 0
                    Main.btnFirst_run_next.Select() : Main.btnFirst_run_next.PerformClick()
                Loop
            End Sub)
        Add_account("Everyday account")
        Run(Sub()
                Do While uUser.First_run_wizard And uUser.First_run_wizard_step < 11 And uApp.Terminating = 0
                    Main.btnFirst_run_next.Select() : Main.btnFirst_run_next.PerformClick()
                Loop
            End Sub)
    End Sub

    ''' <summary>
    ''' Chooses "Add bank account" in the Set-Asides account list, which has the focus as the user
    ''' clicks it, and types the name into the prompt.
    ''' </summary>
    Public Sub Add_account(tName As String)
        Run(Sub() Main.cboSas_bank_accounts.Select())
        Answer_dialogue(Sub() Main.cboSas_bank_accounts.SelectedItem = "Add bank account", "Okay", tName)
    End Sub

    Public Shared Sub Wait_until(tCondition As Func(Of Boolean), Optional tSeconds As Integer = 60)
        Dim tEnd As Date = Now.AddSeconds(tSeconds)
        Do Until tCondition() Or Now > tEnd
            Threading.Thread.Sleep(50)
        Loop
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class Program_collection
    Implements ICollectionFixture(Of Program_fixture)
End Class
