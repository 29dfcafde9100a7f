' Shuts the application down by running the End game sequence on the shared uOp, uApp, uDialogue,
' uUser and uError state. It logs the start, then does nothing further if an earlier step left a
' failure behind. Otherwise it sets the shutdown flags and calls Kernel.End_game_local. It then
' writes preferences, logs the session end and shows a farewell. Last, it calls Application.Exit
' and may End the process. Both the failure path and the normal path finish at Exit_sub with error
' processing and a success check.
Option Strict On
Option Explicit On
Option Infer Off

Imports Microsoft.VisualBasic.ApplicationServices

Partial Module Kernel_common
#Region "Public subroutines: 4"

    Public Sub End_game()
#Region "Declarations: 2"
        Dim locals As New udtLocals
        Dim uop_caller As String
#End Region

        uop_caller = uOp.Called_from
        locals.Subr = "End game"

        If uOp.Called_from = "" Then
            uOp.Called_from = locals.Subr
        End If

        locals.Status = enumStatus.Initiation
        Log_write(locals, 0, False)

        uOp.Subr = locals.Subr

        ' Any leftover error, missing event or unset success flag means no shutdown steps run;
        ' control falls through to Exit_sub.
        If locals.Error_count > 0 Or uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Then
            Stop
            locals.Error_count += 1

            locals.Error_description = locals.Step_ & " failed."

            locals.Status = enumStatus.Failed
            locals.Success = enumBoolean_extended.False_
        Else
            uOp.Success = False
            locals.Status = enumStatus.Null_

            uApp.Shutdown = True
            ' Puts back the original caller, so the FormClosing/FormClosed test below sees the
            ' real caller and not "End game".
            uOp.Called_from = uop_caller
            My.Forms.frmMain.ToolStripProgressBar1_set(True)

            uApp.End_game = True

            ' When the form is already closing, the progress bar is not reset and no 11 extra
            ' steps are added.
            If uOp.Called_from = "frmMain_FormClosing" Or uOp.Called_from = "frmMain_FormClosed" Then
            Else
                uApp.Progressbar_step = 0
                uApp.Progressbar_steps_total += 11
            End If

            uApp.Progressbar_show = True
            My.Forms.frmMain.ToolStripProgressBar1_set(True)

            locals.Step_ = "End game local"
            Kernel.End_game_local()

            ' An open dialogue stops shutdown here, unless it came from the version check; this
            ' return skips Exit_sub.
            If uDialogue.Active And uDialogue.Called_from <> "Version check" Then
                Exit Sub
            End If

            uOp.Success = False
            uOp.Subr = locals.Subr
            My.Forms.frmMain.ToolStripProgressBar1_set(True)

            ' After a version check, preferences are not written.
            If uDialogue.Called_from <> "Version check" Then
                locals.Step_ = "Preferences write"
                uUser.Preferences_changed = True
                Preferences_write()

                uOp.Subr = locals.Subr

                If uOp.Event_ = "" Or locals.Error_count > 0 Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 1 Then
                    Stop
                    locals.Error_count += 1

                    locals.Error_description = locals.Step_ & " failed."

                    locals.Status = enumStatus.Failed
                    locals.Success = enumBoolean_extended.False_

                    GoTo Exit_sub
                End If

                uOp.Success = False
            End If

            uOp.Subr = locals.Subr
            My.Forms.frmMain.ToolStripProgressBar1_set(True)

            ' A Terminating value of 4 or more skips the session-end log entry here and the spoken
            ' farewell below.
            If Not uApp.Terminating > 3 Then
                locals.Success = enumBoolean_extended.True_
                locals.Step_ = uApp.App_name & " session end"
                Log_write(locals, 0, False)
                uOp.Success = False
                locals.Success = enumBoolean_extended.Null_
            End If

            uOp.Subr = locals.Subr
            My.Forms.frmMain.ToolStripProgressBar1_set(True)

            locals.Step_ = "Salutation"

            ' TimeString gives a 24-hour "HH:mm:ss" string, so "18:45:00" gives 18 and "Good bye,
            ' ", while "19:05:00" gives 19 and "Good night, ".
            Select Case Val(Left(TimeString, 2))
                Case Is < 19
                    locals.Msg = "Good bye, "
                Case Else
                    locals.Msg = "Good night, "
            End Select

            locals.Msg = locals.Msg & uUser.First_name & "."
            My.Forms.frmMain.Statuslabel1_set(locals.Msg, False)

            uOp.Subr = locals.Subr

            If Not uApp.Terminating > 3 Then
                Speak_it(locals.Subr, locals.Msg, 2)
            End If

            uOp.Success = False
            My.Forms.frmMain.ToolStripProgressBar1_set(True)

            uOp.Called_from = locals.Subr
            Application.Exit()

            ' When called from frmMain_FormClosed, the method returns after Application.Exit
            ' instead of stopping the process with End.
            If uop_caller <> "frmMain_FormClosed" Then
                On Error Resume Next
                End
            End If
        End If

' Reached on the normal path and from both failure branches.
Exit_sub:
        Error_process(locals)
        Success_check(locals, True)
    End Sub

#End Region

End Module
