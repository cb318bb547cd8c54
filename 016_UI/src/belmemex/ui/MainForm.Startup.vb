Namespace belmemex.ui
Partial Public Class MainForm

    ''' <summary>
    ''' Starts the program: splash, command line, languages, registry file and components, licence
    ''' and module activation, seats, login, database checks, rights, preferences, tester, bus,
    ''' start-up components, display mode and menus, title. Load and Closing are joined last.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        MainForm = Me

        EnableVisualStyles()
        _frmSplash = New SplashScreen
        _frmSplash.Show()
        Application.DoEvents()

        _timeZone = New Global.belmemex.util.selection.TimeZone
        _dateTimeFormat = New Global.belmemex.util.selection.DateTimeFormat
        _menuItemRefArrayList = New ArrayList
        _componentRefArrayList = New List(Of ComponentRefAttributes)
        _toolBar1 = New ToolBar
        _lblStatus = New Label
        ' The shop settings of the session (station tester voltage and temperature), which the simplified test selection edits.
        _simplifiedData = New Global.belmemex.simplified.SimplifiedData

        _startMode = UIMode.MCEGold
        ParseCommandLineArgs()

        _uiAssemblyLocation = Application.StartupPath
        _UIVersion = Application.ProductVersion

        LoadAndSelectLanguages()

        ' The registry file names the components; the program cannot run without them.
        LoadRegistryFile(_startMode)
        If Not VerifyPathsExistenceInRegFile() Then
            InformUser.ProgramError(MultiLang.TranslateFormat("Unable to read the registry file {0}.", _regFileName), MultiLang.Translate("MCEGold"))
            End
        End If
        ' setup.isn is read under the base folder, which the registry file gives.
        GetMceGoldVersion(_UIVersion)
        Dim reg_memory_stream As IO.MemoryStream = getRegistryToMemoryStream(_uiAssemblyLocation, _regFileName)
        _componentArrayList = LoadComponentList(reg_memory_stream)
        reg_memory_stream.Position = 0
        Dim registry_data_set As New DataSet
        registry_data_set.ReadXml(reg_memory_stream)
        _suiteName = New RegFile(registry_data_set).SuiteName

        Dim component_initialization As New ComponentInitialization(Me)
        component_initialization.Initialize(_componentArrayList, _componentRefArrayList, _frmSplash.LabelStatus)
        _pdo = getComponentRef("PDL")

        ' Licence: MCEGold.dss (the program ends when it is missing or invalid), module activation from Req\MCEGold.cdf.
        Dim dss_memory_stream As New IO.MemoryStream
        _licensing = New Licensing(DSSFile.LoadDSSFile(dss_memory_stream, _uiAssemblyLocation))
        ' The components read the licence's tables (serial, lockout_ComponentName, emax, mce) as the selection's AppSecurity.
        activeSelection.AppSecurity = _licensing.LicenseDataset
        _isMSeries = _licensing.isMSeries
        SetSPVersion()
        SetSRVersion()
        _frmSplash.Version.Text = FormatVersionForSplash(_UIVersion, GetSpVersionFromActiveSelection(activeSelection), GetSrVersionFromActiveSelection(activeSelection))
        LoadTechComponentInfo(dss_memory_stream)
        _makComponent = New MakComponent(_uiAssemblyLocation)
        EnableComponentFeatures(dss_memory_stream)
        DisplayLicenseeAndModeType()

        _seatManagement = New SeatManagement(_pdo)

        Dim display_mode_selected As Integer
        OpenLoginScreen(display_mode_selected)
        _frmSplash.Visible = True
        Application.DoEvents()

        InitializeLocalPdo(_appmode, _localPDO)

        If RunDatabaseChecksAndUpdates(_startMode, _frmSplash.LabelStatus, _frmSplash.updateStatusLabel) = -1 Then
            End
        End If

        InitAgentRights()
        ReloadPreferences()
        _fileSaveLocation = New FileSaveLocation(_belmemexPrefs.AgentPreferences)

        If _startMode = UIMode.MCEGold Then
            InitializeTester(reg_memory_stream)
        End If

        initializeMCEGoldBus()
        InitializeStartUpComponent(reg_memory_stream)

        If Not New DisplaySuite(Me).VerifyDisplaySuite(display_mode_selected, _suiteName) Then
            End
        End If
        _openformdata = New OpenFormData(Me)
        SetupDisplayMode()

        _userWorkspace = GetUserWorkspace(activeSelection.agent.agent_uuid)
        _seatTimers = New SeatTimer(Me, _seatManagement, activeSelection)
        _seatTimers.StartSeatRenewTimers(_startMode)

        AddToollblStatus()
        AddHandler Global.belmemex.util.events.DataAccessEvents.DataRetrievalStarted, AddressOf DataRetrievalStarted_Handler
        AddHandler Global.belmemex.util.events.DataAccessEvents.DataRetrievalFinished, AddressOf DataRetrievalFinished_Handler
        AddHandler Me.Load, AddressOf MainForm_Load
        AddHandler Me.Closing, AddressOf MainForm_Closing

        SetTitleText()
        _frmSplash.Close()
    End Sub

End Class
End Namespace
