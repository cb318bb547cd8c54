' A Windows Forms window for checking connectivity to a SQL Server database: it reads server,
' database, login and authentication mode from text boxes, builds a ConnectionToken, and hands it
' to a shared ConnectionManager for ping, port, server, database and diagnostic checks. Each
' long-running action first disables the form, reports progress through the status label, shows
' the outcome in a message box and then re-enables the form. Connection settings can also be
' imported from a .dbc file, which refills the connection fields and the port-test fields.
' Diagnostic results are saved through a save dialog to a .diag file written by the manager.
Imports System.Net.NetworkInformation

Imports RalneTix.BelmeMex.Diagnostic.Connection
Public Class Main

	Sub New()
		' This call is required by the designer.
		InitializeComponent()
		CenterToScreen()
		' The manager is created once here and shared by every handler, so all tests run through
		' the same instance.
		_connManager = New ConnectionManager
	End Sub

	Private _connManager As ConnectionManager

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		TestConnection(New ConnectionToken("sqlserver.example", "pdmawds", "datacenter_user", "<password>", True))
	End Sub

	Private Sub CorpTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles submit.Click
		Cursor = Cursors.WaitCursor
		' CreateConnectionToken returns Object, so the cast is needed to reach the token's
		' members.
		Dim sConnectToken = DirectCast(CreateConnectionToken(), ConnectionToken)
		TestConnection(sConnectToken)
		Cursor = Cursors.Default
	End Sub

	Private Sub btnPingHost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPingHost.Click
		' The form is disabled before the empty-host check, so the EnableAllFields call at the end
		' must run on both paths to restore it.
		DisableAllFields()

		Dim status As String = "Pinging " & hostTB.Text & "..."
		SetStatus(status)

		If hostTB.Text.Trim.Length = 0 Then
			MessageBox.Show("You must enter information into the host field before you can ping it!", "No Host specified", MessageBoxButtons.OK, MessageBoxIcon.Error)
		Else
			' Ping receives the trimmed host, and only an IPStatus.Success result counts as found;
			' any other status goes to the failure branch.
			If _connManager.Ping(hostTB.Text.Trim) = IPStatus.Success Then
				status = "Successfully pinged: " & hostTB.Text
				SetStatus(status)

				MessageBox.Show(status, "Host Located", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Else
				status = "Could not connect to the host."
				SetStatus(status)

				MessageBox.Show(status, "Failed to locate host", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End If
		End If

		EnableAllFields()
	End Sub

	Private Sub portTestBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles portTestBtn.Click
		Dim port As Integer
		' A non-numeric entry makes CInt throw, and the handler exits before the form is disabled,
		' so nothing needs re-enabling on that path.
		Try
			port = CInt(portTB.Text.Trim)
		Catch ex As Exception
			MessageBox.Show("Please enter a valid port number.", "Invalid Port", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Exit Sub
		End Try

		SetStatus("Attempting to connect...")
		DisableAllFields()

		Dim errMsg As String = ""
		' errMsg is passed so that IsPortOpen can fill it with the failure text shown in the error
		' box.
		If _connManager.IsPortOpen(portHostTB.Text.Trim, port, errMsg) Then
			MessageBox.Show("Port is open", "Success!", MessageBoxButtons.OK, MessageBoxIcon.Information)
		Else
			MessageBox.Show(errMsg, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End If

		EnableAllFields()
		SetStatus("")
	End Sub

	''' <summary>
	''' Both radio buttons share this handler, so one switch of mode can raise it twice (one button
	''' unchecks, the other checks); applying the field state again has no further effect.
	''' </summary>
	Private Sub ConnectionType_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles winAuthRB.CheckedChanged, sqlAuthRB.CheckedChanged
		DisplayFieldsDependentOnConnectionType()
	End Sub

	Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
		Dim dlg As Object = New About
		About.ShowDialog()
	End Sub

	Private Sub ExitToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem1.Click
		Me.Close()
	End Sub

	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		RunDiagnosticTest()
	End Sub

	Private Sub RunDiagnosticToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunDiagnosticToolStripMenuItem.Click
		RunDiagnosticTest()
	End Sub

	Private Sub ImportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportToolStripMenuItem.Click
		Try
			' Any exception from the import, including one from the fallback file dialog path,
			' ends up in this message box.
			ImportDssFile()
		Catch ex As Exception
			MessageBox.Show("Could not retrieve the connection info", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub displayPasswordCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles displayPasswordCB.CheckedChanged
		If displayPasswordCB.Checked Then
			passwordTB.UseSystemPasswordChar = False
		Else
			passwordTB.UseSystemPasswordChar = True
		End If
	End Sub

	Private Sub ImportFromToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportFromToolStripMenuItem.Click
		Try
			ImportDssFileFromOtherLocation()
		Catch ex As Exception
			MessageBox.Show("Could not load the DBC file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	''' <summary>
	''' CheckValidParameters runs before the form is disabled, so an early exit leaves the controls
	''' usable.
	''' </summary>
	Private Sub TestConnection(ByVal sConnectToken As ConnectionToken)
		If Not CheckValidParameters(sConnectToken) Then
			Exit Sub
		End If

		SetStatus("Establishing a connection...")

		DisableAllFields()
		' The database test runs only after the server is located; on failure the database is
		' never contacted.
		If _connManager.TestServer(sConnectToken) = ServerAccessStatus.ServerLocated Then
			SetStatus("Server Found!")
			MessageBox.Show("Server was located.", "Server Located", MessageBoxButtons.OK, MessageBoxIcon.Information)

			Dim status As DatabaseAccessStatus = _connManager.TestDatabase(sConnectToken)
			' DisplayTestStatus appends to the "Server Found!" status; for a failed login the
			' label ends up as "Server Found! Login Failed.".
			DisplayTestStatus(status)
		Else
			MessageBox.Show("Failed to located the server!", "Network Address Not Found", MessageBoxButtons.OK, MessageBoxIcon.Error)
			SetStatus("Server was NOT Found!")
		End If
		EnableAllFields()
	End Sub

	Private Sub TestServerPermissions(ByVal sConnectToken As ConnectionToken)
		If Not CheckValidParameters(sConnectToken) Then
			Exit Sub
		End If

		SetStatus("Checking Permissions...")

		DisableAllFields()
		Dim errMsg As String = ""

		' The permission check fills errMsg on both success and failure, and the same text is
		' shown in either box.
		If Not _connManager.TestServerPermissions(sConnectToken, errMsg) Then
			SetStatus("Missing Permissions")
			MessageBox.Show(errMsg, "Missing Permissions", MessageBoxButtons.OK, MessageBoxIcon.Error)
		Else
			MessageBox.Show(errMsg, "Permissions Found", MessageBoxButtons.OK, MessageBoxIcon.Information)
		End If
		EnableAllFields()
	End Sub

	Private Function CreateConnectionToken() As Object
		Return New ConnectionToken(serverTB.Text.Trim, databaseTB.Text.Trim, loginTB.Text.Trim, passwordTB.Text.Trim, sqlAuthRB.Checked)
	End Function

	''' <summary>
	''' The icon defaults to Error and only LoginSuccessful switches it to Information; a status
	''' value that no case lists leaves msg and title empty, so the label gets " ." and the box is
	''' blank.
	''' </summary>
	Private Sub DisplayTestStatus(ByVal status As DatabaseAccessStatus)
		Dim msg As String = ""
		Dim title As String = ""
		Dim boxIcon As MessageBoxIcon = MessageBoxIcon.Error

		Select Case status
			Case DatabaseAccessStatus.LoginSuccessful
				msg = "Connected to Database successfully!"
				title = "Connection Established"
				boxIcon = MessageBoxIcon.Information

			Case DatabaseAccessStatus.LoginFailed
				msg = "Login Failed.  " & _
				   "Make sure that the login name and the password are correct"
				title = "Login Failed"

			Case DatabaseAccessStatus.InvalidDatabase
				msg = "That is an invalid database."
				title = "Invalid database."

			Case DatabaseAccessStatus.ConnectionRefused
				msg = "The connection was refused by the database."
				title = "Connection Refused"

			Case DatabaseAccessStatus.SqlError
				msg = "A SQL Error occured."
				title = "SQL Error"

			Case DatabaseAccessStatus.LoginFailedForTrustedConnection
				msg = "That login is not associated with a Windows Authentication login"
				title = "Invalid Windows Auth Login"
		End Select

		SetStatus(" " & title & ".", True)
		MessageBox.Show(msg, title, MessageBoxButtons.OK, boxIcon)
	End Sub

	Private Function CheckValidParameters(ByVal sConnectToken As ConnectionToken) As Boolean
		' The server check comes first, so a blank server gets its own message even when the token
		' would also fail IsValid.
		If sConnectToken.Server.Trim.Length = 0 Then
			MessageBox.Show("Host name cannot be blank", "Missing Fields!", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End If

		If Not sConnectToken.IsValid Then
			Dim msg As String
			Dim title As String

			' The message depends only on the authentication mode, not on which field caused
			' IsValid to fail.
			If sConnectToken.IsSqlAuth Then
				msg = "One of more server connection fields are empty. Please ensure all fields are filled."
				title = "Empty Field(s)"
			Else
				msg = "This userID and password connection cannot be used." & Environment.NewLine & "Please use a different combination."
				title = "Illegal Combination"
			End If
			MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End If

		Return True
	End Function

	''' <summary>
	''' The append mode lets a result be added after an earlier progress message instead of
	''' replacing it.
	''' </summary>
	Private Sub SetStatus(ByVal message As String, Optional ByVal addToExistingStatus As Boolean = False)
		If addToExistingStatus Then
			statusLabel.Text &= message
		Else
			statusLabel.Text = message
		End If
	End Sub

	Private Sub DisplayFieldsDependentOnConnectionType()
		If sqlAuthRB.Checked Then
			EnableLoginPasswordFields()
		Else
			DisableLoginPasswordFields()
		End If
	End Sub

	Private Sub DisableLoginPasswordFields()
		loginTB.Enabled = False
		passwordTB.Enabled = False
	End Sub

	Private Sub EnableLoginPasswordFields()
		loginTB.Enabled = True
		passwordTB.Enabled = True
	End Sub

	Private Sub DisableAllFields()
		' Only the form's direct child controls are visited; disabling a container also blocks the
		' controls nested inside it.
		For Each ctrl As Control In Controls
			ctrl.Enabled = False
		Next
		Enabled = False
	End Sub

	Private Sub EnableAllFields()
		For Each ctrl As Control In Controls
			ctrl.Enabled = True
		Next
		' The blanket enable above also turns the login and password boxes back on, so the
		' authentication-dependent state must be applied again after the loop, or Windows-auth
		' mode would leave them editable.
		DisplayFieldsDependentOnConnectionType()
		Enabled = True
	End Sub

	Private Sub RunDiagnosticTest()
		' The network check runs before the form is disabled, so its early exit needs no
		' re-enable.
		If Not _connManager.IsConnectedToNetwork() Then
			MessageBox.Show("You are not connected to the network.  In order to run a diagnostic test, you must first establish an internet connection", "Network Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Exit Sub
		End If

		DisableAllFields()
		' The Try keeps any failure from the diagnostic or the save away from EnableAllFields, so
		' the form is always re-enabled afterwards.
		Try
			Dim sConnectToken = DirectCast(CreateConnectionToken(), ConnectionToken)

			If CheckValidParameters(sConnectToken) Then
				Dim ds = _connManager.GetDiagnosticResults(sConnectToken)

				Dim dlg As New SaveFileDialog
				' The time stamp uses dots between the time parts, because colons are not allowed
				' in Windows file names.
				dlg.FileName = "RalneTix_" & DateTime.Now.ToString("dd-MMM-yyyyTHH.mm.ss") & ".diag"
				dlg.Filter = "Diagnostic File |*.diag"

				' If the dialog is cancelled, the collected results are discarded without a
				' message.
				If dlg.ShowDialog = DialogResult.OK Then
					If _connManager.SaveEncodedFile(dlg.FileName, ds) Then
						MessageBox.Show("File Saved.", "Save Successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Else
						MessageBox.Show("Failed to Save File!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
					End If
				End If
			End If
		Catch ex As Exception
			MessageBox.Show("An error occured while attempting to generate the diagnostic file!" & Environment.NewLine & ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
		EnableAllFields()
	End Sub

	''' <summary>
	''' The fields are compared against an empty string without trimming, so a value of only spaces
	''' passes; the login is required only under SQL authentication.
	''' </summary>
	Private Function EnoughInformationToRunDiagnostic(ByVal sConnectToken As ConnectionToken) As Boolean
		If sConnectToken.Server = "" Then
			MessageBox.Show("'Server' cannot be blank under Server Connection", "Empty Field", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End If
		If sConnectToken.Database = "" Then
			MessageBox.Show("'Database' cannot be blank under Server Connection", "Empty Field", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End If

		If sConnectToken.IsSqlAuth Then
			If sConnectToken.Login = "" Then
				MessageBox.Show("'Login' cannot be blank under Server Connection", "Empty Field", MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			End If
		End If
		Return True
	End Function

	Private Sub ImportDssFile()
		Dim filename = "C:\Program Files\BelmeMex Corporation\MCEGold\UI\mcegold.dbc"
		' The manager returns Nothing when it cannot read a token from this fixed install path,
		' and the user is then asked to pick the file.
		Dim connToken = _connManager.ImportDssFile(filename)

		If connToken IsNot Nothing Then
			PopulateFieldsWithConnectionToken(connToken)
		Else
			ImportDssFileFromOtherLocation()
		End If
	End Sub

	Private Sub ImportDssFileFromOtherLocation()
		Dim dlg As New OpenFileDialog
		dlg.Filter = "DBC|*.dbc"

		If dlg.ShowDialog = DialogResult.OK Then
			Dim connToken = _connManager.ImportDssFile(dlg.FileName)
			' Any exception raised while filling the fields from the token is caught by the menu
			' handler that started the import.
			PopulateFieldsWithConnectionToken(connToken)
		End If
	End Sub

	Private Sub PopulateFieldsWithConnectionToken(ByVal sConnectToken As ConnectionToken)
		' The imported server fills the server field, and its host and port the port test's.
		Dim host As String = Nothing, port As Integer
		ConnectionManager.SplitServer(sConnectToken.Server, host, port)
		portHostTB.Text = host
		portTB.Text = port.ToString
		serverTB.Text = sConnectToken.Server
		databaseTB.Text = sConnectToken.Database

		' Setting a radio button raises ConnectionType_Changed when its value changes, which
		' enables or disables the login fields; under Windows authentication they keep their
		' earlier text.
		If sConnectToken.IsSqlAuth Then
			loginTB.Text = sConnectToken.Login
			passwordTB.Text = sConnectToken.Password
			sqlAuthRB.Checked = True
		Else
			winAuthRB.Checked = True
		End If
	End Sub

End Class
