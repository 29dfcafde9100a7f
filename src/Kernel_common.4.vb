' Runs first-time setup checks that create the program's folder tree and restore missing resource
' files, and emails a support message with zipped application data attached. Each routine follows
' the same pattern. A local udtLocals record tracks the current step, the error count and a
' three-state success value. Shared globals (uOp, uApp, uError, uMachine, uUser and the folder
' record) carry paths and outcomes between calls. An epilogue runs Error_process, Success_check
' and Log_write, then copies the result into uOp.Success for the caller. The two first-run
' routines call First_run themselves when the completion date still holds its cleared value and
' First_run is not the caller, and both can switch to a per-user folder and call themselves again
' when the shared location cannot be written.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Data.SqlClient
Imports System.DirectoryServices.AccountManagement
Imports System.IO
Imports System.IO.Compression
Imports System.Management
Imports System.Net.Mail
Imports System.Net.Mime.MediaTypeNames
Imports System.Security.Cryptography
Imports System.Security.Principal
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.SqlServer.Server
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32

Partial Module Kernel_common

#Region "First run"

    ''' <summary>
    ''' Checks the profile, appdata, program, resources and short-name folders in that order, plus
    ''' programme data on template, development or testing setups, creating any that Dir reports
    ''' missing. tChanged is set True when a folder is created. Dir and MkDir errors go to the
    ''' handler at L3, which either resumes at the next check or moves program files into the
    ''' profile folder and repeats the whole sub.
    ''' </summary>
    Private Sub First_run_make_folders(ByRef tChanged As Boolean)

        'Purpose: Make the appdata and profile folders.
        'Called from First run

        Dim tProfile_path As String = "Profile_path"
        ' These labels double as keys, because the error handler finds which folder failed by
        ' searching Step_ for them, so each must stay distinct and none may contain another.
        Dim tAppdata_path As String = "Appdata_path"
        Dim tProg_file_path As String = "Prog_file_path"
        Dim tResources As String = "Resources"
        Dim tName_short As String = "Name short"
        ' Stays empty except on template, development or testing setups, where it is set just
        ' below and used only by the programme data check.
        Dim tProgramme_data As String = ""
        Dim tPath As udtFile = Nothing
        Dim tBlChanged_temp As Boolean = False
        Dim tLocals As udtLocals = Nothing

        'Initialize local error handling.
        tLocals.Subr = "First run make folders"

        'Set up structures.

        'Dev/test machines only have the below 'Programme Data' folder identified.
        If uApp.Internal_name = "Template" Or uMachine.Development_machine Or uMachine.Testing_machine Then tProgramme_data = "Programme Data"

        'Prevent an endless loop, by identifying that first_run has not already been run. (The error hanlder calls first_run, and first_run calls this function.)
        tLocals.Step_ = "Check if First run has been run this session"
        ' Skipped when First_run itself is the caller; otherwise, while the completion date still
        ' holds the cleared sentinel, First_run runs before any folder is checked.
        If uOp.Called_from <> "First run" Then
            If uApp.First_run_completed_date = #1/1/1904# Then 'istrue. So this is the first run after being cleared.
                'Run first run.
                tLocals.Step_ = "Call First run"
                First_run()
                ' First_run's outcome is read from the shared uOp fields: an empty Event_, a False
                ' Success or a termination in progress counts as failure, which is recorded, but
                ' the folder checks still run.
                If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then
                    Stop
                    tLocals.Error_count += 1
                    tLocals.Error_description = tLocals.Step_ & " failed."
                    tLocals.Status = enumStatus.Failed
                    tLocals.Success = enumBoolean_extended.False_
                Else
                    tLocals.Success = enumBoolean_extended.True_
                    ' On success the folder checks are skipped entirely and L5 reports success
                    ' straight away.
                    GoTo L5
                End If
                'Clear passed variables.
                uOp.Success = False
            End If
        End If
        'Exiting First Run sub - back to this sub.
        uOp.Subr = tLocals.Subr

        frmMain.Statuslabel1_set(tLocals.Subr & ": check folder structure...", False)
        frmMain.txtDiagnostic_result_append(tLocals.Subr & ": check folder structure..." & vbNewLine)

        ' The error handler is armed only from here, so a failure inside the First_run guard above
        ' is not caught by L3.
        On Error GoTo L3

        'Profile folder.
        uOp.Called_from = tLocals.Subr

        ' Counts this sub as one step in the progress bar total.
        uApp.Progressbar_steps_total += 1

        tLocals.Step_ = "Check " & tProfile_path
        tPath.File_path = uOBTELIO.Profile_path
        frmMain.txtDiagnostic_result_append(tLocals.Subr & ": check " & tProfile_path & ", " & tPath.File_path & ".")
        ' Dir with the Directory attribute returns an empty string for an absent folder; a MkDir
        ' failure raises a runtime error that jumps to L3.
        If Dir(tPath.File_path, FileAttribute.Directory) = "" Then 'folder is missing.
            'istrue.
            'Create home folder.
            tLocals.Step_ = "Create " & tProfile_path
            Call MkDir(tPath.File_path)
            ' Only the profile check consults the shared uError record before flagging a change;
            ' the later checks set tChanged right after MkDir.
            If uError.Number = 0 Then
                tChanged = True
                tBlChanged_temp = True
            End If
            uError.Extra = "Path created: " & tPath.File_path & "."
        End If
        frmMain.txtDiagnostic_result_append(" Passed." & vbNewLine)

' Resume target after an access or path error in the profile step, so the appdata check still
' runs.
L0:
        'Appdata folder.
        tLocals.Step_ = "Check " & tAppdata_path
        tPath.File_path = uApp.Appdata_path

        frmMain.txtDiagnostic_result_append(tLocals.Subr & ": check " & tAppdata_path & ", " & tPath.File_path & ".")
        If Dir(tPath.File_path, FileAttribute.Directory) = "" Then 'folder is missing.
            'istrue.
            'Create home folder.
            tLocals.Step_ = "Create " & tAppdata_path
            Call MkDir(tPath.File_path)
            tChanged = True
            ' uOp.Subr was set to this sub's name above. While it is set, the creation is logged
            ' as a success and the step result goes back to Null_, so one logged step does not
            ' decide the final outcome. If it is empty, the remaining checks are skipped and
            ' control jumps to the epilogue.
            If uOp.Subr <> "" Then
                tLocals.Success = enumBoolean_extended.True_
                uError.Extra = "Path created: " & tPath.File_path & "."
                Log_write(tLocals, 0, False)
                uOp.Subr = tLocals.Subr
                ' Cleared after logging so the next reading of uOp.Success reflects only the next
                ' call.
                uOp.Success = False
                tLocals.Success = enumBoolean_extended.Null_
            Else
                GoTo gExit_sub
            End If
        End If
        frmMain.txtDiagnostic_result_append(" Passed." & vbNewLine)


' Resume target after an appdata error, so the program folder check still runs.
L1:
        'Prog file.
        tLocals.Step_ = "Check " & tProg_file_path
        tPath.File_path = uOBTELIO.Prog_file_path
        frmMain.txtDiagnostic_result_append(tLocals.Subr & ": check " & tProg_file_path & ", " & tPath.File_path & ".")
        If Dir(tPath.File_path, FileAttribute.Directory) = "" Then 'folder is missing.
            ' Prog files folder
            'istrue.
            'Create program files folder.
            tLocals.Step_ = "Create " & tProg_file_path
            Call MkDir(uOBTELIO.Prog_file_path)
            tChanged = True
            If uOp.Subr <> "" Then
                If uError.Number = 0 Then
                    'No error encountered.
                    tLocals.Success = enumBoolean_extended.True_
                    uError.Extra = "Path created: " & tPath.File_path & "."
                    Log_write(tLocals, 0, False)
                    uOp.Subr = tLocals.Subr
                    tLocals.Success = enumBoolean_extended.Null_
                Else
                    ' Fallback branch. After the user acknowledges the message with OK, program
                    ' files are redirected to the profile folder and this sub calls itself so the
                    ' remaining folders are built under that path. Any other dialogue result
                    ' counts as a failure and jumps to L2.
                    If tLocals.Step_ = "Fail" Then
                        tLocals.Msg = uApp.App_name & " cannot be installed for all users due to a permissions error."
                        tLocals.Msg = tLocals.Msg & "If you want " & uApp.App_name & " to be installed for all users, please contact your systems administrator, to elevate your permissions."
                        tLocals.Msg = tLocals.Msg & "The " & uApp.App_name & " Installer will continue, and install " & uApp.App_name & " for you only."
                        uDialogue.Dialogue_result = Msgbox_OBTELIO(tLocals.Msg, enumAlert_types.Information, enumDialogue_types.Okay_only, frmMain.tabHome, enumDialogue_position.Top_left)
                        If uDialogue.Dialogue_result = DialogResult.OK Then
                            'All good.
                            uOBTELIO.Prog_file_path = uOBTELIO.Profile_path
                            tLocals.Step_ = "Call First run make folders"
                            ' The nested call empties uOp.Subr at its L5, so it is restored
                            ' straight after.
                            First_run_make_folders(tChanged)
                            uOp.Subr = tLocals.Subr
                            ' The nested run's outcome comes back through uOp.Success, which is
                            ' then cleared for the next reader.
                            If uOp.Success = False Then
                                Stop
                                tLocals.Error_count += 1
                                tLocals.Error_description = tLocals.Step_ & " failed."
                                tLocals.Success = enumBoolean_extended.False_
                                GoTo L2
                            Else
                                uOp.Success = False
                            End If
                        Else
                            'Meh.
                            Stop
                            tLocals.Error_count += 1
                            tLocals.Error_description = tLocals.Step_ & " failed."
                            tLocals.Success = enumBoolean_extended.False_
                            GoTo L2
                        End If

                    End If
                End If
            End If
        End If
        frmMain.txtDiagnostic_result_append(" Passed." & vbNewLine)

        'Resources folder.
        tLocals.Step_ = "Check " & tResources
        ' Same create-and-log pattern as the appdata check; an empty uOp.Subr skips straight to
        ' the epilogue.
        tPath.File_path = uOBTELIO.Resources_path
        frmMain.txtDiagnostic_result_append(tLocals.Subr & ": check " & tResources & ", " & tPath.File_path & ".")
        If Dir(tPath.File_path, FileAttribute.Directory) = "" Then 'folder is missing.
            'istrue.
            'Create Resources folder.
            tLocals.Step_ = "Create " & tResources
            Call MkDir(tPath.File_path)
            tChanged = True
            If uOp.Subr <> "" Then
                tLocals.Success = enumBoolean_extended.True_
                uError.Extra = "Path created: " & tPath.File_path & "."
                Log_write(tLocals, 0, False)
                uOp.Subr = tLocals.Subr
                uOp.Success = False
                tLocals.Success = enumBoolean_extended.Null_
            Else
                GoTo gExit_sub
            End If
        End If
        frmMain.txtDiagnostic_result_append(" Passed." & vbNewLine)

        'Company name. Replacing the full company name with the short company name.
        tLocals.Step_ = "Check " & tName_short
        ' Built from Prog_file_path, so after a fallback to the profile folder this folder is
        ' created under the profile path too.
        tPath.File_path = uOBTELIO.Prog_file_path & "\" & uApp.Name_short
        frmMain.txtDiagnostic_result_append(tLocals.Subr & ": check " & tName_short & ", " & tPath.File_path & ".")
        If Dir(tPath.File_path, FileAttribute.Directory) = "" Then 'folder is missing.
            'istrue.
            'Create Name short folder.
            tLocals.Step_ = "Create " & tName_short
            Call MkDir(tPath.File_path)
            tChanged = True
            If uOp.Subr <> "" Then
                tLocals.Success = enumBoolean_extended.True_
                uError.Extra = "Path created: " & tPath.File_path & "."
                Log_write(tLocals, 0, False)
                uOp.Subr = tLocals.Subr
                uOp.Success = False
                tLocals.Success = enumBoolean_extended.Null_
            Else
                GoTo gExit_sub
            End If
        End If
        frmMain.txtDiagnostic_result_append(" Passed." & vbNewLine)

        'Programme data folder.
        'Manditory for dev machines.
        If uApp.Internal_name = "Template" Or uMachine.Development_machine Or uMachine.Testing_machine Then
            tLocals.Step_ = "Check " & tProgramme_data
            tPath.File_path = uOBTELIO.ProgrammeData
            frmMain.txtDiagnostic_result_append(tLocals.Subr & ": check " & tProgramme_data & ", " & tPath.File_path & ".")
            If Dir(tPath.File_path, FileAttribute.Directory) = "" Then 'folder is missing.
                Stop
                'istrue.
                'Create Programme data folder.
                tLocals.Step_ = "Create " & tProgramme_data
                Call MkDir(tPath.File_path)
                tChanged = True
                If uOp.Subr <> "" Then
                    tLocals.Success = enumBoolean_extended.True_
                    uError.Extra = "Path created: " & tPath.File_path & "."
                    Log_write(tLocals, 0, False)
                    uOp.Subr = tLocals.Subr
                    uOp.Success = False
                    tLocals.Success = enumBoolean_extended.Null_
                Else
                    GoTo gExit_sub
                End If
            End If
            frmMain.txtDiagnostic_result_append(" Passed." & vbNewLine)
        End If

' Normal flow reaches here after the last check and then falls into L3, where Err.Number is 0, so
' the handler is skipped.
L2:
        Call Error_process(tLocals)
L3:
        If Err.Number <> 0 Then
            ' The Select reads tLocals.Error_number after Error_captured has run with False, and
            ' the error is acted on only while the application is not terminating.
            Error_captured(tLocals, False)
            If uApp.Terminating = 0 Then
                Select Case tLocals.Error_number
                    Case 5, 75 '5: Invalid procedure call or argument "dir". 75: Path/File access error.

                        ' InStr matches both the Check and Create step texts. For example, error
                        ' 75 while Step_ is "Create Profile_path" clears the error and resumes at
                        ' L0, the appdata check.
                        If InStr(tLocals.Step_, tProfile_path) > 0 Then
                            Stop
                            Call Error_clear(tLocals, False)
                            tLocals.Success = enumBoolean_extended.False_
                            Resume L0
                        End If

                        ' An appdata failure resumes at L1; the program, resources and short-name
                        ' steps are handled below.
                        If InStr(tLocals.Step_, tAppdata_path) > 0 Then
                            Stop
                            Call Error_clear(tLocals, False)
                            tLocals.Success = enumBoolean_extended.False_
                            Resume L1
                        End If

                        ' On an access or path error in the program, resources or short-name step,
                        ' program files are moved to the profile folder and the whole sub runs
                        ' again. This happens from inside the error handler, with no Resume.
                        ' Once the program path is already the profile folder, the error is
                        ' displayed instead.
                        If uOBTELIO.Prog_file_path <> uOBTELIO.Profile_path AndAlso (InStr(tLocals.Step_, tProg_file_path) > 0 Or InStr(tLocals.Step_, tResources) > 0 Or InStr(tLocals.Step_, tName_short) > 0) Then
                            'No specific action.
                            uError.Number = Nothing
                            frmMain.Statuslabel1_set(uError.Description, System.Drawing.Color.Red, System.Drawing.FontStyle.Regular)
                            uOp.Subr = tLocals.Subr
                            uOBTELIO.Prog_file_path = uOBTELIO.Profile_path
                            Call Error_clear(tLocals, False)
                            ' The nested call starts again from the top of this sub; when it
                            ' returns, control leaves the Select and falls through to gExit_sub
                            ' for this call's own logging.
                            Call First_run_make_folders(tChanged)
                            ' Resetting the error count keeps this outer call from reporting the
                            ' error the nested run worked around.
                            tLocals.Error_count = Nothing
                        Else
                            Error_captured(tLocals, True)
                            Call Error_display(tLocals)
                        End If

                    ' Any other error number is captured and displayed with no retry.
                    Case Else
                        Error_captured(tLocals, True)
                        Call Error_display(tLocals)
                End Select
            End If
        End If

gExit_sub:

        ' Every exit except the early success path passes through here, so the outcome is always
        ' checked and logged.
        Success_check(tLocals, True)

        Log_write(tLocals, 0, False)

        uOp.Success = False

        uOp.Subr = tLocals.Subr 'Passback to the original calling sub.
        'Output run stats.
        frmMain.txtDiagnostic_result_append(tLocals.Subr & " completion." & vbNewLine)

        'Terminate
L5:
        ' Only True_ maps to success, so Null_ and False_ both report failure to the caller.
        uOp.Subr = ""

        If tLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

    ''' <summary>
    ''' Walks uApp.Resources and checks that each named file exists in the resources folder. On
    ''' development and testing machines a missing file is copied from a shared source. Otherwise,
    ''' or when no source exists, the user is told to reinstall and the check stops. tChanged is set
    ''' True when a file is copied.
    ''' </summary>
    Private Sub First_run_check_resources(ByRef tChanged As Boolean)

        'Purpose: Check for the Resources folder contents, and resources itself.
        'Register resource changes in the Resources array in Declarations - _Constants, Counters and Declare User.
        'Called from First_run()

        Dim tCount As Int32 = 0

        Dim tPath As udtFile = Nothing
        Dim tLocals As udtLocals = Nothing

        'Initialize local error handling.
        tLocals.Subr = "First run check resources"
        ' Continue_ is set True_ here and nothing in this sub changes it, so the GoTo gExit_sub
        ' branches it guards are not taken; failures are recorded and the loop carries on.
        tLocals.Continue_ = enumBoolean_extended.True_

        'Set up structures.

        'Prevent an endless loop, by identifying that first_run has not already been run. (The error hanlder calls first_run, and first_run calls this function.)
        If uOp.Called_from <> "First run" Then
            ' Same First_run guard as in the folder check: it runs only when First_run is not the
            ' caller and the completion date is still cleared.
            If uApp.First_run_completed_date = #1/1/1904# Then 'istrue. So this is the first run after being cleared.
                Stop
                'Run first run.
                tLocals.Step_ = "Call First run"
                First_run()
                If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then
                    Stop
                    tLocals.Error_count += 1
                    tLocals.Error_description = tLocals.Step_ & " failed."
                    tLocals.Status = enumStatus.Failed
                    tLocals.Success = enumBoolean_extended.False_
                    If tLocals.Continue_ <> enumBoolean_extended.True_ Then
                        GoTo gExit_sub
                    End If

                Else
                    tLocals.Success = enumBoolean_extended.True_
                    ' On success the resource loop and logging are skipped; gExit_function only
                    ' passes True_ back through uOp.Success.
                    GoTo gExit_function
                End If
                'Clear passed variables.
                uOp.Success = False
            End If
        End If
        'Exiting First Run sub - back to this sub.

        uOp.Subr = tLocals.Subr

        'Start analysing the Resources folder.
        tLocals.Step_ = "Check resources"
        frmMain.txtDiagnostic_result_append(tLocals.Subr & "." & vbNewLine)

        ' Every entry, empty ones included, advances the progress bar once at the bottom of the
        ' loop.
        For tCount = 0 To uApp.Resources.Length - 1

            tPath.File_name = uApp.Resources(tCount)
            tPath.Copy_source = ""
            tPath.Copy_destination = ""
            tPath.File_full_name = ""
            If tPath.File_name <> "" Then
                'Check the resources.
                tLocals.Step_ = "Check " & tPath.File_name
                ' tCount is zero-based but the total is the array length, so with three entries
                ' the lines read 0 of 3, 1 of 3 and 2 of 3.
                frmMain.txtDiagnostic_result_append(tLocals.Subr & ": check resource " & tCount & " of " & uApp.Resources.GetLength(0) & ": " & tPath.File_name & ".")

                tPath.File_full_name = uOBTELIO.Resources_path & "\" & tPath.File_name
                ' FileAttribute.Normal makes Dir look for an ordinary file; an empty result means
                ' the resource is absent.
                If Dir(tPath.File_full_name, FileAttribute.Normal) = "" Then
                    Dim tBlResource_missing As Boolean = False
                    'Resource missing.

                    frmMain.txtDiagnostic_result_append(" not found. Attempting to replace it." & vbNewLine)

                    tLocals.Success = enumBoolean_extended.Null_
                    ' Only development and testing machines try to restore a file; on a testing
                    ' machine the source under the user's documents folder replaces the
                    ' development path.
                    If uMachine.Development_machine Or uMachine.Testing_machine Then
                        'Replace missing Development file.
                        'Attempt to find the missing file.
                        tPath.Copy_source = uOBTELIO.Development_path & "\Dept 11A-2, Application development\0 Programme files shared\Resources\" & tPath.File_name
                        If uMachine.Testing_machine Then tPath.Copy_source = uUser.My_dox & "\Dept 11A-2, Application development\0 Programme files shared\Resources\" & tPath.File_name
                        If tPath.Copy_source = "" Or Dir(tPath.Copy_source, FileAttribute.Normal) = "" Then
                            'Source resource is not available.
                            tBlResource_missing = True
                        Else
                            'Copy if the resource exists.
                            tPath.Copy_destination = uOBTELIO.Resources_path & "\" & tPath.File_name
                            ' The destination is checked again just before copying, so a file that
                            ' has appeared meanwhile is not overwritten.
                            If Dir(tPath.Copy_destination, FileAttribute.Normal) = "" Then
                                Try
                                    FileCopy(tPath.Copy_source, tPath.Copy_destination)
                                    tChanged = True
                                Catch ex As Exception
                                    ' If the copy already targets the per-user resources folder
                                    ' there is nowhere left to fall back to, so the failure is
                                    ' recorded.
                                    If uOBTELIO.Resources_path = uUser.Resources_path Then
                                        tLocals.Error_description = ex.Message
                                        tLocals.Error_count += 1
                                        tLocals.Error_description = tLocals.Step_ & " failed."
                                        tLocals.Success = enumBoolean_extended.False_
                                        If tLocals.Continue_ <> enumBoolean_extended.True_ Then
                                            GoTo gExit_sub
                                        End If

                                    Else
                                        ' Access denial is detected from the exception message
                                        ' text. The resources folder then switches to the per-user
                                        ' one, created if absent, and the whole check restarts
                                        ' there from the first entry. Exit For leaves this run's
                                        ' loop, so its missing-file message is not shown.
                                        If InStr(ex.Message, "Access to the path") > 0 And InStr(ex.Message, "is denied") > 0 Then
                                            uOBTELIO.Resources_path = uUser.Resources_path
                                            If Dir(uOBTELIO.Resources_path, FileAttribute.Directory) = "" Then MkDir(uOBTELIO.Resources_path)
                                            Call First_run_check_resources(tChanged)
                                            Exit For
                                        End If
                                    End If
                                End Try
                            End If
                        End If
                    Else
                        tBlResource_missing = True
                    End If

                    ' Re-checks the full name computed before the copy, so a successful copy
                    ' passes. Any file that cannot be recovered shows one critical message and
                    ' ends the loop, leaving later resources unchecked; on other machines every
                    ' missing file ends here.
                    If tBlResource_missing Or Dir(tPath.File_full_name, FileAttribute.Normal) = "" Then
                        tLocals.Msg = "A required file is missing, " & Replace(tLocals.Step_, "Check ", "") & "." & vbNewLine
                        tLocals.Msg = tLocals.Msg & "Please re-install " & uApp.App_name & "."
                        Msgbox_OBTELIO_top(tLocals.Msg, enumAlert_types.Critical, enumDialogue_types.Okay_only, tLocals.Subr)
                        Exit For
                    End If
                Else
                    frmMain.txtDiagnostic_result_append(" Passed." & vbNewLine)
                End If
            End If
            frmMain.ToolStripProgressBar1_set(True)
        Next

        'Output run stats.
        frmMain.txtDiagnostic_result_append(tLocals.Subr & " completion." & vbNewLine)


gExit_sub:

        ' Reached by normal completion and by gExit_sub jumps alike; the outcome is processed,
        ' logged and then reported through uOp.Success.
        Call Error_process(tLocals)

        Success_check(tLocals, True)

        Log_write(tLocals, 0, False)

        uOp.Success = False

gExit_function:
        uOp.Subr = ""

        If tLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

#End Region

#Region "Email the appdata zip file"

    ''' <summary>
    ''' Builds and sends a support email describing this machine, user and paths, with a zip made
    ''' from the profile folder attached, and deletes the zip after a successful send. The
    ''' environment dump and error log are generated first if their files are missing.
    ''' </summary>
    Public Sub Appdata_email()

        'Purpose: Email the appdata zip file
        Dim tEmail_message As udtEmail_message = Nothing
        Dim tLocals As udtLocals = Nothing

        'Initialize local error handling.
        tLocals.Subr = "Email the appdata zip file"

        'Set up structures.

        'Subroutine initialization.
        uOp.Called_from = tLocals.Subr

        tLocals.Step_ = "Email appdata"

        frmMain.Statuslabel1_set(tLocals.Step_ & "...", False)

        ' An empty Dir result means the dump file is absent. The dump call is told whether an
        ' error description is currently recorded; its outcome is not checked, and uOp.Success is
        ' just cleared.
        If Dir(uMachine.Environment_dump_loc) = "" Then
            'File does not exist.
            tLocals.Step_ = "Call Environment dump"
            Environment_dump(uError.Description <> "")
            uOp.Success = False
        End If

        If Dir(uApp.Error_log_loc) = "" Then
            'File does not exist.
            tLocals.Step_ = "Call Error write mega"
            Error_write_mega(tLocals, "", "")

            uOp.Success = False
        End If

        tLocals.Step_ = "Set tEmail_message"
        ' The recipient comes from the shared support address.
        tEmail_message.Recipient_address = uOBTELIO.Support_email

        'subject
        tEmail_message.Subject = "Application data zip file submission."
        ' A message in the shared uError record switches the subject to an error report naming the
        ' application and machine.
        If uError.Message <> "" Then tEmail_message.Subject = "Error detected in " & uApp.App_name & " on " & uMachine.Name & "."

        'body
        tEmail_message.Body = "Machine name: '" & Environ("COMPUTERNAME") & "'." & vbCr
        ' Each body line ends with vbCr alone; machine and user names come from environment
        ' variables, and paths come from the shared records.
        tEmail_message.Body = tEmail_message.Body & "Operating system: '" & Environment.OSVersion.VersionString & "'." & vbCr
        tEmail_message.Body = tEmail_message.Body & "Application: '" & uApp.App_name & "'." & vbCr
        tEmail_message.Body = tEmail_message.Body & "uOBTELIO.Prog_file_path: '" & uOBTELIO.Prog_file_path & "'." & vbCr
        tEmail_message.Body = tEmail_message.Body & "User name: '" & Environ("UserName") & "'." & vbCr
        tEmail_message.Body = tEmail_message.Body & "uUser.Profile_path: '" & uUser.Profile_path & "'." & vbCr
        tEmail_message.Body = tEmail_message.Body & "uUser.Ap_data_path: '" & uUser.Appdata_path & "'." & vbCr
        If uError.Message <> "" Then tEmail_message.Body = tEmail_message.Body & "Error: " & uError.Message & vbCr
        'Is there an existing zip file?
        tEmail_message.Attachment_loc = Compression_fn(uOBTELIO.Profile_path, False) 'make zip using the old appdata zip file.

        'Send email as 1 message.
        tLocals.Step_ = "Call Email smtp send"
        ' The attachment path from Compression_fn can be empty, and the message is sent either
        ' way. The outcome is read from uOp and from the structure's Sent field afterwards.
        Call Email_smtp_send(tEmail_message)

        'Handle outcome.
        If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then
            Stop
            tLocals.Error_count += 1
            tLocals.Error_description = tLocals.Step_ & " failed."
            tLocals.Status = enumStatus.Failed
            tLocals.Success = enumBoolean_extended.False_
        Else
            ' Only a sent message marks the last error as reported and, the first time, records
            ' that appdata was emailed and flags user preferences as changed.
            If tEmail_message.Sent = True Then
                If uError.Last_error_sub <> "" Then uError.Reported = True 'Dev machine auto report. This shuts it up.
                If uApp.Appdata_emailed = False Then
                    uApp.Appdata_emailed = True
                    uUser.Preferences_changed = True
                End If
            End If
            'Clear passed variables.
            uOp.Success = False

            ' Delete the zip file, only if the appdata was attached ok.
            If tEmail_message.Attachment_loc = "" Then
                tLocals.Step_ = "Can happen if the developer has the database open, creating a lock file"
            Else
                ' A failed delete is kept only in tLocals.Msg and does not make the sub fail.
                tLocals.Step_ = "Kill attachment"
                Try
                    Kill(tEmail_message.Attachment_loc)
                Catch ex As Exception
                    tLocals.Msg = ex.Message
                End Try
            End If
        End If

        ' Epilogue: uOp.Subr is cleared and only a True_ result reports success to the caller.
        Call Error_process(tLocals)

        Success_check(tLocals, True)

        Log_write(tLocals, 0, False)

        uOp.Success = False

        uOp.Subr = ""
        If tLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub
#End Region

End Module
