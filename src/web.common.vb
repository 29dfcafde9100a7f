' Internet helpers that share global state objects (uOp, uInternet, uApp, uDialogue) with the rest
' of the program and report through the common Error_captured, Success_check and Log_write
' routines. Connectivity is tested by pinging a short list of hosts, and the outcome is stored in
' uInternet.Internet_connection and uOp.Success. The default browser's command line is read from
' the registry. URL and email checks are plain substring tests that can open dialogs. Server
' lookup resolves an IPv4 address into uInternet.Server_address.
Imports System.Net
Module Web_common
	Public Const cWeb_common_version As Date = #2/9/2022#

	''' <summary>
	''' Pinging happens only when uMachine flags a development or testing machine. On any other
	''' machine, uInternet.Internet_connection keeps whatever value it already had.
	''' </summary>
	Public Sub Internet_connection_check(Optional tUrl As String = Nothing)
		Dim l As udtLocals = Nothing
		Dim url As String = ""
		'		Google does occasionally not resolve and returns an error,
		'		so fall back to other hosts.

		l.Subr = "Internet connection check"
		l.Step_ = "Main start"
		If uMachine.Development_machine Or uMachine.Testing_machine Then
			uOp.Subr = l.Subr
			uApp.Progressbar_steps_total += 1
			frmMain.Statuslabel1_set("Checking internet connection...", False)

			l.Step_ = "Method 3, using My.Computer.Network.Ping"
			If My.Computer.Network.IsAvailable Then
				url = "www.google.com"
				' A non-empty tUrl replaces each of the three hosts, so that single address is
				' pinged up to three times.
				If tUrl <> "" Then url = tUrl
				Try
					' Each ping waits up to 500 ms. A thrown exception, such as a name that does
					' not resolve, is caught, and only its message is kept in l.Msg, so the flag
					' keeps its earlier value.
					uInternet.Internet_connection = My.Computer.Network.Ping(url, 500)
				Catch exMyException As Exception
					l.Msg = exMyException.Message
				End Try

				' A fallback host is tried only while no earlier ping has set the flag.
				If Not uInternet.Internet_connection Then
					url = "www.google.co.nz"
					If tUrl <> "" Then url = tUrl
					Try
						uInternet.Internet_connection = My.Computer.Network.Ping(url, 500)
					Catch exMyException As Exception
						l.Msg = exMyException.Message
					End Try
				End If

				If Not uInternet.Internet_connection Then
					url = "www.fallback-host.example"
					If tUrl <> "" Then url = tUrl
					Try
						uInternet.Internet_connection = My.Computer.Network.Ping(url, 500)
					Catch exMyException As Exception
						l.Msg = exMyException.Message
					End Try
				End If

				If Not uInternet.Internet_connection Then
					Speak_it(l.Subr, "I cannot detect the internet.", 2)
					uOp.Success = False
				End If
				uOp.Subr = l.Subr
			End If
		End If

		If Err().Number <> 0 Then
			Error_captured(l, False)
			If uApp.Terminating = 0 Then
				' Error 5 carrying a ping-exception or timeout description is treated as an
				' expected failure and is not shown. Error 5 with any other description, and every
				' other non-zero number, is recorded and displayed.
				Select Case l.Error_number
					Case 0
						Error_clear(l, False)
					Case 5
						Stop
						Select Case uError.Description
							Case "An exception occurred during a Ping request."
							Case "The operation has timed out."
							Case Else
								Error_captured(l, True)
								Error_display(l)
						End Select
					Case Else
						Error_captured(l, True)
						Error_display(l)
				End Select
			End If
		End If

		Success_check(l, True)
		Log_write(l, enumStatus.Initiation, False)
		uOp.Success = False
		uOp.Subr = ""

		' Callers see the value set here, taken from l.Success after Success_check. It replaces
		' every earlier assignment to uOp.Success in this routine, including the False set when no
		' host answered.
		If l.Success = enumBoolean_extended.True_ Then
			uOp.Success = True
		Else
			uOp.Success = False
		End If
	End Sub

	''' <summary>
	''' Returns the registered browser's shell open command, or an empty string when the per-user
	''' StartMenuInternet key is missing.
	''' </summary>
	Public Function Get_default_browser_fn() As String
		Dim l As String = String.Empty
		Using userChoiceKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(
		  "Software\Clients\StartmenuInternet")
			If userChoiceKey Is Nothing Then Return l
			' Open the StartMenuInternet key.
			Dim tBrowserName As String = userChoiceKey.GetValue("").ToString()
			' Get the browser name from the key's default value.
			' Open the shell open command key to get the path.
			Dim tKey As String = ""
			' The Wow6432Node prefix is added only when the process reports AMD64. For browser
			' name "X" the path is "SOFTWARE\Wow6432Node\Clients\StartMenuInternet\X\shell\open\command",
			' and the path without the prefix is tried when that key is missing.
			If Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE") = "AMD64" Then
				tKey = "Wow6432Node\"
			End If
			tKey = "SOFTWARE\" & tKey & "Clients\StartMenuInternet\" & tBrowserName & "\shell\open\command"
			' If() returns the first result that is not Nothing, so the unprefixed path is opened
			' only when the first lookup fails. Without the AMD64 prefix, Replace changes nothing
			' and the same path is tried twice.
			Using browserKey As Microsoft.Win32.RegistryKey = If(My.Computer.Registry.LocalMachine.OpenSubKey(tKey), My.Computer.Registry.LocalMachine.OpenSubKey(tKey.Replace("Wow6432Node\", "")))
				' The "" default means a missing value yields an empty string instead of Nothing.
				If browserKey IsNot Nothing Then l = browserKey.GetValue("", "").ToString()
			End Using
			' The path is the default value name.
		End Using
		Return l
	End Function

	Public Function Url_validate_fn(tUrl As String, tText As Boolean) As Boolean
		Dim l As udtLocals = Nothing

		Stop
		l.Subr = "Url validate"
		l.Step_ = "Main start"
		Url_validate_fn = True
		If Left(tUrl, 7) = "http://" Or Left(tUrl, 8) = "https://" Or Left(tUrl, 4) = "www." Or Left(tUrl, 5) = "www2." Then
		Else
			Url_validate_fn = False
		End If
		If InStr(1, tUrl, "\") <> 0 Then Url_validate_fn = False
		If InStr(1, tUrl, "@") <> 0 Then Url_validate_fn = False
		If InStr(1, tUrl, ".") = 0 Then Url_validate_fn = False

		If tText And Not Url_validate_fn Then
			uError.Message = "Invalid web address (url)." & vbCr & vbCr & "It must begin with either 'http' or 'www'."
			uDialogue.Dialogue_result = Msgbox_OBTELIO(uError.Message, enumAlert_types.Critical, enumDialogue_types.Okay_only, frmMain.tabControl_main, enumDialogue_position.Top_right)
			Stop
		End If

		' Dialogue_result is reset after any dialog, so callers cannot read the button pressed
		' here.
		uDialogue.Dialogue_result = DialogResult.None
		uOp.Subr = ""
	End Function

	''' <summary>
	''' An empty address triggers an input-box prompt, and the reply is then taken from
	''' uDialogue.Response_str. The check only needs "@" and "." somewhere in the text, so "a.b@c"
	''' passes. A failure shows a message and returns False, the Boolean default.
	''' </summary>
	Public Function Email_validate_fn(tEmail As String) As Boolean 'validate the email address
		Dim l As udtLocals = Nothing
		Dim tResult As Boolean

		Stop
		uOp.Subr = "Email validate"

		If tEmail = "" Then
			l.Msg = "Please enter your email address."
			Stop
			Inputbox_OBTELIO_top(l.Msg, "", uOp.Subr)
			tEmail = uDialogue.Response_str
			If tEmail = "" Or uDialogue.Dialogue_result = DialogResult.Cancel Then
				Stop 'User cancelled Inputbox
			End If
		End If

		If tEmail <> "" And InStr(1, tEmail, "@") > 0 And InStr(1, tEmail, ".") > 0 Then
			tResult = True
		Else
			l.Msg = "The submitted email was determined to be invalid."
			Stop
			Msgbox_OBTELIO_top(l.Msg, enumAlert_types.Exclamation, enumDialogue_types.Okay_only, uOp.Subr)
		End If

		uOp.Result = Nothing
		uOp.Subr = ""
		Email_validate_fn = tResult
	End Function

	Public Sub Me_web_update()
		Dim tLocals As New udtLocals

		Stop
		tLocals.Subr = "Me web update"
		tLocals.Status = enumStatus.Initiation
		Log_write(tLocals, enumStatus.Initiation, False)
		uOp.Success = False

		Stop
		' The lookup runs only once, and a previously resolved address is reused.
		If uInternet.Server_address Is Nothing Then
			Try
				uInternet.Remote_host = Dns.GetHostEntry("127.0.0.1")
				If Not uInternet.Remote_host Is Nothing AndAlso uInternet.Remote_host.AddressList.Length > 0 Then
					For Each ip As Net.IPAddress In uInternet.Remote_host.AddressList
						' InterNetwork is IPv4, so IPv6 entries are skipped. If none is IPv4,
						' Server_address stays Nothing and the message box below appears.
						If ip.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
							uInternet.Server_address = ip
							Exit For
						End If
					Next
				End If
			Catch exMyException As Exception
				Stop
				tLocals.Error_description = exMyException.Message
				tLocals.Error_count += 1
				tLocals.Success = enumBoolean_extended.False_
				GoTo Me_web_update_finish
			End Try
		End If

		If uInternet.Server_address Is Nothing Then
			tLocals.Error_description = "Invalid server name or address."
			MessageBox.Show(tLocals.Error_description, "Cannot connect to server.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		Else
			Try
				tLocals.Step_ = "Send message"
				tLocals.Msg = "Request " & uApp.App_name & ".version."
			Catch exMyException As Exception
				Stop
				tLocals.Error_description = exMyException.Message
				tLocals.Error_count += 1
				tLocals.Success = enumBoolean_extended.False_
				GoTo Me_web_update_finish
			End Try
		End If

		Stop
		tLocals.Step_ = "Close connection"

' Reached both by GoTo from the Catch blocks and by falling through, so error processing, success
' checking and termination logging run exactly once per call.
Me_web_update_finish:
		Error_process(tLocals)
		Success_check(tLocals, True)
		Log_write(tLocals, enumStatus.Termination, False)
		uOp.Success = (tLocals.Success = enumBoolean_extended.True_)
		uOp.Subr = ""
	End Sub

	Public Sub Country_settings_scrape()
		Dim l As udtLocals = Nothing

		Stop
		Dim tSearch As udtSearch = Nothing

		l.Subr = "Country settings scrape"
		l.Status = enumStatus.Initiation

		l.Status = enumStatus.Null_

		l.Step_ = "Main start"

		l.Step_ = "Sql build insert"

		l.Step_ = "Sql build insert"

		' Any pending Err is recorded without display, then success is checked and termination is
		' logged. uOp.Subr always ends empty.
		If Err().Number <> 0 Then
			Error_captured(l, False)
		End If

		Success_check(l, True)
		Log_write(l, enumStatus.Termination, False)

		uOp.Subr = l.Subr
		uOp.Subr = ""
	End Sub

End Module
