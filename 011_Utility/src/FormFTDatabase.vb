' Windows Forms page that edits the saved database connection settings and manages the local
' database's data files. formInitialize reads the connection file (.dbc) through
' getDBConnectionInfo into the radio buttons and text boxes. Depending on the application mode, it
' then either hides the local database tools or asks _ftSRV whether the local database is attached
' and shows the matching attach, detach and backup buttons. The user first tests a server, either
' by a direct SQL connection in testServer or a SOAP call in testWebServices, which unlocks the
' entry fields; submit then validates the fields and the connection and writes them back to the
' connection file and to MainForm.netConnectToken. The attach, detach and clear actions work on
' files under a db folder below _assemblyLocation, which getDBConnectionInfo derives from the
' companion .reg file, so that method must have run before any of them.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json
Imports System.Reflection
Imports System.IO
Imports System.Xml

Public Class FormFTDatabase
    ''' <summary>
    ''' Token for the local database; its Database name is what formRefresh and detachLocal look up
    ''' and detach, and it is handed to FormCreateBackup.
    ''' </summary>
    Private _localConnectToken As belmemex.util.ConnectionToken
    ''' <summary>
    ''' Network connection token; updateConnection replaces it with a token built from the saved
    ''' fields, and the diagnostics button reads its isWebServices flag.
    ''' </summary>
    Private _netConnectToken As belmemex.util.ConnectionToken
    ''' <summary>
    ''' Folder taken from the .reg file in getDBConnectionInfo; the db folder holding the live and
    ''' template data files sits under it, and it is passed on to FormSecurity. It stays Nothing if
    ''' no matching registry row is found.
    ''' </summary>
    Private _assemblyLocation As String
    ''' <summary>
    ''' Set by testServer and validConnection from the server's edition query, with "desktop engine"
    ''' stored as "msde"; areAllNecessaryUserFieldsFilled only demands database, login and password
    ''' once this is no longer Nothing.
    ''' </summary>
    Private _serverTestMode As String
    Private _dbcFullPath As String
    ''' <summary>
    ''' Credentials that testServer and getDBInfoDataSet use for SQL authentication instead of the
    ''' still-locked login fields; formInitialize overwrites the password with the value it is
    ''' given.
    ''' </summary>
    Private _defaultUser As String = "sa"
    Private _defaultPassword As String = ""
    ''' <summary>
    ''' Name under which attachLocal and clearOutLocal attach the local data files and detach any
    ''' previous database; detachLocal uses _localConnectToken.Database instead.
    ''' </summary>
    Private _defaultLocalName As String = "MCEGold_FT"
    ''' <summary>
    ''' Marker text put into both login and password boxes for Windows authentication;
    ''' updateConnection sets isSQL to 0 on every row holding it in both columns, and
    ''' areAllNecessaryUserFieldsFilled rejects it under SQL authentication.
    ''' </summary>
    Private _defaultWinEntries As String = "********"
    ''' <summary>
    ''' Value written to the file's "authenticationmode" column; it comes from the file, from the
    ''' testConnection web response, or from the decoded db_info setup in updateConnection.
    ''' </summary>
    Private _logInAuthenticationMode As String = "0"
    ''' <summary>
    ''' Overwritten by formInitialize, but only after getDBConnectionInfo has run.
    ''' </summary>
    Private _applicationMode As belmemex.util.AppMode = belmemex.util.AppMode.Live_Mode
    ''' <summary>
    ''' SMO helper created with the form and initialized with the local token; Back and CloseForm
    ''' set it to Nothing, so nothing may use it after either of them.
    ''' </summary>
    Private _ftSRV As New belmemex.util.SQLSMO_Interface
    ''' <summary>
    ''' The four data-file paths below are built at the end of getDBConnectionInfo; attachLocal and
    ''' the backup dialog read them, while clearOutLocal rebuilds the same paths for itself.
    ''' </summary>
    Private _dbPath As String
    Private _mdfFile As String
    Private _ldfFile As String
    Private _defaultMdfFile As String
    Private _defaultLdfFile As String
    ''' <summary>
    ''' Certificate and payload size read from the testConnection response in testWebServices and
    ''' passed to FormSecurity; they stay Nothing and 0 until that test has run.
    ''' </summary>
    Private _serverCert As X509Certificate2
    Private _aesKeysize As Integer = 0
    ''' <summary>
    ''' Late-bound references to the hosting forms; MainForm must offer Cursor, dbcFullPath and
    ''' netConnectToken, and both must be set before any handler runs, since nearly every action
    ''' touches MainForm.Cursor.
    ''' </summary>
    Public MyParent As Object
    Public MainForm As Object


    ''' <summary>
    ''' Entry point that must be called once after construction. The order matters: tokens and paths
    ''' first, then the security list, then the file load, which both fills and partly hides fields,
    ''' then the mode-specific layout, and last the version label.
    ''' </summary>
    Public Sub formInitialize(ByVal local_conn_token As belmemex.util.ConnectionToken, ByVal net_conn_token As belmemex.util.ConnectionToken, ByVal dbc_full_path As String, ByVal default_sql_password As String, Optional ByVal application_mode As belmemex.util.AppMode = belmemex.util.AppMode.External_Dev_Mode)
        _localConnectToken = local_conn_token
        _netConnectToken = net_conn_token
        _dbcFullPath = dbc_full_path
        _defaultPassword = default_sql_password

        ' A checked port box means the server's default port and no port suffix;
        ' getDBConnectionInfo unchecks it when the file says an explicit port is used.
        portCB.Checked = True
        portTB.ReadOnly = True

        ' The list must be filled first because getDBConnectionInfo sets
        ' wsSecurityCB.SelectedIndex from the file, and an index past the end of an empty list
        ' throws.
        fillSecurityDropDownList()

        getDBConnectionInfo()


        ' Credentials stay locked and submit hidden until testServer or testWebServices succeeds,
        ' and editing the server name locks them again.
        logInTB.ReadOnly = True
        passwordTB.ReadOnly = True
        submitBtn.Visible = False
        rightsTestBtn.Visible = False
        securityBtn.Visible = False

        ' Because this assignment follows getDBConnectionInfo, that method's Read_Only_Mode check
        ' sees the previous value; displayConnectedDBVersion at the end repeats the check with the
        ' new mode.
        _applicationMode = application_mode

        ' These three modes get no local database tools: the attach, detach, clear and diagnostics
        ' controls are hidden and the server panel is stretched over the collapsed left pane.
        If application_mode = belmemex.util.AppMode.Bypassed_Dev_Mode Or application_mode = belmemex.util.AppMode.Read_Only_Mode _
         Or application_mode = belmemex.util.AppMode.Classic_Client_Mode Then
            attachDBBtn.Visible = False
            detachDBBtn.Visible = False
            clearDBBtn.Visible = False
            diagnosticLabel1.Visible = False
            diagnosticsBtn1.Visible = False

            dbDescription.Visible = False
            clearDescription.Visible = False
            Label2.Visible = False

            ' Moves the server panel to the top-left corner and widens it to fill the form once
            ' the left pane is gone.
            serverConnectionPanel.Location = New Size(0, 0)
            serverConnectionPanel.Size = New Size(696, 415)

            SplitContainer1.Panel1Collapsed = True
            SplitContainer1.Panel1.Hide()

            ' Read-only and classic-client modes also lose the local database editor button;
            ' Bypassed_Dev_Mode keeps it.
            If application_mode = belmemex.util.AppMode.Read_Only_Mode Or application_mode = belmemex.util.AppMode.Classic_Client_Mode Then
                locaDBLabel.Visible = False
                localDBBtn.Visible = False
            End If

        Else
            ' All other modes connect the SMO helper to the local database; formRefresh then acts
            ' only in Standard_Database_Mode.
            _ftSRV.initialize(_localConnectToken, False, "-1")
            formRefresh(application_mode)
        End If

        ' Runs in every mode, so the server label shows the database version whenever db_info can
        ' be read with the current fields.
        displayConnectedDBVersion()

    End Sub

    ''' <summary>
    ''' Rebuilds the local database tools from the server's current state; it does nothing outside
    ''' Standard_Database_Mode. Attach, detach, clear and backup all call it afterwards so the
    ''' buttons match the new state.
    ''' </summary>
    Public Sub formRefresh(ByVal application_mode As belmemex.util.AppMode)
        If application_mode = belmemex.util.AppMode.Standard_Database_Mode Then
            diagnosticLabel1.Visible = True
            diagnosticsBtn1.Visible = True

            dbToolsPanel.Visible = False

            ' Re-initialized on every refresh so the check uses a fresh connection after a detach
            ' or attach.
            _ftSRV.initialize(_localConnectToken, False, "-1")
            Dim is_isdb As Boolean
            ' A False return is treated as an unreachable server and leads to showErrorSetup; the
            ' ByRef is_isdb then decides whether the database counts as attached, which selects
            ' detach plus backup or attach alone.
            If _ftSRV.IsDBAttached(_localConnectToken.Database, is_isdb, False, Nothing) Then
                If is_isdb Then
                    ' The detach button takes the attach button's place, so one slot always holds
                    ' whichever of the two applies.
                    detachDBBtn.Location = attachDBBtn.Location
                    attachDBBtn.Visible = False
                    detachDBBtn.Visible = True

                    backupDBBtn.Visible = True
                    backupLabel.Visible = True

                    dbDescription.Text = belmemex.util.MultiLang.Translate("Detach the local Field Tester database")

                Else
                    attachDBBtn.Visible = True
                    detachDBBtn.Visible = False

                    backupDBBtn.Visible = False
                    backupLabel.Visible = False

                    dbDescription.Text = belmemex.util.MultiLang.Translate("Attach the local Field Tester database")
                End If
            Else
                showErrorSetup()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Error layout: every local database tool is hidden, the local editor button moves into the
    ''' diagnostics slot, and a translated message fills the label.
    ''' </summary>
    Private Sub showErrorSetup()
        localDBBtn.Location = diagnosticsBtn1.Location
        locaDBLabel.Location = diagnosticLabel1.Location

        backupLabel.Visible = False
        backupDBBtn.Visible = False

        detachDBBtn.Visible = False
        attachDBBtn.Visible = False
        dbDescription.Visible = False
        clearDescription.Visible = False
        clearDBBtn.Visible = False
        diagnosticLabel1.Visible = False
        diagnosticsBtn1.Visible = False

        errorLabel.Location = New Point(26, 53)
        errorLabel.Size = New Size(325, 120)
        errorLabel.Text = belmemex.util.MultiLang.TranslateFormat("Could not detect SQL Server. Please ensure that the local server is running.{0}{0}If further assistance is needed please contact BelmeMex Tech Support.", Environment.NewLine)
        errorLabel.Visible = True
    End Sub

    ''' <summary>
    ''' Loads the connection file into the form. Row 0 of its "connectionstring" table fills the
    ''' fields: isSQL "2" selects the web-services layout, and any other value selects a SQL layout.
    ''' The companion .reg file then supplies _assemblyLocation, from which the data-file paths are
    ''' built. Every failure ends in a message box rather than an exception, possibly with fields
    ''' only half filled.
    ''' </summary>
    Public Sub getDBConnectionInfo()
        Dim ds_return_value As New DataSet
        Dim ds_reg_return_value As New DataSet
        Dim reg_row As DataRow
        Dim path As String = Application.StartupPath
        Dim isSqlSecurity As Boolean = False

        Dim securityNumber As Integer = 0

        ' Install root: one level above the startup folder, or two levels when it ends in "bin".
        ' For example, ...\App\UI\bin and ...\App\UI both give ...\App. This root is prefixed to
        ' the registry's ServiceLocation below.
        If path.ToLower.EndsWith("bin") Then
            path = IO.Directory.GetParent(path).ToString
        End If
        path = IO.Directory.GetParent(path).ToString
        ' The whole path is lower-cased before the extension swap, so the .reg file is looked up
        ' by a lower-case path in the same folder.
        Dim registry_file_path As String = _dbcFullPath.ToLower.Replace(".dbc", ".reg")

        If IO.File.Exists(_dbcFullPath) Then
            Try
                ds_return_value = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(_dbcFullPath)
                If ds_return_value IsNot Nothing Then
                    ' Only the first row is read; any further rows are ignored here.
                    If ds_return_value.Tables("connectionstring").Rows.Count > 0 Then
                        Dim connection_setting_dr As DataRow = ds_return_value.Tables("connectionstring").Rows(0)

                        ' isSQL "0" and "1" keep the SQL layout and "2" switches to the
                        ' web-services branch; any other value also keeps the SQL layout. When the
                        ' column is missing, SQL authentication is selected.
                        If ds_return_value.Tables("connectionstring").Columns.Contains("isSQL") Then
                            Select Case connection_setting_dr("isSQL").ToString()
                                Case "0", "1"
                                    'This is sql expres
                                    isSqlSecurity = False
                                Case "2"
                                    'this is MSDE
                                    isSqlSecurity = True
                            End Select
                        Else
                            secSqlRB.Checked = True
                            'this is MSDE
                            isSqlSecurity = False
                        End If

                        If ds_return_value.Tables("connectionstring").Columns.Contains("security") Then
                            ' A non-numeric value throws here and ends in the outer catch's
                            ' message; a missing column leaves 0, the first list entry.
                            securityNumber = CType(connection_setting_dr("security").ToString(), Integer)
                        End If

                        ' The list has exactly two entries, so only 0 or 1 succeed; any other
                        ' stored number throws into the outer catch.
                        wsSecurityCB.SelectedIndex = securityNumber

                        ' SQL branch. Setting the radio button below fires its CheckedChanged
                        ' handler, which hides the login fields; showNonMSDE runs after that, so
                        ' its visibility settings win.
                        If Not isSqlSecurity Then
                            If _applicationMode = belmemex.util.AppMode.Read_Only_Mode Then
                                dbToolsPanel.Visible = True
                            End If

                            ' isSQL "0" means Windows authentication; "1" or a missing column
                            ' means SQL authentication, matching the codes that updateConnection
                            ' writes.
                            If ds_return_value.Tables("connectionstring").Columns.Contains("isSQL") AndAlso connection_setting_dr("isSQL") = "0" Then
                                secWinRB.Checked = True
                            Else
                                secSqlRB.Checked = True
                            End If

                            ' For these two database types the credential boxes get the Windows
                            ' marker instead of stored values. updateConnection always writes
                            ' "SQL", so a file saved by this form takes the else branch and
                            ' reloads its stored user and password.
                            If connection_setting_dr("databasetype").ToString.ToLower = "sql express" Or connection_setting_dr("databasetype").ToString.ToLower = "msde" Then
                                showNonMSDE(False, secSqlRB.Checked)

                                logInTB.Text = _defaultWinEntries
                                passwordTB.Text = _defaultWinEntries
                            Else
                                logInTB.Text = connection_setting_dr("userid").ToString
                                passwordTB.Text = connection_setting_dr("password").ToString
                            End If

                            connectionNameTB.Text = connection_setting_dr("alias").ToString
                            serverTB.Text = connection_setting_dr("server").ToString
                            databaseTB.Text = connection_setting_dr("database").ToString

                            ' usePort "1" means an explicit port, which unchecks the box; this
                            ' mirrors updateConnection, which writes 1 when the box is unchecked.
                            portCB.Checked = True

                            If ds_return_value.Tables("connectionstring").Columns.Contains("usePort") Then
                                If Not connection_setting_dr("usePort") Is DBNull.Value Then
                                    If connection_setting_dr("usePort").ToString = "1" Then
                                        portCB.Checked = False
                                    End If
                                End If
                            End If

                            portTB.Text = ""

                            If ds_return_value.Tables("connectionstring").Columns.Contains("port") Then
                                If Not connection_setting_dr("port") Is DBNull.Value Then
                                    portTB.Text = connection_setting_dr("port").ToString
                                End If
                            End If

                            ' A missing or null column falls back to "0".
                            _logInAuthenticationMode = "0"

                            If ds_return_value.Tables("connectionstring").Columns.Contains("authenticationmode") Then
                                If Not connection_setting_dr("authenticationmode") Is DBNull.Value Then
                                    _logInAuthenticationMode = connection_setting_dr("authenticationmode").ToString
                                End If
                            End If
                        Else
                            ' Web-services branch: checking webServicesRB fires its handler, which
                            ' blanks the database and credential boxes and hides the SQL fields,
                            ' so server and database are assigned after it on purpose.
                            _logInAuthenticationMode = "0"

                            showNonMSDE(False, True)

                            dbToolsPanel.Visible = False

                            ' The web-services handler already unchecks the port box; the
                            ' assignments here repeat it for the case where the radio was already
                            ' checked and no event fires.
                            webServicesRB.Checked = True
                            portCB.Checked = False
                            portTB.Text = ""
                            serverTB.Text = connection_setting_dr("server").ToString
                            databaseTB.Text = connection_setting_dr("database").ToString

                            logInTB.Text = ""
                            passwordTB.Text = ""

                            connectionNameTB.Text = connection_setting_dr("alias").ToString
                        End If
                        connection_setting_dr = Nothing
                    End If

                    ' The registry file is read whether or not the connection table had rows. The
                    ' first "assembly" row whose ServiceLocation contains the separator-prefixed
                    ' DLL name decides _assemblyLocation, and the loop stops there.
                    ds_reg_return_value = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(registry_file_path)
                    If ds_reg_return_value IsNot Nothing Then
                        Dim strServiceLocation As String = ""
                        Dim path2 As String = path

                        For Each reg_row In ds_reg_return_value.Tables("assembly").Rows
                            ' Backslashes are turned into the platform separator first, so the
                            ' search below and the tokenizer see one separator style.
                            strServiceLocation = reg_row("ServiceLocation").ToString.Replace("\"c, IO.Path.DirectorySeparatorChar)
                            ' InStr returns a 1-based position, or 0 when the text is absent.
                            If InStr(strServiceLocation, IO.Path.DirectorySeparatorChar + "DataSync.dll") <> 0 Then
                                Dim strSplitSet(1) As String
                                ' The first piece that the tokenizer returns is appended to the
                                ' install root computed above.
                                belmemex.util.SQLSMO_Interface.tokenizer(strServiceLocation, IO.Path.DirectorySeparatorChar & "DataSync.dll", strSplitSet)
                                _assemblyLocation = path2 & strSplitSet(0)
                                Exit For
                            End If
                        Next
                    Else
                        ' An unreadable registry file exits before the paths are built, leaving
                        ' _dbPath and the four file paths Nothing for the attach, clear and backup
                        ' actions.
                        MessageBox.Show(belmemex.util.MultiLang.TranslateFormat("The MCEGold registry file cannot be read.{0}Please ensure that the file: '{1}' exists.{0}If it does not, please contact BelmeMex Technical Support.", Environment.NewLine, registry_file_path), belmemex.util.MultiLang.Translate("Invalid Registry Setup"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' When no registry row matched, _assemblyLocation is Nothing, and Path.Combine
                    ' throws ArgumentNullException, which ends in the outer catch's message.
                    _dbPath = IO.Path.Combine(_assemblyLocation, "db")
                    ' Live data files: <location>\db\<local folder>\<fixed name>.mdf and .ldf;
                    ' attachLocal attaches exactly these two files.
                    _mdfFile = IO.Path.Combine(_dbPath, "MCEGold_FT" & IO.Path.DirectorySeparatorChar & "belmemex_db_ft.mdf")
                    _ldfFile = IO.Path.Combine(_dbPath, "MCEGold_FT" & IO.Path.DirectorySeparatorChar & "belmemex_db_ft.ldf")

                    ' Template pair under db\default: validDBSetup receives them, and
                    ' clearOutLocal copies them over the live files to reset the database.
                    _defaultMdfFile = IO.Path.Combine(_dbPath, "default" & IO.Path.DirectorySeparatorChar & "default.mdf")
                    _defaultLdfFile = IO.Path.Combine(_dbPath, "default" & IO.Path.DirectorySeparatorChar & "default.ldf")
                End If
            Catch ex As Exception
                ' Any exception above, including a missing column in the connection table, lands
                ' here; fields set before the failure keep their new values.
                MessageBox.Show(belmemex.util.MultiLang.Translate("Invalid database connection information."), belmemex.util.MultiLang.Translate("Invalid database connection information."), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        Else
            MessageBox.Show(belmemex.util.MultiLang.Translate("Invalid database setup"), belmemex.util.MultiLang.Translate("File warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Detaches the local database only when the server answers and reports it attached. A failed
    ''' detach restores the cursor and leaves without a message or refresh; otherwise the success
    ''' message and formRefresh follow. Exceptions are caught without any message.
    ''' </summary>
    Private Sub detachLocal()
        Dim withOutErrors As Boolean
        Dim is_isdb As Boolean
        Try
            ' Uses the token's database name, while attachLocal and clearOutLocal work with
            ' _defaultLocalName.
            If _ftSRV.IsDBAttached(_localConnectToken.Database, is_isdb, True, Nothing) Then
                If is_isdb Then
                    withOutErrors = _ftSRV.detachDB(_localConnectToken.Database, True)
                    If Not withOutErrors Then
                        MainForm.Cursor = Cursors.Default
                        Exit Sub
                    End If
                End If
            End If
            MessageBox.Show(belmemex.util.MultiLang.Translate("Database has been detached successfully"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            formRefresh(_applicationMode)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Attaches the live data files under _defaultLocalName. FormLicenseKey.validDBSetup gates
    ''' everything, then the file's version status decides whether to go on. Any database already
    ''' attached under that name is detached first so the name is free. A failed attach restores the
    ''' cursor and stops; success shows a message and refreshes the buttons.
    ''' </summary>
    Private Sub attachLocal()
        Dim withOutErrors As Boolean

        Dim lic As New FormLicenseKey()

        Dim versionOK As Integer
        Dim bool_tolerant_of_older_databases As Boolean = True

        ' Everything is skipped silently when this check returns False.
        If lic.validDBSetup(_mdfFile, _ldfFile, _defaultMdfFile, _defaultLdfFile, False) Then
            Try


                Dim dbf_server_version As String = ""
                Dim mcegold_server_name As String = ""
                ' Returns a DBFStatus code and fills the two ByRef names with the file's and the
                ' server's version text for the dialogs.
                versionOK = _ftSRV.isDBFValidForSQLAttachment(_mdfFile, mcegold_server_name, dbf_server_version, Nothing)

                ' An Unknown status skips the dialogs, and the attach goes ahead because the flag
                ' starts True.
                If versionOK <> belmemex.util.DBFStatus.Unknown Then
                    bool_tolerant_of_older_databases = AllowDBToBeAttached(versionOK, mcegold_server_name, dbf_server_version)
                End If

                If bool_tolerant_of_older_databases Then
                    Dim is_isdb As Boolean = True
                    ' The return value is ignored; only the ByRef flag decides whether a detach
                    ' happens first.
                    _ftSRV.IsDBAttached(_defaultLocalName, is_isdb, True, Nothing)
                    If is_isdb Then
                        _ftSRV.detachDB(_defaultLocalName, True)
                    End If
                    ' With no log file, the overload taking only the data file is used, so the
                    ' attach does not depend on an .ldf being present.
                    If IO.File.Exists(_ldfFile) Then
                        withOutErrors = _ftSRV.attachDB(_defaultLocalName, _mdfFile, _ldfFile)
                    Else
                        Dim ex As New Exception
                        withOutErrors = _ftSRV.attachDB(_defaultLocalName, _mdfFile, False, ex)
                    End If
                    ' No message on failure here; the cursor is reset because the caller only
                    ' resets it after this method returns.
                    If Not withOutErrors Then
                        MainForm.Cursor = Cursors.Default
                        Exit Sub
                    Else
                        MessageBox.Show(belmemex.util.MultiLang.Translate("Database has been attached successfully"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        formRefresh(_applicationMode)
                    End If
                End If
            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Message the user of the ability to attach or not attach the database
    ''' </summary>
    ''' <param name="dbf_status_code"></param>
    ''' <param name="mdf_server_name"></param>
    ''' <param name="server_version_name"></param>
    ''' <param name="bypass_older_dialog_message"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function AllowDBToBeAttached(dbf_status_code As Integer, mdf_server_name As String, server_version_name As String, Optional bypass_older_dialog_message As Boolean = False) As Boolean
        ' Maps a DBFStatus code to allow or refuse, with a dialog for each refusal. result starts
        ' True, so any code not listed below is allowed without a message.
        Dim result As Boolean = True
        Try


            ' Error_Getting_Version, Default and Newer_Version refuse, Matching_Version allows,
            ' and Older_Version asks the user. attachLocal never passes the bypass argument, so
            ' that question is always shown.
            Select Case dbf_status_code
                Case belmemex.util.DBFStatus.Error_Getting_Version
                    MessageBox.Show(belmemex.util.MultiLang.TranslateFormat("An error occurred while trying to gather the database information.{0}Database cannot be attached.", Environment.NewLine), belmemex.util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    result = False
                Case belmemex.util.DBFStatus.Default
                    'the instance of SQL Server doesn't exist!!!
                    MessageBox.Show(belmemex.util.MultiLang.TranslateFormat("Could not detect an instance of 'MCEGold_EE'.{0}Database cannot be attached.", Environment.NewLine), belmemex.util.MultiLang.Translate("Missing SQL Instance"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    result = False
                Case belmemex.util.DBFStatus.Older_Version 'old DBF file so we need to give them a warning then let them decide
                    If bypass_older_dialog_message = False Then
                        ' In this format string, {1} is the file's version name and {2} is the
                        ' server's, as passed by attachLocal.
                        If MessageBox.Show(belmemex.util.MultiLang.TranslateFormat("The database file you have selected is from an older server version ({1}) than your existing server ({2}).{0}Attaching it will prevent the older SQL server from opening it.{0}Do you still want to continue?", Environment.NewLine, mdf_server_name, server_version_name), belmemex.util.MultiLang.Translate("Older Database Files"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                            result = True
                        Else
                            result = False
                        End If
                    Else
                        result = True
                    End If
                Case belmemex.util.DBFStatus.Matching_Version 'the versions are the same so you get to "attach"
                    result = True
                Case belmemex.util.DBFStatus.Newer_Version
                    MessageBox.Show(belmemex.util.MultiLang.TranslateFormat("The database you have selected is a newer version ({0}) than your server ({1}) and cannot be attached.", mdf_server_name, server_version_name), belmemex.util.MultiLang.Translate("Newer Database Files"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                    result = False
            End Select
        Catch ex As Exception
            ' Any exception here refuses the attach and logs the error through Debug.DisplayError.
            Debug.DisplayError(ex, "check DB/SQL allowance")
            MessageBox.Show(belmemex.util.MultiLang.TranslateFormat("An error occurred while trying to gather the database information.{0}Database cannot be attached.", Environment.NewLine), belmemex.util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Resets the local database: detach it, delete the live files, check that they are really
    ''' gone, copy the templates into their place, reattach under _defaultLocalName and empty the
    ''' site table. A failed detach or attach resets the cursor and stops without a message.
    ''' </summary>
    Private Sub clearOutLocal()
        Dim withOutErrors As Boolean
        Dim is_isdb As Boolean
        ' If the server does not report the database attached, the files are deleted straight
        ' away.
        If _ftSRV.IsDBAttached(_defaultLocalName, is_isdb, True, Nothing) Then
            If is_isdb Then
                withOutErrors = _ftSRV.detachDB(_defaultLocalName, True)

                If Not withOutErrors Then
                    MainForm.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
        End If


        ' These locals repeat the paths that getDBConnectionInfo stores in _dbPath and the file
        ' fields, so a change to the folder layout has to be made in both places.
        Dim dbPath As String = IO.Path.Combine(_assemblyLocation, "db")
        Dim mdfFile As String = IO.Path.Combine(dbPath, "MCEGold_FT" & IO.Path.DirectorySeparatorChar & "belmemex_db_ft.mdf")
        Dim ldfFile As String = IO.Path.Combine(dbPath, "MCEGold_FT" & IO.Path.DirectorySeparatorChar & "belmemex_db_ft.ldf")
        Dim defaultMDF As String = IO.Path.Combine(dbPath, "default" & IO.Path.DirectorySeparatorChar & "default.mdf")
        Dim defaultLDF As String = IO.Path.Combine(dbPath, "default" & IO.Path.DirectorySeparatorChar & "default.ldf")

        Try
            ' File.Delete throws on a locked file; the catch below turns that into a message.
            If IO.File.Exists(mdfFile) Then
                IO.File.Delete(mdfFile)
            End If
            If IO.File.Exists(ldfFile) Then
                IO.File.Delete(ldfFile)
            End If
            ' Existence is checked again after deleting, and the templates are only copied if both
            ' files are gone.
            If IO.File.Exists(mdfFile) Or IO.File.Exists(ldfFile) Then
                MessageBox.Show(belmemex.util.MultiLang.TranslateFormat("Could not remove previous database files.{0}Please ensure you have rights to delete files and try again.", Environment.NewLine), belmemex.util.MultiLang.Translate("Clear local DB failed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' CreateDirectory is needed when the live folder was never created, since the copy
                ' target must exist.
                Dim mcgFolder As String = IO.Path.Combine(dbPath, "MCEGold_FT")
                If Not IO.Directory.Exists(mcgFolder) Then
                    IO.Directory.CreateDirectory(mcgFolder)
                End If

                Dim message As String = ""

                ' Both copies share one message variable whose value is not read here.
                belmemex.util.General.CopyFileAndSetUsersGroupToFileAndFullControl(defaultMDF, mdfFile, message)
                belmemex.util.General.CopyFileAndSetUsersGroupToFileAndFullControl(defaultLDF, ldfFile, message)

                ' Attaches the fresh copies of the template files.
                withOutErrors = _ftSRV.attachDB(_defaultLocalName, mdfFile, ldfFile)
                If Not withOutErrors Then
                    MainForm.Cursor = Cursors.Default
                    Exit Sub
                Else
                    ' Runs on the newly attached database and removes every row of the site table,
                    ' so the reset copy starts without sites.
                    _ftSRV.SMOScriptExecute(_defaultLocalName, "delete from site", Nothing, True, Nothing)
                    MessageBox.Show(belmemex.util.MultiLang.Translate("Local database cleared"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    formRefresh(_applicationMode)
                End If
            End If

        Catch err As Exception
            MessageBox.Show(belmemex.util.MultiLang.Translate("An error occurred while trying to clear the local database - ") & Environment.NewLine & "EX - " & err.Message, belmemex.util.MultiLang.Translate("Clear local DB failed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Final check before saving: opens a real connection from the field values and runs the
    ''' edition query. Web services return True at once because testWebServices has already verified
    ''' them. Any failure shows the error text and returns False.
    ''' </summary>
    Private Function validConnection() As Boolean
        If webServicesRB.Checked Then
            Return True
        End If

        Dim bool_is_connection As Boolean
        Dim cmd1 As SqlCommand
        Dim sqlConnection1 As SqlConnection
        Dim dataSource As String = "data source=" & serverTB.Text
        Dim serverVersionStrResult As Object
        Dim serverVersionStr As String = "select serverproperty('edition')"

        Try
            sqlConnection1 = New SqlConnection()
            ' An unchecked port box appends ",<port>" to the data source; for example, server SRV
            ' with port 1500 gives "data source=SRV,1500".
            If portCB.Checked Then
            Else
                dataSource = dataSource & "," & portTB.Text
            End If

            If secSqlRB.Checked Then
                'sql auth

                sqlConnection1.ConnectionString = dataSource & ";initial catalog=" & databaseTB.Text & ";uid=" & logInTB.Text & ";password=" & passwordTB.Text & ";Trusted_Connection=False"

            Else
                'win auth
                sqlConnection1.ConnectionString = dataSource & ";initial catalog=" & databaseTB.Text & ";Integrated Security=TRUE"
            End If
            ' The edition query also refreshes _serverTestMode with the server's edition text,
            ' storing "msde" for "desktop engine".
            sqlConnection1.Open()
            cmd1 = New SqlCommand(serverVersionStr, sqlConnection1)
            serverVersionStrResult = cmd1.ExecuteScalar()
            If serverVersionStrResult.ToString.ToLower = "desktop engine" Then
                _serverTestMode = "msde"
            Else
                _serverTestMode = serverVersionStrResult.ToString
            End If
            sqlConnection1.Close()

            bool_is_connection = True
        Catch ex As Exception
            ' The connection is not closed on this path.
            MessageBox.Show(belmemex.util.MultiLang.Translate("Error connecting to database. Please check the entered information.") & Environment.NewLine & ex.Message, belmemex.util.MultiLang.Translate("Connection failed"), MessageBoxButtons.OK)
            bool_is_connection = False
        End Try

        validConnection = bool_is_connection

    End Function

    ''' <summary>
    ''' Returns "2000" or "2005" for the server that the fields describe; rightsTestBtn uses it to
    ''' choose a rights query. Any exception leaves the starting value "2000".
    ''' </summary>
    Private Function getSQLVersion() As String
        Dim SQLCurrent As String = "2000"
        Dim SQLVersion As String = ""
        Dim NewConnection As belmemex.util.ConnectionToken
        Dim sql_srv As New belmemex.util.SQLSMO_Interface

        Try
            If secSqlRB.Checked Then
                ' SQL authentication token built from the typed credentials and the port settings.
                NewConnection = New belmemex.util.ConnectionToken(belmemex.util.ConnectionToken.connectionType.sqlauth, _
                    logInTB.Text, passwordTB.Text, serverTB.Text, databaseTB.Text, portCB.Checked, portTB.Text, _
                    "", belmemex.util.ConnectionToken.security_mode.Unknown, Nothing, Nothing, 1, 15)
            Else
                ' The Windows token always uses the default-port flag and "1433", whatever the
                ' port box holds.
                NewConnection = New belmemex.util.ConnectionToken(belmemex.util.ConnectionToken.connectionType.winauth, _
                    "", "", serverTB.Text, databaseTB.Text, True, "1433", _
                    "", belmemex.util.ConnectionToken.security_mode.Unknown, Nothing, Nothing, 1, 15)
            End If

            sql_srv.initialize(NewConnection, False, "-1")

            ' RDMS_Info receives SQLVersion, the variable tested next.
            sql_srv.RDMS_Info(SQLVersion, "0", "0", "0", "0", "0", "0")

            ' Any version text without "2000" maps to "2005"; for example, an empty result also
            ' gives "2005".
            If Not SQLVersion.Contains("2000") Then
                SQLCurrent = "2005"
            End If
        Catch ex As Exception

            MessageBox.Show(belmemex.util.MultiLang.Translate("Error connecting to database. Please check the entered information.") & Environment.NewLine & ex.Message, belmemex.util.MultiLang.Translate("Connection failed"), MessageBoxButtons.OK)

        Finally
            ' Closed in every case, including after a failed initialize.
            sql_srv.closeConnection()
        End Try
        getSQLVersion = SQLCurrent
    End Function

    ''' <summary>
    ''' Reports missing database rights for the entered account on a server newer than 2000. When
    ''' row 0 has a role, a non-owner must hold both the data-reader and data-writer roles. When row
    ''' 0 has no role, all six permissions must be granted, and no rows at all counts all six as
    ''' missing. A non-empty list asks the user, and Yes still returns True.
    ''' </summary>
    Private Function testConnectionRights() As Boolean
        Dim dsRights As DataSet
        Dim errorString As String = ""
        Dim errorTitle As String
        Dim errorMessage As String
        Dim goodString As String = "db_owner"
        Dim checkString() As String = {"connect", "delete", "execute", "insert", "select", "update"}
        Dim orCheckString() As String = {"db_datareader", "db_datawriter"}

        Dim tmpBool As Boolean = False

        Try

            dsRights = New DataSet()

            ' runRightsTest replaces dsRights ByRef; on an access-denied error it becomes Nothing
            ' and errorString already holds " - Select".
            runRightsTest(dsRights, errorString)

            ' When dsRights is Nothing, only the " - Select" entry is reported.
            If Not dsRights Is Nothing Then
                If dsRights.Tables(0).Rows.Count > 0 Then
                    ' Only the first row's role decides which of the two checks runs.
                    If Not dsRights.Tables(0).Rows(0)("assignedGroup") Is DBNull.Value Then
                        ' Late-bound ToLower makes the owner test case-insensitive, so "DB_OWNER"
                        ' also passes.
                        If dsRights.Tables(0).Rows(0)("assignedGroup").tolower <> goodString Then
                            For index As Integer = 0 To orCheckString.Length - 1
                                ' DataTable.Select filters compare strings case-insensitively by
                                ' default. For example, with rows for db_datareader but none for
                                ' db_datawriter, errorString becomes " - db_datawriter".
                                Dim drArray() As DataRow = dsRights.Tables(0).Select("assignedGroup='" & orCheckString(index) & "'")
                                If drArray.Length = 0 Then
                                    errorString += " - " & orCheckString(index) & Environment.NewLine
                                End If
                            Next
                        End If
                    Else
                        For index As Integer = 0 To checkString.Length - 1
                            ' A permission counts only in a row whose state is grant; denied rows
                            ' do not satisfy it.
                            Dim drArray() As DataRow = dsRights.Tables(0).Select("permission_name='" & checkString(index) & "' and state_desc='grant'")
                            If drArray.Length = 0 Then
                                errorString += " - " & checkString(index) & Environment.NewLine
                            End If
                        Next
                    End If

                Else
                    ' No rows means the login has no principal in this database, so every
                    ' permission is listed as missing.
                    For index As Integer = 0 To checkString.Length - 1
                        errorString += " - " & checkString(index) & Environment.NewLine
                    Next
                End If
            End If
            ' The default button is No, so pressing Enter refuses the account and shows the
            ' administrator message.
            If errorString <> "" Then
                errorTitle = belmemex.util.MultiLang.Translate("Insufficient account rights")
                errorMessage = belmemex.util.MultiLang.TranslateFormat("The account you are using does not have the following rights : {0}{1}MCEGold may not work properly. Do you still wish to use this account?", Environment.NewLine, errorString)
                If MessageBox.Show(errorMessage, errorTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                    tmpBool = True
                Else
                    errorMessage = belmemex.util.MultiLang.TranslateFormat("Please contact your database administrator to enable the following rights : {0}{1} and try again.", Environment.NewLine, errorString)
                    MessageBox.Show(errorMessage, errorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                errorTitle = belmemex.util.MultiLang.Translate("Sufficient account rights")
                errorMessage = belmemex.util.MultiLang.Translate("This account has the necessary rights required for MCEGold to run properly.")
                MessageBox.Show(errorMessage, errorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                tmpBool = True
            End If

        Catch ex As Exception
            MessageBox.Show(belmemex.util.MultiLang.Translate("The following error occurred while connecting to the server") & Environment.NewLine & " - " & ex.Message, belmemex.util.MultiLang.Translate("Connection Rights"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            tmpBool = False
        End Try

        Return tmpBool
    End Function

    ''' <summary>
    ''' Rights check for SQL Server 2000. Any row naming db_owner or dbo passes. Otherwise both
    ''' data-reader and data-writer rows are required, and no rows at all lists both as missing. If
    ''' row 0's assignedGroup is null, nothing is reported. The same Yes/No dialog then sets the
    ''' result.
    ''' </summary>
    Private Function testSQL2000ConnectionRights() As Boolean
        Dim dsRights As DataSet
        Dim testErrorString As String = ""
        Dim errorTitle As String
        Dim errorMessage As String
        Dim errorString As String = ""

        Dim orCheckString() As String = {"db_datareader", "db_datawriter"}
        Dim tmpBool As Boolean = False

        Try
            dsRights = New DataSet()

            ' This method reads its own errorString, not the string that runRSQL2000RightsTest
            ' fills.
            runSQL2000RightsTest(dsRights, testErrorString)

            If Not dsRights Is Nothing Then
                If dsRights.Tables(0).Rows.Count > 0 Then
                    If Not dsRights.Tables(0).Rows(0)("assignedGroup") Is DBNull.Value Then
                        ' Unlike testConnectionRights, every row is searched for the owner role,
                        ' not just the first.
                        Dim drArray() As DataRow = dsRights.Tables(0).Select("assignedGroup='db_owner' or assignedGroup='dbo'")
                        If drArray.Length = 0 Then
                            For index As Integer = 0 To orCheckString.Length - 1
                                drArray = dsRights.Tables(0).Select("assignedGroup='" & orCheckString(index) & "'")
                                If drArray.Length = 0 Then
                                    errorString += " - " & orCheckString(index) & Environment.NewLine
                                End If
                            Next
                        End If
                    End If
                Else
                    ' No rows lists both roles as missing.
                    For index As Integer = 0 To orCheckString.Length - 1
                        errorString += " - " & orCheckString(index) & Environment.NewLine
                    Next
                End If
            End If
            If errorString <> "" Then
                errorTitle = belmemex.util.MultiLang.Translate("Insufficient account rights")
                errorMessage = belmemex.util.MultiLang.TranslateFormat("The account you are using does not have the following rights: {0} {1}MCEGold may not work properly. Do you still wish to use this account?", Environment.NewLine, errorString)
                If MessageBox.Show(errorMessage, errorTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                    tmpBool = True
                Else
                    errorMessage = belmemex.util.MultiLang.TranslateFormat("Please contact your database administrator to enable the following rights: {0} {1} and try again.", Environment.NewLine, errorString)
                    MessageBox.Show(errorMessage, errorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                errorTitle = belmemex.util.MultiLang.Translate("Sufficient account rights")
                errorMessage = belmemex.util.MultiLang.Translate("This account has the necessary rights required for MCEGold to run MCEGold properly.")
                MessageBox.Show(errorMessage, errorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                tmpBool = True
            End If


        Catch ex As Exception
            MessageBox.Show(belmemex.util.MultiLang.Translate("The following error occurred while connecting to the server") & Environment.NewLine & " - " & ex.Message, belmemex.util.MultiLang.Translate("Connection error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            tmpBool = False
        End Try

        Return tmpBool
    End Function

    ''' <summary>
    ''' Fills return_rights_dataset with one row per combination of the login's permissions and role
    ''' memberships in the target database. An error whose text contains "denied" adds " - Select"
    ''' to error_string and sets the dataset to Nothing; any other error is rethrown to the caller's
    ''' catch.
    ''' </summary>
    Private Function runRightsTest(ByRef return_rights_dataset As DataSet, ByRef error_string As String) As Boolean
        Dim newConnection As New SqlConnection()
        Dim newCommand As New SqlCommand()
        Dim dataAdapter As New SqlDataAdapter()
        Dim commandText As String
        Dim loginName As String
        Dim tmpBool As Boolean = False

        Try
            return_rights_dataset = New DataSet

            ' This connection string uses serverTB alone and never adds the port suffix.
            If secSqlRB.Checked Then
                newConnection.ConnectionString = "data source=" & serverTB.Text & ";initial catalog=" & databaseTB.Text _
                    & ";uid=" & logInTB.Text & ";password=" & passwordTB.Text & ";Trusted_Connection=False"
                loginName = logInTB.Text
            Else
                newConnection.ConnectionString = "data source=" & serverTB.Text & ";initial catalog=" & databaseTB.Text _
                    & ";Integrated Security=TRUE"

                ' Windows authentication looks up the current process identity's name.
                loginName = Security.Principal.WindowsIdentity.GetCurrent.Name.ToString
            End If

            newConnection.Open()
            ' The left joins keep principals with no permissions or roles, giving nulls in those
            ' columns; the callers rely on the role name arriving as assignedGroup. Filtering on
            ' the parameter happens after the login join.
            commandText = "SELECT logins.dbname, logins.loginname, pp.name, " & _
                        " p.name AS assignedGroup, logins.denylogin," & _
                        " logins.hasaccess, logins.sysadmin, logins.dbcreator," & _
                        " dp.class_desc,  dp.permission_name, dp.state_desc," & _
                        " pp.type, pp.type_desc, pp.default_schema_name" & _
                        " FROM sys.database_principals AS pp  left JOIN sys.syslogins AS logins ON pp.sid = logins.sid" & _
                        "  left JOIN sys.database_permissions AS dp ON pp.principal_id = dp.grantee_principal_id" & _
                        " left JOIN sys.database_role_members roles" & _
                            " ON roles.member_principal_id = pp.principal_id" & _
                        " left JOIN sys.database_principals p" & _
                            " ON roles.role_principal_id = p.principal_id" & _
                        " where logins.loginname=@loginName"

            newCommand.Connection = newConnection
            newCommand.CommandText = commandText
            newCommand.Parameters.AddWithValue("@loginName", loginName)
            dataAdapter.SelectCommand = newCommand
            dataAdapter.Fill(return_rights_dataset, "rights")
            tmpBool = True
        Catch ex As Exception
            If ex.ToString.ToLower.Contains("denied") Then

                error_string += " - Select" & Environment.NewLine
                tmpBool = False
                return_rights_dataset = Nothing
            Else
                Throw ex
            End If

        Finally
            If newConnection.State = ConnectionState.Open Then
                newConnection.Close()
            End If
        End Try

        Return tmpBool
    End Function

    ''' <summary>
    ''' Rights query for SQL Server 2000. The "sa" login reads its user mapping from master; any
    ''' other login reads its memberships of four roles from the target database. All exceptions are
    ''' rethrown to the caller.
    ''' </summary>
    Private Function runSQL2000RightsTest(ByRef return_rights_dataset As DataSet, ByRef error_string As String) As Boolean
        Dim newConnection As New SqlConnection()
        Dim newCommand As New SqlCommand()
        Dim dataAdapter As New SqlDataAdapter()
        Dim commandText As String
        Dim loginName As String
        Dim tmpBool As Boolean = False

        Try
            return_rights_dataset = New DataSet

            If secSqlRB.Checked Then
                Dim conDB As String = ""
                ' For "sa", compared case-insensitively, the connection goes to master instead of
                ' the typed database.
                If logInTB.Text.ToLower = "sa" Then
                    conDB = "master"
                Else
                    conDB = databaseTB.Text
                End If
                newConnection.ConnectionString = "data source=" & serverTB.Text & ";initial catalog=" & conDB _
                    & ";uid=" & logInTB.Text & ";password=" & passwordTB.Text & ";Trusted_Connection=False"
                loginName = logInTB.Text
            Else
                newConnection.ConnectionString = "data source=" & serverTB.Text & ";initial catalog=" & databaseTB.Text _
                    & ";Integrated Security=TRUE"

                loginName = Security.Principal.WindowsIdentity.GetCurrent.Name.ToString
            End If

            newConnection.Open()
            ' For "sa", assignedGroup is the database user name mapped to the login, which
            ' testSQL2000ConnectionRights accepts when it is dbo.
            If logInTB.Text.ToLower = "sa" Then
                commandText = "SELECT sysxlogins.name as user_name, sysusers.name as assignedGroup FROM sysxlogins left join sysusers on sysusers.sid=sysxlogins.sid where sysxlogins.name=@loginName"

            Else
                ' Only memberships of these four roles are returned, so any other role never shows
                ' up in the result.
                commandText = "SELECT USER_NAME(memberuid) as user_name, USER_NAME(groupuid) as assignedGroup FROM sysmembers WHERE USER_NAME(groupuid) IN ('db_owner', 'db_accessadmin', 'db_datareader','db_datawriter') and  USER_NAME(memberuid) IN (@loginName)"

            End If
            newCommand.Connection = newConnection
            newCommand.CommandText = commandText
            newCommand.Parameters.AddWithValue("@loginName", loginName)
            dataAdapter.SelectCommand = newCommand
            dataAdapter.Fill(return_rights_dataset, "rights")
            tmpBool = True

        Catch ex As Exception
            ' Rethrown so that the caller's catch shows the connection error.
            Throw ex

        Finally
            If newConnection.State = ConnectionState.Open Then
                newConnection.Close()
            End If
        End Try

        Return tmpBool
    End Function
    ''' <summary>
    ''' The list order is part of the saved data: the index is stored in the file's "security"
    ''' column and testWebServices sets SelectedIndex from a security_mode value, so the entries
    ''' must keep the order of that enum's values.
    ''' </summary>
    Private Sub fillSecurityDropDownList()
        Me.wsSecurityCB.Items.Clear()
        Me.wsSecurityCB.Items.Add("None")
        Me.wsSecurityCB.Items.Add("X509 & AES")
    End Sub
    ''' <summary>
    ''' Saves the form into the connection file and refreshes MainForm.netConnectToken. Row 0 is
    ''' updated when it exists; otherwise any missing columns are added and a new row is appended.
    ''' The method also blanks the location fields of the security tables before writing the whole
    ''' file back as Unicode XML. The inner catch rethrows, so every failure reaches the outer
    ''' message and log.
    ''' </summary>
    Private Sub updateConnection()
        Dim dbcFullPath As String
        Dim ds_return_value As New DataSet

        Dim new_column As DataColumn

        Dim conType As belmemex.util.ConnectionToken.connectionType
        Try
            ' The path comes from MainForm, not from _dbcFullPath, so the two must name the same
            ' file.
            dbcFullPath = MainForm.dbcFullPath

            ds_return_value = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbcFullPath)

            If ds_return_value IsNot Nothing Then
                Try
                    If ds_return_value.Tables("connectionstring").Rows.Count > 0 Then
                        Dim connection_setting_dr As DataRow = ds_return_value.Tables("connectionstring").Rows(0)


                        connection_setting_dr("alias") = connectionNameTB.Text
                        ' Always "SQL", so the next getDBConnectionInfo loads the stored user and
                        ' password instead of the Windows marker.
                        connection_setting_dr("databasetype") = "SQL"
                        connection_setting_dr("server") = serverTB.Text
                        connection_setting_dr("database") = databaseTB.Text
                        connection_setting_dr("userid") = logInTB.Text
                        connection_setting_dr("password") = passwordTB.Text

                        ' Files written before these columns existed get them added on save, so
                        ' older files are upgraded in place.
                        If Not ds_return_value.Tables("connectionstring").Columns.Contains("isSQL") Then
                            new_column = New DataColumn("isSQL")
                            ds_return_value.Tables("connectionstring").Columns.Add(new_column)
                        End If

                        If Not ds_return_value.Tables("connectionstring").Columns.Contains("usePort") Then
                            new_column = New DataColumn("usePort")
                            ds_return_value.Tables("connectionstring").Columns.Add(new_column)
                        End If

                        ' 1 means an explicit port (box unchecked) and 0 means the default port,
                        ' matching how getDBConnectionInfo reads it.
                        If Not portCB.Checked Then
                            connection_setting_dr("usePort") = 1
                        Else
                            connection_setting_dr("usePort") = 0
                        End If

                        If Not ds_return_value.Tables("connectionstring").Columns.Contains("port") Then
                            new_column = New DataColumn("port")
                            ds_return_value.Tables("connectionstring").Columns.Add(new_column)
                        End If
                        connection_setting_dr("port") = portTB.Text

                        ' isSQL codes: 2 means web services, with database and credentials
                        ' blanked; 1 means SQL authentication; 0 means Windows authentication,
                        ' with credentials blanked.
                        If webServicesRB.Checked Then
                            connection_setting_dr("isSQL") = 2
                            connection_setting_dr("database") = ""
                            connection_setting_dr("userid") = ""
                            connection_setting_dr("password") = ""
                        Else
                            If secSqlRB.Checked Then
                                connection_setting_dr("isSQL") = 1
                            Else
                                connection_setting_dr("isSQL") = 0
                                connection_setting_dr("userid") = ""
                                connection_setting_dr("password") = ""
                            End If
                            ' For SQL connections, the authentication mode is taken again from
                            ' db_info. If that query fails, getDbInfoDataValue returns Nothing and
                            ' the mode falls back to 0.
                            Dim db_info_dataSet As DataSet = getDBInfoDataSet()
                            _logInAuthenticationMode = getLoginAuthenticationMode(db_info_dataSet)
                        End If

                        ' A newly added column is set to "0" on every existing row before row 0
                        ' gets the current mode.
                        If Not ds_return_value.Tables("connectionstring").Columns.Contains("authenticationmode") Then
                            new_column = New DataColumn("authenticationmode")
                            ds_return_value.Tables("connectionstring").Columns.Add(new_column)
                            For Each temp_dr As DataRow In ds_return_value.Tables("connectionstring").Rows
                                temp_dr("authenticationmode") = "0"
                            Next
                        End If
                        connection_setting_dr("authenticationmode") = _logInAuthenticationMode

                        ' The stored number is converted directly into connectionType, so that
                        ' enum's values and the 0, 1 and 2 codes written above go together.
                        conType = CType(connection_setting_dr("isSQL"), belmemex.util.ConnectionToken.connectionType)

                        If Not ds_return_value.Tables("connectionstring").Columns.Contains("security") Then
                            new_column = New DataColumn("security")
                            ds_return_value.Tables("connectionstring").Columns.Add(new_column)
                        End If
                        ' Stores the list index (0 for None, 1 for X509 & AES).
                        connection_setting_dr("security") = wsSecurityCB.SelectedIndex


                        connection_setting_dr = Nothing
                    Else
                        ' Empty table: all optional columns are ensured first, because the new row
                        ' below writes to each of them.
                        If Not ds_return_value.Tables("connectionstring").Columns.Contains("isSQL") Then
                            new_column = New DataColumn("isSQL")
                            ds_return_value.Tables("connectionstring").Columns.Add(new_column)
                        End If

                        If Not ds_return_value.Tables("connectionstring").Columns.Contains("usePort") Then
                            new_column = New DataColumn("usePort")
                            ds_return_value.Tables("connectionstring").Columns.Add(new_column)
                        End If

                        If Not ds_return_value.Tables("connectionstring").Columns.Contains("port") Then
                            new_column = New DataColumn("port")
                            ds_return_value.Tables("connectionstring").Columns.Add(new_column)
                        End If

                        If Not ds_return_value.Tables("connectionstring").Columns.Contains("security") Then
                            new_column = New DataColumn("security")
                            ds_return_value.Tables("connectionstring").Columns.Add(new_column)
                        End If

                        If Not ds_return_value.Tables("connectionstring").Columns.Contains("authenticationmode") Then
                            new_column = New DataColumn("authenticationmode")
                            ds_return_value.Tables("connectionstring").Columns.Add(new_column)
                        End If

                        ' In this branch the database and credentials are kept as typed for every
                        ' connection type, and _logInAuthenticationMode is used as it stands
                        ' without querying db_info.
                        Dim connection_setting_dr As DataRow = ds_return_value.Tables("connectionstring").NewRow()

                        connection_setting_dr("alias") = connectionNameTB.Text
                        connection_setting_dr("databasetype") = "SQL"
                        connection_setting_dr("server") = serverTB.Text
                        connection_setting_dr("database") = databaseTB.Text
                        connection_setting_dr("userid") = logInTB.Text
                        connection_setting_dr("password") = passwordTB.Text
                        connection_setting_dr("authenticationmode") = _logInAuthenticationMode

                        connection_setting_dr("security") = wsSecurityCB.SelectedIndex

                        If webServicesRB.Checked Then
                            connection_setting_dr("isSQL") = 2
                        Else
                            If secSqlRB.Checked Then
                                connection_setting_dr("isSQL") = 1
                            Else
                                connection_setting_dr("isSQL") = 0
                            End If
                        End If

                        ' Same code-to-enum conversion as in the update branch.
                        conType = connection_setting_dr("isSQL")

                        If Not portCB.Checked Then
                            connection_setting_dr("usePort") = 1
                        Else
                            connection_setting_dr("usePort") = 0
                        End If
                        connection_setting_dr("port") = portTB.Text
                        ds_return_value.Tables("connectionstring").Rows.Add(connection_setting_dr)
                    End If
                    'this needs to be done for the attachments tab
                    'first should be to set db to SNOT
                    For Each temp_dr As DataRow In ds_return_value.Tables("connectionstring").Rows

                        'We need to set "isSQL" to zero when using NT Security, and this will be a toggle

                        If temp_dr("userid").ToString = _defaultWinEntries And temp_dr("password").ToString = _defaultWinEntries Then
                            ' Applies to every row, not just row 0: a row whose user and password
                            ' both hold the Windows marker is stored as Windows authentication.
                            temp_dr("isSQL") = 0
                        End If

                    Next

                    ' Saving blanks the web URL, location type and certificate fields of the first
                    ' local_security row and the location of the first server_security row.
                    If ds_return_value.Tables.Contains("local_security") Then
                        If ds_return_value.Tables("local_security").Rows.Count > 0 Then
                            Dim temp_dr As DataRow = ds_return_value.Tables("local_security").Rows(0)

                            temp_dr("web_url") = ""
                            temp_dr("location_type") = ""
                            temp_dr("certificate_subject") = ""
                            temp_dr("certificate_location") = ""

                            temp_dr = Nothing
                        End If
                    End If

                    If ds_return_value.Tables.Contains("server_security") Then
                        If ds_return_value.Tables("server_security").Rows.Count > 0 Then
                            Dim temp_dr As DataRow = ds_return_value.Tables("server_security").Rows(0)

                            temp_dr("location") = ""

                            temp_dr = Nothing
                        End If
                    End If

                    ' The whole dataset, including every table not touched here, is written back
                    ' to the same path.
                    belmemex.util.General.WriteUnicodeEncodedXmlFile(ds_return_value.GetXml(), dbcFullPath)

                    ' The new token is built from the text boxes, so for Windows or web services
                    ' it carries the typed values even where the file now holds blanks.
                    MainForm.netConnectToken = New belmemex.util.ConnectionToken(conType, logInTB.Text, passwordTB.Text, _
                        serverTB.Text, databaseTB.Text, portCB.Checked, portTB.Text, _
                        "", belmemex.util.ConnectionToken.security_mode.Unknown, Nothing, Nothing, 1, 15)

                    ' Keeps the field in step for the diagnostics button, which reads
                    ' _netConnectToken.
                    _netConnectToken = MainForm.netConnectToken

                    MessageBox.Show(belmemex.util.MultiLang.Translate("Database connection updated"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Catch ex As Exception
                    Throw ex
                End Try
            End If

        Catch ex As Exception
            ' Any failure, including one rethrown from the inner block, leaves the file unchanged
            ' unless the write itself had already happened.
            MessageBox.Show(belmemex.util.MultiLang.Translate("File could not be updated"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Debug.DisplayError(ex, "updateConnection Error")
        End Try
    End Sub

    ''' <summary>
    ''' Checks that a SQL server answers before the credential fields are unlocked. SQL
    ''' authentication logs in with the default credentials to a fixed catalog; Windows
    ''' authentication needs a database name. Several SqlException numbers count as a reachable
    ''' server. On success the fields become editable and showNonMSDE shows them for the chosen
    ''' authentication.
    ''' </summary>
    Public Sub testServer()
        If serverTB.Text.Length > 0 Then
            Dim isConnection As Boolean = False
            Dim sqlConnection1 As New SqlConnection

            Dim cmd1 As SqlCommand
            Dim serverVersionStrResult As Object
            ' An empty server name never reaches this point; the outer If shows a message instead.
            Dim dataSource As String = "data source=" & serverTB.Text
            Dim serverVersionStr As String = "select serverproperty('edition')"
            Try
                ' An explicit port must be typed in; with the box checked, no suffix is added.
                If portCB.Checked Then
                Else
                    If portTB.Text.Length = 0 Then
                        MessageBox.Show(belmemex.util.MultiLang.Translate("Please enter the port number to use"), belmemex.util.MultiLang.Translate("Missing Port Number"), MessageBoxButtons.OK)
                        Exit Sub
                    Else
                        dataSource = dataSource & "," & portTB.Text
                    End If
                End If

                ' The typed credentials are ignored here, since the boxes are still read-only at
                ' this stage.
                If secSqlRB.Checked Then
                    'sql auth

                    sqlConnection1.ConnectionString = dataSource & ";initial catalog=MCEGold_DATA;uid=" & _defaultUser & ";password=" & _defaultPassword & ";Trusted_Connection=False"

                Else

                    ' Windows authentication needs a database name because it connects to the
                    ' typed catalog.
                    If databaseTB.Text.Length > 0 Then
                        'win auth
                        sqlConnection1.ConnectionString = dataSource & ";initial catalog=" & databaseTB.Text & ";Integrated Security=TRUE"
                    Else
                        MessageBox.Show(belmemex.util.MultiLang.Translate("Please enter the database name"), belmemex.util.MultiLang.Translate("Missing field"), MessageBoxButtons.OK)
                        Exit Sub
                    End If
                End If

                ' A successful query also records the edition in _serverTestMode, which turns on
                ' the stricter field check in areAllNecessaryUserFieldsFilled.
                sqlConnection1.Open()
                cmd1 = New SqlCommand(serverVersionStr, sqlConnection1)
                serverVersionStrResult = cmd1.ExecuteScalar()

                If serverVersionStrResult.ToString.ToLower = "desktop engine" Then
                    _serverTestMode = "msde"
                Else
                    _serverTestMode = serverVersionStrResult.ToString
                End If

                isConnection = True
            Catch ex As SqlException
                ' -1 reports that the server was not found and leaves the fields locked. The
                ' numbers listed in the cases below are taken as an answering server even though
                ' the login failed, so the fields are unlocked without _serverTestMode being set.
                ' Any other number shows the error and returns.
                Select Case ex.Number
                    Case -1
                        MessageBox.Show(belmemex.util.MultiLang.Translate("Could not locate server. Please check the entered information.") & Environment.NewLine & ex.Message, belmemex.util.MultiLang.Translate("Connection Status"), MessageBoxButtons.OK)
                        Exit Sub
                    Case 509, 4060
                        'Connection was made
                        isConnection = True
                    ' "18458 To 18468" covers every number in that range, and "18486 To 18488"
                    ' covers three numbers.
                    Case 18401, 18451, 18452, 18456, 18458 To 18468, 18470, 18471, 18486 To 18488
                        'win auth was used
                        'connection was made
                        isConnection = True
                    ' Treated as a reachable server as well.
                    Case 10054 'existing connection forcefully closed
                        isConnection = True


                    ' An Exit Sub inside Try still runs the Finally block, so the connection is
                    ' closed on these exits too.
                    Case Else
                        MessageBox.Show(belmemex.util.MultiLang.Translate("Error connecting to database. Please check the entered information.") & Environment.NewLine & ex.Message, belmemex.util.MultiLang.Translate("Connection Status"), MessageBoxButtons.OK)
                        Exit Sub
                End Select
            Catch ex As Exception
                MessageBox.Show(belmemex.util.MultiLang.Translate("Error connecting to database. Please check the entered information.") & Environment.NewLine & ex.Message, belmemex.util.MultiLang.Translate("Connection Status"), MessageBoxButtons.OK)
                Debug.DisplayError(ex, "Test Server")
                isConnection = False
            Finally
                ' The connection closes here on every path, including the early exits above.
                If sqlConnection1.State = ConnectionState.Open Then
                    sqlConnection1.Close()

                End If
            End Try
            ' Only reachable with isConnection True: the successful query or one of the listed SQL
            ' error numbers.
            If isConnection Then
                MessageBox.Show(belmemex.util.MultiLang.Translate("Server has been located"), belmemex.util.MultiLang.Translate("Connection Status"), MessageBoxButtons.OK)
                submitBtn.Location = New Point(549, 163)
                connectionNameTB.ReadOnly = False
                databaseTB.ReadOnly = False
                logInTB.ReadOnly = False
                passwordTB.ReadOnly = False

                ' Reveals the credential fields for SQL authentication, or only the database field
                ' for Windows authentication, together with the submit and rights buttons.
                showNonMSDE(True, secSqlRB.Checked)
            End If
        Else
            MessageBox.Show(belmemex.util.MultiLang.Translate("Please enter the server name"), belmemex.util.MultiLang.Translate("Missing Field"), MessageBoxButtons.OK)
        End If
    End Sub
    ''' <summary>
    ''' Compares the stored auto-configuration time stamp with the one that the distribution web API
    ''' reports, and offers to download a newer setup or to re-download when configuration files are
    ''' missing. An accepted download rewrites the connection file, stamps the setup file and
    ''' reloads the form. Every path that reaches the end returns False.
    ''' </summary>
    Function CheckAutoConfiguration() As Boolean
        Dim mcegold_web_api As New clsRestfull 'need to get distribuition server
        Dim seperateServer As Boolean = False
        Dim distributionServicePath As String = ""
        Dim mcegoldSettingsPath As String = ""
        Dim services() As String = New String(0) {}
        Dim serviceParameters(0) As String


        Dim soapResults As String = ""
        Dim soapMessage As String = ""
        Dim errorString As String = ""
        Dim result_code As String
        Dim result As New XmlDocument
        Dim storedPath As String = ""
        Dim storeLocation As String = ""


        Dim messageString As String = ""
        Dim newSetup As Boolean = False
        Dim setupExists As Boolean = False

        Dim mcegoldSettingsFilePath As String = ""
        Dim mcegoldLocalServicesFilePath As String = ""

        Dim dbcPath As String = ""

        Dim dbcPathDirectoryName As String = ""
        Dim distributionServicePathDirectoryName As String = ""
        Dim setupPath As String = ""

        Dim expirationDateTime As DateTime
        Dim productTypePath As String = ""
        Dim apiModeString As String = "0001"
        Dim enterpriseId As String
        Dim mcegoldProductType As String
        Dim webServicesURL As String
        Dim webServiceString As String
        Dim webServiceDateTime As String
        Dim setupDataSet As DataSet
        Dim machineServerLastUpdate As String
        Dim webServerLastUpdate As DateTime
        Dim machineServerLastUpdateTime As DateTime
        Dim missingFiles As Boolean

        ' The filler arrays are not used further in this method.
        services(0) = "filler" 'filler only
        serviceParameters(0) = "filler"  'filler only

        dbcPath = _dbcFullPath

        ' Two levels up from the connection file; for example, ...\App\UI\x.dbc gives ...\App,
        ' where the product-type file is looked for.
        dbcPathDirectoryName = Path.GetDirectoryName(dbcPath)
        dbcPathDirectoryName = Path.GetDirectoryName(dbcPathDirectoryName)

        ' Three levels up plus "Updater"; the same example gives the parent of ...\App joined with
        ' "Updater".
        distributionServicePathDirectoryName = Path.GetDirectoryName(Path.GetDirectoryName(Path.GetDirectoryName(dbcPath)))
        distributionServicePathDirectoryName = Path.Combine(distributionServicePathDirectoryName, "Updater")

        ' A startup folder ending in "bin" adds a "bin" level to both folders.
        If Application.StartupPath.EndsWith("bin") Then
            seperateServer = True
            dbcPathDirectoryName = Path.Combine(dbcPathDirectoryName, "bin")
            distributionServicePathDirectoryName = Path.Combine(distributionServicePathDirectoryName, "bin")
        End If

        ' The updater config path becomes <updater folder>\ref\Updater.cfg, and the setup file
        ' sits in the startup folder.
        productTypePath = Path.Combine(dbcPathDirectoryName, "mcegold.dss")
        distributionServicePathDirectoryName = Path.Combine(distributionServicePathDirectoryName, "ref", "Updater.cfg")
        setupPath = Path.Combine(Application.StartupPath, "setup.isn")

        Dim dbcSetupDoc As DataSet = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbcPath)

        ' Without the product-type file, the method gives up before any network call.
        If Not File.Exists(productTypePath) Then
            Return False
        End If

        Dim mcegoldProductTypeDoc As DataSet = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(productTypePath)

        setupDataSet = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(setupPath)
        ' These table lookups run outside any Try, so a product file without these tables raises
        ' the exception to the caller.
        enterpriseId = mcegoldProductTypeDoc.Tables("enterprise_info").Rows(0)("id").ToString
        mcegoldProductType = mcegoldProductTypeDoc.Tables("appmode").Rows(0)("mode").ToString
        apiModeString = "0001"
        ' Falls back to "" when the updater config file is missing.
        webServicesURL = GetDistributionServer(distributionServicePathDirectoryName, enterpriseId)
        ' Surrounding double quotes, if any, are removed from the returned text just below.
        webServiceDateTime = mcegold_web_api.CheckAutoConfigUploadTime(enterpriseId, mcegoldProductType, apiModeString, webServicesURL)
        Try
            ' May add an AutoConfiguration table holding "0" to setupDataSet and return "", which
            ' then fails to parse below.
            machineServerLastUpdate = GetLastUpdatedTime(setupDataSet)
            webServiceDateTime = RemoveExtraQuotesFromStrings(webServiceDateTime)
            Try
                ' machineServerLastUpdateTime receives the parsed web time; a web time that does
                ' not match "yyyy-MM-dd HH:mm:ss" ends the method with False before any prompt.
                machineServerLastUpdateTime = DateTime.ParseExact(webServiceDateTime, "yyyy-MM-dd HH:mm:ss", Nothing)
            Catch ex As Exception
                Return False
            End Try
            ' webServerLastUpdate receives the parsed local stamp; an unparsable local stamp, such
            ' as "" or "0", ends in the catch below and counts as a new setup.
            webServerLastUpdate = DateTime.ParseExact(machineServerLastUpdate, "yyyy-MM-dd HH:mm:ss", Nothing)
            ' A negative Compare means the local stamp is earlier than the web time, so the web
            ' setup is newer.
            If (DateTime.Compare(webServerLastUpdate, machineServerLastUpdateTime) < 0) Then
                newSetup = True
            Else
                newSetup = False
            End If
        Catch ex As Exception
            ' Any failure while reading or parsing the local stamp assumes a new setup is
            ' available.
            newSetup = True
        End Try


        If newSetup Then
            If MessageBox.Show(belmemex.util.MultiLang.Translate("A new auto configuration setup is detected, would you like to download it?"), belmemex.util.MultiLang.Translate("Newer Auto Configuration Detected"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                setupExists = True
            End If

        End If

        ' Missing files are only checked when no newer setup was accepted, and the user is asked
        ' again before downloading.
        If Not setupExists Then
            missingFiles = CheckForMissingFiles(dbcPath)
            If missingFiles = True Then
                If MessageBox.Show(belmemex.util.MultiLang.Translate("Missing configuration files detected, would you like to re-download?"), belmemex.util.MultiLang.Translate("Newer Auto Configuration Detected"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    setupExists = True
                End If
            End If

        End If

        ' Both prompts lead to the same download.
        If setupExists Then

            ' CInt throws if the enterprise id is not numeric.
            Dim downloadAutoConfiguration As AutoConfigWebApiModel = mcegold_web_api.GetAutoConfigurationFromWeb(CInt(enterpriseId), mcegoldProductType, apiModeString, webServicesURL)

            If downloadAutoConfiguration Is Nothing Then
                MessageBox.Show(belmemex.util.MultiLang.Translate("Error downloading auto configuration "), belmemex.util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                AutoConfigurationOverwrites(downloadAutoConfiguration, mcegoldProductType, dbcPath)
                ' The AutoConfiguration table exists at this point when the setup file already
                ' held it or when GetLastUpdatedTime had to create it; the stored stamp is the web
                ' time.
                setupDataSet.Tables("AutoConfiguration").Rows(0)("last_AutoConfig_Update_Time") = webServiceDateTime.ToString
                belmemex.util.General.WriteEncodedXMLFile(setupDataSet.GetXml, setupPath)
                ' Reloads the fields from the overwritten connection file.
                getDBConnectionInfo()
            End If

        End If
        ' The result never depends on the download.
        Return False
    End Function

    ''' <summary>
    ''' Returns True when something is missing, despite the variable's name: the connection file
    ''' itself, the server certificate file next to it, or every .PFX file in that folder.
    ''' </summary>
    Public Function CheckForMissingFiles(ByVal dbc_path As String) As Boolean
        Dim fileexists As Boolean = False
        Dim directory_name As String = Path.GetDirectoryName(dbc_path)
        If Not File.Exists(dbc_path) Then
            fileexists = True
        End If
        If Not File.Exists(Path.Combine(directory_name, "MCEGoldServer.cer")) Then
            fileexists = True
        End If
        Dim path__ As String = Path.GetDirectoryName(dbc_path)
        ' Directory.GetFiles throws DirectoryNotFoundException when the connection file's folder
        ' does not exist.
        Dim files() As String = Directory.GetFiles(directory_name, "*.PFX", SearchOption.TopDirectoryOnly)

        If files.Length < 1 Then
            fileexists = True
        End If

        Return fileexists
    End Function

    ''' <summary>
    ''' Copies one cell from the source's first row to the destination's first row. Nothing happens
    ''' unless both datasets have the table, both tables have the column and both have at least one
    ''' row.
    ''' </summary>
    Private Sub copyDataTableValues(ByVal source_dataset As DataSet, ByRef destination_dataset As DataSet, ByVal table_name As String, ByVal column_name As String)
        If source_dataset.Tables.Contains(table_name) And destination_dataset.Tables.Contains(table_name) Then
            If source_dataset.Tables(table_name).Columns.Contains(column_name) And destination_dataset.Tables(table_name).Columns.Contains(column_name) Then
                If source_dataset.Tables(table_name).Rows.Count > 0 And destination_dataset.Tables(table_name).Rows.Count > 0 Then
                    destination_dataset.Tables(table_name).Rows(0)(column_name) = source_dataset.Tables(table_name).Rows(0)(column_name)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes at most one double quote from each end; for example, "\"x\"" becomes x, and a lone
    ''' quote becomes an empty string because the second test then sees "".
    ''' </summary>
    Function RemoveExtraQuotesFromStrings(ByVal string_to_format As String) As String

        If string_to_format.StartsWith(Chr(34)) = True Then
            string_to_format = string_to_format.Remove(0, 1)

        End If

        ' Checked again after the first removal, so a single quote character is only removed once.
        If string_to_format.EndsWith(Chr(34)) = True Then
            string_to_format = string_to_format.Remove(string_to_format.Length - 1, 1)

        End If

        Return string_to_format

    End Function
    'When auto configurarion is checked, time is check in to see if the last time stamp used to get the resources.
    Function GetLastUpdatedTime(ByRef setup_dataset As DataSet) As String
        ' Reads the stored stamp from AutoConfiguration row 0 and strips its quotes. On any
        ' failure it makes sure the table and column exist, holding "0", and returns "". The
        ' dataset is changed in place so that the caller can write it back.
        Dim autoconfig_datetime As String = ""
        Dim table_columns As System.Data.DataColumnCollection

        Dim new_datatable As DataTable
        Dim new_row As DataRow
        Try
            autoconfig_datetime = setup_dataset.Tables("AutoConfiguration").Rows(0)("last_AutoConfig_Update_Time").ToString()
            autoconfig_datetime = RemoveExtraQuotesFromStrings(autoconfig_datetime)
        Catch ex As Exception
            ' A new table gets one row holding "0", so the later Rows(0) assignment in
            ' CheckAutoConfiguration has a row to write to.
            If setup_dataset.Tables.Contains("AutoConfiguration") = False Then
                new_datatable = New DataTable
                new_datatable.TableName = "AutoConfiguration"
                new_datatable.Columns.Add("last_AutoConfig_Update_Time", GetType(String))

                new_row = new_datatable.NewRow()
                new_row("last_AutoConfig_Update_Time") = "0"
                new_datatable.Rows.Add(new_row)
                setup_dataset.Tables.Add(new_datatable)
            End If
            table_columns = setup_dataset.Tables("AutoConfiguration").Columns

            ' An existing table without the column gets it added, and row 0 is set to 0.
            If table_columns.Contains("last_AutoConfig_Update_Time") = False Then
                setup_dataset.Tables("AutoConfiguration").Columns.Add("last_AutoConfig_Update_Time", GetType(String))
                setup_dataset.Tables("AutoConfiguration").Rows(0)("last_AutoConfig_Update_Time") = 0
            End If

        End Try
        ' "" after a failure, which makes CheckAutoConfiguration treat the setup as new.
        Return autoconfig_datetime
    End Function


    ''' <summary>
    ''' Picks the API server URL from the updater config file. It returns the beta server when any
    ''' api_server_opptions row has this enterprise id and the production server otherwise, and ""
    ''' when the file does not exist. The chosen URL is written into api_server_table row 0 in
    ''' memory and returned from there.
    ''' </summary>
    Function GetDistributionServer(ByVal config_ocation As String, ByVal enterprise_id As String) As String

        Dim distribution_server_flag As DataSet
        Dim api_server_row As DataRow
        Dim beta_server As String = ""
        Dim live_server As String = ""

        If File.Exists(config_ocation) Then
            distribution_server_flag = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(config_ocation)
            Try

                ' When several rows have the same production label, the last one wins.
                For Each api_server_row In distribution_server_flag.Tables("api_server_opptions").Rows


                    If api_server_row("production").ToString.Equals("beta") Then
                        beta_server = api_server_row("server_name").ToString
                    ElseIf api_server_row("production").ToString.Equals("production") Then
                        live_server = api_server_row("server_name").ToString
                    End If

                Next

                ' The first row matching the enterprise id returns the beta server name at once.
                For Each api_server_row In distribution_server_flag.Tables("api_server_opptions").Rows
                    If api_server_row("enterprise_id").ToString.Equals(enterprise_id) Then
                        distribution_server_flag.Tables("api_server_table").Rows(0)("server_url") = beta_server
                        Return distribution_server_flag.Tables("api_server_table").Rows(0)("server_url")


                    End If

                Next
                ' No enterprise id matched, so the production server name is used.
                distribution_server_flag.Tables("api_server_table").Rows(0)("server_url") = live_server
            Catch ex As Exception

            End Try
            ' Errors in the loops are swallowed, but this read runs outside the Try, so a missing
            ' api_server_table raises the exception to the caller.
            Return distribution_server_flag.Tables("api_server_table").Rows(0)("server_url")
        Else
            ' A missing config file gives an empty URL, which CheckAutoConfiguration passes on to
            ' the web API as it is.
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Calls the web service's testConnection method at the address in serverTB and parses the
    ''' reply. It stores the authentication mode, certificate and payload size and sets the security
    ''' list from the reply. It returns True for any result code other than -2, -1 and 0. Any
    ''' missing element or parse error lands in the catch and returns False.
    ''' </summary>
    Function testWebServices() As Boolean
        Dim xyz As New clsISOAP
        Dim services(0) As String
        Dim parameters(0) As String
        Dim tmpBool As Boolean = False
        Dim results As String = ""
        Dim message As String = ""
        Dim needCertificate As Boolean = False
        Dim anotherDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
        Dim db_version As String = ""
        Dim returnMessage As String = ""
        Dim errorResults As String = ""
        Try
            services(0) = "filler"
            parameters(0) = "filler"

            ' A startup folder ending in "bin" also turns on the SOAP client's log flag.
            xyz.setLocation = Application.StartupPath
            If Application.StartupPath.EndsWith("bin") Then
                needCertificate = True
            End If
            ' The list is disabled for the test; its earlier Enabled state later decides whether
            ' the security button is offered.
            Dim enableLoginAuth As Boolean = Me.wsSecurityCB.Enabled
            Me.wsSecurityCB.Enabled = False
            xyz.createLogFlag = needCertificate
            ' The reply's payload arrives entity-escaped, so the escapes are undone before parsing
            ' to make the inner tags real elements.
            results = xyz.getSoapRequest(serverTB.Text, "testConnection", services, parameters, message, False, Nothing)
            results = results.Replace("&lt;", "<").Replace("&gt;", ">")
            anotherDoc.LoadXml(results)
            errorResults = anotherDoc.GetElementsByTagName("results")(0).InnerXml
            db_version = anotherDoc.GetElementsByTagName("db_version")(0).InnerXml
            returnMessage = anotherDoc.GetElementsByTagName("message")(0).InnerXml
            ' authentication_mode is optional; the other tags read here must be present, or
            ' indexing an empty node list throws.
            If anotherDoc.GetElementsByTagName("authentication_mode").Count > 0 Then
                _logInAuthenticationMode = anotherDoc.GetElementsByTagName("authentication_mode")(0).InnerXml
            End If
            Dim incoming_security As String = anotherDoc.GetElementsByTagName("security")(0).InnerXml
            Dim security_setting As belmemex.util.ConnectionToken.security_mode
            ' An empty value means Unknown; otherwise Enum.Parse accepts a member name or a
            ' number, and an unknown name throws into the catch.
            If incoming_security = "" Then security_setting = belmemex.util.ConnectionToken.security_mode.Unknown Else security_setting = [Enum].Parse(GetType(belmemex.util.ConnectionToken.security_mode), incoming_security)
            ' The text is converted implicitly to Integer, so a non-numeric payload size throws.
            _aesKeysize = anotherDoc.GetElementsByTagName("payload_size")(0).InnerXml

            ' The certificate comes from the signed reply and is later handed to FormSecurity.
            _serverCert = x509Encryption.getCertificateFromSignedXML(anotherDoc)

            ' -2 reports the SOAP client's own message, -1 the server's message, and 0 the
            ' server's validation message; any other value counts as success.
            Select Case errorResults
                Case "-2"
                    tmpBool = False

                    MessageBox.Show(belmemex.util.MultiLang.Translate("An Error occurred while trying to get Web Services Data - ") & message, belmemex.util.MultiLang.Translate("Web Services Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case "-1"
                    tmpBool = False
                    MessageBox.Show(belmemex.util.MultiLang.Translate("An Error occurred while trying to verify your connection - ") & returnMessage, belmemex.util.MultiLang.Translate("Web Services Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)


                Case "0" 'user does not have sufficient rights

                    MessageBox.Show(returnMessage, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    tmpBool = False


                ' Success case: the list index is set to the security_mode value, which relies on
                ' the list order from fillSecurityDropDownList.
                Case Else
                    tmpBool = True


                    wsSecurityCB.SelectedIndex = security_setting

                    ' X509 services are not saved from here: the user either opens the security
                    ' page or gets the security button, and submit stays hidden.
                    If security_setting = belmemex.util.ConnectionToken.security_mode.X509 Then
                        Dim prompt = belmemex.util.MultiLang.TranslateFormat("This Web Service uses X509 Encryption.{0}Please setup the connection through the 'Security' page.{0}Do you wish to go to load the security page?", Environment.NewLine)
                        If MessageBox.Show(prompt, belmemex.util.MultiLang.Translate("Security"), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            loadSecurityPage()
                        Else
                            ' The security button appears only when the list was enabled before
                            ' the test.
                            Me.securityBtn.Visible = enableLoginAuth
                            submitBtn.Visible = False
                        End If
                    Else
                        ' Any other security mode can be saved directly, so submit and the
                        ' connection name are unlocked.
                        MessageBox.Show(belmemex.util.MultiLang.Translate("Web Services has been located"), belmemex.util.MultiLang.Translate("Connection Status"), MessageBoxButtons.OK)
                        Me.securityBtn.Visible = False
                        submitBtn.Visible = True
                        connectionNameTB.ReadOnly = False

                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(belmemex.util.MultiLang.Translate("An error occurred while trying to connect to the network - ") & ex.Message, belmemex.util.MultiLang.Translate("Connection Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            tmpBool = False
        End Try

        Return tmpBool
    End Function

    ''' <summary>
    ''' Asks the web service at serverTB for its version text and returns it. Result codes -2, -1
    ''' and 0 show a message and replace it with False, which becomes the string "False"; an
    ''' exception returns "-1".
    ''' </summary>
    Public Function getWebServicesMCEGoldVersion() As String
        Dim xyz As New clsISOAP
        Dim services(0) As String
        Dim parameters(0) As String
        Dim results As String = ""
        Dim message As String = ""
        Dim needCertificate As Boolean = False
        Dim anotherDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
        Dim db_version As String = ""
        Dim returnMessage As String = ""
        Dim errorResults As String = ""

        Try
            services(0) = "filler"
            parameters(0) = "filler"

            xyz.setLocation = Application.StartupPath
            If Application.StartupPath.EndsWith("bin") Then
                needCertificate = True
            End If
            Dim enableLoginAuth As Boolean = Me.wsSecurityCB.Enabled
            Me.wsSecurityCB.Enabled = False
            xyz.createLogFlag = needCertificate
            ' Same request and unescaping as testWebServices, with a different method name.
            results = xyz.getSoapRequest(serverTB.Text, "getWebServicesMCEGoldVersion", services, parameters, message, False, Nothing)
            results = results.Replace("&lt;", "<").Replace("&gt;", ">")
            anotherDoc.LoadXml(results)
            errorResults = anotherDoc.GetElementsByTagName("results")(0).InnerXml
            db_version = anotherDoc.GetElementsByTagName("mcegold_version")(0).InnerXml
            returnMessage = anotherDoc.GetElementsByTagName("message")(0).InnerXml

            ' Any other result code keeps the version text as it came from the reply.
            Select Case errorResults
                Case "-2"
                    db_version = False

                    MessageBox.Show(belmemex.util.MultiLang.Translate("An Error occurred while trying to get Web Services Data - ") & message, belmemex.util.MultiLang.Translate("Web Services Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case "-1"
                    db_version = False
                    MessageBox.Show(belmemex.util.MultiLang.Translate("An Error occurred while trying to verify your connection - ") & returnMessage, belmemex.util.MultiLang.Translate("Web Services Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)


                Case "0" 'user does not have sufficient rights

                    MessageBox.Show(returnMessage, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    db_version = False


                Case Else

            End Select

        Catch ex As Exception
            MessageBox.Show(belmemex.util.MultiLang.Translate("An error occurred while trying to connect to the network - ") & ex.Message, belmemex.util.MultiLang.Translate("Connection Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            db_version = "-1"
        End Try

        ' Callers receive "False" for the three error codes, "-1" for an exception, and the
        ' version element's text otherwise.
        Return db_version
    End Function

    ''' <summary>
    ''' With SQL authentication, the database, login and password fields and the two buttons all
    ''' follow show_objects. Otherwise the database field is always shown, the login and password
    ''' fields are left as they are, and only the buttons follow show_objects.
    ''' </summary>
    Public Sub showNonMSDE(ByVal show_objects As Boolean, Optional ByVal is_sql_security As Boolean = True)
        If is_sql_security Then
            databaseTB.Visible = show_objects
            databaseLabel.Visible = show_objects

            logInTB.Visible = show_objects
            logInLabel.Visible = show_objects
            passwordTB.Visible = show_objects
            passwordLabel.Visible = show_objects

            submitBtn.Visible = show_objects
            rightsTestBtn.Visible = show_objects
        Else
            ' is_sql_security is False in this branch, so both of these become visible.
            databaseTB.Visible = Not is_sql_security
            databaseLabel.Visible = Not is_sql_security


            submitBtn.Visible = show_objects
            rightsTestBtn.Visible = show_objects
        End If

    End Sub

    ''' <summary>
    ''' Decides whether the fields are complete enough to test rights or to save. Server name is
    ''' always required and connection name only when is_submit is True; web services need nothing
    ''' more. For SQL connections an explicit port needs a number, and after a successful server
    ''' query database, login and password must be filled. Shows one generic message when
    ''' show_message is True.
    ''' </summary>
    Public Function areAllNecessaryUserFieldsFilled(Optional ByVal is_submit As Boolean = True, Optional ByVal show_message As Boolean = True) As Boolean
        Dim tmpBool As Boolean = True

        'check if the server textbox is empty
        If serverTB.TextLength = 0 Then
            tmpBool = False
        End If
        'check if the connection name textbox is empty
        If is_submit Then
            ' The rights button passes is_submit False, so an empty connection name does not block
            ' the rights test.
            If connectionNameTB.TextLength = 0 Then
                tmpBool = False
            End If
        End If
        If tmpBool Then
            ' Web services need only the server and the connection name.
            If Not webServicesRB.Checked Then
                ' An unchecked port box with an empty port box fails at once.
                If Not portCB.Checked And portTB.TextLength = 0 Then
                    tmpBool = False
                Else
                    'if webservice is not checked, then we need to check other conditions
                    'checking if the database textbox is empty
                    'Checking to see if the logInBox is empty.
                    'Checking to see if the password text box is empty.
                    If Not _serverTestMode Is Nothing Then
                        ' Only enforced once _serverTestMode is set; under Windows authentication
                        ' the marker text fills the login and password boxes, so they are never
                        ' empty.
                        If databaseTB.TextLength = 0 Or logInTB.TextLength = 0 Or passwordTB.TextLength = 0 Then
                            tmpBool = False
                        End If
                    End If
                    'Checking to see if the logInBox and password is empty for NT security
                    If tmpBool Then
                        ' Applies only to SQL authentication: leaving the Windows marker in both
                        ' boxes fails, unless the server name ends in one of the two instance
                        ' names that getDBInfoDataSet also tests.
                        If Not secWinRB.Checked Then
                            If Not (serverTB.Text.Trim.ToLower.EndsWith("mcegold_ee") Or serverTB.Text.Trim.ToLower.EndsWith("mcegold")) Then
                                If logInTB.Text = _defaultWinEntries And passwordTB.Text = _defaultWinEntries Then
                                    tmpBool = False
                                End If
                            End If
                        End If


                    End If
                End If
            End If
        End If

        ' One generic message covers every failed rule.
        If Not tmpBool And show_message Then
            MessageBox.Show(belmemex.util.MultiLang.Translate("One or more fields are empty. Please ensure all fields are filled."), belmemex.util.MultiLang.Translate("Empty Field(s)"), MessageBoxButtons.OK)
        End If

        Return tmpBool
    End Function

    ''' <summary>
    ''' Sends the test to testWebServices or testServer according to the selected connection type,
    ''' with a wait cursor in between.
    ''' </summary>
    Private Sub testServerPic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles testServerBtn.Click
        MainForm.Cursor = Cursors.WaitCursor
        If webServicesRB.Checked Then
            testWebServices()
        Else
            testServer()
        End If
        MainForm.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Any edit to the server name locks the fields and hides submit again, so a changed server has
    ''' to be tested again; Windows authentication keeps the database field editable.
    ''' </summary>
    Private Sub server_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles serverTB.TextChanged
        If secSqlRB.Checked Then
            connectionNameTB.ReadOnly = True
            databaseTB.ReadOnly = True
            logInTB.ReadOnly = True
            passwordTB.ReadOnly = True
            submitBtn.Visible = False
        Else
            connectionNameTB.ReadOnly = True
            databaseTB.ReadOnly = False
            logInTB.ReadOnly = True
            passwordTB.ReadOnly = True
            submitBtn.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Opens the diagnostics page for the network connection; web-service connections are refused
    ''' first. The page must report a valid connection. Modes that need SMO close _ftSRV themselves;
    ''' in the others the user is asked to close connections before the page loads.
    ''' </summary>
    Private Sub diagnosticPB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles diagnosticsBtn1.Click, diagnosticsBtn2.Click

        ' _netConnectToken must be set, or this property access throws.
        If _netConnectToken.isWebServices Then
            MessageBox.Show(belmemex.util.MultiLang.TranslateFormat("This feature is not available on web services.", Environment.NewLine), belmemex.util.MultiLang.Translate("Diagnostics"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim diag As New FormDiagnostics
        MainForm.Cursor = Cursors.WaitCursor
        ' The diagnostics form gets the network token, not the local one.
        diag.formInitialize(_applicationMode, _netConnectToken)
        MainForm.Cursor = Cursors.Default
        If diag.validConnection Then

            ' doesAppModeReqSMO decides whether this form can close its own SMO connection.
            If installations.doesAppModeReqSMO(_applicationMode) Then
                _ftSRV.closeConnection()
            Else
                MessageBox.Show(belmemex.util.MultiLang.TranslateFormat("Please ensure all connections to this database{0}are closed before running the diagnostics program.", Environment.NewLine), belmemex.util.MultiLang.Translate("Diagnostics"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ClassEvents.LoadNextForm(MainForm, Me, diag)
        Else
            MessageBox.Show(belmemex.util.MultiLang.Translate("Error connecting to database. Please check the database connection."), belmemex.util.MultiLang.Translate("Connection failed"), MessageBoxButtons.OK)
        End If


    End Sub

    ''' <summary>
    ''' Hands the connection file path and default password to the local database editor, then
    ''' closes _ftSRV before the page switch.
    ''' </summary>
    Private Sub localDBPB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles localDBBtn.Click
        Dim local As New FormLocalDBEditor
        MainForm.Cursor = Cursors.WaitCursor
        local.formInitialize(_applicationMode, _dbcFullPath, _defaultPassword)
        MainForm.Cursor = Cursors.Default
        _ftSRV.closeConnection()

        ClassEvents.LoadNextForm(MainForm, Me, local)


    End Sub

    ''' <summary>
    ''' Runs the rights check that matches the server version; getSQLVersion returns "2000" after a
    ''' failure, so a failed version check leads to the 2000 query.
    ''' </summary>
    Private Sub rightsTestBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rightsTestBtn.Click
        If areAllNecessaryUserFieldsFilled(False, True) Then
            If getSQLVersion() = "2000" Then
                testSQL2000ConnectionRights()
            Else
                testConnectionRights()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hand cursor on hover for every button in the list; the leave handler below restores the
    ''' default cursor.
    ''' </summary>
    Private Sub clearDB_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles clearDBBtn.MouseEnter, detachDBBtn.MouseEnter, attachDBBtn.MouseEnter, backupDBBtn.MouseEnter, submitBtn.MouseEnter, testServerBtn.MouseEnter, rightsTestBtn.MouseEnter,
        localDBBtn.MouseEnter, diagnosticsBtn1.MouseEnter, diagnosticsBtn2.MouseEnter
        MainForm.Cursor = Cursors.Hand

    End Sub

    Private Sub clearDB_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles clearDBBtn.MouseLeave, detachDBBtn.MouseLeave, attachDBBtn.MouseLeave, backupDBBtn.MouseLeave, submitBtn.MouseLeave, testServerBtn.MouseLeave, rightsTestBtn.MouseLeave,
        localDBBtn.MouseLeave, diagnosticsBtn1.MouseLeave, diagnosticsBtn2.MouseLeave
        MainForm.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Clears the local database after a confirmation whose default button is No, then records a
    ''' new sync time.
    ''' </summary>
    Private Sub clearDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles clearDBBtn.Click
        MainForm.Cursor = Cursors.WaitCursor
        If MessageBox.Show(belmemex.util.MultiLang.TranslateFormat("Clearing the database will remove all data on the local database.{0}Do you wish to clear the local database?", Environment.NewLine), belmemex.util.MultiLang.Translate("Clear local database?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
            ' clearOutLocal reports its own outcome and returns nothing, so the sync record below
            ' is written even when clearing failed.
            clearOutLocal()
            Dim sync_history_path As String = _dbcFullPath.ToLower.Replace(IO.Path.DirectorySeparatorChar & "ui" & IO.Path.DirectorySeparatorChar, IO.Path.DirectorySeparatorChar & "datasync" & IO.Path.DirectorySeparatorChar)
            sync_history_path = sync_history_path.Replace("mcegold.dbc", "sync_record.xml")
            ' After a clear, the record gets the current GMT time; detaching writes an empty time
            ' instead.
            synchHistory.setSyncHistory(sync_history_path, "", "", belmemex.util.General.getCurrentGMTFormat)
        End If
        MainForm.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The wait cursor covers the attach; attachLocal resets it early on failure.
    ''' </summary>
    Private Sub attachDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles attachDBBtn.Click
        MainForm.Cursor = Cursors.WaitCursor
        attachLocal()
        MainForm.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Detaches, then resets the sync record with empty values whether or not the detach succeeded.
    ''' </summary>
    Private Sub removeDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles detachDBBtn.Click
        MainForm.Cursor = Cursors.WaitCursor
        detachLocal()
        Dim sync_history_path As String = _dbcFullPath.ToLower.Replace(IO.Path.DirectorySeparatorChar & "ui" & IO.Path.DirectorySeparatorChar, IO.Path.DirectorySeparatorChar & "datasync" & IO.Path.DirectorySeparatorChar)
        sync_history_path = sync_history_path.Replace("mcegold.dbc", "sync_record.xml")
        ' Same path derivation as in clearDB_Click.
        synchHistory.setSyncHistory(sync_history_path, "", "", "")
        MainForm.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Save path: field check, live connection check, version label refresh from the entered
    ''' fields, then writing the file.
    ''' </summary>
    Private Sub submit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles submitBtn.Click
        If areAllNecessaryUserFieldsFilled() Then
            If validConnection() Then
                displayConnectedDBVersion()
                updateConnection()

            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens the backup dialog modally for the live data file and refreshes the buttons when it
    ''' closes; exceptions are caught without any message.
    ''' </summary>
    Private Sub backupDBBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles backupDBBtn.Click
        Try
            Dim backupForm As New FormCreateBackup

            backupForm.formInitialize(_applicationMode, _mdfFile, _localConnectToken)

            ' ShowDialog blocks, so formRefresh sees the state after the backup form has finished.
            backupForm.ShowDialog()
            formRefresh(_applicationMode)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the db_info version in the server label for SQL connections. db_version is preferred
    ''' and version_id used when that column is absent. Any failure, including an unreadable or
    ''' empty db_info, leaves a plain label without a version.
    ''' </summary>
    Private Sub displayConnectedDBVersion()

        Dim dbVersion As String = ""

        ' For web services the tools panel is hidden and no query is made.
        If Not webServicesRB.Checked Then
            If _applicationMode = belmemex.util.AppMode.Read_Only_Mode Then
                dbToolsPanel.Visible = True
            End If
            Try
                If serverTB.Text <> "" Then


                    ' getDBInfoDataSet returns Nothing on failure; the access to Tables below then
                    ' throws and the catch clears the version.
                    Dim ds_return_value As DataSet = getDBInfoDataSet()
                    If ds_return_value.Tables(0).Columns.Contains("db_version") Then
                        dbVersion = ds_return_value.Tables(0).Rows(0).Item("db_version").ToString

                    ElseIf ds_return_value.Tables(0).Columns.Contains("version_id") Then
                        dbVersion = ds_return_value.Tables(0).Rows(0).Item("version_id").ToString
                    End If
                End If

            Catch ex As Exception
                dbVersion = ""
            End Try
        Else
            dbToolsPanel.Visible = False
        End If
        ' An empty version string gives the plain label text.
        If dbVersion = "" Then
            networkLabel.Text = belmemex.util.MultiLang.Translate("Server Location")
        Else
            networkLabel.Text = belmemex.util.MultiLang.TranslateFormat("Server Location : Version ({0})", dbVersion)

        End If

    End Sub

    ''' <summary>
    ''' Queries db_info with the same connection rules as the other SQL checks and returns its rows,
    ''' or Nothing on any failure.
    ''' </summary>
    Private Function getDBInfoDataSet() As DataSet
        Dim return_value As New DataSet
        Dim cmd As SqlCommand
        Dim dataAdapt As SqlDataAdapter
        Dim dataSource As String = "data source=" & serverTB.Text
        Dim connection As SqlConnection = New SqlConnection()
        Try
            cmd = New SqlCommand
            dataAdapt = New SqlDataAdapter
            Dim sqlQuery As String
            ' Port suffix added as in validConnection.
            If portCB.Checked Then
            Else
                dataSource = dataSource & "," & portTB.Text
            End If

            ' SQL authentication against a server name ending in one of the two instance names
            ' uses the default credentials and a fixed catalog; any other server uses the typed
            ' catalog and credentials.
            If secSqlRB.Checked Then
                'sql auth - will connect to mcegold settings database
                If serverTB.Text.ToLower.EndsWith("mcegold_ee") Or serverTB.Text.ToLower.EndsWith("mcegold") Then
                    ' The empty ";;" segment in this string is ignored by the connection string
                    ' parser.
                    connection.ConnectionString = dataSource & ";initial catalog=MCEGold_DATA;;uid=" & _defaultUser & ";password=" & _defaultPassword & ";Trusted_Connection=False"
                Else
                    connection.ConnectionString = dataSource & ";initial catalog=" & databaseTB.Text & ";uid=" & logInTB.Text & ";password=" & passwordTB.Text & ";Trusted_Connection=False"
                End If
            Else
                ' Windows authentication uses Trusted_Connection, which SqlClient accepts as a
                ' synonym for Integrated Security.
                connection.ConnectionString = dataSource & ";initial catalog=" & databaseTB.Text & ";Trusted_Connection=TRUE"
            End If
            connection.Open()
            ' Rows whose version_id is '-1' or '0' are excluded, so only real version rows reach
            ' the callers.
            sqlQuery = "Select * from db_info where (version_id<>'-1' and version_id<>'0')"

            cmd.Connection = connection
            cmd.CommandText = sqlQuery
            dataAdapt.SelectCommand = cmd
            dataAdapt.Fill(return_value, "db_info")
        Catch ex As Exception
            ' Callers must expect Nothing.
            return_value = Nothing
        Finally
            If connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        End Try

        getDBInfoDataSet = return_value

    End Function

    ''' <summary>
    ''' Will read the incoming dataset and translate the value for the login_method character into digit value
    ''' </summary>
    ''' <param name="incoming_db_info_dataset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getLoginAuthenticationMode(ByVal incoming_db_info_dataset As DataSet) As Integer

        ' Authentication mode decoded from row 0's data_value through getDbInfoDataValue: the
        ' value of authentication_mode in the first row of a login_method table, or 0 when the
        ' table, its rows or the decoded dataset are missing.
        Dim login_method_value As Integer = 0
        Dim java_dataset As DataSet = getDbInfoDataValue(incoming_db_info_dataset)

        If java_dataset IsNot Nothing AndAlso java_dataset.Tables.Contains("login_method") Then
            If java_dataset.Tables("login_method").Rows.Count > 0 Then
                ' The cell is converted implicitly to Integer, so a non-numeric value throws back
                ' to updateConnection.
                login_method_value = java_dataset.Tables("login_method").Rows(0)("authentication_mode")
            End If
        End If

        getLoginAuthenticationMode = login_method_value
    End Function

    ''' <summary>
    ''' Turns row 0's data_value into a DataSet. The cell may hold bytes or Base64 text, and the
    ''' bytes are decoded to XML text by getEncodedXMLFile. Empty bytes and any exception, including
    ''' a Nothing input, give Nothing; a failed decode gives an empty DataSet.
    ''' </summary>
    Private Function getDbInfoDataValue(ByVal incoming_db_info_dataset As DataSet) As DataSet
        Dim decodedSetup As New DataSet
        Dim returnBytes() As Byte
        Dim returnString As String = ""
        Dim dr As DataRow

        Try

            dr = incoming_db_info_dataset.Tables(0).Rows(0)

            ' Anything that is not a byte array is treated as Base64 text, and invalid Base64
            ' throws FormatException into the catch.
            If TypeName(dr("data_value")) <> "Byte()" Then
                returnBytes = Convert.FromBase64String(dr("data_value").ToString)
            Else
                returnBytes = dr("data_value")
            End If

            dr = Nothing

            ' Zero bytes means no stored setup, so Nothing is returned.
            If returnBytes.Length > 0 Then
                ' getEncodedXMLFile fills returnString ByRef; on False the DataSet stays empty.
                If belmemex.util.General.getEncodedXMLFile(returnBytes, returnString) Then
                    decodedSetup.ReadXml(New IO.StringReader(returnString))
                End If
            Else
                decodedSetup = Nothing
            End If
        Catch ex As Exception
            ' Every failure looks the same to the caller.
            decodedSetup = Nothing
        End Try
        getDbInfoDataValue = decodedSetup
    End Function

    ''' <summary>
    ''' CheckedChanged fires both when this radio is checked and when it is unchecked. Only the
    ''' checked case moves the connection name up, hides the database field and clears the
    ''' credentials. Everything after the If runs on both events.
    ''' </summary>
    Private Sub secSqlRB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles secSqlRB.CheckedChanged

        ' Late-bound access to Checked on the sender object.
        If sender.checked Then
            connectionLabel.Location = New Point(30, 80)
            connectionNameTB.Location = New Point(176, 80)
            connectionNameTB.ReadOnly = True

            databaseLabel.Location = New Point(30, 141)
            databaseLabel.Visible = False
            databaseTB.Location = New Point(176, 141)
            databaseTB.Visible = False
            databaseTB.ReadOnly = True

            logInTB.Text = ""
            passwordTB.Text = ""
        End If

        ' This swap runs on both the check and the uncheck event of this radio.
        Dim tempTab As Integer = databaseTB.TabIndex
        databaseTB.TabIndex = connectionNameTB.TabIndex
        connectionNameTB.TabIndex = tempTab

        ' Every authentication change hides the credentials and buttons, so the server has to be
        ' tested again before saving.
        logInTB.Visible = False
        logInLabel.Visible = False
        passwordTB.Visible = False
        passwordLabel.Visible = False
        submitBtn.Visible = False
        rightsTestBtn.Visible = False
        securityBtn.Visible = False

        ' The port controls come back after the web-services layout hid them.
        portCB.Visible = True
        portTB.Visible = True
        portLabel.Visible = True

        wsSecurityLabel.Visible = False
        wsSecurityCB.Visible = False

    End Sub

    ''' <summary>
    ''' Windows layout when checked: database field on top and editable, with the marker text in
    ''' both credential boxes; the rest runs on both events, as in the SQL handler.
    ''' </summary>
    Private Sub secWinRB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles secWinRB.CheckedChanged

        If sender.checked Then
            connectionLabel.Location = New Point(30, 141)
            connectionNameTB.Location = New Point(176, 141)
            connectionNameTB.ReadOnly = True

            databaseLabel.Location = New Point(30, 80)
            databaseLabel.Visible = True
            databaseTB.Location = New Point(176, 80)
            databaseTB.Visible = True
            databaseTB.ReadOnly = False

            ' The marker satisfies the field checks and is later recognised by updateConnection.
            logInTB.Text = _defaultWinEntries
            passwordTB.Text = _defaultWinEntries

        End If

        ' Same swap as in the SQL handler, again on both events.
        Dim tempTab As Integer = databaseTB.TabIndex
        databaseTB.TabIndex = connectionNameTB.TabIndex
        connectionNameTB.TabIndex = tempTab

        logInTB.Visible = False
        logInLabel.Visible = False
        passwordTB.Visible = False
        passwordLabel.Visible = False
        submitBtn.Visible = False
        rightsTestBtn.Visible = False
        securityBtn.Visible = False

        portCB.Visible = True
        portTB.Visible = True
        portLabel.Visible = True

        wsSecurityLabel.Visible = False
        wsSecurityCB.Visible = False
    End Sub

    ''' <summary>
    ''' Web-services layout, applied only when checked: all SQL fields and port controls are hidden,
    ''' the security list is shown, and the database and credential text is cleared.
    ''' </summary>
    Private Sub webServicesRB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles webServicesRB.CheckedChanged
        If sender.checked Then
            connectionLabel.Location = New Point(30, 80)
            connectionNameTB.Location = New Point(176, 80)
            connectionNameTB.ReadOnly = True

            logInTB.Visible = False
            logInLabel.Visible = False
            passwordTB.Visible = False
            passwordLabel.Visible = False
            submitBtn.Visible = False
            rightsTestBtn.Visible = False
            securityBtn.Visible = False

            databaseLabel.Visible = False
            databaseTB.Visible = False

            portCB.Visible = False
            portTB.Visible = False
            portLabel.Visible = False
            ' Unchecked means "use explicit port", so updateConnection stores usePort 1 for web
            ' services.
            portCB.Checked = False
            ' The security list moves into the row that the database field uses in the Windows
            ' layout.
            Me.wsSecurityLabel.Location = New Point(30, 111)
            Me.wsSecurityLabel.Visible = True
            Me.wsSecurityCB.Location = New Point(176, 111)
            Me.wsSecurityCB.Visible = True

            ' Cleared so that a later save writes no leftover SQL values from an earlier layout.
            databaseTB.Text = ""
            logInTB.Text = ""
            passwordTB.Text = ""

        End If
    End Sub

    ''' <summary>
    ''' The port box is editable only when an explicit port is wanted.
    ''' </summary>
    Private Sub portCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles portCB.CheckedChanged
        portTB.ReadOnly = portCB.Checked
        ' Changing the port while the database field is shown hides submit, so the connection has
        ' to be tested again.
        If databaseTB.Visible Then
            submitBtn.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Leaves the page: closes the SMO connection in Standard_Database_Mode, releases _ftSRV, and
    ''' returns to MyParent through ClassEvents before closing and disposing.
    ''' </summary>
    Public Sub Back()
        If _applicationMode = belmemex.util.AppMode.Standard_Database_Mode Then
            _ftSRV.closeConnection()
        End If
        ' After this no member may touch _ftSRV; formRefresh or any local database action would
        ' throw.
        _ftSRV = Nothing


        ' Navigation happens before Close, while MainForm and MyParent are still set.
        ClassEvents.Back(MainForm, MyParent)
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Like Back, but without navigation; it also drops both parent references.
    ''' </summary>
    Public Sub CloseForm()
        If _applicationMode = belmemex.util.AppMode.Standard_Database_Mode Then
            _ftSRV.closeConnection()
        End If
        _ftSRV = Nothing
        MyParent = Nothing
        MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub securityBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles securityBtn.Click
        loadSecurityPage()
    End Sub
    ''' <summary>
    ''' Opens the security page with the certificate and key size from the last testWebServices
    ''' call; before any such call they are Nothing and 0.
    ''' </summary>
    Private Sub loadSecurityPage()
        Dim security As New FormSecurity
        MainForm.Cursor = Cursors.WaitCursor
        security.formInitialize(_assemblyLocation, _applicationMode, _dbcFullPath, serverTB.Text, _serverCert, _aesKeysize)
        MainForm.Cursor = Cursors.Default
        ' The SMO connection is closed only in Standard_Database_Mode, as in Back.
        If _applicationMode = belmemex.util.AppMode.Standard_Database_Mode Then
            _ftSRV.closeConnection()
        End If


        ClassEvents.LoadNextForm(MainForm, Me, security)
    End Sub

    ''' <summary>
    ''' Applies a downloaded auto-configuration: its configuration document (encoded, as the connection file is) takes
    ''' the place of the tables of the same names in the connection file.
    ''' </summary>
    Private Sub AutoConfigurationOverwrites(ByVal configuration As AutoConfigWebApiModel, ByVal product_type As String, ByVal dbc_path As String)
        ' Nothing is written when the download has no configuration payload.
        If configuration Is Nothing OrElse configuration.autoConfig Is Nothing OrElse configuration.autoConfig.Configurations Is Nothing Then Return
        Dim text As String = ""
        ' A payload that cannot be decoded is skipped without a message.
        If Not belmemex.util.General.getEncodedXMLFile(configuration.autoConfig.Configurations, text) Then Return
        Dim downloaded As New DataSet
        downloaded.ReadXml(New IO.StringReader(text))
        Dim dbc = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbc_path)
        ' A missing or unreadable connection file starts a new DataSet.
        If dbc Is Nothing Then dbc = New DataSet("connection")
        For Each table As DataTable In downloaded.Tables
            ' Tables are replaced by name; tables that the download does not contain keep their
            ' current contents.
            If dbc.Tables.Contains(table.TableName) Then dbc.Tables.Remove(table.TableName)
            ' A copy is added because a DataTable can belong to only one DataSet, and adding the
            ' downloaded table itself would throw.
            dbc.Tables.Add(table.Copy())
        Next
        ' Written with the same Unicode writer that updateConnection uses, so getDBConnectionInfo
        ' can read the result.
        belmemex.util.General.WriteUnicodeEncodedXmlFile(dbc.GetXml(), dbc_path)
    End Sub

End Class
