' Updates a SQL Server database's structure and reference data to a target version, run by hand,
' from command-line switches, or over a queue of MDF/LDF file pairs. The constructor reads the
' switches, initializeForm fills the connection fields and the target version, and
' runUpdateSequence then tests the connection and rights, reads the stored version, compares it
' with the target and hands the work to clsDBUpdate. testServerConnection must run before any
' other database helper, because it builds the _connectToken they all use. _currentDBVersion and
' _activeDBVersion carry the two versions between the comparison methods. The cancel handlers set
' _stopProcess and _stopQueueProcess, and the long loops read them between steps while pumping
' messages with DoEvents.
Imports System.IO
Imports belmemex.util

Public Class FormUpdate
    ''' <summary>
    ''' Built only by testServerConnection. The rights tests, getCurrentDBVersion, getDBInfo and
    ''' both compatibility-level methods all read it, so they must not run before a successful
    ''' connection test.
    ''' </summary>
    Dim _connectToken As ConnectionToken
    ''' <summary>
    ''' Version read from db_info and brought to three dot-separated parts by getCurrentDBVersion.
    ''' The queue sets it back to "" before each file, so a run that never read a version can be
    ''' told apart from one that did.
    ''' </summary>
    Dim _currentDBVersion As String = ""
    ''' <summary>
    ''' Target version of the run. It comes from the setup file, is replaced by the -db_version
    ''' switch, and the queue replaces it with the queue text box when that text has three parts.
    ''' </summary>
    Dim _activeDBVersion As String
    ''' <summary>
    ''' True from the start of an update or debug run until its common tail, and the close handlers
    ''' check it. The declined-prompt returns inside runUpdateSequence clear it themselves.
    ''' </summary>
    Dim _runningProcess As Boolean
    Dim _dsDBInfo As DataSet
    Dim _objDBUpdate As clsDBUpdate
    ''' <summary>
    ''' Plain XML connection token next to the executable. It is read only when the encrypted token
    ''' below is absent.
    ''' </summary>
    Dim _tokenFile As String = Path.Combine(Application.StartupPath, "token.xml")
    Dim _encryptedTokenFile As String = Path.Combine(Application.StartupPath, "token.enc")
    ''' <summary>
    ''' Cleared at the start of each run. Set by the close, form-closing and queue-cancel handlers,
    ''' which can only run mid-update because the update pumps messages with DoEvents.
    ''' </summary>
    Public _stopProcess As Boolean = False
    Dim _paramSQLConnection As String = ""
    ''' <summary>
    ''' Value of -db_version with any single quotes stripped. When not empty, it replaces the
    ''' setup-file version as the target.
    ''' </summary>
    Dim _updateSpecificDBVersion As String = ""
    ''' <summary>
    ''' Set by -specific_site together with _specificSiteCode, and passed to the references step so
    ''' it can be limited to one site.
    ''' </summary>
    Dim _runOnSpecificSite As Boolean = False
    Dim _specificSiteCode As String = ""
    ''' <summary>
    ''' Filled from the token's debug table. When not empty, the update button runs
    ''' runDebugSpecialUpdateTesting for this interface instead of the normal update.
    ''' </summary>
    Dim _specificInterfaceToRun As String = ""
    ''' <summary>
    ''' Set by -auto_close. The form closes after an update only when testVersions also reports
    ''' matching versions.
    ''' </summary>
    Dim _closeOnCompletion As Boolean = False
    ''' <summary>
    ''' Set by -auto_run and also by the queue while it runs. It skips the yes/no prompts for
    ''' backup, rights and the up-to-date notice; the other message boxes still appear.
    ''' </summary>
    Dim _autoRun As Boolean = False

    Sub New()
        InitializeComponent()
        ' GetCommandLineArgs also returns the executable path, which matches no case. Each
        ' argument is split on "=", and the value is the text between the first "=" and any second
        ' one. A value switch given without "=" throws here, because temp(1) does not exist.
        Dim cmds = Environment.GetCommandLineArgs
        Dim temp() As String
        For Each cmd As String In cmds
            temp = cmd.Split("=")
            ' Only the switch name is lower-cased, so "-AUTO_RUN" works but the values keep their
            ' case.
            Select Case temp(0).ToLower
                Case "-specific_site"
                    _runOnSpecificSite = True
                    _specificSiteCode = temp(1)
                Case "-sql_connection"
                    _paramSQLConnection = temp(1)
                Case "-db_version"
                    _updateSpecificDBVersion = temp(1).Replace("'", "")
                Case "-auto_close"
                    _closeOnCompletion = True
                Case "-auto_run"
                    _autoRun = True
            End Select

        Next
        ' Must run after the switches are read, because it uses _paramSQLConnection and
        ' _updateSpecificDBVersion to override the token file and the setup-file version.
        initializeForm()
        Application.DoEvents()
        ' With -auto_run the form is shown before the update, because otherwise it would not
        ' appear until the constructor returns. The whole update then runs inside the constructor.
        If _autoRun Then
            Me.Show()
            runUpdateSequence()
        End If

    End Sub
    ''' <summary>
    ''' Shows the login and password fields only while SQL authentication is selected. Both boxes
    ''' are reset to the placeholder on every change, so credentials loaded from the token file are
    ''' overwritten when the option is switched.
    ''' </summary>
    Private Sub secWinRB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles secWinRB.CheckedChanged
        logInLabel.Visible = secSqlRB.Checked
        logInTB.Visible = secSqlRB.Checked
        passwordLabel.Visible = secSqlRB.Checked
        passwordTB.Visible = secSqlRB.Checked
        logInTB.Text = "********"
        passwordTB.Text = "********"

    End Sub

    ''' <summary>
    ''' During a run this does not close the form. It sets the stop flag and disables the button,
    ''' and the run's common tail enables the button again once it reaches its next stop check.
    ''' </summary>
    Private Sub closeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeBtn.Click
        If _runningProcess Then
            If MessageBox.Show("The database update process is still running. Do you wish to stop it?", "Database update", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                _stopProcess = True
                closeBtn.Enabled = False
                statusLabel.Text = "Status: Stopping Process"
            End If
            setCloseBtnText()

        Else
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' While an update runs, e.Cancel is set, so the form stays open whatever the answer. The flag
    ''' only tells a running loop to stop at its next check.
    ''' </summary>
    Private Sub FormUpdate_Closing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If _runningProcess Then
            e.Cancel = True
            If MessageBox.Show("The database update process is still running. Do you wish to stop it?", "Database update", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                _stopProcess = True
                statusLabel.Text = "Status: Stopping Process"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Values are applied in a fixed order: the setup-file version, then the token file's fields,
    ''' then the -sql_connection fields, then the -db_version version. A later source always wins.
    ''' </summary>
    Private Sub initializeForm()
        Dim logDirectory As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "log")
        Dim version As String
        Dim setup_file_path As String = Path.Combine(Application.StartupPath, "setup.isn")
        version = getDBVersionFromISNFile(setup_file_path)

        cancelQueueBtn.Enabled = False
        ' The queue panel is hidden and the window is compact by default. Only the token file's
        ' debug mode widens it.
        mainSC.Panel2Collapsed = True
        Me.Width = 506
        Me.Height = 336
        ' Any failure while reading the token, such as a missing table, row or column, is
        ' swallowed. Fields filled before the failure keep their values.
        If System.IO.File.Exists(_tokenFile) Or System.IO.File.Exists(_encryptedTokenFile) Then
            Dim dsToken As New DataSet
            Try
                If System.IO.File.Exists(_encryptedTokenFile) Then
                    dsToken = General.getEncodedXMLFileWithUnknownEncoding(_encryptedTokenFile)
                Else
                    dsToken.ReadXml(_tokenFile)
                End If

                ' Only the first row of the token table is used.
                With dsToken.Tables("token").Rows(0)
                    serverTB.Text = .Item("Server")
                    databaseTB.Text = .Item("database")
                    logInTB.Text = .Item("userName")
                    passwordTB.Text = .Item("password")


                End With
                ' The debug table is read after the connection fields, so a token without it still
                ' loads the credentials before the exception is swallowed.
                With dsToken.Tables("debug").Rows(0)
                    ' A mode of 1 opens the queue panel. The optional run_specific_interface
                    ' column switches the update button into interface-testing mode.
                    If .Item("mode") = 1 Then
                        mainSC.Panel2Collapsed = False
                        Me.Width = 975
                        If dsToken.Tables("debug").Columns.Contains("run_specific_interface") Then
                            _specificInterfaceToRun = .Item("run_specific_interface")
                        End If

                    End If
                End With
            Catch ex As Exception

            End Try
        End If
        If _paramSQLConnection <> "" Then

            ' Expects user:password:server:database, e.g. "sa:pw:SRV01:Shop" fills login "sa",
            ' password "pw", server "SRV01" and database "Shop". Fewer than four parts throws
            ' outside any Try, and a colon inside a value shifts every later field.
            Dim temp = _paramSQLConnection.Split(":")
            logInTB.Text = temp(0)
            passwordTB.Text = temp(1)
            serverTB.Text = temp(2)
            databaseTB.Text = temp(3)

        End If
        If _updateSpecificDBVersion <> "" Then
            version = _updateSpecificDBVersion
        End If
        ' The target is fixed here for interactive runs. The queue may replace it later from its
        ' text box.
        _activeDBVersion = version
        queueDBUpdateTB.Text = version
        Try

            ' Log folder under My Documents. createLog writes its files here.
            If Directory.Exists(logDirectory) = False Then
                Directory.CreateDirectory(logDirectory)
            End If
            detailStatusLabel.Visible = False
            statusLabel.Text = "NOTE: Prior to running the update, please" & Environment.NewLine & "make a backup of the database."
            Application.DoEvents()
            Me.CenterToScreen()
            Me.Text = "MCEGold Database Update - Version ( " & version & " )"

            Application.DoEvents()
        Catch ex As Exception
            ' If anything in this block fails, the message is shown and the form closes itself.
            MessageBox.Show("Some components could not be loaded." & Environment.NewLine & "This program will now close." & Environment.NewLine & "Error - " & ex.Message, "Loading Error")
            Me.Close()
            Me.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the close button's caption in step with _runningProcess; it reads Cancel during a run.
    ''' </summary>
    Private Sub setCloseBtnText()
        If _runningProcess Then
            closeBtn.Text = "Cancel"
        Else
            closeBtn.Text = "Close"
        End If
    End Sub
    Delegate Sub updateDetailStatusLabelCallback(ByVal newString As String)
    ''' <summary>
    ''' Can be called from outside the form. When the caller is not on the UI thread, the update is
    ''' queued with BeginInvoke so the label is only touched on the thread that owns it.
    ''' </summary>
    Public Sub updateDetailStatusLabel(ByVal value As String)
        If Me.detailStatusLabel.InvokeRequired Then
            Dim d As New updateDetailStatusLabelCallback(AddressOf updateDetailStatusLabel)
            Me.BeginInvoke(d, New Object() {value})
        Else
            detailStatusLabel.Text = value
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' A debug interface name from the token file sends the button to the interface test instead of
    ''' the update.
    ''' </summary>
    Private Sub updateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updateButton.Click
        If _specificInterfaceToRun = "" Then
            runUpdateSequence()
        Else
            runDebugSpecialUpdateTesting(_specificInterfaceToRun)
        End If
    End Sub
    ''' <summary>
    ''' The parameter is False when the queue calls, so a database that is already up to date does
    ''' not close the form. Every path except the declined-prompt returns reaches the common tail at
    ''' the end, which clears the running flag and resets the buttons.
    ''' </summary>
    Private Sub runUpdateSequence(Optional ByVal close_on_completion_and_auto_run_is_true As Boolean = True)
        Dim close_form As Boolean = False
        Dim message As String = ""
        ' Disabled at once so a second click cannot start a nested run while DoEvents pumps
        ' messages.
        updateButton.Enabled = False

        detailStatusLabel.Text = "..."
        detailStatusLabel.Visible = True
        message = "NOTE: Prior to running the update, please" & Environment.NewLine & "make a backup of the database." & Environment.NewLine & "Do you wish to continue with the update?"
        If Not _autoRun Then
            If MessageBox.Show(message, "Database update", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                statusLabel.Text = "Status: Update cancelled"
                Application.DoEvents()
                updateButton.Enabled = True
                Return
            End If
        End If

        ' _stopProcess is cleared here, so a cancel from an earlier run cannot stop this one.
        _runningProcess = True
        _stopProcess = False
        setCloseBtnText()
        statusLabel.Text = "Status: Testing server"
        Application.DoEvents()
        ' Builds _connectToken from the text boxes. A failure shows its own message and skips the
        ' whole update.
        If testServerConnection() Then
            Dim sqlRights As Boolean
            ' The server version decides which rights check runs, since the two checks query
            ' different system tables.
            If getSQLVersion() = "2000" Then
                sqlRights = testSQL2000ConnectionRights()
            Else
                sqlRights = testConnectionRights()
            End If
            ' Missing rights only warn, and in auto-run they do not stop the update.
            If Not sqlRights Then
                If Not _autoRun Then
                    message = "This account may not have the necessary rights needed to update this database." & Environment.NewLine & _
                              "Updates may not be able to be completed successfully." & Environment.NewLine & "Do you wish to continue with the update?"
                    If MessageBox.Show(message, "Insufficient Rights", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                        statusLabel.Text = "Status: Update cancelled"
                        Application.DoEvents()
                        _runningProcess = False
                        updateButton.Enabled = True
                        Return
                    End If
                End If
            End If

            Try
                ' False means version_id is below 1002. Other failures throw and land in the Catch
                ' below.
                If Not getCurrentDBVersion() Then
                    statusLabel.Text = "The selected database's version is not supported by this update."
                    Application.DoEvents()
                    MessageBox.Show("The selected database's version is not supported by this update." & Environment.NewLine & "Please contact BelmeMex tech support", "Database Update Error")
                    Exit Try

                End If

                If _dsDBInfo Is Nothing Then
                    statusLabel.Text = "Status: Could not retrieve information from the server." & Environment.NewLine & "Please ensure this userID has sufficient rights."
                    Application.DoEvents()
                    Exit Try
                End If

                ' Shown even in auto-run, so an unattended run can still wait here for an answer.
                If isDBUpdateGoingTo3210() Then
                    message = "CAUTION!" & Environment.NewLine & "Updating this database to version 3.2.10 or newer will change your " & Environment.NewLine & _
                        "MCEGold Program to an Annual Subscription Software." & Environment.NewLine & "Do you wish to continue with the update?"
                    If MessageBox.Show(message, "Update Confirmation", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                        statusLabel.Text = "Status: Update cancelled"
                        Application.DoEvents()
                        _runningProcess = False
                        updateButton.Enabled = True
                        Return
                    End If
                End If

                ' 0 means the versions are equal, -1 means the database is newer than the target,
                ' and 1 means the target is newer and an update runs.
                Dim dbVersionsIsSameOrOlder As Integer = compareDBVersions()
                If dbVersionsIsSameOrOlder = 0 Then
                    If Not _autoRun Then
                        MessageBox.Show("Database is up to date. No update is necessary.", "Status", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        statusLabel.Text = "Status: Database is up to date. No update is necessary."
                    Else
                        If close_on_completion_and_auto_run_is_true Then
                            close_form = True

                        End If
                    End If
                    Application.DoEvents()
                ElseIf dbVersionsIsSameOrOlder = -1 Then
                    MessageBox.Show("Database is newer than this update version allows. Please contact Tech Support.", "Status", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    statusLabel.Text = "Status: Database newer than this version."
                    updateButton.Enabled = True
                    _runningProcess = False
                    Exit Try
                Else
                    Dim compat_level As Boolean
                    ' A level below 90 blocks the update. In auto-run the level is first raised,
                    ' and compat_level is inverted so that it stays True, and blocks, only when
                    ' raising failed.
                    If Not getDBCompatibilityLevel() Then
                        compat_level = True
                        If _autoRun Then
                            compat_level = setDBCompatibilityLevel()
                            compat_level = Not (compat_level)
                        End If
                        If compat_level Then
                            MessageBox.Show("The database compatible version is less than 2005." & Environment.NewLine & "MCEGold requires a database version of 2005 or greater." & Environment.NewLine & "Please contact your IT Support", "Status", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            statusLabel.Text = "Status: Incompatible Database Version."
                            _runningProcess = False
                            Exit Try
                        End If


                    End If

                    ' It's important that both _activeDBVersion and _currentDBVersion are the according database versions, otherwise 
                    ' sequential updates may not work! _currentDBVersion = version in database. _activeDBVersion = version selected for udpate process
                    ' Only _activeDBVersion may be set to the latest update version or any other custom version by the user as far as not higher as _currentDBVersion
                    _objDBUpdate = New clsDBUpdate(Me, 0, Application.StartupPath, _connectToken)
                    statusLabel.Text = "Status: Checking Scripts"
                    Application.DoEvents()
                    ' Stops before any change when the script set holds no scripts for the target
                    ' version.
                    If Not _objDBUpdate.doesUpdateVersionExistInScripts(_activeDBVersion) Then
                        statusLabel.Text = "Status: Missing scripts necessary for this update"
                        Application.DoEvents()
                        Exit Try
                    End If

                    statusLabel.Text = "Status: Updating tables"

                    Application.DoEvents()
                    Dim bUpdated As Boolean = False
                    Dim bUpdatedVersion As Boolean = False

                    ' bUpdated and bUpdatedVersion start False and are read after this call. A
                    ' result of -1 skips the table and reference steps, but testVersions below
                    ' still runs and sets the final status.
                    Dim UpdateResult As Integer = _objDBUpdate.checkDBStructure(_dsDBInfo, AppMode.AppMode_Stand_Alone, _activeDBVersion, bUpdated, bUpdatedVersion, statusLabel, currentStructureLabel, currentUpdateLabel, currentInsertLabel)
                    If UpdateResult = -1 Then
                        'do nothing
                    Else

                        ' Stop checks sit only between steps, so a cancel takes effect after the
                        ' current step returns.
                        If _stopProcess Then
                            Exit Try
                        End If

                        If bUpdated Then
                            ' After a table update, the version is taken from the first db_info
                            ' row and pushed back to the updater before the references step.
                            _currentDBVersion = _dsDBInfo.Tables(0).Rows(0)("db_version")
                            _objDBUpdate.setDBInfoDBVersion(_currentDBVersion)
                            statusLabel.Text = "Status: Table update successful"
                            Application.DoEvents()
                        Else
                            statusLabel.Text = "Status: No changes needed for tables"
                            Application.DoEvents()
                        End If


                        'RightsNRoles Update
                        statusLabel.Text = "Status: Testing User Rights"
                        Application.DoEvents()
                        ' Runs after the table step and before the reference scripts, on the same
                        ' _dsDBInfo.
                        _objDBUpdate.checkUserRightsDef(_dsDBInfo, False)
                        _objDBUpdate.appendDBInfoIntegrationInfo()

                        statusLabel.Text = "Status: Testing references"
                        Application.DoEvents()
                        ' The references step gets both versions and the site limit from
                        ' -specific_site, and reports on the labels passed in.
                        Dim bRefsUpdated As Boolean = _objDBUpdate.checkReferencesUpdateRoutine(_currentDBVersion, _activeDBVersion, bUpdatedVersion, statusLabel, detailStatusLabel, _runOnSpecificSite, _specificSiteCode, currentUpdateLabel, currentInsertLabel)

                        If _stopProcess Then
                            Exit Try
                        End If

                        If bRefsUpdated Then
                            _objDBUpdate.setDBInfoDBVersion(_currentDBVersion)
                            ' Writes _currentDBVersion into the updater and into the first db_info
                            ' row, so later steps and testVersions see the same value.
                            _dsDBInfo.Tables(0).Rows(0)("db_version") = _currentDBVersion
                            statusLabel.Text = "Status: References updated"
                            Application.DoEvents()
                        Else
                            statusLabel.Text = "Status: No references update needed"
                            Application.DoEvents()
                        End If

                        If _stopProcess Then
                            Exit Try
                        End If
                    End If
                    ' testVersions always writes the final status text. The form closes only when
                    ' the versions match and -auto_close was given.
                    If testVersions() And _closeOnCompletion Then
                        close_form = True
                    End If
                    If statusLabel.Text.ToLower.Contains("run the database update again") Then
                        updateButton.Enabled = True
                    End If

                End If

            Catch ex As Exception
                ' Any exception from the steps above ends here. The common tail still resets the
                ' form afterwards.
                statusLabel.Text = "An error occurred while updating the database"
                Application.DoEvents()

                MessageBox.Show("An error occurred during the database update - " & Environment.NewLine & ex.Message & Environment.NewLine & Environment.NewLine & _
                                "Please ensure that : " & Environment.NewLine & " - the server is connected" & Environment.NewLine & " - your user account has the rights to update/alter the database" _
                                , "Database Update Error")


            End Try

        Else
            statusLabel.Text = "Status: Could not connect to server"
            updateButton.Enabled = True
            Application.DoEvents()
        End If

        ' Common tail. _runningProcess is cleared before Me.Close so FormClosing does not cancel
        ' the close.
        _runningProcess = False
        updateButton.Enabled = True
        detailStatusLabel.Visible = False
        closeBtn.Enabled = True
        ' The stop message replaces whatever status the last step wrote.
        If _stopProcess Then
            statusLabel.Text = "Status: Database Update Stopped"

        End If
        setCloseBtnText()
        If close_form Then
            Me.Close()

        End If

    End Sub
    ''' <summary>
    ''' Debug path that runs a single named interface through clsDBUpdate instead of the full
    ''' update. It uses the same connection test and tail handling as runUpdateSequence.
    ''' </summary>
    Private Sub runDebugSpecialUpdateTesting(ByVal interface_to_test As String)
        Dim message As String = ""

        Dim status_message As String = ""
        Dim interface_status As Boolean = False
        updateButton.Enabled = False

        detailStatusLabel.Text = "..."
        detailStatusLabel.Visible = True
        message = "NOTE: YOU ARE RUNNING DEBUG MODE FOR INTERFACE : " & Environment.NewLine & interface_to_test & Environment.NewLine _
                    & "Do you wish to continue with the testing?"
        If Not _autoRun Then
            If MessageBox.Show(message, "Database Testing", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                statusLabel.Text = "Status: Testing cancelled"
                Application.DoEvents()
                updateButton.Enabled = True
                Return
            End If
        End If

        _runningProcess = True
        _stopProcess = False
        setCloseBtnText()
        statusLabel.Text = "Status: Testing server"
        Application.DoEvents()
        If testServerConnection() Then
            Try

                ' Builds a fresh updater on the token just set by testServerConnection.
                _objDBUpdate = New clsDBUpdate(Me, 0, Application.StartupPath, _connectToken)
                interface_status = _objDBUpdate.runSpecialUpdateCases("", "", statusLabel, status_message, True, interface_to_test)
                ' The box shows the returned status and message whether the interface succeeded or
                ' not.
                MessageBox.Show("Interface tracking -  Status [" & interface_status & "] " & Environment.NewLine & status_message, "Interface Testing Error")

            Catch ex As Exception
                statusLabel.Text = "An error occurred while testing interface"
                Application.DoEvents()
                MessageBox.Show("An error occurred during the inteface testing - " & Environment.NewLine & ex.Message, "Interface Testing Error")
            End Try

        Else
            statusLabel.Text = "Status: Could not connect to server"
            updateButton.Enabled = True
            Application.DoEvents()
        End If

        _runningProcess = False
        updateButton.Enabled = True
        detailStatusLabel.Visible = False
        closeBtn.Enabled = True
        setCloseBtnText()

    End Sub
    ''' <summary>
    ''' Starts from "2000" and returns "2005" for any version text without "2000", so every newer
    ''' server also gets the newer rights check.
    ''' </summary>
    Private Function getSQLVersion() As String
        Dim return_value As String = "2000"
        Dim version As String = ""
        Dim sql_smo As New SQLSMO_Interface
        Try
            sql_smo.initialize(_connectToken, False, "-1")
            sql_smo.RDMS_Info(version, "0", "0", "0", "0", "0", "0")
            If Not version.Contains("2000") Then
                return_value = "2005"
            End If
        Catch ex As Exception
            'do nothing as it's run in try catch later. 
            return_value = False

        Finally
            ' The SMO connection is closed on both the success and the failure path.
            sql_smo.closeConnection()
        End Try
        Return return_value
    End Function
    ''' <summary>
    ''' Checks that the fields are filled, builds _connectToken and proves it by opening and closing
    ''' a plain SqlConnection. SQL authentication needs both login and password; Windows
    ''' authentication ignores them.
    ''' </summary>
    Public Function testServerConnection() As Boolean
        Dim return_value As Boolean = False
        Dim credentialTest As Boolean = True
        Dim connectionToken As ConnectionToken.connectionType = belmemex.util.ConnectionToken.connectionType.sql_authentication
        Try
            If secSqlRB.Checked Then
                If Not (logInTB.Text.Length > 0 And passwordTB.Text.Length > 0) Then
                    credentialTest = False
                End If
            End If
            If serverTB.Text.Length > 0 And databaseTB.Text.Length > 0 And credentialTest Then
                Dim testConn As New SqlClient.SqlConnection
                ' With Windows authentication the token uses the current Windows user instead of
                ' the login and password boxes.
                If secWinRB.Checked Then
                    connectionToken = belmemex.util.ConnectionToken.connectionType.direct_from_current_windows_user_without_token
                End If
                ' Same constructor call as buildConnToken, except for the last argument, 15 here
                ' against 900 there.
                _connectToken = New ConnectionToken(connectionToken, logInTB.Text, passwordTB.Text, serverTB.Text, databaseTB.Text, True, "1433", "", belmemex.util.ConnectionToken.security_mode.unencrypted, Nothing, Nothing, 1, 15)
                testConn.ConnectionString = _connectToken.GetSqlAuthenticationConnectionString
                testConn.Open()
                testConn.Close()
                return_value = True
            Else
                MessageBox.Show("Some fields are empty." & Environment.NewLine & "Please enter all textboxes with the relevant information", "Missing Field", MessageBoxButtons.OK)
                updateButton.Enabled = True

            End If
        Catch ex As Exception
            Dim errorMsg As String
            ' InStr returns the match position, and any position above 0 counts as True, so any
            ' message containing "Error Locating" gets the short text.
            If InStr(ex.Message, "Error Locating") Then
                errorMsg = "Cannot locate server"
            Else
                errorMsg = "Error connecting to database. Please check the entered information." & Environment.NewLine & ex.Message
            End If


            MessageBox.Show(errorMsg, "Connection Status", MessageBoxButtons.OK)
            return_value = False
        End Try
        Return return_value

    End Function


    ''' <summary>
    ''' Returns True only when some returned row has assignedGroup db_owner with state_desc grant.
    ''' If the first row has no assignedGroup, the result is False even if later rows qualify.
    ''' </summary>
    Private Function testConnectionRights() As Boolean
        Dim rightsDataSet As New DataSet
        Dim test_group As String = ""
        Dim return_value As Boolean = False
        Try

            ' Any exception from the query is rethrown there and turns into False here.
            runRightsTest(rightsDataSet, secSqlRB.Checked)
            If Not rightsDataSet Is Nothing Then
                If rightsDataSet.Tables(0).Rows.Count > 0 Then
                    If Not rightsDataSet.Tables(0).Rows(0).Item("assignedGroup") Is DBNull.Value Then
                        Dim foundRows() As DataRow = rightsDataSet.Tables(0).Select("assignedGroup='db_owner' and state_desc='grant'")
                        If foundRows.Length > 0 Then
                            return_value = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            return_value = False
        End Try
        Return return_value

    End Function
    ''' <summary>
    ''' db_owner or dbo membership passes at once. Otherwise exactly one row is needed for each of
    ''' db_datareader and db_datawriter: rows {db_datareader, db_datawriter} give True, and
    ''' {db_datareader} alone gives False.
    ''' </summary>
    Private Function testSQL2000ConnectionRights() As Boolean
        'create the server connection
        Dim tokenGroups() As String = {"db_datareader", "db_datawriter"}
        Dim returnValue As Boolean = False

        Try
            Dim rights_dataset As New DataSet
            runSQL2000RightsTest(rights_dataset, secSqlRB.Checked)
            If Not rights_dataset Is Nothing Then
                If rights_dataset.Tables(0).Rows.Count > 0 Then
                    If Not rights_dataset.Tables(0).Rows(0).Item("assignedGroup") Is DBNull.Value Then
                        Dim foundRows() As DataRow = rights_dataset.Tables(0).Select("assignedGroup='db_owner' or assignedGroup='dbo'")
                        If foundRows.Length = 0 Then
                            ' The loop stops at the first group whose row count is not 1, so it
                            ' returns True only when all groups in tokenGroups passed.
                            For i As Integer = 0 To tokenGroups.Length - 1
                                foundRows = rights_dataset.Tables(0).Select("assignedGroup='" & tokenGroups(i) & "'")
                                If foundRows.Length = 1 Then
                                    returnValue = True
                                Else
                                    returnValue = False
                                    Exit For

                                End If

                            Next

                        Else
                            returnValue = True
                        End If
                    End If
                End If


            End If
        Catch ex As Exception
            returnValue = False
        End Try
        Return returnValue
    End Function
    ''' <summary>
    ''' Collects the login's roles and permissions by joining the database principals to the logins,
    ''' permissions and role memberships. Rows are limited to the given login in master or in the
    ''' selected database. Errors are rethrown to testConnectionRights.
    ''' </summary>
    Private Function runRightsTest(ByRef rights_dataset As DataSet, ByVal is_sql_authentication As Boolean) As Boolean
        Dim dbServerConnection As New SqlClient.SqlConnection
        Dim dbServerCmd As New SqlClient.SqlCommand
        Dim return_value As Boolean = False
        Dim tempSQLString As String = ""
        Dim dataAdapter As New SqlClient.SqlDataAdapter
        Dim loginName As String
        Try
            rights_dataset = New DataSet
            If is_sql_authentication Then
                loginName = logInTB.Text
            Else
                loginName = System.Security.Principal.WindowsIdentity.GetCurrent().Name.ToString()
            End If
            tempSQLString = "SELECT logins.dbname, logins.loginname, pp.name, " & _
                " p.name AS assignedGroup, logins.denylogin, logins.hasaccess, logins.sysadmin, logins.dbcreator, dp.class_desc, " & _
                " dp.permission_name, dp.state_desc, pp.type, pp.type_desc, pp.default_schema_name" & _
                " FROM sys.database_principals AS pp " & _
                " left JOIN sys.syslogins AS logins ON pp.sid = logins.sid " & _
                " left JOIN sys.database_permissions AS dp ON pp.principal_id = dp.grantee_principal_id" & _
                " left JOIN sys.database_role_members roles ON roles.member_principal_id = pp.principal_id" & _
                " left JOIN sys.database_principals p ON roles.role_principal_id = p.principal_id" & _
                " where logins.loginname=@loginName and (logins.dbname='master' or logins.dbname=@dbName)"

            dbServerConnection.ConnectionString = _connectToken.GetSqlAuthenticationConnectionString
            dbServerConnection.Open()

            'set command object in DB and set command text
            dbServerCmd.Connection = dbServerConnection
            'set command object in DB and set command text
            dbServerCmd.CommandText = tempSQLString
            ' The login and database name are passed as parameters and not joined into the SQL
            ' text.
            dbServerCmd.Parameters.AddWithValue("@loginName", loginName)
            dbServerCmd.Parameters.AddWithValue("@dbName", databaseTB.Text)

            dataAdapter.SelectCommand = dbServerCmd
            dataAdapter.Fill(rights_dataset, "rights")
            return_value = True


        Catch ex As Exception
            Throw ex
        Finally

            If dbServerConnection.State = ConnectionState.Open Then
                dbServerConnection.Close()
            End If
        End Try
        Return return_value
    End Function

    ''' <summary>
    ''' Older-server form of runRightsTest. For "sa" it reads master's login table; for any other
    ''' login it lists the login's membership in the four database roles named in the query.
    ''' </summary>
    Private Function runSQL2000RightsTest(ByRef rights_dataset As DataSet, ByVal is_sql_authentication As Boolean) As Boolean
        Dim dbServerConnection As New SqlClient.SqlConnection
        Dim dbServerCmd As New SqlClient.SqlCommand
        Dim return_value As Boolean = False
        Dim tempSQLString As String = ""
        Dim dataAdapter As New SqlClient.SqlDataAdapter
        Dim originalDatabase As String = _connectToken.Database

        Try
            With _connectToken

                rights_dataset = New DataSet
                Dim loginName As String
                If is_sql_authentication Then
                    loginName = logInTB.Text
                Else
                    loginName = System.Security.Principal.WindowsIdentity.GetCurrent().Name.ToString()
                End If

                If loginName.ToLower = "sa" Then
                    tempSQLString = "SELECT sysxlogins.name as user_name, sysusers.name as assignedGroup FROM sysxlogins left join sysusers on sysusers.sid=sysxlogins.sid where sysxlogins.name=@loginName"
                    ' The shared token's database is switched to master for this query. Finally
                    ' restores it, so later calls still reach the selected database.
                    .Database = "master"
                Else
                    tempSQLString = "SELECT USER_NAME(memberuid) as user_name, USER_NAME(groupuid) as assignedGroup" & _
                      " FROM sysmembers WHERE USER_NAME(groupuid) IN ('db_owner', 'db_accessadmin', 'db_datareader','db_datawriter') and " & _
                      " USER_NAME(memberuid) IN (@loginName)"
                End If

                dbServerConnection.ConnectionString = .GetSqlAuthenticationConnectionString
                dbServerConnection.Open()

                'set command object in DB and set command text
                dbServerCmd.Connection = dbServerConnection
                'set command object in DB and set command text
                dbServerCmd.CommandText = tempSQLString
                dbServerCmd.Parameters.AddWithValue("@loginName", loginName)

                dataAdapter.SelectCommand = dbServerCmd
                dataAdapter.Fill(rights_dataset, "rights")
                return_value = True
            End With

        Catch ex As Exception
            Throw ex
        Finally

            If dbServerConnection.State = ConnectionState.Open Then
                dbServerConnection.Close()
            End If
            ' Runs on success and on failure, so _connectToken never keeps master as its database.
            _connectToken.Database = originalDatabase
        End Try
        Return return_value
    End Function
    ''' <summary>
    ''' Reads db_info, rejects version_id below 1002, and makes sure db_version exists as
    ''' varchar(12). It then reads db_info again and brings the first row's db_version to three
    ''' parts. Failures show the collected log, can write it to a file, and are rethrown to
    ''' runUpdateSequence.
    ''' </summary>
    Public Function getCurrentDBVersion(Optional ByVal log_error As Boolean = False) As Boolean

        Dim return_value As Boolean = False
        Dim dbName As String = ""
        Dim current_log_error As String = ""
        Dim sqlAlterDatabase As SQLSMO_Interface = Nothing
        Try
            With _connectToken

                _dsDBInfo = New DataSet

                Dim updateDatabaseStructure As Boolean
                updateDatabaseStructure = False

                current_log_error &= "b4 SQLSMO_Interface" & Environment.NewLine
                sqlAlterDatabase = New SQLSMO_Interface
                current_log_error &= "b4 initialize" & Environment.NewLine
                sqlAlterDatabase.initialize(_connectToken, True, current_log_error)
                current_log_error &= "_connectionToken = " & _connectToken.GetSqlAuthenticationConnectionString & Environment.NewLine


                ' The first read passes True, so data_value is decoded. The check after this line
                ' would not be reached when the read returns Nothing, because the Select already
                ' needs the table.
                _dsDBInfo = getDBInfo(sqlAlterDatabase, True)
                ' Rows with version_id -1 or 0 are dropped, so Rows(0) below is the first real
                ' version row. Select returns an array, so removing rows inside the loop does not
                ' break it.
                Dim foundRows() As DataRow = _dsDBInfo.Tables("db_info").Select("version_id='-1' or version_id='0'")
                For Each rw As DataRow In foundRows
                    _dsDBInfo.Tables("db_info").Rows.Remove(rw)
                    _dsDBInfo.AcceptChanges()
                Next
                If _dsDBInfo Is Nothing Then
                    current_log_error &= "dsdbInfo = nothing" & Environment.NewLine
                    Return False
                End If
                current_log_error &= "version_id = " & _dsDBInfo.Tables("db_info").Rows(0).Item("version_id") & Environment.NewLine

                ' A database whose first version_id is below 1002 is unsupported. Returning False
                ' still runs Finally, which closes the SMO connection.
                If CInt(_dsDBInfo.Tables("db_info").Rows(0).Item("version_id")) < 1002 Then
                    Return False
                End If
                dbName = .Database
                If Not _dsDBInfo.Tables("db_info").Columns.Contains("db_version") Then
                    current_log_error &= "does not contain db_version" & Environment.NewLine
                    current_log_error &= "dbName = " & dbName & Environment.NewLine
                    ' modify_db gets 0 when db_version is missing and 1 when db_version exists
                    ' with an integer type. In both cases the column ends up as varchar of length
                    ' 12.
                    sqlAlterDatabase.modify_db(dbName, 0, "db_info", "db_version", "varchar", 12, True, current_log_error)
                    updateDatabaseStructure = True
                Else
                    current_log_error &= "contains db_version" & Environment.NewLine
                    ' Uses the first table, which is the renamed db_info table.
                    If _dsDBInfo.Tables(0).Columns("db_version").DataType.FullName.ToLower.Contains("int") Then
                        current_log_error &= "db_version type = int" & Environment.NewLine
                        sqlAlterDatabase.modify_db(dbName, 1, "db_info", "db_version", "varchar", 12, True, current_log_error)
                        updateDatabaseStructure = True
                    End If

                End If
                ' db_info is read again after any column change so the schema shows the added or
                ' retyped db_version. This read passes False, so data_value is left as stored, and
                ' its rows with version_id -1 or 0 are dropped again below.
                _dsDBInfo = getDBInfo(sqlAlterDatabase, False)
                sqlAlterDatabase.closeConnection()
                sqlAlterDatabase = Nothing

                If Not _dsDBInfo Is Nothing Then
                    For Each rw As DataRow In _dsDBInfo.Tables("db_info").Select("version_id='-1' or version_id='0'")
                        _dsDBInfo.Tables("db_info").Rows.Remove(rw)
                    Next
                    current_log_error &= "NEW dsdbInfo = " & _dsDBInfo.GetXml & Environment.NewLine
                    ' A missing or empty db_version becomes version_id plus ".-1.-1", e.g.
                    ' version_id 1036 gives "1036.-1.-1". Any value whose part count is not 3 gets
                    ' the same suffix appended.
                    If _dsDBInfo.Tables(0).Rows(0)("db_version") Is DBNull.Value Then
                        _dsDBInfo.Tables(0).Rows(0)("db_version") = _dsDBInfo.Tables(0).Rows(0)("version_id") & ".-1.-1"
                    Else
                        If _dsDBInfo.Tables(0).Rows(0)("db_version").ToString = "" Then
                            _dsDBInfo.Tables(0).Rows(0)("db_version") = _dsDBInfo.Tables(0).Rows(0)("version_id") & ".-1.-1"
                        Else
                            If _dsDBInfo.Tables(0).Rows(0)("db_version").ToString.Split(".").Length <> 3 Then
                                Try
                                    _dsDBInfo.Tables(0).Rows(0)("db_version") = _dsDBInfo.Tables(0).Rows(0)("db_version") & ".-1.-1"
                                Catch ex As Exception
                                    current_log_error &= "ex1 = " & ex.Message & Environment.NewLine
                                End Try
                            End If
                        End If
                    End If
                    ' Taken from the first row after the fixes above, so the comparison methods
                    ' can index three parts.
                    _currentDBVersion = _dsDBInfo.Tables(0).Rows(0)("db_version")
                    current_log_error &= "_currentDBVersion = " & _currentDBVersion & Environment.NewLine
                    return_value = True
                Else
                    current_log_error &= "Could not retrieve dbInfo table" & Environment.NewLine
                    Throw New Exception("Could not retrieve database table" & Environment.NewLine & "Account may not have sufficient rights to alter database.")

                End If
                Return return_value
            End With
        Catch ex As Exception
            current_log_error &= "ex2 = " & ex.Message & Environment.NewLine
            ' The collected trace is shown before the exception is rethrown, whether or not a log
            ' file is asked for.
            MessageBox.Show("log EX = " & current_log_error)
            If log_error Then
                ' "s" is the sortable date pattern. Its colons are replaced because they are not
                ' allowed in Windows file names.
                createLog(current_log_error, dbName & "_" & Now.ToString("s").Replace(":", "-") & ".txt")
            End If
            Throw ex
        Finally
            If Not sqlAlterDatabase Is Nothing Then
                sqlAlterDatabase.closeConnection()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Reads all of db_info through SMO and renames the first table to db_info. Any failure gives
    ''' Nothing instead of an exception.
    ''' </summary>
    Public Function getDBInfo(ByRef server_smo As SQLSMO_Interface, Optional ByVal convert_data_val As Boolean = True) As DataSet
        Dim return_value As New DataSet
        Try
            server_smo.SMOScriptExecute(_connectToken.Database, "select * from db_info", Nothing, True, return_value)
            return_value.Tables(0).TableName = "db_info"
            ' data_value is decoded only when asked for. getCurrentDBVersion's second read passes
            ' False and keeps the stored form.
            If return_value.Tables(0).Columns.Contains("data_value") And convert_data_val Then
                decryptDataColumn(return_value, "data_value")
            End If
        Catch ex As Exception
            return_value = Nothing
        End Try
        Return return_value
    End Function

    ''' <summary>
    ''' Replaces a column with decoded text. Byte arrays are used as they are, other values are
    ''' Base64-decoded first, then General.getEncodedXMLFile converts the bytes. A row whose value
    ''' fails to decode gets no value in the new column, and errors are reported through
    ''' Debug.DisplayError.
    ''' </summary>
    Private Sub decryptDataColumn(ByRef incoming_dataset As DataSet, ByVal column_name As String, Optional ByVal table_name As String = "")
        Dim ascii As New System.Text.ASCIIEncoding()
        Dim column_ref As String = column_name & "_temp"
        Dim currentTable As New DataTable
        Try
            If General.isValidDataset(incoming_dataset) Then
                If table_name = "" Then
                    currentTable = incoming_dataset.Tables(0)
                Else
                    If incoming_dataset.Tables.Contains(table_name) Then
                        currentTable = incoming_dataset.Tables(table_name)
                    Else
                        currentTable = incoming_dataset.Tables(0)
                    End If

                End If

                If currentTable.Columns.Contains(column_name) Then
                    ' The decoded text goes into a separate column, because the original column
                    ' may hold byte arrays.
                    If Not currentTable.Columns.Contains(column_ref) Then
                        currentTable.Columns.Add(column_ref)
                    End If
                    Dim decryptedString As String = ""
                    Dim tempByte() As Byte
                    For Each rw As DataRow In currentTable.Rows
                        If Not rw(column_name) Is DBNull.Value Then
                            If rw(column_name).ToString.Length > 0 Then
                                Try
                                    ' TypeName gives "Byte()" for a byte array, which is used
                                    ' directly. Any other value is treated as Base64 text.
                                    If Not TypeName(rw(column_name)) = "Byte()" Then
                                        tempByte = System.Convert.FromBase64String(rw(column_name).ToString)
                                    Else
                                        tempByte = rw(column_name)
                                    End If
                                    If tempByte.Length > 0 Then
                                        If General.getEncodedXMLFile(tempByte, decryptedString) Then
                                            rw(column_ref) = decryptedString
                                        End If
                                    End If


                                Catch ex As Exception
                                    'do nothing, it is already in string form
                                End Try
                            End If

                        End If

                    Next
                    ' The original column is dropped and the temp column takes its name.
                    ' Columns.Add with only a name creates a String column, so the result is
                    ' always text.
                    currentTable.Columns.Remove(column_name)
                    currentTable.Columns(column_ref).ColumnName = column_name
                    incoming_dataset.AcceptChanges()

                End If


            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18234")
        End Try
    End Sub


    ''' <summary>
    ''' True only when the level read is positive and at least 90. Any exception leaves False, and
    ''' the log is written only when log_error is set.
    ''' </summary>
    Public Function getDBCompatibilityLevel(Optional ByVal log_error As Boolean = False) As Boolean
        'return false if the db_compatibility is less than 90, meaning 2005
        'return true, if db_compatibility is 90 or more 

        Dim current_compatibility_level As Integer
        Dim return_value As Boolean = False
        Dim dbName As String = ""
        Dim current_log_error As String = ""
        Dim required_level As Integer = 90


        Dim sqlAlterDatabase = New SQLSMO_Interface
        Try

            current_log_error &= "b4 initialize" & Environment.NewLine
            sqlAlterDatabase.initialize(_connectToken, True, current_log_error)
            dbName = _connectToken.Database
            current_compatibility_level = sqlAlterDatabase.getDBCompatibilityLevel(dbName)
            ' A level of 0 or below counts as not readable and gives False.
            If current_compatibility_level > 0 And required_level <= current_compatibility_level Then
                return_value = True
            End If
        Catch ex As Exception
            current_log_error &= "ex2 = " & ex.Message & Environment.NewLine
            If log_error Then
                createLog(current_log_error, dbName & "_" & Now.ToString("s").Replace(":", "-") & ".txt")
            End If
        Finally
            sqlAlterDatabase.closeConnection()
            sqlAlterDatabase = Nothing
        End Try
        Return return_value
    End Function
    ''' <summary>
    ''' Sets the level to 90 and reads it back, so the result reflects the level actually stored and
    ''' not whether the set call returned.
    ''' </summary>
    Public Function setDBCompatibilityLevel(Optional ByVal log_error As Boolean = False) As Boolean
        'return false if the db_compatibility is less than 90, meaning 2005
        'return true, if db_compatibility is 90 or more 

        Dim current_compatibility_level As Integer
        Dim return_value As Boolean = False
        Dim dbName As String = ""
        Dim current_log_error As String = ""
        Dim required_level As Integer = 90


        Dim sqlAlterDatabase = New SQLSMO_Interface
        Try

            current_log_error &= "b4 initialize" & Environment.NewLine
            sqlAlterDatabase.initialize(_connectToken, True, current_log_error)
            dbName = _connectToken.Database
            sqlAlterDatabase.setDBCompatibilityLevel(dbName, required_level)
            current_compatibility_level = sqlAlterDatabase.getDBCompatibilityLevel(dbName)
            If current_compatibility_level >= required_level Then
                return_value = True
            End If
        Catch ex As Exception
            current_log_error &= "ex2 = " & ex.Message & Environment.NewLine
            If log_error Then
                createLog(current_log_error, dbName & "_" & Now.ToString("s").Replace(":", "-") & ".txt")
            End If
        Finally
            sqlAlterDatabase.closeConnection()
            sqlAlterDatabase = Nothing
        End Try
        Return return_value
    End Function
    ''' <summary>
    ''' Creates the log folder when needed and replaces any existing file of the same name. A
    ''' failure only shows a message box.
    ''' </summary>
    Public Sub createLog(ByVal log_string As String, ByVal log_name As String)
        Try
            Dim logDirectory As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "log")
            log_name = log_name.Replace(":", "-")
            Dim fullFileName As String = Path.Combine(logDirectory, log_name)
            If Directory.Exists(logDirectory) = False Then
                Directory.CreateDirectory(logDirectory)
            End If
            If (System.IO.File.Exists(fullFileName)) Then
                System.IO.File.Delete(fullFileName)
            End If
            Dim sw As New StreamWriter(fullFileName, False)
            sw.Write(log_string)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show("Failed to create log - " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Writes the final status and returns True when all three parts match. E.g. active
    ''' "1038.001.000" against current "1036.001.000" differs in the first part and asks for the
    ''' backup to be reattached.
    ''' </summary>
    Public Function testVersions() As Boolean
        Dim arrActiveDBVersion() As String = _activeDBVersion.Split(".")
        Dim arrCurrentDBVersion() As String = _currentDBVersion.Split(".")
        Dim message As String = ""
        Dim return_value As Boolean = False
        Dim bPrev32 As Boolean = False
        ' This compares the parts as text, unlike compareDBVersions. Both versions need at least
        ' three parts or the indexing throws. A difference in the first part selects the reattach
        ' message below.
        If arrActiveDBVersion(0) <> arrCurrentDBVersion(0) Then
            bPrev32 = True
            message &= "- The DB Version is not up to date" & Environment.NewLine

        End If
        If arrActiveDBVersion(1) <> arrCurrentDBVersion(1) Then
            message &= "- The DB Update is not up to date" & Environment.NewLine
        End If
        If arrActiveDBVersion(2) <> arrCurrentDBVersion(2) Then
            message &= "- The DB Insert is not up to date" & Environment.NewLine
        End If
        If message = "" Then
            ' runUpdateSequence and the queue both depend on this text; the form re-enables its
            ' button when the status contains "run the database update again".
            statusLabel.Text = "Status : Database update complete"
            Application.DoEvents()
            return_value = True
        Else
            statusLabel.Text = "Status : Database update was not successful: " & Environment.NewLine & message

            'if the version 3.2.* is applied on an older version (veriosn id = less than 3.2), the version is not behind. This is becuase the 3.2 version of MCEGold does not have a db_version and
            'so it creates some glitches. In this case, the message should be different. 
            If bPrev32 Then
                statusLabel.Text &= Environment.NewLine & "Please reattach the backup database and run the process again."
            Else
                statusLabel.Text &= Environment.NewLine & "Please run the database update again."
            End If

            Application.DoEvents()
        End If
        Return return_value
    End Function
    Public Function compareDBVersions() As Integer
        'meant to compare the active version with the current DB Version. 
        'active version is the database version selected for update.
        '
        'Compare DB versions
        'return value of  0 if update version same as database version
        'return value of  -1 if update version smaller than database version
        'return value of +1 if update version larger than database version
        'if larger,  sequential updates may have to performed to reach update version
        Dim arrActiveDBVersion() As String = _activeDBVersion.Split(".")
        ' Both versions need at least three dot-separated parts, or the indexing below throws.
        Dim arrCurrentDBVersion() As String = _currentDBVersion.Split(".")
        Dim return_value As Integer = 0


        ' Parts are compared as numbers, so "1004.002.001" and "1004.2.1" are equal here.
        If Val(arrActiveDBVersion(0)) = Val(arrCurrentDBVersion(0)) And Val(arrActiveDBVersion(1)) = Val(arrCurrentDBVersion(1)) And Val(arrActiveDBVersion(2)) = Val(arrCurrentDBVersion(2)) Then
            return_value = 0
        Else
            Dim partIdx As Integer = 0
            ' The all-equal case is handled above, so the loop stops at the first differing part
            ' and never passes index 2. E.g. active "1038.001.000" against current "1038.000.005":
            ' part 0 matches, part 1 1 > 0, result 1.
            While partIdx < 2 AndAlso Val(arrActiveDBVersion(partIdx)) = Val(arrCurrentDBVersion(partIdx))
                partIdx += 1
            End While
            If Val(arrActiveDBVersion(partIdx)) > Val(arrCurrentDBVersion(partIdx)) Then
                return_value = 1

            Else
                return_value = -1
            End If
        End If
        Return return_value
    End Function
    ''' <summary>
    ''' Warns only when the stored first part is below 1038 and the target's is at least 1038. E.g.
    ''' current "1036.003.000" with target "1038.000.000" gives True; a current version already at
    ''' 1038 gives False.
    ''' </summary>
    Public Function isDBUpdateGoingTo3210() As Boolean
        Dim arrActiveDBVersion() As String = _activeDBVersion.Split(".")
        Dim arrCurrentDBVersion() As String = _currentDBVersion.Split(".")
        Dim return_value As Boolean = False
        'if Database version is lower than 1038, but is being updated to 1038 or more, give warning
        If arrCurrentDBVersion(0) < 1038 And arrActiveDBVersion(0) >= 1038 Then
            return_value = True
        End If
        Return return_value
    End Function

    ''' <summary>
    ''' Reads db_version from the first AppInfo row of the encoded setup file. A missing file,
    ''' failed decoding, missing column or any exception leaves the default "1004.002.001".
    ''' </summary>
    Public Function getDBVersionFromISNFile(ByVal isn_file_path As String) As String
        Dim return_value As String
        Dim dsISNXMLFile As New DataSet
        Dim memoryStream As New MemoryStream

        return_value = "1004.002.001"
        Try
            If File.Exists(isn_file_path) Then
                ' The decoded XML is written into the memory stream and then loaded into the
                ' DataSet.
                If General.getEncodedXMLFile(isn_file_path, memoryStream) Then
                    dsISNXMLFile.ReadXml(memoryStream)
                    If dsISNXMLFile.Tables("AppInfo").Columns.Contains("db_version") Then
                        return_value = dsISNXMLFile.Tables("AppInfo").Rows(0)("db_version")
                    End If
                    memoryStream.Close()
                    memoryStream.Dispose()
                End If

            End If
        Catch ex As Exception
            return_value = "1004.002.001"
        End Try
        Return return_value
    End Function


#Region "Queue Update"
    ''' <summary>
    ''' Lets the user pick several MDF files and adds each as a queue node.
    ''' </summary>
    Private Sub fileSelectionBtn_Click(sender As System.Object, e As System.EventArgs) Handles fileSelectionBtn.Click

        Dim fileSelect As New OpenFileDialog

        fileSelect.Title = "Open File Dialog"
        fileSelect.InitialDirectory = "F:\"

        ' Filter to select only MDF files
        fileSelect.Filter = "Database files (*.mdf)|*.mdf"
        fileSelect.RestoreDirectory = True
        fileSelect.Multiselect = True

        ' Nodes start with Tag 0 and image 0, which marks them pending for runQueueItems.
        If fileSelect.ShowDialog = DialogResult.OK Then
            buildTreeMDFFileList(fileSelect.FileNames)

        End If

    End Sub

    ''' <summary>
    ''' Adds every MDF found under the chosen folder and all its subfolders as pending nodes.
    ''' </summary>
    Private Sub dirSelectionBtn_Click(sender As System.Object, e As System.EventArgs) Handles dirSelectionBtn.Click
        Dim folderChosen As New FolderBrowserDialog
        Dim fileTreeNode As TreeNode

        If folderChosen.ShowDialog = DialogResult.OK Then

            Dim allMDFs As New List(Of String)
            ' The version-named and "problem DBs" folders that the queue creates next to processed
            ' files sit inside the scanned tree, so scanning a processed folder again also lists
            ' the copies.
            fineAllMDFsInDirectory(folderChosen.SelectedPath, allMDFs)
            For Each fileToTest As String In allMDFs

                fileTreeNode = New TreeNode
                fileTreeNode.Text = fileToTest
                fileTreeNode.Tag = 0
                fileTreeNode.ImageIndex = 0
                fileTreeNode.SelectedImageIndex = 0
                Me.fileListTV.Nodes.Add(fileTreeNode)
                Application.DoEvents()
            Next


        End If

    End Sub
    ''' <summary>
    ''' Adds one pending node per path, with Tag 0 and image 0, the same as a folder scan.
    ''' </summary>
    Private Sub buildTreeMDFFileList(ByVal file_names() As String)
        Dim fileTreeNode As TreeNode
        For Each fileToTest As String In file_names
            fileTreeNode = New TreeNode
            fileTreeNode.Text = fileToTest
            fileTreeNode.Tag = 0
            fileTreeNode.ImageIndex = 0
            fileTreeNode.SelectedImageIndex = 0
            Me.fileListTV.Nodes.Add(fileTreeNode)
            Application.DoEvents()
        Next
    End Sub
    ''' <summary>
    ''' Walks the tree depth-first, with subfolders before the folder's own files, and matches the
    ''' extension without regard to case. Results are added to the list passed in.
    ''' </summary>
    Private Sub fineAllMDFsInDirectory(ByVal directory_full_path As String, ByRef list_of_mdfs As List(Of String))
        Dim dir As New DirectoryInfo(directory_full_path)
        For Each folderFound As DirectoryInfo In dir.GetDirectories
            fineAllMDFsInDirectory(folderFound.FullName, list_of_mdfs)
            Application.DoEvents()
        Next

        For Each fileFound As FileInfo In dir.GetFiles
            If fileFound.Extension.ToLower = ".mdf" Then
                list_of_mdfs.Add(fileFound.FullName)
            End If
            Application.DoEvents()
        Next


    End Sub
    ''' <summary>
    ''' _autoRun is set for the whole queue so each per-file update runs without yes/no prompts. It
    ''' is cleared again once runQueueItems returns.
    ''' </summary>
    Private Sub startQueueBtn_Click(sender As System.Object, e As System.EventArgs) Handles startQueueBtn.Click
        _autoRun = True
        _stopProcess = False
        ' Both stop flags are cleared, so a cancel from a previous queue does not end this one at
        ' once.
        _stopQueueProcess = False
        fileSelectionBtn.Enabled = False
        startQueueBtn.Enabled = False
        queueCloseFormBtn.Enabled = False
        cancelQueueBtn.Enabled = True
        If Me.fileListTV.Nodes.Count > 0 Then
            runQueueItems()

        Else
            MessageBox.Show("No DB files listed")
        End If
        fileSelectionBtn.Enabled = True
        startQueueBtn.Enabled = True
        queueCloseFormBtn.Enabled = True
        cancelQueueBtn.Enabled = False
        _autoRun = False

    End Sub
    ''' <summary>
    ''' Builds a connection token from the same fields as testServerConnection but does not open a
    ''' connection. It returns False silently when fields are missing, and the last constructor
    ''' argument is 900 instead of 15.
    ''' </summary>
    Public Function buildConnToken(ByRef return_conn_token As ConnectionToken) As Boolean
        Dim return_value As Boolean = False
        Dim credentialTest As Boolean = True
        Dim connectionToken As ConnectionToken.connectionType = belmemex.util.ConnectionToken.connectionType.sql_authentication
        Try
            return_conn_token = Nothing
            'a few tests kept to ensure that we are able to continue
            If secSqlRB.Checked Then
                If Not (logInTB.Text.Length > 0 And passwordTB.Text.Length > 0) Then
                    credentialTest = False
                End If
            End If
            If serverTB.Text.Length > 0 And databaseTB.Text.Length > 0 And credentialTest Then
                Dim testConn As New SqlClient.SqlConnection
                If secWinRB.Checked Then
                    connectionToken = belmemex.util.ConnectionToken.connectionType.direct_from_current_windows_user_without_token
                End If
                return_conn_token = New ConnectionToken(connectionToken, logInTB.Text, passwordTB.Text, serverTB.Text, databaseTB.Text, True, "1433", "", belmemex.util.ConnectionToken.security_mode.unencrypted, Nothing, Nothing, 1, 900)
                return_value = True
            End If
        Catch ex As Exception

            return_value = False
        End Try
        Return return_value

    End Function
    ''' <summary>
    ''' Opens the node menu on right-click. Failed nodes, whose Tag is -1, get no menu.
    ''' </summary>
    Private Sub fileListTV_mouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles fileListTV.MouseUp
        If e.Button = MouseButtons.Right Then
            Dim currentTree As TreeView = sender
            Dim nodeSelected As TreeNode = currentTree.GetNodeAt(e.X, e.Y)
            If Not nodeSelected Is Nothing Then
                ' Tag holds an Integer and is compared with "-1" through late binding, so a Tag of
                ' -1 matches.
                If nodeSelected.Tag <> "-1" Then
                    fileListTV.SelectedNode = nodeSelected
                    dbNodeMenu.Show(fileListTV, e.Location)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses one SMO connection for the whole queue. For each pending node it copies the MDF/LDF
    ''' pair into a folder named after the target version, detaches whatever is attached under the
    ''' token's database name, and attaches the copies under that name. It then runs the update,
    ''' detaches again and marks the node. Tag 0 means pending, 1 done and -1 failed; image 3 marks
    ''' the running file.
    ''' </summary>
    Private Sub runQueueItems()
        Dim SQLSMOInterface As SQLSMO_Interface = Nothing
        Try
            Dim qConnToken As New ConnectionToken
            Dim tempResult As Boolean
            If buildConnToken(qConnToken) Then
                Dim database_detached As Boolean = False
                Dim updateSpecificDB As Boolean = False
                SQLSMOInterface = New SQLSMO_Interface
                SQLSMOInterface.initialize(qConnToken, False, "-1")
                Dim attachDBException As New Exception

                ' The text box sets the target only when it has three dot parts, e.g.
                ' "1038.001.000". Otherwise the version from initializeForm stays.
                If queueDBUpdateTB.Text.Trim.Length <> 0 Then
                    If queueDBUpdateTB.Text.Split(".").Length = 3 Then
                        updateSpecificDB = True
                    End If
                End If
                If updateSpecificDB Then
                    _activeDBVersion = queueDBUpdateTB.Text
                End If
                Dim dbIDX As Integer = 0
                For Each nodeDB As TreeNode In fileListTV.Nodes
                    dbIDX = dbIDX + 1
                    queueStatusLabel.Text = "Updating file " & dbIDX & " of " & fileListTV.Nodes.Count
                    Application.DoEvents()
                    ' Only pending nodes are processed, so starting the queue again skips files
                    ' already done or failed.
                    If nodeDB.Tag = 0 Then
                        Application.DoEvents()
                        If _stopQueueProcess Then
                            Exit Sub
                        End If
                        Dim mdfFullPath As String = nodeDB.Text
                        ' The LDF path is the whole MDF path lower-cased with ".mdf" replaced.
                        ' This matches on Windows because file names there ignore case.
                        Dim ldfFullPath As String = mdfFullPath.ToLower.Replace(".mdf", ".ldf")
                        Dim rootFilePath As String = IO.Path.GetDirectoryName(mdfFullPath)
                        Dim secondaryFolder As String = Path.Combine(rootFilePath, _activeDBVersion)
                        ' A file without its matching LDF is marked failed without being copied.
                        If (System.IO.File.Exists(mdfFullPath) And System.IO.File.Exists(ldfFullPath)) Then
                            Dim mdfNewPath As String = ""
                            Dim ldfNewPath As String = ""

                            ' The copies go into a subfolder named after the target version, and
                            ' the originals are not touched. The new paths come back through the
                            ' ByRef arguments.
                            createAndCopyFiles(rootFilePath, _activeDBVersion, IO.Path.GetFileName(mdfFullPath), IO.Path.GetFileName(ldfFullPath), mdfNewPath, ldfNewPath)
                            If _stopQueueProcess Then
                                Exit Sub
                            End If
                            ' When the flag filled here is True, detachDB runs so the copied files
                            ' can be attached under the same database name.
                            tempResult = SQLSMOInterface.IsDBAttached(qConnToken.Database, database_detached, False, Nothing)
                            If database_detached Then
                                tempResult = SQLSMOInterface.detachDB(qConnToken.Database, True)
                                If Not tempResult Then
                                    MessageBox.Show("Could not detach DB")
                                    Exit Sub
                                End If
                            End If
                            If _stopQueueProcess Then
                                Exit Sub
                            End If
                            tempResult = SQLSMOInterface.attachDB(qConnToken.Database, mdfNewPath, ldfNewPath, False, attachDBException)
                            ' On a failed attach the SMO connection is reopened, the original pair
                            ' is copied into "problem DBs", and the node is marked failed.
                            If Not tempResult Then
                                SQLSMOInterface.closeConnection()
                                SQLSMOInterface.initialize(qConnToken, False, "-1")

                                createAndCopyFiles(rootFilePath, "problem DBs", IO.Path.GetFileName(mdfFullPath), IO.Path.GetFileName(ldfFullPath))
                                If _stopQueueProcess Then
                                    Exit Sub
                                End If
                                nodeDB.Tag = -1
                                nodeDB.ImageIndex = 2
                                nodeDB.SelectedImageIndex = 2
                            Else
                                If _stopQueueProcess Then
                                    Exit Sub
                                End If
                                ' Image 3 marks the file being updated, and RemoveDBFile refuses
                                ' to remove nodes in this state.
                                nodeDB.ImageIndex = 3
                                nodeDB.SelectedImageIndex = 3
                                nodeDB.EnsureVisible()
                                ' Cleared so that a run which never reads a version leaves "" and
                                ' is marked failed below.
                                _currentDBVersion = ""
                                ' Runs the normal update against the text-box connection, which
                                ' uses the same database name as the queue token. False keeps the
                                ' form open when the database is already current.
                                runUpdateSequence(False)
                                tempResult = SQLSMOInterface.IsDBAttached(qConnToken.Database, database_detached, False, Nothing)
                                If database_detached Then
                                    tempResult = SQLSMOInterface.detachDB(qConnToken.Database, True)
                                    If Not tempResult Then
                                        MessageBox.Show("Could not detach DB")
                                        Exit Sub
                                    End If
                                End If
                                If _stopQueueProcess Then
                                    Exit Sub
                                End If
                                ' Success needs both a version read and matching versions. A file
                                ' already at the target passes here too. testVersions also
                                ' rewrites the status label for each file.
                                If _currentDBVersion <> "" AndAlso testVersions() Then
                                    nodeDB.Tag = 1
                                    nodeDB.ImageIndex = 1
                                    nodeDB.SelectedImageIndex = 1
                                Else
                                    nodeDB.Tag = -1
                                    nodeDB.ImageIndex = 2
                                    nodeDB.SelectedImageIndex = 2
                                    createAndCopyFiles(rootFilePath, "problem DBs", IO.Path.GetFileName(mdfFullPath), IO.Path.GetFileName(ldfFullPath))
                                    If _stopQueueProcess Then
                                        Exit Sub
                                    End If

                                End If

                            End If
                        Else
                            nodeDB.Tag = -1
                            nodeDB.ImageIndex = 2
                            nodeDB.SelectedImageIndex = 2

                        End If
                        If _stopQueueProcess Then
                            Exit Sub
                        End If


                    End If
                    If _stopQueueProcess Then
                        Exit Sub
                    End If
                    Application.DoEvents()
                Next
            Else
                MessageBox.Show("Invalid connection")
            End If
        Catch ex As Exception
            ' An exception ends the whole queue, and later nodes keep their pending Tag.
            MessageBox.Show("An error occurred in queue : " & ex.Message)
        Finally
            If Not SQLSMOInterface Is Nothing Then
                SQLSMOInterface.closeConnection()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Copies a database and log file into a subfolder of their own folder, e.g. "D:\data\Shop.mdf"
    ''' with folder "1038.001.000" goes to "D:\data\1038.001.000\Shop.mdf". Existing copies are
    ''' deleted first, and the destination paths are returned through the optional ByRef arguments.
    ''' </summary>
    Private Sub createAndCopyFiles(ByVal source_folder_path As String, ByVal new_folder_name As String, ByVal source_db_name As String, ByVal source_log_name As String, Optional ByRef destination_db_full_path As String = "", Optional ByRef destination_log_full_path As String = "")
        Dim tempDBPath As String = System.IO.Path.Combine(source_folder_path, source_db_name)
        Dim tempLogPath As String = System.IO.Path.Combine(source_folder_path, source_log_name)
        Dim tempNewDirectoryPath As String = System.IO.Path.Combine(source_folder_path, new_folder_name)
        destination_db_full_path = System.IO.Path.Combine(tempNewDirectoryPath, source_db_name)
        destination_log_full_path = System.IO.Path.Combine(tempNewDirectoryPath, source_log_name)
        'create a new folder with version (whatever update_version it is, if exists
        If Directory.Exists(tempNewDirectoryPath) = False Then
            Directory.CreateDirectory(tempNewDirectoryPath)
        End If
        'None of these mdf or ldf files should exist in the new directory. Even if they do, they should be deleted.
        If (System.IO.File.Exists(destination_db_full_path)) Then
            System.IO.File.Delete(destination_db_full_path)
        End If
        If (System.IO.File.Exists(destination_log_full_path)) Then
            System.IO.File.Delete(destination_log_full_path)
        End If
        General.CopyFileAndRights(tempDBPath, destination_db_full_path)
        General.CopyFileAndRights(tempLogPath, destination_log_full_path)

    End Sub

    ''' <summary>
    ''' Sets both flags. The queue stops at its next check, and a running update stops between its
    ''' steps.
    ''' </summary>
    Private Sub cancelQueueBtn_Click(sender As Object, e As System.EventArgs) Handles cancelQueueBtn.Click
        If MessageBox.Show("Are you sure you want to cancel the queue update?", "Cancel queue", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            _stopProcess = True
            _stopQueueProcess = True
        End If

    End Sub
    ''' <summary>
    ''' During a run only a notice is shown and the form stays open. Otherwise it closes.
    ''' </summary>
    Private Sub queueCloseFormBtn_Click(sender As System.Object, e As System.EventArgs) Handles queueCloseFormBtn.Click
        If _runningProcess Then
            If MessageBox.Show("The database update process is still running. Cancel it first before closing", "Database update", MessageBoxButtons.OK) <> Windows.Forms.DialogResult.None Then
                Return

            End If
        Else
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Stop flag for the queue only. It is cleared by startQueueBtn and set by cancelQueueBtn.
    ''' </summary>
    Public _stopQueueProcess As Boolean = False
    Private Sub RemoveDBFileToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RemoveDBFileToolStripMenuItem.Click
        If fileListTV.SelectedNode Is Nothing Then

        Else
            ' The file currently being updated, shown with image 3, cannot be removed.
            If fileListTV.SelectedNode.ImageIndex = 3 Then
                Exit Sub
            End If
            Try
                fileListTV.Nodes.Remove(fileListTV.SelectedNode)
            Catch ex As Exception
            End Try
        End If

    End Sub
#End Region
End Class
