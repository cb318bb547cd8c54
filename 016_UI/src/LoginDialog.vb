' Runs the login dialog from start to finish. formInitialize reads the DBC configuration and, when
' validation is active, the validate.dbc file. From them it fills the testing-mode, login-mode,
' server, language and display-mode boxes, and lets the factory's mode object lay out the screen.
' Picking a server or a login mode re-reads the connection tokens from the selected server item
' and rebuilds the authentication box. The Enter key and the OK button run the connection login,
' then the agent lookup, the account and enterprise checks, the database version check and seat
' reservation, and close the form only when every step passes. State is shared through the form's
' fields, the DBCFile object and UI.activeSelection, so formInitialize must run before the dialog
' is shown.
Imports UI.belmemex.ui.login
Imports belmemex
Imports belmemex.util
Imports belmemex.util.selection
Imports System.Windows.Forms
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Security.Cryptography.X509Certificates
Imports LantaNor

Public Class LoginDialog
    Inherits BelmemexForm
#Region "Constructor"
    ''' <summary>
    ''' The SeatManagement object is kept for CheckSeatManagement and for the EAC count query in
    ''' setIsEACEnabledBasedOnEACList. The controls still hold nothing after construction:
    ''' formInitialize has to be called before the form is shown.
    ''' </summary>
    Public Sub New(ByRef refObjects As ReferenceObjects, seatManagement As SeatManagement)
        MyBase.New(refObjects, False)

        _seatManagement = seatManagement

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        'add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Result flag of the login. The mode object's Login call sets it, then the OAuth step and the
    ''' validation helpers, which set it False on each refusal. theCancelButton sets it True as
    ''' well.
    ''' </summary>
    Private _isLoginOk As Boolean
    Private _loginStatusIsOk As Boolean
    ''' <summary>
    ''' Starts True. getAgentLogOnSiteDataSet clears it for agent logins, and for manager logins
    ''' that find a site. While it stays True, loginFromOkButton skips the database-version and
    ''' seat-management checks.
    ''' </summary>
    Private _isNewEnterprise As Boolean = True

    ''' <summary>
    ''' Holds the choice from the analyst display box (cboxAnalystDisplayMode), exposed through
    ''' SelectedDisplayMode. It is separate from the Integer _selectedDisplayMode, which follows
    ''' cboxDisplayMode and is exposed through DisplayModeSelected.
    ''' </summary>
    Private _selectedUserDisplayMode As BelmemexDisplayMode
    Private _localPDO As Object
    Private _sConnectTokenHolder As util.ConnectionToken        'connect token used for database queries(local or network)
    Private _sConnectNetworkTokenHolder As util.ConnectionToken 'connect token used for connecting to network DB
    Private _sConnectTokenDataSync As util.ConnectionToken      'connect token used for connecting to local DB using a sa account
    ''' <summary>
    ''' The token finally chosen by SetConnectionToNetwork or SetConnectionToLocal. It is handed to
    ''' PdO and returned by getLoginToken, and it stays Nothing until one of those two runs.
    ''' </summary>
    Private _sConnectTokenToUse As util.ConnectionToken
    Private _agentLogonDS As DataSet
    Private _agentRoleDS As DataSet
    Private _agentDS As DataSet
    Private _enterprisesDS As DataSet
    Private _licensing As Licensing
    ''' <summary>
    ''' Result of the last SetupDataSyncConnection call: whether the local connection answered
    ''' through _localPDO.
    ''' </summary>
    Private _isLoginOKDataSync As Boolean
    ''' <summary>
    ''' Local server login for the current app mode, taken from the DBC file. It is used for the
    ''' local connectivity tests, the attach checks in DisplaySite, and the local-DB version
    ''' lookups.
    ''' </summary>
    Private _localConnection As util.ConnectionToken
    Private _appMode As util.AppMode
    Private _dbcfile As DBCFile
    Private _validateConfigPath As String
    ''' <summary>
    ''' Filled in formInitialize only when validation is active and validate.dbc exists. Its
    ''' connectionstring, local_security and server_security tables feed extra entries into the
    ''' server list.
    ''' </summary>
    Private _validateDS As New DataSet
    ''' <summary>
    ''' DB info dataset fetched through PdO from the connected database. The first row's data_value
    ''' holds XML, which the helpers below parse for the login_method, enterprise, oauth_settings
    ''' and on_prem_subscription_date_range tables.
    ''' </summary>
    Private _dbInfoDS As New DataSet
    ''' <summary>
    ''' Source of the IAppModeLogin objects. Its Modes list fills the login-mode box, and GetMode
    ''' supplies the object that lays out the screen and performs the connection login.
    ''' </summary>
    Private _factory As New AppModeLoginFactory
    Private _seatManagement As SeatManagement
    ''' <summary>
    ''' Authentication method code: 0 for name and password, 1 for Windows, 2 for OAuth. It matches
    ''' the cases of PopulateAuthenicationModeBox and is used each time the screen is re-laid out.
    ''' </summary>
    Private _selectedAuthMode As Integer
    ''' <summary>
    ''' True while formInitialize fills and selects the login-mode box. While it is set,
    ''' cboLoginMode_SelectedIndexChanged stops after resetting the display box, so the screen is
    ''' not rebuilt halfway through initialization.
    ''' </summary>
    Private _loadingCombobox As Boolean
#End Region

#Region "Events"
    Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okButton.Click
        LogIntoMceGold()
    End Sub

    Private Sub cancelProgramButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelProgramButton.Click
        theCancelButton()
    End Sub

    ''' <summary>
    ''' Every server change re-derives the tokens and the authentication method, so the
    ''' authentication box always follows the server that is currently selected.
    ''' </summary>
    Private Sub ComboBoxServer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboxServer.SelectedIndexChanged
        loadAuthenticationModeBasedOnServer()
    End Sub
    ''' <summary>
    ''' The selected item's Tag is the ConnectionToken stored by fillServerComboBox or
    ''' loadServerComboBoxListWithValidationDBC. It becomes both the query token and the network
    ''' token before the authentication method is read again for that server.
    ''' </summary>
    Private Sub loadAuthenticationModeBasedOnServer()
        _sConnectTokenHolder = cboxServer.SelectedItem.Tag
        _sConnectNetworkTokenHolder = cboxServer.SelectedItem.Tag

        ' The authentication row is made visible before the box is refilled.
        ' PopulateAuthenicationModeBox then decides whether the name and password rows are shown.
        DisplayAuthenticationMode(True)

        _selectedAuthMode = getLogInAuthenticationMethod()
        PopulateAuthenicationModeBox(_selectedAuthMode)
    End Sub

    Private Sub loginNameTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tboxLoginName.KeyDown
        HandleKeyPress(e)
    End Sub

    Private Sub passwordTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tboxPassword.KeyDown
        HandleKeyPress(e)
    End Sub

    Private Sub ComboBoxServer_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboxServer.KeyDown
        HandleKeyPress(e)
    End Sub

    ''' <summary>
    ''' Key presses on the form itself take the same Enter and Escape path as the individual
    ''' controls.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        HandleKeyPress(e)
    End Sub

    Private Sub okButton_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles okButton.KeyDown
        HandleKeyPress(e)
    End Sub

    Private Sub cancelProgramButton_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cancelProgramButton.KeyDown
        HandleKeyPress(e)
    End Sub

    ''' <summary>
    ''' Shared by every KeyDown handler. Enter starts the same login as the OK button and Escape the
    ''' same cancel as the cancel button; all other keys are ignored.
    ''' </summary>
    Private Sub HandleKeyPress(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            LogIntoMceGold()
        End If
        If e.KeyCode = Keys.Escape Then
            theCancelButton()
        End If
    End Sub

    ''' <summary>
    ''' The display box is reset to its single default item and hidden on every change, even during
    ''' loading. Only after the _loadingCombobox check does the rest of the switch happen.
    ''' </summary>
    Private Sub cboLoginMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboxLoginMode.SelectedIndexChanged
        PopulateDisplayBoxWithDefault()
        DisplayDisplayMode(False)
        If _loadingCombobox Then
            Exit Sub
        End If

        'When state changes then you must perform the following routine
        Dim appModeIndex As Integer = sender.selecteditem.tag
        _appMode = CType(appModeIndex, AppMode)
        ' Switching modes drops any earlier display choice back to the normal display mode.
        _selectedDisplayMode = NORMALDISPLAYMODE

        ' A start in Local mode left the server list empty: it is filled as a start in another mode fills it.
        If cboxServer.SelectedItem Is Nothing Then fillServerComboBox(_dbcfile.SelectedAlias)
        ' The mode object re-lays out the screen first. That call also refills the authentication
        ' box with the previous _selectedAuthMode; the lines below refill it again with the method
        ' derived for the selected server.
        SelectAppropriateScreenForAppMode(appModeIndex)
        ' The server box must hold a selection here, because its Tag is read directly. The fill
        ' just above ensures this whenever the DBC file or validate.dbc provides at least one
        ' connection.
        _sConnectTokenHolder = cboxServer.SelectedItem.Tag
        _sConnectNetworkTokenHolder = cboxServer.SelectedItem.Tag
        _selectedAuthMode = getLogInAuthenticationMethod()
        PopulateAuthenicationModeBox(_selectedAuthMode)

    End Sub

    ''' <summary>
    ''' Copies the chosen display item's tag into _selectedDisplayMode, the value
    ''' DisplayModeSelected returns.
    ''' </summary>
    Private Sub cBoxDisplayMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxDisplayMode.SelectedIndexChanged
        _selectedDisplayMode = cboxDisplayMode.SelectedItem.tag
    End Sub

    ''' <summary>
    ''' Lets the user pick another .mdf file for the local database, then refreshes the site shown.
    ''' </summary>
    Private Sub btnAttachDifferentDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttachDifferentDB.Click
        AttachDifferentDatabase()
    End Sub

#End Region

#Region "Property"
    ''' <summary>
    ''' Read by the caller after the dialog closes. Cancel also leaves it True, so a caller tells a
    ''' cancel apart through loginStatusIsOk, which theCancelButton sets False.
    ''' </summary>
    Public Property isLoginOk() As Boolean
        Get
            Return _isLoginOk
        End Get
        Set(value As Boolean)
            _isLoginOk = value
        End Set
    End Property

    'This tells me if the user is actually loginning
    Public Property loginStatusIsOk() As Boolean
        Get
            ' Set True by validateAndSetAgentLoginInfomation and by the version check when a login
            ' is accepted; theCancelButton sets it False.
            Return _loginStatusIsOk
        End Get
        Set(value As Boolean)
            _loginStatusIsOk = value
        End Set
    End Property

    Public Property isNewEnterprise() As Boolean
        Get
            Return _isNewEnterprise
        End Get
        Set(value As Boolean)
            _isNewEnterprise = value
        End Set
    End Property

    ''' <summary>
    ''' The app mode as last set by formInitialize (from the DBC file) or by the login-mode box.
    ''' </summary>
    Public ReadOnly Property AppModeSelected As AppMode
        Get
            Return _appMode
        End Get
    End Property

    ''' <summary>
    ''' Returns the analyst display selection, not the cboxDisplayMode value; that one comes from
    ''' DisplayModeSelected.
    ''' </summary>
    Public ReadOnly Property SelectedDisplayMode As BelmemexDisplayMode
        Get
            Return _selectedUserDisplayMode
        End Get
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' Order matters here. The language box is filled first. The DBC file must load before anything
    ''' reads _dbcfile. The testing-mode box is built before the login-mode box, and the server list
    ''' is filled before the login-mode item is selected and the screen is laid out.
    ''' </summary>
    Public Sub formInitialize(ByVal dbc_directory_path As String, ByVal local_pdo As Object,
                              ByVal licensing_object As Licensing)

        'This is now required by the Language Library
        PopulateLanguageBox()
        _localPDO = local_pdo
        _licensing = licensing_object

        Try
            ' Any failure to read the DBC configuration ends initialization. The user sees the
            ' error, and the exception is thrown again to the caller, so none of the boxes below
            ' get filled.
            _dbcfile = New DBCFile(dbc_directory_path)
            ' The data-sync token is the DBC file's local server token. SetupDataSyncConnection
            ' later switches _localPDO to it.
            _sConnectTokenDataSync = _dbcfile.LocalServerConnectionToken
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.TranslateFormat("Database configuration error. Please contact BelmeMex technical support.{0}MCEGold will now close.",
                            Environment.NewLine), MultiLang.Translate("XML Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw ex
        End Try

        okButton.Select()

        ' The starting app mode is the one last saved in the DBC file, not the licensed mode. The
        ' login-mode box is later set to match it.
        _appMode = _dbcfile.AppMode

        Dim is_practice As Boolean = UI.licensing.isValidation
        ' The licensing validation flag is stored on the active selection as a Byte, 0 or 1.
        UI.activeSelection.isPractice = Convert.ToByte(is_practice)
        UI.activeSelection.appMode = _appMode
        UI.activeSelection.isEACEnabled = _dbcfile.isEACEnabled
        Dim app_mode As Integer = UI.licensing.AppMode
        If app_mode = util.AppMode.Local Then
        End If

        Dim test_idx As Integer
        Dim gui_item As util.GuiItem
        cboxTestingMode.DisplayMember = "Text"
        ' Builds the testing-mode box with Tag equal to the index. "Testing" (0) is always added;
        ' "Validation" (1) only when validation is active, and only then is validate.dbc read.
        ' loginFromOkButton later stores the selected index as isPractice.
        For test_idx = 0 To 1
            gui_item = New util.GuiItem
            gui_item.Tag = test_idx
            Select Case test_idx
                Case 0
                    gui_item.Text = util.MultiLang.Translate("Testing")
                    cboxTestingMode.Items.Add(gui_item)
                Case 1
                    If UI.activeselection.isValidation = True Then
                        gui_item.Text = util.MultiLang.Translate("Validation")
                        cboxTestingMode.Items.Add(gui_item)

                        ' validate.dbc sits beside the other DBC files. The dataset is cleared
                        ' first so a second initialization does not stack rows. When the file is
                        ' missing, the dataset stays empty and no validation servers are listed.
                        _validateConfigPath = IO.Path.Combine(dbc_directory_path, "validate.dbc")
                        _validateDS.Clear()
                        If IO.File.Exists(_validateConfigPath) Then
                            Dim stream As New MemoryStream
                            util.General.getEncodedXMLFile(_validateConfigPath, stream)
                            _validateDS.ReadXml(stream)
                        End If
                    End If

            End Select

        Next
        ' Restores the saved practice choice. For example, a saved practice flag with validation
        ' active selects index 1 (Validation). Without validation only "Testing" exists, so index
        ' 0 is used even when the flag is set.
        If _dbcfile.isPractice Then
            If cboxTestingMode.Items.Count > 1 Then
                cboxTestingMode.SelectedIndex = 1
            Else
                cboxTestingMode.SelectedIndex = 0
            End If

        Else
            cboxTestingMode.SelectedIndex = 0
        End If

        ' Pre-fills the last user name saved in the DBC file.
        tboxLoginName.Text = _dbcfile.SelectedUsername
        ' Suppresses the login-mode change handler while this box is filled and its item selected.
        ' The flag is cleared once the screen is laid out.
        _loadingCombobox = True
        cboxLoginMode.DisplayMember = "Text"
        cboxLoginMode.Visible = True
        ' Only modes the licence allows are offered. Each item's Tag is the mode's AppMode, which
        ' the change handler casts back.
        For Each login_factory_interface As IAppModeLogin In _factory.Modes
            If UI.licensing.AppModeIsAllowed(login_factory_interface.AppMode) Then
                gui_item = New util.GuiItem
                gui_item.Tag = login_factory_interface.AppMode
                gui_item.Text = login_factory_interface.AppModeName
                cboxLoginMode.Items.Add(gui_item)
            End If
        Next

        ' Local login for the starting mode. SetLocalServerLogin recomputes it when a mode object
        ' needs another mode's local login.
        _localConnection = _dbcfile.GetLocalServerLogin(_appMode)

        ' Local mode lists no servers; it only gets the name-and-password authentication item.
        ' Other modes fill the server list, and selecting a server there raises the change event
        ' that sets the tokens and _selectedAuthMode.
        If _appMode = util.AppMode.Local Then
            PopulateAuthenicationModeBox(0)
        Else
            fillServerComboBox(_dbcfile.SelectedAlias)

        End If

        ' Selects the item matching the starting mode. When the DBC mode is not among the licensed
        ' items, nothing is selected. Because _loadingCombobox is still True, the change handler
        ' does not rebuild the screen here.
        For Each item As util.GuiItem In cboxLoginMode.Items
            If item.Tag = _appMode Then
                cboxLoginMode.SelectedItem = item
                Exit For
            End If

        Next
        PopulateDisplayModes()

        ' Lays out the screen for the starting mode. It uses whatever _selectedAuthMode the server
        ' selection produced, or the default 0 when no server was selected.
        SelectAppropriateScreenForAppMode(_appMode)

        _loadingCombobox = False
        ' Licensee and version labels are cosmetic: their failures are only logged, so the dialog
        ' still opens.
        Try
            DisplayLicenseeAndModeType()
            DisplayVersion()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' The model label is shown only when the UI reports the FieldAnalyst mode; otherwise both the
    ''' caption and the value are hidden. DoEvents lets the labels repaint before the dialog
    ''' continues loading.
    ''' </summary>
    Public Sub DisplayLicenseeAndModeType()
        LabelLicensedTo.Text = _licensing.LicensedToName
        LabelAppMode.Text = _licensing.AppModeName
        If References.UI.GetAppMode = AppMode.FieldAnalyst Then
            LabelModel.Text = _licensing.ModelName
        Else
            LblModelCaption.Visible = False
            LabelModel.Visible = False
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A startup path ending in "bin" means the program runs from a build folder, so the UI's own
    ''' version string is shown. Otherwise the version comes from setup.isn. If that file cannot be
    ''' read, a program error is shown and the version label is left as it was.
    ''' </summary>
    Private Sub DisplayVersion()
        Dim sp_version As String = GetSpVersionStringForDisplay(_licensing.ServicePackVersion)
        If Application.StartupPath.ToLower.EndsWith("bin") Then
            'We are debugging in visual studio
            Version.Text = MultiLang.Translate("Version : ") & References.UI.UIVersion & sp_version
        Else
            Dim mcegold_version As String = ""
            If getMceGoldVersionFromISN(mcegold_version) Then
                Version.Text = MultiLang.Translate("Version : ") & mcegold_version & sp_version
            Else
                InformUser.ProgramError(MultiLang.Translate("Problem loading setup.isn for MCEGold Version"), "MCEGold")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Turns the service pack number into a label suffix. For example, "" gives "" and "3" gives "
    ''' SP 3", so "Version : x" plus the suffix reads "Version : x SP 3".
    ''' </summary>
    Private Function GetSpVersionStringForDisplay(ByVal sp_version As String) As String
        Dim display_string As String = ""
        If sp_version <> "" Then
            display_string = " SP " & sp_version
        End If
        Return display_string
    End Function

    Private Function getMceGoldVersionFromISN(ByRef mcegold_version As String) As Boolean
        'return true when success
        Dim working_as_datasource As New DataSet
        Dim app_isn_path As String = IO.Path.Combine(References.ActiveSelection.BasePath, "utility", "setup.isn")

        Try
            working_as_datasource = General.getEncodedXMLFileWithUnknownEncoding(app_isn_path)
            mcegold_version = working_as_datasource.Tables.Item("AppInfo").Rows(0).Item("version")
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Adds the analyst display items in a fixed order, then selects by the saved setting. The
    ''' saved enum value is used directly as the list index, so it lands on the right item only
    ''' while the enum's numbers match the order of the items added here. Selecting raises the
    ''' change handler, which sets _selectedUserDisplayMode.
    ''' </summary>
    Private Sub PopulateDisplayModes()
        cboxAnalystDisplayMode.Items.Add(New util.GuiItem(util.MultiLang.Translate("MCEGold"), _
           BelmemexDisplayMode.Analyst))
        cboxAnalystDisplayMode.Items.Add(New util.GuiItem(util.MultiLang.Translate("MCEGold Lite"), _
                   BelmemexDisplayMode.Tester))
        Dim default_analyst_display_mode As BelmemexDisplayMode = CType(My.Settings.LastLoginAnalystDisplayMode, BelmemexDisplayMode)
        cboxAnalystDisplayMode.SelectedIndex = CInt(default_analyst_display_mode)
    End Sub

    ''' <summary>
    ''' Asks the factory's mode object to arrange the controls for this form. The testing-mode row's
    ''' visibility is then refreshed, and the authentication box is refilled with the current
    ''' _selectedAuthMode.
    ''' </summary>
    Private Sub SelectAppropriateScreenForAppMode(ByVal app_mode As AppMode)
        Dim x_app_mode As IAppModeLogin = _factory.GetMode(app_mode)
        x_app_mode.InitializeGui(Me)
        x_app_mode = Nothing
        DisplayTestingMode()
        PopulateAuthenicationModeBox(_selectedAuthMode)

    End Sub
    ''' <summary>
    ''' Also makes the local login the query token. AttachDifferentDatabase works through that query
    ''' token.
    ''' </summary>
    Public Sub SetLocalServerLogin(ByVal app_mode As AppMode)
        _localConnection = _dbcfile.GetLocalServerLogin(app_mode)
        'This is redundant
        _sConnectTokenHolder = _localConnection
    End Sub
    Public Property LoginName() As String
        Get
            Return tboxLoginName.Text
        End Get
        Set(ByVal Value As String)
            tboxLoginName.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' The last saved values in the DBC file, kept apart from what the user has typed in this
    ''' session.
    ''' </summary>
    Public Function LastSelectedLoginName() As String
        Return _dbcfile.SelectedUsername
    End Function
    Public Function LastSelectedDisplayMode() As String
        Return _dbcfile.DisplayMode
    End Function
    ''' <summary>
    ''' Passes the component check on to the UI object.
    ''' </summary>
    Public Function CheckComponentAccess(ByVal component_id As Integer) As Boolean
        Return UI.CheckComponentAccess(component_id)
    End Function
    Public ReadOnly Property DisplayModeCombobox() As ComboBox
        Get
            Return cboxDisplayMode
        End Get
    End Property

    ''' <summary>
    ''' Leaves exactly one item, the normal display mode shown as "Advanced", and does not select
    ''' it.
    ''' </summary>
    Private Sub PopulateDisplayBoxWithDefault()
        cboxDisplayMode.Items.Clear()
        Dim gui_item As New util.GuiItem(util.MultiLang.Translate("Advanced"),
                                         NORMALDISPLAYMODE)
        cboxDisplayMode.Items.Add(gui_item)

    End Sub

    ''' <summary>
    ''' The box always ends with exactly one item, selected. The user cannot switch methods here,
    ''' because the method follows from the server. Each case also sets whether the name and
    ''' password fields are shown and enabled. A code other than 0, 1 or 2 adds an empty item and
    ''' leaves the fields as they were.
    ''' </summary>
    Private Sub PopulateAuthenicationModeBox(ByVal login_method As Integer)

        cboAuthenticationMode.Items.Clear()
        Dim authentication_mode_item As New util.GuiItem

        Select Case login_method
            ' Name-and-password login clears any leftover password, such as a Windows token. In
            ' Local mode the name and password rows are not made visible here.
            Case 0
                authentication_mode_item = New util.GuiItem(util.MultiLang.Translate("MCEGold"), 0)
                tboxLoginName.Enabled = True
                tboxPassword.Text = ""
                If _appMode <> AppMode.Local Then
                    DisplayLoginName(True)
                    DisplayPasswordBox(True)
                End If
            ' Windows login fills the fields for the user. The name is the Windows user name, or
            ' the windows.uno override. The password box, which is hidden, gets a token generated
            ' for that name, so the empty-password check passes and the token is what the logon
            ' query receives.
            Case 1
                authentication_mode_item = New util.GuiItem(util.MultiLang.Translate("Windows"), 1)
                tboxLoginName.Enabled = False
                DisplayPasswordBox(False)
                Dim user_win_name As String = ""

                Try
                    user_win_name = Environment.UserName
                Catch ex As Exception
                    user_win_name = ""
                    MessageBox.Show(MultiLang.TranslateFormat("Unable to retrieve Logged in user name - ",
                                    ex.Message), MultiLang.Translate("User Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                ' The override file can replace the Windows user name. When no name results, the
                ' fields are left untouched.
                user_win_name = GetWindowsAuthenticationUserNameOverride(user_win_name)
                If user_win_name <> "" Then
                    tboxLoginName.Text = user_win_name
                    tboxPassword.Text = intetgratedHash_timeBased.generateWindowsLoginToken(user_win_name, Nothing)
                End If
            ' OAuth needs no typed credentials; loginFromOkButton gets the name and token from the
            ' OAuth dialog.
            Case 2
                authentication_mode_item = New util.GuiItem(util.MultiLang.Translate("OAuth"), 2)
                tboxLoginName.Enabled = False
                DisplayPasswordBox(False)
                DisplayLoginName(False)
        End Select

        cboAuthenticationMode.Items.Add(authentication_mode_item)
        cboAuthenticationMode.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Looks for windows.uno in the startup folder and takes user_name from the first windows_user
    ''' row. A missing file, missing table or read error returns the incoming name unchanged.
    ''' </summary>
    Private Function GetWindowsAuthenticationUserNameOverride(incoming_exisiting_user_name As String) As String
        'returns incoming user name if there is no windows.uno setup
        Dim return_user_name As String = incoming_exisiting_user_name
        Dim windows_uno_path As String = IO.Path.Combine(Windows.Forms.Application.StartupPath, "windows.uno")
        Try
            If IO.File.Exists(windows_uno_path) Then
                Dim db As New DataSet
                db.ReadXml(windows_uno_path)
                'using this call the dll ... make sure to encode Ascii for other calls
                Dim windows_user_name As String = db.Tables("windows_user").Rows(0).Item("user_name").ToString
                return_user_name = windows_user_name
            End If

        Catch ex As Exception
            return_user_name = incoming_exisiting_user_name
        End Try
        Return return_user_name
    End Function

    ''' <summary>
    ''' Rebuilds the server list: DBC connections first (alias as text, ConnectionToken as tag),
    ''' then any validation entries. The item whose text equals set_server_name is selected, or the
    ''' first item when none matches. For example, aliases A, B, C with "B" select index 1, and "Z"
    ''' selects index 0.
    ''' </summary>
    Private Sub fillServerComboBox(ByVal set_server_name As String)

        Dim gui_item As util.GuiItem
        Dim connect_collection As List(Of util.ConnectionToken)
        cboxServer.Items.Clear()
        connect_collection = _dbcfile.GetConnections
        For Each connect_token As util.ConnectionToken In connect_collection
            gui_item = New util.GuiItem
            gui_item.Text = connect_token.ConnectionAlias
            gui_item.Tag = connect_token
            cboxServer.DisplayMember = "Text"
            cboxServer.Items.Add(gui_item)

        Next

        loadServerComboBoxListWithValidationDBC()

        If cboxServer.Items.Count > 0 Then
            Dim item_index As Integer = 0

            For index As Integer = 0 To cboxServer.Items.Count - 1
                If set_server_name = cboxServer.Items(index).Text Then
                    item_index = index
                    Exit For
                End If

            Next
            ' After Clear the index is -1, so this assignment always raises SelectedIndexChanged.
            ' That event sets both tokens and the authentication method from the chosen server.
            cboxServer.SelectedIndex = item_index
        End If


    End Sub
    ''' <summary>
    ''' Appends the connectionstring rows of validate.dbc as extra servers, only while validation is
    ''' active. Each row becomes a ConnectionToken built from its columns. Optional columns fall
    ''' back to defaults: SQL, no SSL, usePort True, authentication mode "0".
    ''' </summary>
    Public Sub loadServerComboBoxListWithValidationDBC()

        If UI.activeSelection.isValidation = True Then

            ' /////////////////////////////////////////////////////////////////////////////////
            ' adds validation databases 
            ' Loads the connectionstring table in the validate.dbc files into the 
            ' servers combobox.
            ' the validate.dbc file is located in the config folder of the installation
            ' /////////////////////////////////////////////////////////////////////////////////

            'Utility creates the dbc file and populates the connectionstring datatable
            'as needed
            'This supports MSSQL and MSSQLCE
            'If utility has not been run on the client machine then the validate.dbc file
            'will not be there

            If _validateDS.Tables("connectionstring") IsNot Nothing Then

                For Each value_row As Object In _validateDS.Tables("connectionstring").Rows
                    Dim usePort As Boolean = True
                    Dim Port As String = ""
                    Dim connectionType As util.ConnectionToken.connectionType = util.ConnectionToken.connectionType.SQL
                    Dim security As util.ConnectionToken.security_mode = util.ConnectionToken.security_mode.noSSL

                    ' A usePort value of "1" sets the usePort flag False, and only then is the
                    ' port column read. The flag and the port are passed to the token exactly as
                    ' they come out of this step.
                    If _validateDS.Tables("connectionstring").Columns.Contains("usePort") Then
                        If value_row("usePort") IsNot DBNull.Value Then
                            If value_row("usePort") = "1" Then
                                usePort = False
                            End If

                        End If
                    End If
                    If usePort = False Then
                        If value_row("port") IsNot DBNull.Value Then
                            Port = value_row("port")
                        End If
                    End If

                    ' The isSQL and security values are converted straight to the token's enums,
                    ' so they must hold valid numeric enum values.
                    If _validateDS.Tables("connectionstring").Columns.Contains("isSQL") Then
                        connectionType = value_row("isSQL")
                    End If

                    If _validateDS.Tables("connectionstring").Columns.Contains("security") Then
                        security = value_row("security")
                    End If

                    ' Each row is built inside its own Try. A row missing a required column such
                    ' as alias, userid, password, server or database is skipped without notice,
                    ' while the remaining rows are still added.
                    Dim gui_item As New util.GuiItem
                    Try
                        gui_item.Text = value_row("alias")
                        Dim public_cert As X509Certificate2 = Nothing
                        Dim private_cert As X509Certificate2 = Nothing
                        'this is a slow code
                        'Don't know if loading the val security is really needed

                        If _validateDS.Tables.Contains("local_security") Then
                            ' Certificates are looked up only for web-services rows. location_type
                            ' "0" loads the private certificate by subject and "1" from a file
                            ' path. The public certificate comes from the first server_security
                            ' row's location. Any failure here leaves both certificates Nothing.
                            If connectionType = util.ConnectionToken.connectionType.WebServices Then
                                Dim values As DataRow()
                                values = _validateDS.Tables("local_security").Select("web_url='" & value_row("server") & "'")

                                Try
                                    If values.Length > 0 Then
                                        With _validateDS.Tables("local_security").Rows(0)
                                            If .Item("location_type") = "0" Then
                                                private_cert = x509Encryption.GetX509Certificate(.Item("certificate_subject"))

                                            ElseIf .Item("location_type") = "1" Then
                                                private_cert = x509Encryption.GetX509CertificateFromFilePath(.Item("certificate_location"))
                                            End If
                                        End With
                                    End If
                                    If Not _validateDS.Tables("server_security").Rows.Count = 0 Then
                                        With _validateDS.Tables("server_security").Rows(0)
                                            public_cert = x509Encryption.GetX509CertificateFromFilePath(.Item("location"))
                                        End With
                                    End If

                                Catch ex As Exception

                                End Try
                            End If

                        End If

                        ' Rows without an authenticationmode column default to "0", name and
                        ' password. The value travels on the token as loginAuthenticationMode.
                        Dim authentication_mode As String = "0"


                        If _validateDS.Tables("connectionstring").Columns.Contains("authenticationmode") Then
                            authentication_mode = value_row("authenticationmode")

                        End If
                        Dim conn_token As New util.ConnectionToken(connectionType, value_row("userid"), value_row("password"),
                                                            value_row("server"), value_row("database"), usePort,
                                                            Port, value_row("alias"), security, public_cert, private_cert, 1, 15)
                        conn_token.loginAuthenticationMode = authentication_mode
                        gui_item.Tag = conn_token
                        cboxServer.DisplayMember = "Text"
                        cboxServer.Items.Add(gui_item)
                    Catch ex As Exception

                    End Try

                Next

            End If

        End If
    End Sub

    ''' <summary>
    ''' Nothing until SetConnectionToNetwork or SetConnectionToLocal has run.
    ''' </summary>
    Public Function getLoginToken() As util.ConnectionToken
        Return _sConnectTokenToUse
    End Function
    Public Function getlocalPDO() As Object
        Return _localPDO
    End Function

    ''' <summary>
    ''' With language access, every available culture is listed and the current one is selected;
    ''' otherwise only en-US is offered. For example, en-US displays as its parent culture's native
    ''' name, "English".
    ''' </summary>
    Private Sub PopulateLanguageBox()
        If ShouldPopulateTheLanguageBox() Then
            For Each cultureKey As Globalization.CultureInfo In MultiLang.AvailableCultures.Keys
                Dim item As New languageLoginItem(cultureKey)
                cboxLanguageSelection.Items.Add(item)

                If MultiLang.SelectedCulture.Equals(cultureKey) Then
                    cboxLanguageSelection.SelectedItem = item
                End If
            Next
        Else
            Dim OnlyOption As New languageLoginItem(New Globalization.CultureInfo("en-US"))
            cboxLanguageSelection.Items.Add(OnlyOption)
            cboxLanguageSelection.SelectedItem = OnlyOption
        End If
    End Sub

    ''' <summary>
    ''' Development mode always shows the full list; otherwise component 3 must be accessible.
    ''' </summary>
    Private Function ShouldPopulateTheLanguageBox() As Boolean
        If UI.developmentmode Then
            Return True
        Else
            Return UI.checkcomponentaccess(3)
        End If
    End Function

    ''' <summary>
    ''' A default-constructed instance, as used when nothing is selected, has a Nothing Culture.
    ''' </summary>
    Private Structure languageLoginItem
        Sub New(language_culture As Globalization.CultureInfo)
            Me.Culture = language_culture
        End Sub

        Public Overrides Function ToString() As String
            Return Culture.Parent.NativeName
        End Function

        Public ReadOnly Property Culture As Globalization.CultureInfo

    End Structure
    ''' <summary>
    ''' The language is applied after the login attempt, whatever its outcome, so it takes effect
    ''' even when the attempt failed or the form has already closed.
    ''' </summary>
    Public Sub LogIntoMceGold()

        Dim returned_tag As Object
        Dim languageItem As languageLoginItem

        loginFromOkButton()

        returned_tag = cboxLanguageSelection.SelectedItem
        If returned_tag Is Nothing Then
            languageItem = New languageLoginItem
        Else
            languageItem = returned_tag
        End If
        ' With no language item selected, Nothing is passed on as the culture.
        MultiLang.initApplicationLanguage(languageItem.Culture)


    End Sub

    ''' <summary>
    ''' Both tests go through PdO, using the local token or the selected network token respectively.
    ''' </summary>
    Public Function CanConnectToLocal() As Boolean
        Return _localConnection.CanConnectToServer(PdO)
    End Function

    Public Function CanConnectToNetwork() As Boolean
        Return _sConnectNetworkTokenHolder.CanConnectToServer(PdO)
    End Function

    ''' <summary>
    ''' The chosen token is stored for getLoginToken and handed to PdO, so the later PdO queries in
    ''' the login path run against that server.
    ''' </summary>
    Public Sub SetConnectionToNetwork()
        _sConnectTokenToUse = _sConnectNetworkTokenHolder
        setPDOConnectToken(_sConnectTokenToUse)
    End Sub

    Public Sub SetConnectionToLocal()
        _sConnectTokenToUse = _localConnection
        setPDOConnectToken(_sConnectTokenToUse)
    End Sub

    Public Function DoesLocalDatabaseHaveAssets() As Boolean
        Return LocalDB.DoesDatabaseHaveAssets(_localConnection)
    End Function

    ''' <summary>
    ''' Checks the local login through _localPDO, then switches _localPDO to the data-sync token
    ''' from the DBC file. On failure _localPDO becomes Nothing, and getlocalPDO returns Nothing
    ''' from then on.
    ''' </summary>
    Public Function SetupDataSyncConnection() As Boolean
        _isLoginOKDataSync = _localConnection.CanConnectToServer(_localPDO)

        If _isLoginOKDataSync Then
            _localPDO.connecttoken = _sConnectTokenDataSync
        Else
            _localPDO = Nothing
        End If
        Return _isLoginOKDataSync

    End Function

    ''' <summary>
    ''' Saves the display choice only when one is selected; otherwise the DBC file keeps its
    ''' previous value.
    ''' </summary>
    Public Sub SaveSelectedDisplayMode()
        If cboxDisplayMode.SelectedItem IsNot Nothing Then
            _dbcfile.SaveSelectedDisplayMode(cboxDisplayMode.SelectedItem.tag)
        End If
    End Sub

#Region "Login"
    ''' <summary>
    ''' Runs in stages and leaves at the first failure. First the typed input is checked and saved.
    ''' Then comes the connection login, through web services, the mode object, or OAuth. Then the
    ''' agent logon list is fetched and validated, and the database version and seat are checked.
    ''' The form closes only when every stage passes, after the choices are saved.
    ''' </summary>
    Private Sub loginFromOkButton()
        Dim _isUsingWebServices As Boolean = False
        ' Read before the first Try. The authentication box therefore needs a selection, which
        ' PopulateAuthenicationModeBox always leaves. The tag is 0, 1 or 2, held here as text.
        Dim agent_login_method As String = cboAuthenticationMode.SelectedItem.Tag
        Dim agent_login_auth_token As String = ""
        Dim agent_user_name As String = ""

        Try


            ' Outside Local mode an empty password is refused unless the method is OAuth. Windows
            ' login passes because its token was placed in the password box.
            If _appMode <> AppMode.Local Then
                If Not (agent_login_method = 2) And tboxPassword.Text.Trim.Length = 0 Then
                    MessageBox.Show(MultiLang.TranslateFormat("Password cannot be empty.{0}Please check your information and try again",
                                    Environment.NewLine), MultiLang.Translate("Invalid Password Format"),
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            ' For OAuth the typed name is blanked, so the logon query uses the name and token
            ' returned by the OAuth dialog.
            If agent_login_method = 2 Then
                tboxLoginName.Text = ""
            End If


            ' A password that isUnicode flags stops the login. Otherwise the typed name is
            ' recorded on the DBC object.
            If util.General.isUnicode(tboxPassword.Text.Trim) Then
                MessageBox.Show(MultiLang.TranslateFormat("Passwords can only be in alphanumeric format.{0}Please check your information and try again",
                                Environment.NewLine), MultiLang.Translate("Invalid Password Format"),
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                _dbcfile.SelectedUsername = tboxLoginName.Text

            End If
            ' Only app modes whose numeric value is 2 or more record the server alias.
            If Convert.ToInt16(_appMode) >= 2 Then
                _dbcfile.SelectedAlias = cboxServer.Text
            End If
            ' The testing-mode index becomes the practice flag. For example, "Validation" at index
            ' 1 stores 1 in both the active selection and the DBC object.
            UI.activeselection.isPractice = cboxTestingMode.SelectedIndex
            UI.activeselection.isPractice = Convert.ToByte(UI.activeselection.isPractice)
            _dbcfile.isPractice = UI.activeselection.isPractice
            UI.activeselection.appMode = _appMode

            _dbcfile.AppMode = _appMode

        Catch ex As Exception
            ' Any error while recording the input ends the attempt before a connection is made.
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Error Updating Login Info"), MultiLang.Translate("Login"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Try
            ' The web-services path is taken only in a network app mode whose selected network
            ' token is a web-services token.
            If UI.isNetworkAppMode Then
                If _sConnectNetworkTokenHolder IsNot Nothing Then
                    _isUsingWebServices = _sConnectNetworkTokenHolder.isWebServices
                End If
            End If

            If _isUsingWebServices Then

                ' Development mode skips the server status check. The maintenance branch leaves
                ' _isLoginOk as it was.
                If UI.DevelopmentMode OrElse _dbcfile.isMCEGoldServerStatusOnline() Then
                    LoginForWebServices()
                Else
                    MessageBox.Show(MultiLang.Translate("MCEGold Server is under maintenance please try again later. "), MultiLang.Translate("Server Maintenance"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Else

                ' All other logins are carried out by the mode object, which receives this form.
                Dim x_app_mode As IAppModeLogin = _factory.GetMode(_appMode)
                _isLoginOk = x_app_mode.Login(Me)

                ' FieldTester with OAuth needs a second step once the connection login succeeds.
                ' The DB info is refreshed, the OAuth settings are read from it, and the OAuth
                ' dialog runs; an empty token fails the login. Exceptions inside this block are
                ' swallowed, so _isLoginOk keeps the mode object's result.
                If (_isLoginOk And _appMode = AppMode.FieldTester And agent_login_method = 2) Then
                    Try

                        Dim oaclient_id = ""
                        Dim oaclienturl = ""
                        Dim oargredirecturlL = ""
                        Dim oarscopes = ""
                        Dim oartenantid = ""
                        Dim oarclient_secret = ""
                        Dim oarendpoint = ""
                        Dim oauth_version As Integer

                        setGlobalDBInfoDataSet()
                        If loadOAthSettingsFromDBInfo(_dbInfoDS, oaclient_id, oaclienturl, oargredirecturlL, oarscopes, oartenantid, oarendpoint, oarclient_secret, oauth_version) Then
                            LogIntoOAuth(oaclient_id, oaclienturl, oargredirecturlL, oarscopes, oartenantid, oarendpoint,
                                 oarclient_secret, oauth_version,
                                 agent_login_method, agent_login_auth_token, agent_user_name)
                            If agent_login_auth_token = "" Then
                                _isLoginOk = False
                                Exit Sub
                            Else
                                _isLoginOk = True
                            End If

                        Else
                            MessageBox.Show(MultiLang.TranslateFormat("An Error occurred while trying to get OAuth Information.{0}OAuth could not be established",
                                Environment.NewLine), MultiLang.Translate("OAuth Information"),
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            _isLoginOk = False
                            Exit Sub
                        End If

                    Catch ex As Exception

                    End Try

                End If

            End If

            ' Nothing past this point runs unless the connection login succeeded.
            If Not _isLoginOk Then
                Exit Sub
            End If


        Catch ex As Exception
            Debug.WriteLine("login ERROR - " & ex.Message)
            MessageBox.Show(MultiLang.Translate("Error Establishing Connection"), MultiLang.Translate("Login"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try


        ' STEP 2 - get the agent's login information

        Dim ui_start_mode As Integer = UI.UIStartMode
        ' Filled by getAgentLogOnSiteDataSet and validateAndSetAgentLoginInfomation, and later
        ' used by the seat check and the role fields.
        Dim agent_logon_dataset As DataSet = Nothing
        Dim agent_role_dataset As DataSet = Nothing

        ' Makes sure the DB info is loaded for the authentication-mode, enterprise and password
        ' checks. The OAuth path has already loaded it.
        If Not (General.isValidDataset(_dbInfoDS)) Then
            setGlobalDBInfoDataSet()
        End If

        ' The on-prem subscription check applies only outside web services, to agent logins (start
        ' mode 0) in FieldAnalyst or HandHeldNetwork mode.
        If Not _isUsingWebServices Then
            If UI.UIStartMode = 0 And (_appMode = AppMode.FieldAnalyst Or _appMode = AppMode.HandHeldNetwork) Then
                If Not setActiveSelectionEACEnabledBasedOnPrem() Then
                    Exit Sub
                End If
            End If
        End If

        ' The ui start mode picks an agent or manager lookup. The OAuth name and token are used
        ' when present.
        If Not getAgentLogOnSiteDataSet(ui_start_mode, agent_logon_dataset, agent_login_method, agent_login_auth_token, agent_user_name) Then
            Exit Sub
        End If

        If Not validateAndSetAgentLoginInfomation(ui_start_mode, agent_logon_dataset, agent_role_dataset) Then
            Exit Sub
        End If

        ' Version and seat checks are skipped for web-services network logins. They also need
        ' _isNewEnterprise to have been cleared by the logon lookup.
        If Not (_isUsingWebServices And UI.isNetworkAppMode) Then

            Try

                If Not _isNewEnterprise Then
                    ' Must run before the comparison, which reads DBVersion and
                    ' MinimumSupportedDBVersion from the active selection.
                    loadActiveSelectionDBVersion()

                    If Not doesConnectedDatabaseMatchActiveSelectionVersion() Then
                        ' .. checks to see if db versions match
                        ' .. also prompts to update the db if needed ..
                        Exit Sub
                    End If

                    'Check Seat Management
                    If UI.isNetworkAppMode Then
                        ' Seats are reserved only in network app modes. The reservation is the
                        ' last check before the form closes.
                        If Not CheckSeatManagement(ui_start_mode, agent_logon_dataset, agent_role_dataset, agent_user_name) Then
                            Exit Sub
                        End If
                    End If

                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "")
                MessageBox.Show(MultiLang.Translate("Error Getting Agent Information"), MultiLang.Translate("Login"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

        End If


        ' The role dataset exists only when validateAndSetAgentLoginInfomation fetched it, that
        ' is, when the on-site list has no agent_id column and the mode is not Local.
        If Not agent_role_dataset Is Nothing Then
            UI.ActiveSelection.Agent.agent_role_type_code = agent_role_dataset.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_type_code")
            UI.ActiveSelection.Agent.agent_role_db_id = agent_role_dataset.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_db_id")

        End If

        ' From here on, the login has passed. The method is recorded, the EAC flag is refreshed,
        ' the authentication choice and connection selection are saved, and the dialog closes.
        UI.activeSelection.LOGIN_AUTHENTICATION_MODE = agent_login_method
        setIsEACEnabledBasedOnEACList()
        saveUserAuthenticationSelection()
        _dbcfile.SaveConnectionSelection(tboxPassword.Text)
        Me.Close()

    End Sub
    ''' <summary>
    ''' Reads the on-prem subscription end date from the DB info XML, which is in dd/MM/yyyy form.
    ''' An end date after the fixed baseline in the code is checked for days and hours left; a
    ''' missing table, a missing row or a baseline date shows the setup message. The internal flag
    ''' at the end overrides any outcome.
    ''' </summary>
    Private Function setActiveSelectionEACEnabledBasedOnPrem() As Boolean
        Dim on_prem_title As String = MultiLang.Translate("On Prem Setup")
        Try

            ' Reset first, so the result reflects only this check. When _dbInfoDS is Nothing the
            ' check fails without a message, unless the build is internal.
            _isLoginOk = False
            If Not _dbInfoDS Is Nothing Then
                Dim message_text = MultiLang.TranslateFormat("PdMAEYE On Prem has not been Setup.{0}Please setup On Prem through Account Manager or MCEGold Utiity", Environment.NewLine)
                Dim ds As New DataSet
                ds.ReadXml(New StringReader(_dbInfoDS.Tables(0).Rows(0).Item("data_value").ToString))
                If ds.Tables.Contains("on_prem_subscription_date_range") Then

                    If ds.Tables("on_prem_subscription_date_range").Rows.Count > 0 Then
                        Dim on_prem_subscription_end_date = DateTime.ParseExact(ds.Tables("on_prem_subscription_date_range").Rows(0).Item("end_date").ToString, "dd/MM/yyyy", Nothing)
                        Dim compare_date = New DateTime(1970, 1, 1)
                        UI.activeSelection.eacOnPremEndDate = on_prem_subscription_end_date
                        If DateTime.Compare(on_prem_subscription_end_date, compare_date) > 0 Then
                            'get the expiration date
                            'check the expiration date
                            Dim days_left As Integer
                            Dim hours_left As Integer
                            Dim hours_abs As Integer
                            UI.activeSelection.getOnPremSubscriptionDaysLeft(days_left, hours_left, hours_abs)
                            on_prem_title = MultiLang.Translate("On Prem Subscription")
                            ' For example, 10 days left accepts the login with a 10-day warning,
                            ' and 20 days accepts it silently. With 0 days, 5 hours left accepts
                            ' it with a 5-hour warning, while 0 hours is refused as expired.
                            If days_left > 0 Then
                                _isLoginOk = True
                                If days_left <= 15 Then
                                    MessageBox.Show(MultiLang.TranslateFormat("PdMAEYE On Prem subscription will expire in {0} day(s).{1}Please contact your site Administrator",
                                                                          Math.Abs(days_left), Environment.NewLine), on_prem_title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Else

                                If hours_left >= 1 Then
                                    _isLoginOk = True
                                    MessageBox.Show(MultiLang.TranslateFormat("PdMAEYE On Prem subscription will expire in {0} hour(s).{1}Please contact your site Administrator",
                                                                          Math.Abs(hours_left), Environment.NewLine), on_prem_title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    MessageBox.Show(MultiLang.TranslateFormat("PdMAEYE On Prem subscription has expired.{0}Please contact your site Administrator",
                                                                          Environment.NewLine), on_prem_title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If


                            End If


                        Else
                            MessageBox.Show(message_text, on_prem_title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    Else
                        MessageBox.Show(message_text, on_prem_title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Else
                    MessageBox.Show(message_text, on_prem_title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Any parsing or lookup error refuses the login and names the error in the message.
            MessageBox.Show(MultiLang.TranslateFormat("An error occurred while trying to validate OnPrem - {1}.{0}Please contact your site Administrator",
                                                                          Environment.NewLine, ex.Message), on_prem_title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Debug.DisplayError(ex, "On Prem subscription Error")
            _isLoginOk = False
        End Try

        ' Internal installations are always allowed past this check.
        Try
            If UI.IsInternal Then
                _isLoginOk = True
            End If
        Catch ex As Exception

        End Try
        Return _isLoginOk
    End Function

    ''' <summary>
    ''' Runs only while EAC is off. A positive EAC count from the seat management PDO turns the flag
    ''' on in both the active selection and the DBC file. The count comes back as text and is
    ''' converted with CInt.
    ''' </summary>
    Private Sub setIsEACEnabledBasedOnEACList()
        'is eac enabled is set
        If UI.activeSelection.isEACEnabled = False Then
            Dim eac_count As String = "0"
            _seatManagement.PDO.getEACList(, , , True, eac_count)
            If CInt(eac_count) > 0 Then
                UI.activeSelection.isEACEnabled = True

                _dbcfile.setEACEnabled = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the selected authentication method to the DBC file. Any failure is ignored so it
    ''' cannot block the close.
    ''' </summary>
    Private Sub saveUserAuthenticationSelection()
        Try
            Dim selected_item As util.GuiItem = cboAuthenticationMode.SelectedItem
            _dbcfile.SaveUserAuthenticationMode(selected_item.Tag)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows the OAuth dialog configured with the stored settings, then reads back the token and
    ''' the authentication method. A login validated only by PIN, without OAuth validation, returns
    ''' an empty token, which the caller treats as failure. Otherwise the PIN user name is passed
    ''' back as the login name.
    ''' </summary>
    Private Sub LogIntoOAuth(ByVal mcegold_client_id As String,
                             ByVal mcegold_client_url As String,
                             ByVal mcegold_redirect_url As String,
                             ByVal mcegold_scopes As String,
                             ByVal mcegold_tenant_id As String,
                             ByVal mcegold_endpoint As String,
                             ByVal client_secret As String,
                             ByVal mcegold_oauth_version As Integer,
                             ByRef agent_login_auth_method As String,
                             ByRef return_login_token As String,
                             ByRef return_login_name As String)

        Dim oauth_form As New oAuthForm


        With oauth_form
            .formInitialize(References.UI, References.PDO, _appMode, mcegold_client_id, mcegold_client_url, mcegold_redirect_url, mcegold_scopes, mcegold_tenant_id,
                                 mcegold_endpoint, client_secret, mcegold_oauth_version)
        End With

        oauth_form.ShowDialog()

        return_login_token = oauth_form.AUTH_TOKEN
        agent_login_auth_method = oauth_form.AUTHENTICATION_MODE

        If oauth_form.VALID_USING_PIN And Not oauth_form.VALID_OAUTH_VALIDATION Then
            return_login_token = ""
        Else
            return_login_name = oauth_form.PIN_USER_NAME

        End If

    End Sub

    ''' <summary>
    ''' All outputs are reset to defaults first, with version 1, so a failure still returns known
    ''' values. Settings come from PdO when no DB info dataset is supplied, or from the XML in its
    ''' first data_value. The method returns True only when an oauth_settings row was read.
    ''' </summary>
    Private Function loadOAthSettingsFromDBInfo(ByVal existing_db_info_dataset As DataSet,
                                                ByRef return_mcegold_client_id As String,
                                                ByRef return_mcegold_client_url As String,
                                                ByRef return_mcegold_redirect_url As String,
                                                ByRef return_mcegold_scopes As String,
                                                ByRef return_mcegold_tenant_id As String,
                                                ByRef return_mcegold_endpoint As String,
                                                ByRef return_mcegold_client_secret As String,
                                                ByRef return_mcegold_oauth_version As Integer) As Boolean

        Dim can_load_OAuth_Settings As Boolean = False
        Try
            Dim db_info_dataset As New DataSet

            return_mcegold_client_id = ""
            return_mcegold_client_url = ""
            return_mcegold_redirect_url = ""
            return_mcegold_scopes = ""
            return_mcegold_tenant_id = ""
            return_mcegold_endpoint = ""
            return_mcegold_client_secret = ""
            return_mcegold_oauth_version = 1

            If existing_db_info_dataset Is Nothing Then
                db_info_dataset = PdO.getOathSettings
            Else
                If existing_db_info_dataset.Tables.Count = 0 Then
                    db_info_dataset = PdO.getOathSettings
                Else
                    db_info_dataset.ReadXml(New StringReader(existing_db_info_dataset.Tables(0).Rows(0).Item("data_value")))
                End If

            End If

            ' Only the first oauth_settings row is used. A failure partway through the row, such
            ' as a non-numeric version, returns False with the earlier fields already filled.
            If db_info_dataset.Tables.Contains("oauth_settings") Then

                If db_info_dataset.Tables("oauth_settings").Rows.Count > 0 Then

                    With db_info_dataset.Tables("oauth_settings").Rows(0)
                        return_mcegold_client_id = .Item("mcegold_client_id").ToString
                        return_mcegold_client_secret = .Item("mcegold_client_secret").ToString
                        return_mcegold_redirect_url = .Item("mcegold_redirect_url").ToString
                        return_mcegold_scopes = .Item("mcegold_scopes").ToString
                        return_mcegold_tenant_id = .Item("mcegold_tenant_id").ToString
                        return_mcegold_endpoint = .Item("mcegold_endpoint").ToString
                        return_mcegold_oauth_version = (.Item("mcegold_oauth_version").ToString)

                        ' Older settings may lack the client URL column; the URL then stays empty.
                        If db_info_dataset.Tables("oauth_settings").Columns.Contains("mcegold_client_url") Then
                            return_mcegold_client_url = .Item("mcegold_client_url").ToString
                        End If
                    End With

                    can_load_OAuth_Settings = True
                End If

            End If
        Catch ex As Exception
            can_load_OAuth_Settings = False
        End Try



        Return can_load_OAuth_Settings
    End Function

    ''' <summary>
    ''' Uses the supplied DB info dataset or fetches one. The first row's acm_data_value XML is
    ''' turned into the password rules; an empty value gives default rules. Any error also stores
    ''' defaults, so MCEGoldPasswordReq is never left unset by this method.
    ''' </summary>
    Public Sub getPasswordRequirements(Optional ByVal existing_db_info_dataset As DataSet = Nothing)
        'existing db_info_dataset is used to avoid having to retrieve db back from the database
        'in some cases the data set is .Cloned ... and modified prior to sending in to use
        Try
            Dim db_info_dataset As DataSet

            If existing_db_info_dataset Is Nothing Then
                db_info_dataset = PdO.getDBInfo()
            Else
                db_info_dataset = existing_db_info_dataset
            End If

            If db_info_dataset.Tables(0).Rows.Count > 0 Then
                With db_info_dataset.Tables(0).Rows(0)
                    Dim tempPasswordRequirements As passwordRequirements
                    If .Item("acm_data_value") <> "" Then
                        Dim acm_dataset As New DataSet
                        acm_dataset.ReadXml(New StringReader(.Item("acm_data_value")))
                        tempPasswordRequirements = New passwordRequirements(acm_dataset)
                    Else
                        tempPasswordRequirements = New passwordRequirements
                    End If
                    UI.activeSelection.MCEGoldPasswordReq = tempPasswordRequirements
                End With


            End If
        Catch ex As Exception
            UI.activeSelection.MCEGoldPasswordReq = New passwordRequirements
        End Try

    End Sub

    ''' <summary>
    ''' Points _localPDO at the local login before reading its DB info. The token change persists
    ''' after the call. Any failure returns 0, name and password.
    ''' </summary>
    Public Function getLogInAuthenticationModeFromLocalDBInfo() As Integer

        Dim server_authentication_mode As Integer = 0
        Try
            _localPDO.connecttoken = _localConnection
            Dim db_info_dataset As DataSet = _localPDO.getDBInfo()

            server_authentication_mode = getServerLoginAuthenticationMode(db_info_dataset)
        Catch ex As Exception
            server_authentication_mode = 0
        End Try

        Return server_authentication_mode

    End Function
    ''' <summary>
    ''' Applies the stored password rules after a name-and-password login. A password breaking the
    ''' rules forces a change and refuses login if the change is not completed. Otherwise expiry is
    ''' checked against server time: an expired password refuses login, and one inside the alert
    ''' window offers an optional change. allow_login is only ever set False here, and errors are
    ''' only logged.
    ''' </summary>
    Public Sub checkPasswordRoutine(ByRef allow_login As Boolean, ByVal password As String, ByVal org_agent_site As String, ByVal agent_uuid As String, Optional ByRef existing_belmemex_agent_dataset As DataSet = Nothing)
        Try

            If Not UI.activeselection.MCEGoldPasswordReq Is Nothing Then
                Dim mcegoldRequirements As passwordRequirements = UI.activeselection.MCEGoldPasswordReq


                Dim belmemex_agent_ds As New DataSet
                Dim agentRoleDS As New DataSet
                Dim forceChange As Boolean = False
                Dim issueText As String = ""
                Dim allowChange As Boolean = False
                Dim passwordFailsRequirements As Boolean = False

                'If existing belmemex gent dataset is not sent in need to get pdm_agent info
                If existing_belmemex_agent_dataset Is Nothing Then
                    belmemex_agent_ds = PdO.getBelmeMexAgent(agent_uuid)
                Else
                    belmemex_agent_ds = existing_belmemex_agent_dataset
                End If
                agentRoleDS = PdO.getAgentRoleList("", agent_uuid)

                ' Failing the current rules sets all three flags. allowChange is what later makes
                ' skipping the reset form refuse the login.
                If mcegoldRequirements.doesPasswordFitRequirements(password, issueText) = False Then
                    forceChange = True
                    allowChange = True
                    passwordFailsRequirements = True
                End If

                If Not allowChange Then
                    If mcegoldRequirements.isPasswordExpirationSet Then
                        Dim dateString As String
                        Dim server_time_as_string As String = ""
                        Dim password_expired_allow_change_after_login As String = "0"
                        Dim password_expired_check_agent_role As String = "0"
                        Dim issueText2 As String = MultiLang.TranslateFormat("Your password has expired.{0}Please contact your MCEGold Global Administrator", Environment.NewLine)

                        server_time_as_string = PdO.getDBServerTimeAsString()
                        ' The lookup's output decides which role code is exempt from expiry: "0"
                        ' by default, and "1" when the output is "0". In that second case the
                        ' expiry message also changes.
                        PdO.getBelmeMexAgentListByAgentType("0", True, True, password_expired_check_agent_role)
                        If password_expired_check_agent_role = "0" Then
                            password_expired_allow_change_after_login = "1"
                            issueText2 = MultiLang.TranslateFormat("Your password has expired.{0}Please contact your MCEGold Administrator", Environment.NewLine)

                        End If
                        ' Agents whose role code equals the exempt value skip the expiry check
                        ' entirely.
                        If agentRoleDS.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_type_code") = password_expired_allow_change_after_login Then
                            'exit
                        Else
                            Dim title2 As String = MultiLang.Translate("Expired password")
                            dateString = getBelmemexAgentPasswordLastGMTUpdated(belmemex_agent_ds.Tables(0).Rows(0).Item("data_value"))

                            ' For example, with the alert enabled and a 7-day window, 0 or fewer
                            ' days refuses the login. One day asks with the one-day wording, 5
                            ' days asks with the plural wording, and 10 days asks nothing.
                            Dim days_until_expires As Integer = mcegoldRequirements.daysBeforePasswordExpires(dateString, server_time_as_string)
                            If days_until_expires <= 0 Then
                                'the password has expired
                                MessageBox.Show(issueText2, title2, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                allow_login = False
                                Exit Sub

                            ElseIf (mcegoldRequirements.alert_user_before_password_expires = True) And
                                (days_until_expires <= mcegoldRequirements.number_days_alert_user_of_expiration) Then
                                If forceChange = False Then
                                    allowChange = False
                                End If
                                issueText2 = MultiLang.TranslateFormat("Your password is will expire in {0} days.{1}Do you want to change it now?", days_until_expires, Environment.NewLine)
                                If days_until_expires = 1 Then
                                    issueText2 = MultiLang.TranslateFormat("Your password is will expire in {0} day.{1}Do you want to change it now?{1}If you do not change it today, you will no longer be able to log into MCEGold with this password",
                                        days_until_expires, Environment.NewLine)
                                End If
                                passwordFailsRequirements = False
                                ' Answering Yes opens the reset form. Because allowChange is False
                                ' on this path, closing that form without changing the password
                                ' still lets the login go on.
                                If MessageBox.Show(issueText2, title2, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                                    forceChange = True
                                Else
                                    forceChange = False
                                End If
                            End If
                        End If
                    End If
                End If
                If passwordFailsRequirements Then
                    MessageBox.Show(MultiLang.TranslateFormat("Your password no longer fits the password requirements.{0}You will be required to change it before you can log into MCEGold.",
                                    Environment.NewLine), MultiLang.Translate("Password Requirement"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                If forceChange Then
                    Dim password_form As New passwordResetForm
                    password_form.setPDORef(PdO)
                    password_form.formInitialize(belmemex_agent_ds, mcegoldRequirements)
                    password_form.ShowDialog()

                    ' An abandoned forced change refuses the login and deletes any agent info rows
                    ' held for this agent.
                    If Not password_form.passwordUpdated Then

                        If allowChange Then
                            allow_login = False
                            Dim password_audit_select_dataset As New DataSet

                            password_audit_select_dataset = PdO.getAgentInfoList("", agent_uuid)
                            If password_audit_select_dataset.Tables(0).Rows.Count > 0 Then
                                PdO.removeagentinfo(password_audit_select_dataset)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "password routine error")
        End Try

    End Sub

    ''' <summary>
    ''' New-format values are XML containing password_info/last_updated; any other value is returned
    ''' unchanged. Parse or lookup errors return "", which daysBeforePasswordExpires then receives.
    ''' </summary>
    Public Function getBelmemexAgentPasswordLastGMTUpdated(ByVal data_value_string As String) As String
        Try
            'String date is in the gmt_time formatted for sql string to date function
            If data_value_string.Contains("<") Then

                Dim ds As New DataSet
                ds.ReadXml(New StringReader(data_value_string))

                Return ds.Tables("password_info").Rows(0).Item("last_updated").ToString
            Else
                'completely new formatting code ... just copies the value in
                Return data_value_string
            End If

        Catch ex As exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Asks LocalDB whether the local database for the local login is attached under BasePath.
    ''' show_messages lets it report problems to the user.
    ''' </summary>
    Public Function isFTLocalDBAttached(Optional ByVal show_messages As Boolean = False) As Boolean

        Return LocalDB.FieldTesterLocalDBIsAttached(_localConnection, UI.ActiveSelection.BasePath, show_messages, UI.DevelopmentMode)

    End Function

    Private Sub setPDOConnectToken(ByVal connect_token As ConnectionToken)
        PdO.connecttoken = connect_token
    End Sub

    ''' <summary>
    ''' Reserves a network seat in order. It purges expired seats (90 is passed as minutesExpired),
    ''' refuses an agent who is already logged on, and for handheld modes refuses a tester already
    ''' in use. Only then does it request a session. Each refusal sets _isLoginOk False and returns
    ''' False.
    ''' </summary>
    Private Function CheckSeatManagement(ByVal ui_start_mode As Integer, ByVal agent_dataset As DataSet, ByVal agent_role_dataset As DataSet, Optional ByVal user_login_name As String = "") As Boolean
        ' Step 1: Delete expired seat

        Debug.WriteLine("Deleting expired seats...")
        Dim deleted As Boolean
        Dim minutesExpired As Integer = 90
        deleted = _seatManagement.DeleteExpiredSeats(minutesExpired, "")
        If Not deleted Then
            InformUser.ProgramError(MultiLang.Translate("Login Failed!... Unable to communicate with server...Please try again."), MultiLang.Translate("Login"))
            _isLoginOk = False
            Return False
        End If
        'only one person can log into a network at a time 

        If isAgentLoginInUse(agent_dataset.Tables("q_belmemex_agent_on_site_list").Rows(0).Item("agent_uuid").ToString) Then
            If user_login_name = "" Then
                user_login_name = tboxLoginName.Text
            End If
            InformUser.ProgramError(MultiLang.TranslateFormat("This login is already in use.{0}You must first logout from all devices to use this login.{0}Please try again later.", Environment.NewLine), MultiLang.Translate("Login in use"))
            _isLoginOk = False
            Return False
        End If

        ' Non-handheld modes use the start mode number as text as the site code, for example "0".
        Dim logon_site_code As String = ui_start_mode

        If _appMode = AppMode.HandHeldNetwork Or _appMode = AppMode.HandHeldLocal Then
            ' Handheld modes build the site code from the licence's enterprise ID and the first
            ' serial row, so one tester holds one seat at a time.
            logon_site_code = General.generateSiteCode(UI.licensing.EnterpriseID, UI.ActiveSelection.AppSecurity.Tables("serial").Rows(0).Item("number"))
            'only one tester can log into a network at a time
            If isNetworkTesterInUse(logon_site_code) Then
                InformUser.ProgramError(MultiLang.TranslateFormat("This Tester '{0}' is already in use.{1}You must first logout from all devices to use this login.{1}Please try again later.", UI.ActiveSelection.AppSecurity.Tables("serial").Rows(0).Item("number"), Environment.NewLine), MultiLang.Translate("Tester in use"))
                _isLoginOk = False
                Return False
            End If

        End If

        Dim isLoginOk_sessionID As Boolean = False
        ' The site code is passed for both of the last two parameters. A failed request leaves the
        ' session ID unsaved.
        Dim sessionID As String = _seatManagement.GetSeatConnectionToken(_dbcfile, _appMode, UI.activeSelection.agent.agent_org_site, UI.activeSelection.agent.agent_uuid, isLoginOk_sessionID, logon_site_code, logon_site_code)
        If Not isLoginOk_sessionID Then
            _isLoginOk = False
            Return False
        End If

        ' The session ID is kept both in the DBC file and on the active selection.
        _dbcfile.SessionId = sessionID
        UI.ActiveSelection.sessionID = sessionID
        ' The main window releases the seat at its closing only when this is set.
        UI.m_isWebTokenValid = True

        Return True
    End Function

    ''' <summary>
    ''' Outside FieldTester and Local, the method must match the server's configured one; for
    ''' example, server mode 1 with "0" chosen is refused. Start mode 0 queries the logon list for
    ''' the agent, and start mode 1 allows only FieldAnalyst managers. Any other start mode leaves
    ''' the dataset Nothing and still returns True, so the validation step rejects it.
    ''' </summary>
    Private Function getAgentLogOnSiteDataSet(ByVal ui_start_mode As Integer, ByRef return_agent_dataset As DataSet, Optional ByVal agent_authentication_mode As String = "0", Optional ByVal oauth_login_token As String = "", Optional ByVal oauth_user_name As String = "") As Boolean


        If _appMode = AppMode.FieldTester Or _appMode = AppMode.Local Then
            'do nothing
        Else
            If Not getServerLoginAuthenticationMode(_dbInfoDS) = CInt(agent_authentication_mode) Then
                MessageBox.Show(MultiLang.TranslateFormat("Login Failed! Incorrect Authentication Mode.{0}Please check your connection and try again.", Environment.NewLine), MultiLang.Translate("Login Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _isLoginOk = False
                Return False
            End If
        End If

        Select Case ui_start_mode
            Case 0 ' we are trying to login as an agent

                _isNewEnterprise = False
                ' The typed credentials are used unless the OAuth step returned a name or a token.
                If oauth_login_token = "" And oauth_user_name = "" Then
                    return_agent_dataset = PdO.getBelmeMexLogonSiteList(1008, tboxLoginName.Text, tboxPassword.Text, agent_authentication_mode)
                Else
                    return_agent_dataset = PdO.getBelmeMexLogonSiteList(1008, oauth_user_name, oauth_login_token, agent_authentication_mode)
                End If

            Case 1 ' we are trying to login as manager

                If (_appMode = AppMode.FieldAnalyst) Then   ' we are trying to login as manager

                    Dim sites_dataset As DataSet = PdO.getSitesList
                    For Each site_datarow As DataRow In sites_dataset.Tables("site").Rows

                        If site_datarow("lc_virtual_sg").ToString IsNot DBNull.Value.ToString Then

                            _isNewEnterprise = False
                            return_agent_dataset = PdO.getBelmeMexLogonSiteList(1008, tboxLoginName.Text, tboxPassword.Text, agent_authentication_mode, , , 1)
                            Exit For

                        End If

                    Next

                Else

                    MessageBox.Show(MultiLang.Translate("Login Failed!  Must have desktop version to manage accounts."), MultiLang.Translate("Login Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    _isLoginOk = False
                    Return False

                End If

        End Select


        Return True

    End Function

    ''' <summary>
    ''' data_value may be a byte column or text; byte columns go through the ASCII reader, text is
    ''' parsed directly. The first login_method row's authentication_mode is returned. A missing
    ''' table, missing row or any error gives 0.
    ''' </summary>
    Private Function getServerLoginAuthenticationMode(ByVal db_info_dataset As DataSet) As Integer

        Dim server_authentication_mode As Integer = 0

        Try

            Dim ds As New Data.DataSet
            If db_info_dataset.Tables(0).Columns("data_value").DataType.FullName = "System.Byte[]" Then
                ds = readDBInfoAsciiDataValue(db_info_dataset)
            Else
                ds.ReadXml(New StringReader(db_info_dataset.Tables(0).Rows(0).Item("data_value").ToString))
            End If

            If ds.Tables.Contains("login_method") Then

                If ds.Tables("login_method").Rows.Count > 0 Then
                    server_authentication_mode = CInt(ds.Tables("login_method").Rows(0).Item("authentication_mode"))
                End If
            End If
        Catch ex As Exception

        End Try

        Return server_authentication_mode

    End Function
    ''' <summary>
    ''' Uses PdO's current token, so it must run after the connection login has set it.
    ''' </summary>
    Private Sub setGlobalDBInfoDataSet()

        _dbInfoDS = PdO.getDBInfo()

    End Sub

    ''' <summary>
    ''' Checks the logon dataset, the account status, the role and the enterprise, in that order. It
    ''' then records the agent on the active selection and, for self-created name-and-password
    ''' agents, runs the password routine. Each refusal shows a message, sets _isLoginOk False and
    ''' returns False. A missing server key also cancels the whole application.
    ''' </summary>
    Private Function validateAndSetAgentLoginInfomation(ByVal ui_start_mode As Integer, ByRef agent_logon_dataset As DataSet, ByRef return_agent_role_dataset As DataSet) As Boolean

        ' An unusable dataset and a missing on-site table both report bad credentials. A present
        ' but empty table reports that no site is assigned.
        If Not General.isValidDataset(agent_logon_dataset) Then
            MessageBox.Show(MultiLang.TranslateFormat("Login Failed! Incorrect user name or password.{0}Please try again.", Environment.NewLine), MultiLang.Translate("Login - Site Login Information Missing"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _isLoginOk = False
            Return False
        End If


        Dim agent_on_site_datatable As DataTable = agent_logon_dataset.Tables("q_belmemex_agent_on_site_list")
        If Not General.isValidDatatable(agent_on_site_datatable) Then

            MessageBox.Show(MultiLang.Translate("Login Failed! Incorrect user name or password...Please try again."), MultiLang.Translate("Login - User Information Missing"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _isLoginOk = False
            Return False

        ElseIf agent_logon_dataset.Tables("q_belmemex_agent_on_site_list").Rows.Count = 0 Then

            MessageBox.Show(MultiLang.Translate("This user is not assigned to any site. Please assign a site in Account Manager then try again"), MultiLang.Translate("Login - No Sites Assigned"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _isLoginOk = False
            Return False

        End If
        Dim belmemex_agent_ds As DataSet = Nothing
        ' Agent status and role checks run only when the on-site list has no agent_id column and
        ' the mode is not Local. Otherwise belmemex_agent_ds and the role dataset stay Nothing.
        If Not agent_logon_dataset.Tables("q_belmemex_agent_on_site_list").Columns.Contains("agent_id") And
            Not _appMode = AppMode.Local Then
            Dim belmemex_agent As DataSet = Nothing
            ' Role type code "4" is refused with the integrated-account message.
            return_agent_role_dataset = PdO.getAgentRoleList("", agent_logon_dataset.Tables("q_belmemex_agent_on_site_list").Rows(0).Item("agent_uuid").ToString)
            If return_agent_role_dataset.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_type_code").ToString = "4" Then
                MessageBox.Show(MultiLang.Translate("Login Failed! Cannot Log in using an Integrated User Account."), MultiLang.Translate("Login"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _isLoginOk = False
                Return False
            End If

            belmemex_agent_ds = PdO.getAgentList(, , agent_logon_dataset.Tables("q_belmemex_agent_on_site_list").Rows(0).Item("agent_uuid").ToString)
            ' The agent row is read by uuid, with single quotes doubled inside the literal. A null
            ' status is first set to 1 and saved back, so it counts as active in the check below.
            belmemex_agent = PdO.getTableDataList("BelmeMex_agent", , "where agent_uuid='" & agent_logon_dataset.Tables("q_belmemex_agent_on_site_list").Rows(0).Item("agent_uuid").ToString.Replace("'", "''") & "'")
            belmemex_agent.Tables(0).TableName = "q_belmemex_belmemex_agent"
            belmemex_agent.AcceptChanges()
            If belmemex_agent.Tables("q_belmemex_belmemex_agent").Rows(0).Item("status") Is DBNull.Value Then
                belmemex_agent.Tables("q_belmemex_belmemex_agent").Rows(0).Item("status") = 1
                PdO.editBelmeMexAgent(belmemex_agent)
            End If
            ' In this branch the mode is never Local, so login is refused when either the agent
            ' list's lc_status or the agent row's status differs from 1.
            If belmemex_agent_ds.Tables("q_belmemex_agent_list").Rows(0).Item("lc_status") <> 1 And _appMode <> AppMode.Local Or belmemex_agent.Tables("q_belmemex_belmemex_agent").Rows(0).Item("status") <> 1 Then

                MessageBox.Show(MultiLang.Translate("Login Failed!... Account is inactive...Please contact your system administrator."), MultiLang.Translate("Login"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _isLoginOk = False
                Return False


            End If
        End If
        ' Network agent logins compare the DB info enterprise ID with the licence's. On a mismatch
        ' outside practice mode only role code 3 may log in. A DB info without an enterprise table
        ' cancels the login and closes the main application.
        If ui_start_mode = 0 And UI.isNetworkAppMode Then
            If _dbInfoDS IsNot Nothing Then
                Dim db_ds As DataSet = readDBInfoAsciiDataValue(_dbInfoDS)
                If db_ds.Tables.Contains("enterprise") Then
                    Dim dbID As String = db_ds.Tables("enterprise").Rows(0).Item("id")
                    If UI.licensing.EnterpriseID <> dbID Then
                        If UI.activeSelection.isPractice = 0 Then
                            If return_agent_role_dataset.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_type_code") <> 3 Then
                                MessageBox.Show(MultiLang.Translate("Must login to this enterprise with a guest account."), MultiLang.Translate("Login Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                _isLoginOk = False
                                Return False
                            End If
                        End If

                    End If
                Else
                    MessageBox.Show(MultiLang.Translate("Server key has not been entered."), MultiLang.Translate("Enterprise Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    UI.CancelFromLogin = True
                    UI.CloseMainApp()
                    Return False
                End If
            End If
        ElseIf ui_start_mode = 1 Then  ' we are trying to login as manager
            ' Manager logins need role type 0 or 1, role db id 0 and the specific role db site in
            ' the code; everyone else is refused. Then the database must have an enterprise ID,
            ' and a different one from the licence's is allowed only for role code 3.
            If Not ((return_agent_role_dataset.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_type_code") = 0 Or
                return_agent_role_dataset.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_type_code") = 1) And
                    return_agent_role_dataset.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_db_id") = 0 And
               return_agent_role_dataset.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_db_site") = "000003F0066FD34F") Then
                'not (global IT or Service Technician) and not local tablet user
                MessageBox.Show(MultiLang.Translate("Not authorized to manage MCEGold."), MultiLang.Translate("Login Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _isLoginOk = False
                Return False
            End If

            If _dbInfoDS IsNot Nothing Then

                Dim db_ds As DataSet = readDBInfoAsciiDataValue(_dbInfoDS)
                If db_ds.Tables.Contains("enterprise") Then
                    Dim dbID As String = db_ds.Tables("enterprise").Rows(0).Item("id")
                    If dbID = "" Then
                        MessageBox.Show(MultiLang.Translate("There is no Enterprise Server Key assigned to this database."), MultiLang.Translate("Enterprise Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        _isLoginOk = False
                        Return False
                    End If
                    If UI.licensing.EnterpriseID <> dbID Then
                        If return_agent_role_dataset.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_type_code") <> 3 Then
                            MessageBox.Show(MultiLang.Translate("Login Failed!  Must belong to the same enterprise to manage accounts."), MultiLang.Translate("Login Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            _isLoginOk = False
                            Return False
                        End If
                    End If
                Else
                    MessageBox.Show(MultiLang.Translate("Server key has not been entered."), MultiLang.Translate("Enterprise Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    UI.CancelFromLogin = True
                    UI.CloseMainApp()
                    Return False
                End If


            End If
        End If

        ' The full logon list is kept on the active selection. Without an agent_id column, the
        ' agent's uuid and site come from its first row and the name from the text box.
        UI.activeSelection.belmemexLogonSiteList = agent_logon_dataset

        If Not agent_logon_dataset.Tables("q_belmemex_agent_on_site_list").Columns.Contains("agent_id") Then
            UI.activeSelection.Agent.agent_uuid = agent_logon_dataset.Tables("q_belmemex_agent_on_site_list").Rows(0).Item("agent_uuid").ToString
            UI.activeSelection.Agent.agent_org_site = agent_logon_dataset.Tables("q_belmemex_agent_on_site_list").Rows(0).Item("org_agent_site")
            UI.activeSelection.Agent.agent_name = tboxLoginName.Text
        End If
        ' Both flags are set before the password routine. That routine can only turn _isLoginOk
        ' back to False through its ByRef argument.
        _loginStatusIsOk = True
        _isLoginOk = True

        If Not agent_logon_dataset.Tables("q_belmemex_agent_on_site_list").Columns.Contains("agent_id") Then

            If Not _appMode = AppMode.Local Then

                Dim selected_login_item_tag As String = cboAuthenticationMode.SelectedItem.Tag
                ' The password rules apply only to agents with agent_creation_orig "0" who chose
                ' name and password (tag "0"). The routine's verdict becomes the result.
                If agent_logon_dataset.Tables("q_belmemex_agent_on_site_list").Rows(0).Item("agent_creation_orig") = "0" And selected_login_item_tag = "0" Then

                    getPasswordRequirements(_dbInfoDS)
                    checkPasswordRoutine(_isLoginOk, tboxPassword.Text.Trim, UI.activeSelection.Agent.agent_org_site, UI.activeSelection.Agent.agent_uuid, belmemex_agent_ds)

                    Return _isLoginOk
                End If

            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Encodes the first row's data_value as ASCII bytes and parses the XML from a memory stream
    ''' rewound to the start. Non-ASCII characters become '?' on the way.
    ''' </summary>
    Private Function readDBInfoAsciiDataValue(ByVal db_info_dataset As DataSet) As DataSet
        Dim s As New MemoryStream
        Dim bw As New BinaryWriter(s)
        Dim b As Byte()
        Dim db_info_interpreted_ds As New DataSet


        b = Encoding.ASCII.GetBytes(db_info_dataset.Tables(0).Rows(0).Item("data_value"))
        s.Write(b, 0, b.Length)
        s.Position = 0
        db_info_interpreted_ds.ReadXml(s)

        Return db_info_interpreted_ds

    End Function

    ''' <summary>
    ''' Builds the application's version number by joining its dotted parts into digits. It refuses
    ''' connected databases below the minimum supported version, then compares the database versions
    ''' per mode. Accepting sets both status flags. Refusing shows a message and returns False,
    ''' except Local mode's older database, which asks whether to update.
    ''' </summary>
    Private Function doesConnectedDatabaseMatchActiveSelectionVersion() As Boolean
        Dim ft_db_version As Integer = 0
        Dim mcegold_db_version_to_compare As Integer = 0
        Dim net_db_version As Integer = 0

        Dim title As String = MultiLang.Translate("Incompatible Database Version")

        Dim active_vers As String() = UI.activeSelection.DBVersion.ToString.Split(".")
        Dim active_vers_idx As Integer
        ' For example, "4.12.3" builds "04" = 4, then "412" = 412, then "4123" = 4123. The
        ' connected database version is compared against that number.
        For active_vers_idx = 0 To active_vers.Length - 1 ' Compare each sub section
            mcegold_db_version_to_compare = CInt(mcegold_db_version_to_compare & active_vers(active_vers_idx))
        Next

        'load current database version
        Dim connected_db_version_as_int As Integer = LocalDB.GetDBVersionFromDBAsInt(PdO)
        Dim connected_db_version As String = connected_db_version_as_int
        'If the connected database version is less then the active selection min req then exit
        If connected_db_version < UI.activeSelection.MinimumSupportedDBVersion Then
            MessageBox.Show(MultiLang.TranslateFormat("The local Database is not supported by this update.{0}{0}Please contact your system administrator.", Environment.NewLine),
                        title,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
            Return False
        End If

        Select Case _appMode
            Case AppMode.Local, AppMode.FieldTester
                ft_db_version = connected_db_version

            ' HandHeldNetwork also reads the local tester database when it is attached. A local
            ' version of -1 disables data sync but still accepts the login at once. When nothing
            ' is attached, the local version counts as 0 and _localPDO is dropped.
            Case AppMode.HandHeldNetwork
                net_db_version = connected_db_version
                If isFTLocalDBAttached(True) Then
                    ft_db_version = LocalDB.GetDBVersionFromDBAsInt(_localPDO)
                    If ft_db_version = -1 Then
                        _sConnectTokenDataSync = Nothing
                        _localPDO = Nothing

                        MessageBox.Show(MultiLang.TranslateFormat("The local database could not be connected to.{0}{0}Datasync will not be available.{0}{0}Please contact your BelmeMex Technical support.",
                            Environment.NewLine),
                            title,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
                        _loginStatusIsOk = True
                        _isLoginOk = True
                        Return True
                    End If
                Else
                    ft_db_version = 0
                    _localPDO = Nothing
                End If

            Case AppMode.FieldAnalyst
                net_db_version = connected_db_version

            Case AppMode.HandHeldLocal
                net_db_version = connected_db_version
                ft_db_version = 0
        End Select

        Debug.WriteLine("MCEGold DBVerion = " & mcegold_db_version_to_compare & " ; Network DB Version = " & net_db_version & " ; Local DB Version = " & ft_db_version)

        title = MultiLang.Translate("Incompatible Database Version")

        ' A FieldTester database must match exactly; any difference refuses the login.
        If _appMode = AppMode.FieldTester Then

            If ft_db_version - mcegold_db_version_to_compare <> 0 Then
                MessageBox.Show(MultiLang.Translate("The attached Field Tester Database does not match this version of MCEGold."), _
                 title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
        End If

        If UI.isNetworkAppMode Then
            If _appMode = AppMode.HandHeldNetwork Then

                ' The network database must equal the application version before it is compared
                ' with the local one.
                Select Case net_db_version - mcegold_db_version_to_compare

                    Case Is < 0 'NETWORK DB IS OLDER THAN CURRENT MCEGOLD

                        MessageBox.Show(MultiLang.TranslateFormat("The network database you are attempting to connect to is an older version than the current MCEGold installed.{0}{0}Please contact your system administrator.", Environment.NewLine), _
                                        title, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Information)
                        Return False

                    Case Is > 0 'NETWORK DB IS NEWER THAN CURRENT MCEGOLD

                        MessageBox.Show(MultiLang.TranslateFormat("The network database you are attempting to connect to is a newer version than the current MCEGold installed.{0}{0}Please contact your system administrator.", Environment.NewLine), _
                                        title, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Information)
                        Return False

                    Case 0 'NETWORK DB IS THE SAME VERSION AS CURRENT MCEGOLD

                End Select

                ' An attached local database newer than the network one is refused, and equal
                ' versions set both flags. With no local database attached the local version is 0,
                ' so the positive branch is taken.
                Select Case net_db_version - ft_db_version
                    '' COMPARE NETWORK DB VS. LOCAL DB
                    Case Is < 0 ' Network is OLDER then Field Tester

                        '::NETWORK DB IS 'OLDER THAN FIELD TESTER
                        MessageBox.Show(MultiLang.TranslateFormat("The database you are attempting to connect to is an older version than your current local database.{0}{0}Please contact your system administrator.", Environment.NewLine), _
                                        title, _
                                                        MessageBoxButtons.OK, _
                                                        MessageBoxIcon.Information)
                        Return False

                    Case Is > 0 ' Network is NEWER then Field Tester

                        If net_db_version - mcegold_db_version_to_compare > 0 Then

                            If net_db_version - mcegold_db_version_to_compare < 0 Then

                                '::NETWORK DB IS OLDER than the intended field tester version - user needs to upgrade his field tester first.

                                MessageBox.Show(MultiLang.TranslateFormat("The network database you are attempting to connect to is a older version than your intended local database.{0}{0}Please contact your BelmeMex Technical support.", Environment.NewLine), _
                                                           title, _
                                                           MessageBoxButtons.OK, _
                                                           MessageBoxIcon.Information)
                                Return False

                            Else

                                MessageBox.Show(MultiLang.TranslateFormat("The network database you are attempting to connect to is a newer version than your local database.{0}{0}MCEGold cannot update the local database to the version of the network database.{0}{0}Please contact your BelmeMex Technical support.", Environment.NewLine), _
                                                           title, _
                                                           MessageBoxButtons.OK, _
                                                           MessageBoxIcon.Information)
                                Return False

                            End If
                        Else
                            _loginStatusIsOk = True
                        End If

                    Case 0
                        _loginStatusIsOk = True
                        _isLoginOk = True

                End Select
            Else
                ' Other network modes need the network database to equal the application version
                ' exactly. For example, 4123 against 4122 is refused as newer.
                Select Case net_db_version - mcegold_db_version_to_compare

                    Case Is < 0 ' DB IS OLDER THAN CURRENT MCEGOLD

                        MessageBox.Show(MultiLang.TranslateFormat("The database you are attempting to connect to is an older version than the current MCEGold installed.{0}{0}Please contact your system administrator.", Environment.NewLine), _
                                        title, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Information)
                        Return False

                    Case Is > 0 ' DB IS NEWER THAN CURRENT MCEGOLD

                        MessageBox.Show(MultiLang.TranslateFormat("The database you are attempting to connect to is a newer version than the current MCEGold installed.{0}{0}Please contact your system administrator.", Environment.NewLine), _
                                        title, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Information)
                        Return False

                    Case 0 ' DB = CURRENT MCEGOLD

                        _loginStatusIsOk = True
                        _isLoginOk = True

                End Select
            End If

        ElseIf _appMode = AppMode.Local Then

            ' An older Local database asks whether to update. This method only records a Yes by
            ' setting both flags and does not run the update. A newer one is refused. Equal
            ' versions leave the flags untouched and fall through to True.
            Select Case ft_db_version - mcegold_db_version_to_compare

                Case Is < 0 'LOCAL DB IS OLDER THAN CURRENT MCEGOLD

                    If MessageBox.Show(MultiLang.TranslateFormat("The local database you are attempting to connect to is an older version than the current MCEGold installed.{0}" &
                        "A database update is required to run this database on this version of MCEGold.{0}" &
                        "Running the update will make the database incompatible with older versions of MCEGold.{0}{0}Do you wish to run this update?", Environment.NewLine), _
                                    title, _
                                    MessageBoxButtons.YesNo, _
                                    MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then

                        Return False

                    Else
                        _loginStatusIsOk = True
                        _isLoginOk = True
                    End If

                Case Is > 0 ' LOCAL DB IS NEWER THAN CURRENT MCEGOLD

                    MessageBox.Show(MultiLang.TranslateFormat("The database you are attempting to connect to is a newer version than the current MCEGold installed.{0}{0}MCEGold cannot access this database version.", Environment.NewLine), _
                                    title, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                    Return False


            End Select

        End If

        Return True
    End Function

    ' returns whether the person agent has already logged on
    ' the version for the webservices uses logon
    Private Function isAgentLoginInUse(ByVal agent_uuid As String) As Boolean
        ' Any agent info row for the uuid counts as logged on. A query error counts as not in use,
        ' and development mode always reports not in use.
        Dim is_in_use As Boolean = False

        Try
            Dim ds As DataSet = PdO.getAgentInfoList(, agent_uuid)

            If ds.Tables(0).Rows.Count > 0 Then
                is_in_use = True
            Else
                is_in_use = False
            End If

            Debug.WriteLine(String.Format("isAgentLoginInUse: {0}. Rows returned: {1}", is_in_use, ds.Tables(0).Rows.Count))

        Catch ex As Exception
            Debug.DisplayError(ex, "Failed when checking if user was already logged in")
            is_in_use = False
        End Try

        If References.UI.developmentmode Then
            Debug.WriteLine("Since in DEV mode, skipping login check. Actual value: " & is_in_use)
            is_in_use = False
        End If

        Return is_in_use

    End Function

    Private Function isNetworkTesterInUse(ByVal logon_site_code As String) As Boolean
        Dim is_in_use As Boolean = False

        Try
            ' Fetches every agent info row and counts the tester as in use when any row carries
            ' its site code. Errors count as not in use.
            Dim ds As DataSet = PdO.getAgentInfoList()

            If ds.Tables(0).Select("site_code='" & logon_site_code & "'").Length > 0 Then
                is_in_use = True
            Else
                is_in_use = False
            End If

            Debug.WriteLine(String.Format("isNetworkTesterInUse: {0}. Rows returned: {1}", is_in_use, ds.Tables(0).Rows.Count))

        Catch ex As Exception
            Debug.DisplayError(ex, "Failed when checking if tester was already logged in")
            is_in_use = False
        End Try

        Return is_in_use

    End Function

#End Region

#End Region

#Region "Display Mode"
    ''' <summary>
    ''' Follows cboxDisplayMode; the login-mode change handler resets it to the normal display mode.
    ''' </summary>
    Private _selectedDisplayMode As Integer = (NORMALDISPLAYMODE)
    Public ReadOnly Property DisplayModeSelected() As Integer
        Get
            Return _selectedDisplayMode
        End Get

    End Property


#End Region

#Region "Routines"
    ''' <summary>
    ''' Closes with loginStatusIsOk False, the value that tells the caller the dialog was cancelled.
    ''' </summary>
    Private Sub theCancelButton()
        _isLoginOk = True
        _loginStatusIsOk = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Tests the selected network token and, when it connects, makes it the token PdO uses.
    ''' _isLoginOk holds the connection result.
    ''' </summary>
    Private Function LoginAsStationTester() As Boolean
        _isLoginOk = CanConnectToNetwork()
        If _isLoginOk Then
            'change connection token to other guy
            SetConnectionToNetwork()
            Return True
        Else
            Return False
        End If

    End Function
#End Region

    ''' <summary>
    ''' Each Display helper toggles a label and its control together, so the two stay in step.
    ''' </summary>
    Public Sub DisplayAuthenticationMode(ByVal display As Boolean)
        authModeLabel.Visible = display
        cboAuthenticationMode.Visible = display
    End Sub
    Public Sub DisplayLoginName(ByVal display As Boolean)
        lblLoginName.Visible = display
        tboxLoginName.Visible = display
    End Sub
    Public Sub DisplayPasswordBox(ByVal display As Boolean)
        lblPassword.Visible = display
        tboxPassword.Visible = display
    End Sub
    ''' <summary>
    ''' With display True, the site row is shown and the local SQL server is tested. A failed
    ''' connection hides the OK and attach buttons, which keeps the user from going on. When the
    ''' database is attached, the name of a valid site is looked up. A database without valid sites
    ''' is detached. Exceptions are only logged.
    ''' </summary>
    Public Sub DisplaySite(ByVal display As Boolean)
        If display Then
            Try
                Dim site_ds As DataSet
                tboxSiteName.Text = ""
                lblSite.Visible = True
                tboxSiteName.Visible = True
                btnAttachDifferentDB.Visible = True

                'Check to see if database is attached
                Dim local_db_interface As New util.SQLSMO_Interface
                Dim returnMessage As String = ""
                local_db_interface.initialize(_localConnection, False, returnMessage)
                ' Only "login failed" and "failed to connect to server" get a specific text. Any
                ' other failure shows an empty message.
                If returnMessage.ToLower.Contains("failed") Then
                    _isLoginOk = False
                    Dim handleMessage As String = ""
                    'check the error message 
                    If returnMessage.ToLower.Contains("login failed") Then
                        handleMessage = MultiLang.TranslateFormat("Failed to connect to local SQL server. INCORRECT LOGIN PASSWORD.{0}Please run the MCEGold Utility and make changes to the Local Server Information.{0}{0}If further assistance is needed please contact BelmeMex Tech Support.",
                                                                  Environment.NewLine)
                    ElseIf returnMessage.ToLower.Contains("failed to connect to server") Then
                        handleMessage = MultiLang.TranslateFormat("Failed to connect to local SQL server.{0}Please ensure that the local server is running.{0}{0}If further assistance is needed please contact BelmeMex Tech Support.",
                                                                  Environment.NewLine)
                    End If

                    MessageBox.Show(handleMessage,
                                    MultiLang.Translate("Local Connection Error"), MessageBoxButtons.OK)
                    btnAttachDifferentDB.Visible = False
                    okButton.Visible = False
                    Exit Try
                Else
                    btnAttachDifferentDB.Visible = True
                    okButton.Visible = True
                End If
                Application.DoEvents()
                Dim exists As Boolean
                Debug.WriteLine("testing database attach status for db - " & _localConnection.Database)
                ' An unattached database ends the method here, leaving the site name blank.
                local_db_interface.IsDBAttached(_localConnection.Database, exists, False, Nothing)
                If exists = True Then
                    Debug.WriteLine("database is attached")
                Else
                    Debug.WriteLine("database is NOT attached")
                    Exit Try
                End If
                Application.DoEvents()
                'get site name
                If PdO.connecttoken Is Nothing Then
                    PdO.connecttoken = _localConnection
                End If
                site_ds = PdO.getSitesListNoUUID()
                ' Retries the site query while it returns Nothing. count runs 0 through 3, so
                ' there are at most four retries, each waiting about two seconds with DoEvents. A
                ' failed connection test ends the method.
                If site_ds Is Nothing Then
                    Dim count As Integer = 0
                    'Attempt to connect 3 times
                    While site_ds Is Nothing And count <= 3
                        Thread.Sleep(1000)
                        Application.DoEvents()
                        _isLoginOk = _localConnection.CanConnectToServer(PdO)
                        If _isLoginOk Then

                        Else
                            'DB may not be connectable
                            Exit Try
                        End If
                        Thread.Sleep(1000)
                        Application.DoEvents()
                        site_ds = PdO.getSitesList()
                        count += 1

                    End While
                End If


                ' Only rows that pass the site-code, db-site, db-id and type filter count as valid
                ' sites.
                Dim rows() As DataRow = site_ds.Tables("site").Select("(site_code <> '0000000000000000' and site_code <> '000003F0066FD34F') and (st_db_site <> '000003F0066FD34F' and st_db_id <> 0 and st_type_code <> 1)")
                If rows.Length > 0 Then
                    Dim agent_ds As New DataSet

                    agent_ds = PdO.getAgentOnSiteList()
                    ' The shown site is the first valid site that has an agent assigned. Without
                    ' an agent list, it is simply the first valid site.
                    If agent_ds Is Nothing Then
                        tboxSiteName.Text = rows(0).Item("user_tag_ident")
                    Else
                        For Each site_row As DataRow In rows
                            Dim rowsArray() As DataRow = agent_ds.Tables(0).Select("site_code = '" & site_row.Item("site_code") & "'")
                            If rowsArray.Length > 0 Then
                                tboxSiteName.Text = site_row.Item("user_tag_ident")
                                Exit For
                            End If
                        Next

                    End If
                Else
                    MessageBox.Show(MultiLang.TranslateFormat("The attached database does not have any valid sites connected to it.{0}Please ensure that this is not a default database.{0}For further assistance please contact BelmeMex Technical support.{0}The database will be detached.",
                                                                  Environment.NewLine), MultiLang.Translate("Missing Valid Sites"), MessageBoxButtons.OK)
                    If local_db_interface.detachDB(_localConnection.Database, True) Then
                        MessageBox.Show(MultiLang.Translate("The attached database was detached successfully."), MultiLang.Translate("Detach Successful"), MessageBoxButtons.OK)
                    End If

                End If

                lblSite.Visible = True
                tboxSiteName.Visible = True
                btnAttachDifferentDB.Visible = True
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        Else
            lblSite.Visible = False
            tboxSiteName.Visible = False
            btnAttachDifferentDB.Visible = False
        End If
    End Sub
    Public Sub DisplayServer(ByVal display As Boolean)
        lblServer.Visible = display
        cboxServer.Visible = display
    End Sub
    Public Sub DisplayLoginMode(ByVal display As Boolean)
        lblLoginMode.Visible = display
        cboxLoginMode.Visible = display
    End Sub
    ''' <summary>
    ''' The testing-mode row is shown only when validation is active.
    ''' </summary>
    Public Sub DisplayTestingMode()
        Dim littleBit As Boolean = UI.ActiveSelection.isValidation
        lblTestingMode.Visible = littleBit
        cboxTestingMode.Visible = littleBit
        If littleBit Then
            'nothing
        End If
    End Sub
    Public Sub DisplayLanguageSelection(ByVal display As Boolean)
        cboxLanguageSelection.Visible = display
        lblLanguageSelection.Visible = display
    End Sub
    Public Sub DisplayDisplayMode(ByVal display As Boolean)
        lblDisplayMode.Visible = display
        cboxDisplayMode.Visible = display
    End Sub
    Public Sub DisplayAnalystMode(ByVal display As Boolean)
        lblAnalystDisplayMode.Visible = display
        cboxAnalystDisplayMode.Visible = display
    End Sub

    ''' <summary>
    ''' Lets the user pick an .mdf file, starting from the DBC file's database folder. LocalDB
    ''' attaches it through the current query token. A detach clears the site name, and a successful
    ''' attach refreshes it through DisplaySite. The cursor is reset whatever happens.
    ''' </summary>
    Private Sub AttachDifferentDatabase()
        Dim dialog_filter As String = "Database files (*.mdf)|*.mdf"
        Try
            Dim ofd As New OpenFileDialog
            With ofd
                .InitialDirectory = _dbcfile.GetInitialDatabaseDirectory
                .Title = MultiLang.Translate("Please Select The Database .MDF File")
                .Filter = dialog_filter
                .CheckFileExists = True
                .Multiselect = False
            End With

            If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Debug.WriteLine("file picked - " & ofd.FileName)
                If Not ofd.FileName.Trim = "" Then
                    Dim wasDetached As Boolean = False
                    Dim wasAttached As Boolean = False
                    Debug.WriteLine("conn - " & _sConnectTokenHolder.GetSqlAuthenticationConnectionString)
                    LocalDB.AttachDifferentDatabase(_sConnectTokenHolder, ofd.FileName, wasDetached, wasAttached)
                    Debug.WriteLine("detached - " & wasDetached)
                    If wasDetached Then
                        tboxSiteName.Text = ""
                    End If
                    Debug.WriteLine("attached - " & wasAttached)
                    If wasAttached Then
                        DisplaySite(True)
                    End If
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Function getSetupISNPath() As String

        Dim setup_isn As String = IO.Path.Combine(UI.ActiveSelection.BasePath, "utility")
        If UI.developmentmode Then
            setup_isn = IO.Path.Combine(setup_isn, "bin")
        End If

        setup_isn = IO.Path.Combine(setup_isn, "setup.isn")
        Return setup_isn

    End Function

    Private Sub loadActiveSelectionDBVersion()
        'get the full version from the isn bin
        Dim setup__isn_full_path As String = getSetupISNPath()

        ' The current DBVersion is passed in and replaced by the version read from setup.isn. The
        ' minimum supported version is then derived from the same file.
        UI.ActiveSelection.DBVersion = LocalDB.GetDBVersionFromISNFile(UI.activeselection.DBVersion, setup__isn_full_path, UI.DevelopmentMode)
        UI.ActiveSelection.MinimumSupportedDBVersion = LocalDB.GetUnsupportedDBUpdates(UI.ActiveSelection, setup__isn_full_path, True)

    End Sub

    Private Sub loadMinimumSupportedMCEGoldVersion()
        Dim setup_isn_path As String = getSetupISNPath()

        UI.ActiveSelection.MinimumSupportedMCEGoldVersion = LocalDB.getMinimumSupportedMCEGoldVersionFromISNFile(setup_isn_path)

    End Sub


    Private Sub loadRequiredServerVersion()

        Dim setup_isn_path As String = getSetupISNPath()
        UI.ActiveSelection.RequiredServerVersion = LocalDB.getRequiredServerVersionFromISNFile(setup_isn_path)

    End Sub

    ''' <summary>
    ''' Compares the server's reported version with the required one using System.Version. Lower or
    ''' higher sets "-3" or "-4", and any parse or call failure sets "-5". True is returned only
    ''' when the two are equal. For example, "2.1" and "2.1.0" are not equal, because the missing
    ''' build part counts as lower.
    ''' </summary>
    Private Function isMCEGoldMinReqVerSameAsMCEGoldServerVersion(ByRef error_message_string As String) As Boolean

        Dim isCorrectMCEGoldVersion As Boolean = False

        Try
            Debug.WriteLine("checking MEGold Server Versions")

            'Make sure that MCEGold version is the same as 
            'the Server version
            'load required version
            loadRequiredServerVersion()
            'load mcegold version
            Dim server_mcegold_version As String = ""
            PdO.getWebServicesMCEGoldVersion(server_mcegold_version)
            Debug.WriteLine("serverMCEGoldVersion = " & server_mcegold_version)

            Dim serverVersion As New System.Version(server_mcegold_version)
            Dim minReqVersion As New System.Version(UI.activeSelection.RequiredServerVersion)

            Debug.WriteLine("MCEGoldVersion = " & UI.activeSelection.RequiredServerVersion)

            If minReqVersion < serverVersion Then
                error_message_string = "-3"
            ElseIf minReqVersion > serverVersion Then
                error_message_string = "-4"
            End If
            isCorrectMCEGoldVersion = serverVersion = minReqVersion

        Catch ex As Exception
            error_message_string = "-5"
            Debug.DisplayError(ex, "MIN req comparison")
        End Try

        Return isCorrectMCEGoldVersion

    End Function

    ''' <summary>
    ''' The chosen mode is stored and also written to LastLoginAnalystDisplayMode.
    ''' PopulateDisplayModes reads that setting to pick the initial item.
    ''' </summary>
    Private Sub cboxAnalystDisplayMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboxAnalystDisplayMode.SelectedIndexChanged
        Dim selected_display_mode As util.GuiItem = cboxAnalystDisplayMode.SelectedItem
        _selectedUserDisplayMode = CType(selected_display_mode.Tag, BelmemexDisplayMode)

        My.Settings.LastLoginAnalystDisplayMode = _selectedUserDisplayMode
    End Sub


#Region "Azure"
    ''' <summary>
    ''' Message bus settings are passed through from the DBC file unchanged.
    ''' </summary>
    Public Function getAzureBusAddress() As String
        Return _dbcfile.AzureBusAddress
    End Function

    Public Function AzureBusSenderTopic() As String
        Return _dbcfile.AzureBusSenderTopic
    End Function

    Public Function AzureBusReceiverTopic() As String

        Return _dbcfile.AzureBusReceiverTopic

    End Function
#End Region
End Class
