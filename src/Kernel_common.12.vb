Imports System.Speech.Synthesis

Partial Module Kernel_common

#Region "Infinite loop"
    '''<summary>
    ''' This is called when a probable infinite loop is detected. It will typically be called from the Error_log_write sub because infinite loops are almost always error related
    '''  this sub in turn calls the Error_clear sub.
    '''</summary>
    '''<remarks></remarks>
    Public Sub Infinite_loop(ByRef tLocals_external As udtLocals)
        Const SUBR_NAME As String = "Infinite loop"
        Dim tLocals As udtLocals = Nothing
        tLocals.Subr = SUBR_NAME
        tLocals.Status = enumStatus.Initiation        'the only way to use an external tlocals is to either never edit it and never use them in both a create and Success_check combination, or to always both edits and uses them. the only practical use is for the Error_write_mega sub in its error handling, it needs to be updated after the forced error clear

        Stop
        ' Saved before Error_clear runs, while the caller's context is still available to
        ' Error_write_mega.
        uError.Last_error_sub = tLocals_external.Subr       'just for Error_write_mega handling
        tLocals.Status = enumStatus.Null_       'quoting to avoid Error_write_mega self reference loops
        If Err.Number = 0 Then Stop
        If Err.Description = "" Then Stop
        If Err.Source = "" Then Stop
        If uError.Count = 0 Then Stop
        tLocals.Step_ = "Main start"

        tLocals.Step_ = "Clear errors, so that everything following doesn't fail as well"
        ' Clears the pending error first so the logging, mail and speech calls below do not fail
        ' on it too.
        Error_clear(tLocals, True)
        Err.Clear()             'so we don't go through this one again coming back down from error_write_mega

        tLocals.Msg = "Probable infinite loop detected. Terminating processing now. Bummer."
        uError.Message = tLocals.Msg
        ' uOp.Called_from is set to this sub just before Error_write_mega. If that call leads back
        ' here, this block is skipped instead of writing again.
        If Not uOp.Called_from = tLocals.Subr Then          'avoid being caught in a double fault in case we are already in error handling when this sub was called, by error_log_write
            tLocals.Step_ = "Call Error write mega"
            uOp.Called_from = tLocals.Subr      'quoting to avoid Error_write_mega self reference loops
            Error_write_mega(tLocals_external, "", "")
            If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Then
                Stop
                tLocals.Error_count += 1
                tLocals.Success = enumBoolean_extended.False_
                ' Terminating counts failures during shutdown. Mail below is attempted only while
                ' it is under 5.
                uApp.Terminating += 1           'throttle it
            End If
            uOp.Success = False         'presume False unless it is changed to True
        End If

        Stop
        tLocals.Step_ = "Call Environment dump"
        Environment_dump(False)
        uOp.Subr = tLocals.Subr
        uOp.Success = False         'presume False unless it is changed to True

        If uApp.App_name <> "" And uApp.Error_log_loc <> "" Then
            ' Mail is skipped once 5 or more failures have been counted, so repeated calls stop
            ' sending.
            If uApp.Terminating < 5 Then
                tLocals.Step_ = "Call Email the appdata zip file"
                tLocals.Continue_ = enumBoolean_extended.True_
                Appdata_email()
                ' Any nonzero Terminating count also treats the mail as failed, so Reported stays
                ' unset.
                If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
                    Stop
                    tLocals.Error_count += 1
                    tLocals.Success = enumBoolean_extended.False_
                    uApp.Terminating += 1           'throttle it
                Else
                    uError.Reported = True
                End If
            End If
        End If

        tLocals.Step_ = "Announce it"
        ' A speech failure, including an unset mSpeech, is caught. Its message then goes to the
        ' status label instead of the loop message, and shutdown continues.
        Try         'just in case
            mSpeech.Speak(tLocals.Msg)         'replace msgbox by-passing using screen reading. The speak command can be overridden, don't like a voice or want it to speak in Spanish?
        Catch ex As Exception
            tLocals.Msg = ex.Message
        End Try
        frmMain.Statuslabel1_set(tLocals.Msg, False)

        ' Closing the main form ends processing. The final Error_clear passes False, unlike the
        ' earlier True.
        frmMain.Close()
        Error_clear(tLocals, False)
    End Sub
#End Region

#Region "Version check"
    '''<summary>
    ''' 2.This is run last to achive absolute oversight - completely out of VersionCheckCall for checkup, completely out of CenterMainform for center and speak
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Version_check(Optional ByVal tTemplate_path As String = "")
        Const SUBR_NAME As String = "Version check"
        Dim A_ As Short

        Dim tPass As Boolean = True
        Dim tResult As String = ""
        Dim tTemplates As String = ""

        Dim tLocals As udtLocals = Nothing
        tLocals.Subr = SUBR_NAME
        tLocals.Status = enumStatus.Initiation

        If uMachine.Development_machine Or uMachine.Testing_machine Then
            'fall
        Else
            uOp.Success = True      'presume success until failure is known
            Exit Sub
        End If

        uOp.Subr = tLocals.Subr
        If tTemplate_path = "" Then
            tTemplate_path = uOBTELIO.Development_path & "\Dept 11A-2, Application development\Template\Template"
        End If
        uError.Message = ""

        ' Adds one progress step per module plus one for the Kernel check.
        uApp.Progressbar_steps_total += mModule.Count + 1
        tLocals.Status = enumStatus.Null_

        tLocals.Step_ = "Check that Kernel is up to date"
        Version_check_sub_01()
        uOp.Subr = tLocals.Subr
        If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
            Stop
            tLocals.Error_count += 1
            tLocals.Status = enumStatus.Failed
            tLocals.Success = enumBoolean_extended.False_
            ' Jumps to the shared exit only when Continue_ is not True. Otherwise the module
            ' checks still run after a failed Kernel check.
            If tLocals.Continue_ <> enumBoolean_extended.True_ Then
                GoTo Exit_here
            End If
        End If
        uOp.Success = False         'presume False unless it is changed to True

        If uMachine.Development_machine And uApp.App_name <> "Template" Then
            tLocals.Step_ = "Check that each module is up-to-date compared to Template"
            Module_list_load()
            uOp.Subr = tLocals.Subr
            ' Collection is 1-based, so items run from 1 to Count.
            For A_ = 1 To mModule.Count
                uOp.Success = False         'presume False unless it is changed to True
                tLocals.Msg = CStr(mModule.Item(A_)) & ".vb"
                Version_check_sub_02(tTemplate_path, tLocals.Msg, tPass, tTemplates)
            Next A_

            uOp.Subr = tLocals.Subr
            uOp.Success = False         'presume False unless it is changed to True
            tLocals.Msg = ""
            If tPass Then
                If uApp.App_name = "Financier Commercial Edition" Then
                    ' Re-runs the check against the second folder only after a full pass. The
                    ' second call's path never equals the default path, so this recursion goes at
                    ' most one level deep.
                    If tTemplate_path = uOBTELIO.Development_path & "\Dept 11A-2, Application development\Template\Template" Then
                        tTemplate_path = "C:\GalnoTor Systems\Dept 11A-2, Application development\Financier\Financier\Financier"
                        tLocals.Step_ = "Call me"
                        Version_check(tTemplate_path)       'because silly me, I often run Financier gets modules from Template, but then test on Financier. Seems DeLorean like, but easier to check other modules universally now
                        uOp.Subr = tLocals.Subr
                    End If
                End If
            Else
                tResult = uApp.English_name & " is out of date."
                If uOp.Called_from = "" Then uOp.Called_from = tLocals.Subr
                tLocals.Step_ = "Announce it"
                Speak_it(uOp.Called_from, tResult, 2)
                uOp.Subr = tLocals.Subr
                uOp.Success = False         'presume False unless it is changed to True
                If InStr(tTemplate_path, "Template") > 0 Then
                    ' A listed file from this set switches the advice to the distribute route.
                    ' Otherwise the per-module advice is given.
                    If InStr(tTemplates, "Declarations_common.vb") > 0 Or InStr(tTemplates, "Kernel_common.vb") > 0 Or InStr(tTemplates, "Database_common.vb") > 0 Or InStr(tTemplates, "Crypt_rc4.vb") > 0 Or InStr(1, tTemplates, "Email_Smtp.vb", CompareMethod.Text) > 0 Or InStr(tTemplates, "Web_common.vb") > 0 Or InStr(tTemplates, "clsEncrypt.vb") > 0 Or InStr(tTemplates, "frmDialogue.vb") > 0 Then        'only need to update 1 file, special case
                        ' Names are joined with ", ", so a comma after position 1 means more than
                        ' one module and the plural wording is used.
                        If InStr(tTemplates, ",") > 1 Then
                            tResult = tResult & " Please run Template Kernel distribute to update modules " & tTemplates & "."
                        Else
                            tResult = tResult & " Please run Template Kernel distribute to update module " & tTemplates & "."
                        End If
                    Else
                        If InStr(tTemplates, ",") > 1 Then
                            tResult = tResult & " Please use Winmerge to update modules " & tTemplates & "."
                        Else
                            tResult = tResult & " Please use Winmerge to update module " & tTemplates & "."
                        End If
                    End If
                Else
                    If InStr(tTemplate_path, "Financier") > 0 Then
                        tResult = tResult & " Please update " & uApp.App_name & " compared to Financier Personal Edition, for modules " & tTemplates & "."

                    Else
                        Stop
                    End If
                End If

                uDialogue.Called_from = uOp.Subr
                tLocals.Step_ = "Call Msgbox OBTELIO top"
                Msgbox_OBTELIO_top(tResult, enumAlert_types.Critical, enumDialogue_types.Okay_only, tLocals.Subr)       'no convert dialogues.continue because it is repetative for multiples.continue has to be used if this sub is called from elsewhere
                uOp.Subr = tLocals.Subr
                If uOp.Event_ = "" Or Not uOp.Success Or uError.Number <> 0 Or uApp.Terminating > 0 Then
                    Stop
                    tLocals.Error_count += 1
                    tLocals.Status = enumStatus.Failed
                    tLocals.Success = enumBoolean_extended.False_
                Else
                    uOp.Success = False         'presume False unless it is changed to True
                End If
            End If
        End If

' Reached either by falling through or by the GoTo above. Either way it finishes logging and sets
' uOp.Success from tLocals.Success.
Exit_here:
        Error_process(tLocals)
        frmMain.ToolStripProgressBar1_set(True)
        uError.Message = tResult
        Success_check(tLocals, True)
        Log_write(tLocals, 0, False)

        uOp.Success = False         'presume False unless it is changed to True
        uOp.Subr = ""
        If tLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True      'exit success_check is used to return an ok_flag to the calling sub
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' Logs success for this sub and closes the main form. No version comparison happens here.
    ''' </summary>
    Public Sub Version_check_after_dialogue_tab()
        Const SUBR_NAME As String = "Version check after dialogue tab"
        Dim tLocals As udtLocals = Nothing
        tLocals.Subr = SUBR_NAME
        uOp.Called_from = tLocals.Subr
        tLocals.Step_ = "Main start"
        tLocals.Success = enumBoolean_extended.True_    'presume True until found, 
        Log_write(tLocals, 0, False)
        frmMain.Close()
    End Sub

    ''' <summary>
    ''' Each block below raises App_revision_date to at least its constant. The result is the larger
    ''' of the starting value and every constant, so block order and repeated values make no
    ''' difference. Changed is set if any block raised it.
    ''' </summary>
    Private Sub Version_check_sub_01()
        Const SUBR_NAME As String = "Version check sub 01"
        ' Captured before the raises so Step 4 can tell whether anything moved.
        Dim tDate As Date = uApp.App_revision_date

        Dim tLocals As udtLocals = Nothing
        tLocals.Subr = SUBR_NAME
        uOp.Subr = tLocals.Subr
        tLocals.Step_ = "Main start"

        tLocals.Step_ = "Step 1"
        If #2/21/2022# > uApp.App_revision_date Then
            uApp.App_revision_date = #2/21/2022#
            tLocals.Changed = True
        End If

        If #2/21/2022# > uApp.App_revision_date Then
            uApp.App_revision_date = #2/21/2022#
            tLocals.Changed = True
        End If

        If #2/14/2022# > uApp.App_revision_date Then
            uApp.App_revision_date = #2/14/2022#
            tLocals.Changed = True
        End If

        If #12/20/2021# > uApp.App_revision_date Then
            uApp.App_revision_date = #12/20/2021#
            tLocals.Changed = True
        End If

        If #2/11/2022# > uApp.App_revision_date Then
            uApp.App_revision_date = #2/11/2022#
            tLocals.Changed = True
        End If

        If #12/30/2021# > uApp.App_revision_date Then
            uApp.App_revision_date = #12/30/2021#
            tLocals.Changed = True
        End If

        If #2/9/2022# > uApp.App_revision_date Then    'takes effect after revision_date in database is updated from code in Kernel_save_record, and possibly the freeze rate is interpolated outside that date then
            uApp.App_revision_date = #2/9/2022#
            tLocals.Changed = True
        End If

        If #2/14/2022# > uApp.App_revision_date Then
            uApp.App_revision_date = #2/14/2022#
            tLocals.Changed = True
        End If

        If #2/20/2022# > uApp.App_revision_date Then
            uApp.App_revision_date = #2/20/2022#
            tLocals.Changed = True
        End If

        If #2/15/2022# > uApp.App_revision_date Then    'I keep forgetting to update Template new, same as forgetting to do it for Financier, 
            uApp.App_revision_date = #2/15/2022#
            tLocals.Changed = True
        End If

        If #6/10/2021# > uApp.App_revision_date Then
            uApp.App_revision_date = #6/10/2021#
            tLocals.Changed = True
        End If

        If #1/25/2022# > uApp.App_revision_date Then
            uApp.App_revision_date = #1/25/2022#
            tLocals.Changed = True
        End If

        If #2/15/2022# > uApp.App_revision_date Then    'the date added should equal the modified date that is more than 2 minutes after the current modified date on the module so that module date stays ahead of the kernel. I feel this is what makes most sense in terms of interpreting the code beyond the revision to say the module has new code and should have been distributed, so the sub doesn't report back incorrectly that there is a problem
            uApp.App_revision_date = #2/15/2022#
            tLocals.Changed = True
        End If

        tLocals.Step_ = "Step 2, call Version check sub 01 local"
        Version_check_sub_01_local(tLocals.Changed)         'must be a different name from calling sub, needs all local variable passing for those changes
        uOp.Subr = tLocals.Subr

        tLocals.Step_ = "Step 3"
        If tLocals.Changed Then
            uApp.Upgraded = True
        End If

        tLocals.Step_ = "Step 4, call Extract transform load Kernel_vb"
        ' Kernel_vb is reprocessed with True only when the revision date was raised above.
        If tDate = uApp.App_revision_date Then
            Extract_transform_load_Kernel_vb(False)
        Else
            Extract_transform_load_Kernel_vb(True)
            If uApp.App_name = "Template" Then          'simulate that there are never local changes to Template, then never propogate them to the Template modules so there is no chance of propogating intended personalizations to other modules, like remarks out of the blue all over them. This section of action done here in code so that eventually a version in compiled that doesn't have messy today's problem divided by time variables routine, but doesn't impact the distribute function used to update the modules for use on current Template 12-28 with dates in them. Require commenting out to redo, allows disconnected 2 step process of finish, then update
                Stop        'turn on to enable Template edits to Kernel_vb in real time when it is distributed
            End If
        End If
        If uOp.Event_ = "" Or Not uOp.Success Or uApp.Terminating > 0 Then
            Stop
            tLocals.Error_count += 1
            tLocals.Status = enumStatus.Failed
            tLocals.Success = enumBoolean_extended.False_
        End If
        uOp.Success = False         'presume False unless it is changed to True

        Success_check(tLocals, True)

        uOp.Subr = ""
        If tLocals.Success = enumBoolean_extended.True_ Then
            uOp.Success = True      'exit success_check is used to return an ok_flag to the calling sub
        Else
            uOp.Success = False
        End If
    End Sub

    ''' <summary>
    ''' Reads the version constant from the template copy of one module and compares it with that
    ''' module's hard-coded review date. All arguments are ByRef, but only tPass and tSubroutines
    ''' are changed. tPass is only ever set to False here, so the caller starts it True and one
    ''' newer file fails the whole run.
    ''' </summary>
    Private Sub Version_check_sub_02(ByRef tTemplate_path As String, ByRef tFile_name As String, ByRef tPass As Boolean, ByRef tSubroutines As String)
        Const SUBR_NAME As String = "Version check sub 02"
        Dim tDates As udtFile = Nothing
        Dim tLocals As udtLocals = Nothing
        tLocals.Subr = SUBR_NAME
        Dim tDate_Local_File As Date = Nothing
        Dim tDate_reviewed As Date = Nothing

        tDates.Free_file = FreeFile()

        tLocals.Step_ = "Check " & tFile_name
        tDates.Open_file = tTemplate_path & "\" & tFile_name
        FileOpen(tDates.Free_file, tDates.Open_file, OpenMode.Input)
        Do
            ' FileSystem.Input reads comma-delimited fields rather than whole lines, so the stop
            ' test runs on each field. If no field matches, the loop stops at end of file and the
            ' last field read is parsed.
            Input(tDates.Free_file, tDates.Text_read_line)
        Loop Until InStr(tDates.Text_read_line, "Public Const") > 0 And InStr(tDates.Text_read_line, "version") > 0 Or EOF(tDates.Free_file)
        FileClose(tDates.Free_file)
        tDates.Open_file = ""        'releases file back to operating system, but allows me to check warning if file is forgotten to be closed to eofs

        ' If the text is "x #M/d/yyyy# y", Mid keeps "M/d/yyyy# y", Left keeps "M/d/yyyy#", and
        ' the prefix gives "#M/d/yyyy#" again. With no '#' at all, Mid keeps the whole text and
        ' Left returns "", leaving just "#".
        tDates.Text_read_line = Mid(tDates.Text_read_line, InStr(tDates.Text_read_line, "#") + 1)
        tDates.Text_read_line = "#" & Left(tDates.Text_read_line, InStr(tDates.Text_read_line, "#"))
        Try         'just in case
            ' '#' is not a DateTime format specifier, so it is matched as a literal. Each later
            ' attempt runs only while the date still equals Nothing, which for Date is
            ' DateTime.MinValue.
            tDate_Local_File = DateTime.ParseExact(tDates.Text_read_line, "#M/d/yyyy#", System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            tLocals.Error_description = ex.Message
        End Try
        If tDate_Local_File = Nothing Then
            Try         'just in case
                tDate_Local_File = DateTime.ParseExact(tDates.Text_read_line, "#M/dd/yyyy#", System.Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception
                tLocals.Error_description = ex.Message
            End Try
        End If
        If tDate_Local_File = Nothing Then
            Try         'just in case
                tDate_Local_File = DateTime.ParseExact(tDates.Text_read_line, "#MM/d/yyyy#", System.Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception
                tLocals.Error_description = ex.Message
            End Try
        End If
        If tDate_Local_File = Nothing Then
            Try         'just in case
                tDate_Local_File = DateTime.ParseExact(tDates.Text_read_line, "#MM/dd/yyyy#", System.Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception
                tLocals.Error_description = ex.Message
            End Try
        End If
        If tDate_Local_File = Nothing Then
            Try
                ' DateValue and CDate parse with the current culture, unlike the invariant-culture
                ' attempts above.
                tDate_Local_File = DateValue(tDates.Text_read_line)
            Catch ex As Exception
                tLocals.Error_description = ex.Message
                tLocals.Msg = CStr(IsDate(tDates.Text_read_line))
            End Try
        End If
        If tDate_Local_File = Nothing Then
            Try
                tDate_Local_File = CDate(Replace(tDates.Text_read_line, "#", ""))
            Catch ex As Exception
                tLocals.Error_description = ex.Message
            End Try
        End If
        ' If every parse failed, the date stays at MinValue. That is never later than any review
        ' date, so the module counts as current.
        If tDate_Local_File = Nothing Then
            Stop
        End If
        ' File names are compared as exact strings, so both casings of the mail module are listed.
        ' An unlisted name leaves the review date at MinValue, so any parsed file date is later
        ' and the module is reported.
        Select Case tFile_name
            Case "Declarations_common.vb"
                tDate_reviewed = #2/21/2022#
            Case "Kernel_common.vb"
                tDate_reviewed = #2/21/2022#
            Case "Database_common.vb"
                tDate_reviewed = #2/14/2022#
            Case "Crypt_rc4.vb"
                tDate_reviewed = #12/20/2021#
            Case "Email_smtp.vb", "Email_Smtp.vb"
                tDate_reviewed = #2/11/2022#
            Case "Web_common.vb"
                tDate_reviewed = #2/9/2022#
            Case "Declarations.vb"
                tDate_reviewed = #2/14/2022#
            Case "Kernel.vb"
                tDate_reviewed = #2/20/2022#
            Case "Database_.vb"
                tDate_reviewed = #2/15/2022#
            Case "clsEncrypt.vb"
                tDate_reviewed = #6/10/2021#
            Case "frmMain.vb"            'new form
                tDate_reviewed = #1/25/2022#
            Case "frmDialogue.vb"            'new form
                tDate_reviewed = #2/15/2022#
            Case Else
                Stop
                tLocals.Status = enumStatus.Failed
        End Select
        ' The check is strictly later, so a file whose date equals the review date passes.
        If tDate_Local_File > tDate_reviewed Then
            tPass = False
            If tSubroutines = "" Then
                tSubroutines = tFile_name
            Else
                tSubroutines = tSubroutines & ", " & tFile_name
            End If
        End If
        frmMain.ToolStripProgressBar1_set(True)
        uOp.Subr = ""
    End Sub

#End Region

#Region "Module_list_load"

    ''' <summary>
    ''' Rebuilds the list only when it holds fewer than 12 entries. Clear runs first, so a partial
    ''' list is replaced rather than added to.
    ''' </summary>
    Public Sub Module_list_load()
        If mModule.Count < 12 Then      'some error caused more loading than wanted somewhere, probably due to forms duplicated
            mModule.Clear()
            ' Names come from the types themselves, so renaming a type changes the "<name>.vb"
            ' file looked for in the template folder. Add is called without a key, so duplicates
            ' are not rejected.
            mModule.Add(GetType(Financier.Declarations_common).Name, Nothing, Nothing, Nothing)
            mModule.Add(GetType(Financier.Kernel_common).Name, Nothing, Nothing, Nothing)
            mModule.Add(GetType(Financier.Database_common).Name, Nothing, Nothing, Nothing)
            mModule.Add(GetType(Financier.Crypt_rc4).Name, Nothing, Nothing, Nothing)
            mModule.Add(GetType(Financier.Email_smtp).Name, Nothing, Nothing, Nothing)
            mModule.Add(GetType(Financier.Web_common).Name, Nothing, Nothing, Nothing)
            mModule.Add(GetType(Financier.Declarations).Name, Nothing, Nothing, Nothing)
            mModule.Add(GetType(Financier.Kernel).Name, Nothing, Nothing, Nothing)
            mModule.Add(GetType(Financier.Database_).Name, Nothing, Nothing, Nothing)
            mModule.Add(GetType(Financier.clsEncrypt).Name, Nothing, Nothing, Nothing)
            ' These use the form's Name property, not a type name.
            mModule.Add(frmMain.Name, Nothing, Nothing, Nothing)       'remove for Kernel itself and Template after drop lo archives
            mModule.Add(frmDialogue.Name, Nothing, Nothing, Nothing)       'remove for Kernel itself and Template after drop lo archives

        End If
        frmMain.Statuslabel1_set("", False)
    End Sub

#End Region
End Module
