' Builds SQL text in two forms: a Format(#...#) date expression for select statements, and an
' INSERT that writes one log row into the in-memory database. Both routines work through shared
' module state. They clear uOp.Success before each call they make and read it afterwards to judge
' that call. At the end they set it again from their own udtLocals after Success_check, so their
' callers can judge them the same way. Text values in the insert pass through Sql_quote_text_fn,
' which doubles apostrophes.
Imports System.Globalization.CultureInfo
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Security.Cryptography

Partial Module Database_common

    Function Sql_builder_select_date_format_fn(ByVal tDate As Date) As String

        Dim Cmd_str_date As String

        Const Subr_ As String = "Sql builder select format date"

        Dim udtDate As udtDate
        Dim uLoc As udtLocals = Nothing

        '\'''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim Short_date_format As String = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern

        uLoc.Subr = "Sql builder select format date"

        Cmd_str_date = ""
        If IsDate(tDate) Then
            udtDate.Date_ = tDate
            If uApp.Debug = True Then uLoc.Msg = Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
            If uApp.Debug = True Then uLoc.Msg = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern

            uLoc.Step_ = "Call Convert date to string"
            ' The converted text is read back from udtDate.String_, and the conversion's outcome
            ' is judged from uOp straight afterwards.
            Date_convert_date_to_string(udtDate)

            ' A blank uOp.Event_, a failed conversion or an application that is terminating all
            ' count as failure. Unless uLoc.Continue_ is True_, the function jumps to Finished_
            ' with Cmd_str_date still empty.
            If uOp.Event_ = "" Or uOp.Success = False Or uApp.Terminating > 0 Then
                Stop
                uLoc.Error_count += 1
                uLoc.Status = enumStatus.Failed
                uLoc.Success = enumBoolean_extended.False_
                If uLoc.Continue_ <> enumBoolean_extended.True_ Then GoTo Finished_
            End If
            '\'''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            uOp.Success = False
            ' With udtDate.String_ as S and Sql_date_format_for_select as F, the result is
            ' Format(#S#, "F"). Hash marks delimit the date literal and double quotes delimit the
            ' format, so a value containing either character would break the expression.
            Cmd_str_date = "Format(#" & udtDate.String_ & "#, """ & uApp.Sql_date_format_for_select & """)"

        Else
            Stop
            uLoc.Error_count += 1
            uLoc.Error_description = "Date supplied was not valid"
            uLoc.Status = enumStatus.Failed
            uLoc.Success = enumBoolean_extended.False_
            If uLoc.Continue_ <> enumBoolean_extended.True_ Then GoTo Finished_

            Cmd_str_date = Nothing
        End If


Finished_:

        ' uOp.Success is set from uLoc.Success after Error_process and Success_check, and
        ' callers read it to judge this call.
        Error_process(uLoc)
        Success_check(uLoc, True)
        uOp.Subr = ""
        ' On failure the status bar names this routine, and the returned text is empty unless
        ' execution was allowed to continue past the checks.
        If uLoc.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
            Stop
            frmMain.Statuslabel1_failed(uLoc.Subr)
        End If
        Return Cmd_str_date

    End Function

    ''' <summary>
    ''' Appends one row to the log table of the in-memory database. The row records the caller's
    ''' state from tLocals_external together with the current uError, user, machine, event,
    ''' corporation and branch.
    ''' </summary>
    Sub Log_write_memory(ByVal tLocals_external As udtLocals)

        Dim tDb_mem As udtDatabase_oledb
        Dim tLocals_internal As udtLocals = Nothing
        Dim tError As udtError = Nothing
        '''''''''''''''''''''''''''''''''''''''''''''''''''''

        tLocals_internal.Subr = "Log write memory"
        tLocals_internal.Status = enumStatus.Initiation
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If uTables.Log = "" Or uMemory.Database_loc = "" Then
            GoTo Checked_
        Else
            tError = uError
            tLocals_internal.Status = enumStatus.Null_

            tLocals_internal.Step_ = "Valaidity check"
            ' If the last recorded error came from this routine itself, it gives up rather than
            ' logging again, so a failure here is not fed back through this routine.
            If uError.Last_error_sub = tLocals_internal.Subr Then
                Stop
                tLocals_internal.Error_count += 1
                tLocals_internal.Status = enumStatus.Failed
                tLocals_internal.Success = enumBoolean_extended.False_
                GoTo Checked_
            End If

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            tLocals_internal.Step_ = "Condition the text to be inserted"
            ' Apostrophes in the caller's Subr become underscores before it is quoted into the
            ' insert.
            tLocals_external.Subr = Replace(tLocals_external.Subr, "'", "_")

            If tError.Description = "" Then
                tError.Description = ""
            Else
                ' A description holding an earlier INSERT statement is dropped rather than stored.
                If InStr(tError.Description, "INSERT INTO") > 0 Then
                    tError.Description = ""
                End If
                ' Cut to 255 characters, then double quotes become apostrophes and any resulting
                ' apostrophe pair becomes a backtick: a ""b"" c turns into a ''b'' c and then a
                ' `b` c.
                tError.Description = Left(tError.Description, 255)
                tError.Description = Replace(tError.Description, """", "'")
                tError.Description = Replace(tError.Description, "''", "`")
            End If
            If tError.Extra = tDb_mem.Cmd_str Then
                tError.Extra = ""
            End If
            ' A message identical to the description is blanked so the same text is not stored
            ' twice.
            If tError.Message = tError.Description Then
                tError.Message = ""
            Else
                tError.Message = Replace(tError.Message, """", "'")
            End If
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            uOp.Called_from = tLocals_internal.Subr

            tLocals_internal.Step_ = "Call tDb point to uMemory"
            ' Points tDb_mem at the in-memory database. Its uOp.Success is checked before any SQL
            ' is built.
            tDb_point_to_uMemory_fn(tDb_mem)
            If uOp.Success = False Then
                Stop
                tLocals_internal.Error_count += 1
                tLocals_internal.Status = enumStatus.Failed
                tLocals_internal.Success = enumBoolean_extended.False_
                uOp.Success = False
                GoTo Finished_
            End If

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            uOp.Success = False

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            tLocals_internal.Step_ = "Sql build insert"
            tDb_mem.Table_name = uTables.Log


            ' The column list and the VALUES list are built in the same order. The two optional
            ' columns, Application and Error_Number, are added to both lists under identical
            ' conditions. Changing one list without the other shifts every later value into the
            ' wrong column.
            tDb_mem.Cmd_str = "INSERT INTO " & tDb_mem.Table_name & " (" & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Date_, " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Time_, " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "[User], " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Computer_name, " & vbCr
            ' Application is written only for three specific App_name values, and the same test
            ' guards its value below.
            If uApp.App_name = "Seer" Or uApp.App_name = "Financier Personal Edition" Or uApp.App_name = "Financier Commercial Edition" Then
                tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Application, " & vbCr
            End If
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Event_, " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Subr, " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "[Status], " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Step_, " & vbCr

            ' Error_Number is included only when the error number is nonzero; otherwise the insert
            ' leaves that column out.
            If tError.Number <> 0 Then tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Error_Number, " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Error_Description, " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "[Error_Extra], " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "[Error_Message], " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Error_Source, " & vbCr

            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Corporation, " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "[Branch], " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "Success" & vbCr

            tDb_mem.Cmd_str = tDb_mem.Cmd_str & ") VALUES (" & vbCr
            ' Date and time are taken now, not from the caller. The date uses
            ' Sql_date_format_for_insert and TimeString gives the current time of day.
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "'" & Format(Date.Today, uApp.Sql_date_format_for_insert) & "', " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "'" & TimeString & "', " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & Sql_quote_text_fn(uUser.First_name) & ", " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & Sql_quote_text_fn(uMachine.Name) & ", " & vbCr

            If uApp.App_name = "Seer" Or uApp.App_name = "Financier Personal Edition" Or uApp.App_name = "Financier Commercial Edition" Then
                tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & Sql_quote_text_fn(uApp.App_name) & ", " & vbCr
            End If
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & Sql_quote_text_fn(uOp.Event_) & ", " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & Sql_quote_text_fn(tLocals_external.Subr) & ", " & vbCr
            ' Status is stored as the enum member's name, such as Failed.
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "'" & tLocals_external.Status.ToString & "', " & vbCr
            ''''''''''''''
            If InStr(tLocals_external.Step_, "'") = 0 Then
                tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "'" & tLocals_external.Step_ & "', " & vbCr
            Else
                tDb_mem.Speech_marks_required = True

                tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & """" & Replace(tLocals_external.Step_, """", """""") & """, " & vbCr
            End If

            If tError.Number <> 0 Then tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & tError.Number & ", " & vbCr


            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & Sql_quote_text_fn(tError.Description) & ", " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & Sql_quote_text_fn(tError.Extra) & ", " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & Sql_quote_text_fn(tError.Message) & ", " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & Sql_quote_text_fn(tError.Source) & ", " & vbCr


            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & Sql_quote_text_fn(uActive.Corporation_name) & ", " & vbCr
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & Sql_quote_text_fn(uActive.Branch_name) & ", " & vbCr
            ' uOp.Success was cleared above, so here it reflects only the caller's Success. It is
            ' concatenated as the text True or False.
            If tLocals_external.Success = enumBoolean_extended.True_ Then uOp.Success = True
            tDb_mem.Cmd_str = tDb_mem.Cmd_str & tDb_mem.Indent & "" & uOp.Success & vbCr

            tDb_mem.Cmd_str = tDb_mem.Cmd_str & ")"

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            uOp.Success = False

            ' uOp.Success is cleared just before this call so the check that follows reads only
            ' Database_general's result.
            tLocals_internal.Step_ = "Call Database general"
            Database_general(tDb_mem)
            ' Failure is a blank event, an unsuccessful call or any error number left in uError.
            ' The routine goes on only when Continue_ is True_.
            If uOp.Event_ = "" Or uOp.Success = False Or uError.Number <> 0 Then
                Stop
                tLocals_internal.Error_count += 1
                tLocals_internal.Status = enumStatus.Failed
                tLocals_internal.Success = enumBoolean_extended.False_
                If tLocals_internal.Continue_ <> enumBoolean_extended.True_ Then GoTo Finished_
            End If
            uOp.Success = False
        End If
Finished_:
        ' Error_process runs only on paths that reach Finished_. The early exits for a missing
        ' table or a repeated error jump to Checked_ and skip it.
        Error_process(tLocals_internal)
Checked_:
        Success_check(tLocals_internal, True)
        ' After this, uOp.Success reports the log write rather than the outcome the caller passed
        ' in.
        If tLocals_internal.Success = enumBoolean_extended.True_ Then
            uOp.Success = True
        Else
            uOp.Success = False
        End If

    End Sub

    ''' <summary>
    ''' Wraps text in apostrophes and doubles any apostrophes inside it, so can't becomes 'can''t'.
    ''' Appending an empty string makes a Nothing argument quote as an empty value.
    ''' </summary>
    Private Function Sql_quote_text_fn(ByVal tText As String) As String
        Return "'" & Replace(tText & "", "'", "''") & "'"
    End Function

End Module
