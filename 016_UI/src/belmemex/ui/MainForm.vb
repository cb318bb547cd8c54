Imports belmemex.util

Namespace belmemex.ui
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " "


''' <summary>
''' Current selection state. The hardware and practice properties below read and write straight
''' through to it.
''' </summary>
Public activeSelection As New Global.belmemex.util.selection.ActiveSelection

#End Region


#Region " -- BELMEMEX Specific member variables -- "


#Region " Member Level Local Variables "

    Private _startMode As UIMode

    Private _UIVersion As String
    Private _timeZone As Global.belmemex.util.selection.TimeZone                   ' Pertains to the timezone attribute for a form
    Private _dateTimeFormat As Global.belmemex.util.selection.DateTimeFormat
    Private _pdo As Object
    Private _localPDO As Object
    Public BUS_OBJECT As Object

    Private MCEGOLD As String

    Public m_isWebTokenValid As Boolean

    'Workflow identifier
    Private _activeFormSelectionGroupVal As String

    'Location in which the UI assembly lives
    Private _uiAssemblyLocation As String

    'Value hold whether running established a new enterprise
    Private _isNewEnterprise As Boolean

    'Indicates whether UI should start in debug mode
    Private _isDebugMode As Boolean

    'Holds a list of menu items
    Private _menuItemRefArrayList As ArrayList

    'Holds mapping between component names and assembly names
    Private _componentArrayList As List(Of ComponentAttributes)

    'Holds mapping between component name and reference objects
    Private _componentRefArrayList As List(Of ComponentRefAttributes)

    'interface for the main toolbar
    Private _toolBar1 As System.Windows.Forms.ToolBar

    'image list that holds the toolbar images
    Private _toolBarImageList As ImageList

    'Holds a boolean to tell whether or not a test is being run
    Private _testFormOpen As Boolean

    'Status label for the application
    Private _lblStatus As Label

    'Name of the executeble calling the login
    Private _suiteName As String

    'flag to determine whether to show the form or not
    Private _cancelFromLogin As Boolean

    'local ref to splash screen
    Private _frmSplash As SplashScreen

    'String containing the registry file name to load
    Private _regFileName As String

    'Simplified mode control panel reference object
    Private _simplifiedControlPanel As SimplifiedMenuController

    'Simplified mode data container
    Private _simplifiedData As Global.belmemex.simplified.SimplifiedData

    'data holder member object for open forms
    Private _openformdata As OpenFormData

    'flag to let user know we are an MS2 guy
    Private _isMSeries As Boolean

    'holds the seat renewal timer object
    Private _seatManagement As SeatManagement
    Private _seatTimers As SeatTimer

    'Container for components
    Private _components As System.ComponentModel.IContainer

#End Region

    'the preferences for the application are loaded here
    Private _belmemexPrefs As BelmemexPreferences

    'Will hold the preferences used to structure the file system
    Private _userWorkspace As DataSet

    'Holds the value for the default user save location
    Private _fileSaveLocation As FileSaveLocation

    'Holds the value for the AppMode the MCEGold is running under. (e.g. - Tester.  Technician.)
    Private _appmode As Global.belmemex.util.AppMode

    'Holds a reference to the Licensing class
    Private _licensing As Licensing

    'Holds a reference to the MakComponent class
    Private _makComponent As MakComponent

    'Determines if AnalystMode is occuring or not.  Highly restritive mode.
    Private _analystMode As Boolean
    Private _isSimplifiedMode As Boolean

    'Public member to determine if MCEGold is opened in diagnostic mode
    Private _diagnosticDataFileLocation As String

    'Will hold value that identifies when the PDO Session has timed out
    Private _isPDOSessionTimedOut As Boolean

    'Holds the oAuthData
    Private _oAuthClass As oAuthClass

    Private WithEvents MainForm As System.Windows.Forms.Form

    'The login dialog: OpenLoginScreen shows it, the start reads its choices, MainForm_Load releases it
    Private _login As LoginDialog


#End Region


#Region " -- Public Properties -- "

    ''' <summary>
    ''' Nothing until StartAnalystGUI first runs. After that the same container is reused.
    ''' </summary>
    Property SimpleContainer As MCEGoldGUI.Simplified.SimpleContainerController

    Public Property OAuthClass As oAuthClass
        Get
            Return Me._oAuthClass
        End Get
        Set(value As oAuthClass)
            _oAuthClass = value
        End Set
    End Property

    ''' <summary>
    ''' Writable public property that determines whether PDOSession has been timed out
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Returns boolean value</returns>
    ''' <remarks>Gets and sets whether the PDOSession has timed out</remarks>
    Public Property setPDOSessionTimeOUt() As Boolean
        Get
            Return Me._isPDOSessionTimedOut
        End Get
        Set(ByVal value As Boolean)
            Me._isPDOSessionTimedOut = value
        End Set
    End Property

    ''' <summary>
    ''' ReadOnly public property that returns the membervariable _belmemexPrefs
    ''' </summary>
    ''' <value></value>
    ''' <returns>A reference to the _belmemexPrefs structure in the root dir</returns>
    ''' <remarks>Returns the membervariable _belmemexPrefs by reference</remarks>
    Public ReadOnly Property getBelmeMexPrefs() As BelmemexPreferences
        Get
            Return Me._belmemexPrefs
        End Get
    End Property

    ''' <summary>
    ''' Property to determine if program is running in development debug mode.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a boolean value indicating if program is running from dev location.</returns>
    ''' <remarks>DEBUG MODE is determined by checking the bin folder.  You must specify no bin manually.</remarks>
    Public ReadOnly Property getUIAssemblyLocation() As String
        Get
            Return Me._uiAssemblyLocation
        End Get
    End Property

    Public ReadOnly Property DevelopmentMode() As Boolean
        Get
            ' A startup folder ending in "bin" counts as a build output folder. The same test
            ' elsewhere decides whether registry and config files sit directly in the UI folder or
            ' under "Req".
            If Application.StartupPath.ToLower().EndsWith("bin") Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property

    Public ReadOnly Property isDiagnosticMode() As Boolean
        Get
            ' Diagnostic mode is on while mcegold.diag exists in the UI folder, and the file is
            ' checked on every call.
            If Me.GetFileLocation("mcegold.diag", "ui") = "" Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' From the Public API (NOT Main Form) ... 
    ''' Has another object set the current diagnostic data file location
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a String</returns>
    Public Property DiagnosticDataFileLocation() As String
        Set(ByVal value As String)
            _diagnosticDataFileLocation = value
        End Set
        Get
            Return _diagnosticDataFileLocation
        End Get
    End Property


    Public ReadOnly Property UIStartMode() As UIMode
        Get
            Return _startMode
        End Get
    End Property

    ''' <summary>
    ''' Determine if Analyst Mode is being used.
    ''' Indicates highly restricted program features.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns boolean whether analyst mode is being used.</returns>
    ''' <remarks>Client expectation to have fewer features simplifies maintenance and troubleshooting for the DSS team.</remarks>
    Public ReadOnly Property AnalystMode() As Boolean
        Get
            Return _analystMode
        End Get
    End Property

    Public Property isSimplifiedMode As Boolean
        Get
            Return _isSimplifiedMode
        End Get
        Set(ByVal value As Boolean)
            _isSimplifiedMode = value
        End Set
    End Property


    Property UIVersion() As String
        Get
            Return _UIVersion
        End Get
        Set(ByVal Value As String)
            _UIVersion = Value
        End Set
    End Property

    ReadOnly Property AppMode() As Global.belmemex.util.AppMode
        Get
            Return _appmode
        End Get
    End Property
    ReadOnly Property Licensing() As Licensing
        Get
            Return _licensing
        End Get
    End Property

    Public Property DateTimeFormat() As Global.belmemex.util.selection.DateTimeFormat
        Get
            Return _dateTimeFormat
        End Get
        Set(ByVal Value As Global.belmemex.util.selection.DateTimeFormat)
            _dateTimeFormat = Value
        End Set
    End Property

    Public Property TimeZone() As Global.belmemex.util.selection.TimeZone
        Get
            Return _timeZone
        End Get
        Set(ByVal value As Global.belmemex.util.selection.TimeZone)
            _timeZone = value
        End Set
    End Property

    ''' <summary>
    ''' Readonly property to return the toolbar 
    ''' for this container
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' A ToolBar interface object from the 
    ''' windows forms toolbar object
    ''' </returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MainToolBar() As ToolBar
        Get
            Return _toolBar1
        End Get
    End Property

    ''' <summary>
    ''' Readonly property to return the StatusBar interface
    ''' for the application
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' A StatusBar interface object from the windows form
    ''' statusbar panel
    ''' </returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MainStatusBar() As StatusBar
        Get
            Return _statusBar1
        End Get
    End Property

    ''' <summary>
    ''' ReadOnly property for the Agent Preferences.
    ''' </summary>
    ''' <value>READONLY</value>
    ''' <returns>AgentPreferences</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AgentPreferences() As AgentPreferences
        Get
            Return _belmemexPrefs.AgentPreferences
        End Get
    End Property

    ''' <summary>
    ''' ReadOnly property for the System Preferences that are saved to the database.
    ''' </summary>
    ''' <value>READONLY</value>
    ''' <returns>SystemPreferences</returns>
    ''' <remarks>
    ''' First used by DetachOnShutdown class.
    ''' </remarks>
    Public ReadOnly Property SystemPreferences() As SystemPreferencesDS
        Get
            ' Nothing until preferences are loaded. ProgramClosing relies on that before running
            ' DetachOnShutdown.
            If _belmemexPrefs Is Nothing Then
                Return Nothing
            Else
                Return _belmemexPrefs.SystemPreferences
            End If
        End Get
    End Property

    ''' <summary>
    ''' Readable and writeable property to determine if login is to be canceled.
    ''' Also used to indicate if TRUE whether successful login has successfully occured.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Property CancelFromLogin() As Boolean
        Get
            Return _cancelFromLogin
        End Get
        Set(ByVal Value As Boolean)
            _cancelFromLogin = Value
        End Set
    End Property

    ''' <summary>
    ''' Expose _menuItemRefArrayList to the public
    ''' </summary>
    ''' <value></value>
    ''' <returns>An arraylist</returns>
    ''' <remarks></remarks>
    Public Property menuItemRefArrayList() As ArrayList
        Get
            Return _menuItemRefArrayList
        End Get
        Set(ByVal Value As ArrayList)
            _menuItemRefArrayList = Value
        End Set
    End Property

    'Public property for running IsPractice alogrithms
    Public Property isNewEnterprise() As Boolean
        Get
            Return _isNewEnterprise
        End Get
        Set(ByVal Value As Boolean)
            _isNewEnterprise = Value
        End Set
    End Property
    Public ReadOnly Property IsPractice() As Boolean
        Get
            ' Any nonzero isPractice counts as True.
            Return CBool(activeSelection.isPractice)
        End Get
    End Property
    'End running IsPractice alogrithms

    Public Property SimplifiedModeData() As Global.belmemex.simplified.SimplifiedData
        Get
            Return Me._simplifiedData
        End Get
        Set(ByVal value As Global.belmemex.simplified.SimplifiedData)
            Me._simplifiedData = value
        End Set
    End Property

    ''' <summary>
    ''' Not to be used as a "getting the selectionGroup".  
    ''' The PURPOSE of this property is storing the selectionGroup.
    ''' 13N
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property activeFormSelectionGroup() As String
        Set(ByVal Value As String)
            _activeFormSelectionGroupVal = Value
        End Set
        Get
            Return _activeFormSelectionGroupVal
        End Get
    End Property

    Public ReadOnly Property isMSeries As Boolean
        Get
            Return _isMSeries
        End Get
    End Property


    ReadOnly Property OpenFormData() As OpenFormData
        Get
            Return _openformdata
        End Get
    End Property


    ''' <summary>
    ''' Provides access to the Serial Number for the currently active tester.
    ''' </summary>
    Property SerialId() As String
        Get
            Return activeSelection.hardWare.SerialID
        End Get

        Set(ByVal Value As String)
            activeSelection.hardWare.SerialID = Value
        End Set

    End Property

    Property TesterFound() As Boolean

        Get
            Return activeSelection.hardWare.TesterFound
        End Get

        Set(ByVal Value As Boolean)
            activeSelection.hardWare.TesterFound = Value
        End Set

    End Property

    Property TesterMatch() As Boolean

        Get
            Return activeSelection.hardWare.TesterMatch
        End Get

        Set(ByVal Value As Boolean)
            activeSelection.hardWare.TesterMatch = Value
        End Set

    End Property

    Public ReadOnly Property returnDefaultIcon() As String
        Get
            Return System.IO.Path.Combine(_uiAssemblyLocation, "Icons", "default.ico")
        End Get
    End Property

    Property ZNumber() As String

        Get
            Return activeSelection.hardWare.ZNumber
        End Get

        Set(ByVal Value As String)
            activeSelection.hardWare.ZNumber = Value
        End Set

    End Property

#End Region

    ReadOnly Property DebugMode() As Boolean

        Get
            Return _isDebugMode
        End Get

    End Property

    ReadOnly Property SimplifiedMenuController() As SimplifiedMenuController

        Get
            ' Outside simple mode this shows an error box and returns Nothing, so callers check
            ' RunningInSimplified first.
            If RunningInSimplified() Then
                Return Me._simplifiedControlPanel
            Else
                MessageBox.Show(MultiLang.Translate("That action is only permissible when running in Simple Mode"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return Nothing
            End If
        End Get

    End Property

    ''' <summary>
    ''' Readonly property to access the locally relevant PDO
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property localPDO() As Object
        Get
            Return Me._localPDO
        End Get
    End Property

    Public ReadOnly Property MdiClientSize() As Drawing.Size
        Get
            Dim mdiRef As MdiClient = Nothing
            ' Sets the MDI background colour as a side effect. Without an MdiClient, mdiRef stays
            ' Nothing and the size read below throws.
            For Each childControl As Control In Me.Controls
                If TypeOf childControl Is MdiClient Then
                    mdiRef = childControl
                    mdiRef.BackColor = Color.PowderBlue
                    Exit For
                End If
            Next

            ' One pixel is taken off each dimension, so an 800 by 600 client area gives 799 by
            ' 599.
            Dim sizeVar As New Drawing.Size(mdiRef.ClientRectangle.Width - 1, mdiRef.ClientRectangle.Height - 1)

            Return sizeVar
        End Get
    End Property

    ''' <summary>
    ''' Looks up the agent named in the first logon-site row, then replaces the site list and agent
    ''' fields from that agent. Any failure is swallowed, and a failure part way leaves the earlier
    ''' assignments in place.
    ''' </summary>
    Private Sub setActiveSelectionAgentUUIDInfoForStandAlone()
        Try
            Dim dg As DataSet
            Dim istrAgentIDC As String = activeSelection.belmemexLogonSiteList.Tables(0).Rows(0)("agent_id").ToString
            Dim lstrAgentC As String = ""

            ' Single quotes in the id are doubled so the value stays inside the SQL string
            ' literal.
            dg = _pdo.getTableDataList("agent", , "where agent_id='" & istrAgentIDC.Replace("'", "''") & "'")
            lstrAgentC = dg.Tables(0).Rows(0)("agent_uuid").ToString

            Dim _belmemexLogonSiteList As DataSet = _pdo.getBelmeMexLogonSiteList(1008, dg.Tables(0).Rows(0)("name").ToString, "", "0")

            activeSelection.belmemexLogonSiteList = _belmemexLogonSiteList
            activeSelection.agent.agent_uuid = lstrAgentC
            activeSelection.agent.agent_org_site = dg.Tables(0).Rows(0)("org_agent_site").ToString
            activeSelection.agent.agent_name = dg.Tables(0).Rows(0)("name").ToString
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Connects the message bus component in a fixed order: InitializeBus with the address, both
    ''' topics and this agent's uuid as subscription name, then the log file, the listener, the
    ''' sender, and finally a subscription check. Every failure is caught here, so startup continues
    ''' without a working bus. BUS_OBJECT stays set even when a later step failed, and
    ''' ProgramClosing still calls CloseComponent on it.
    ''' </summary>
    Private Sub initializeMCEGoldBus()
        ' Track which step we're on so a failure message pinpoints the problem
        Dim _busStep As String = "getComponentRef"
        Dim _busAssemblyPath As String = ""

        Try
            Debug.WriteLine("loading bus")

            ' ---- Diagnostic: log the assembly folder so missing DLLs are visible ----
            _busAssemblyPath = getComponentAssemblyLocation("AzureBus")
            _busStep = "getComponentRef(AzureBus)"
            BUS_OBJECT = getComponentRef("AzureBus")

            Dim filePath As String
            Dim timeoutSetting As Integer

            ' getComponentRef returns Nothing when AzureBus is not in the component list. Throwing
            ' here names the step and the folder, instead of failing later with a late-bound call
            ' on Nothing at InitializeBus.
            If BUS_OBJECT Is Nothing Then
                Throw New Exception("getComponentRef returned Nothing — AzureBus component not loaded." & System.Environment.NewLine & "Check that busInterface is listed in mcegold.reg and the assembly exists at: " & _busAssemblyPath)
            End If

            Debug.WriteLine("Bus log filePath = " & _login.getAzureBusAddress())
            Debug.WriteLine("Bus receiver = " & _login.AzureBusReceiverTopic())
            Debug.WriteLine("Bus sender = " & _login.AzureBusSenderTopic())
            Debug.WriteLine("Bus subscription name = " & activeSelection.agent.agent_uuid)

            _busStep = "InitializeBus"
            BUS_OBJECT.InitializeBus(_login.getAzureBusAddress(), _login.AzureBusReceiverTopic(), _login.AzureBusSenderTopic(), activeSelection.agent.agent_uuid, True)

            'changed to have a location folder under BASEDIR
            filePath = AppDomain.CurrentDomain.BaseDirectory & "Logs"

            If Not IO.Directory.Exists(filePath) Then
                'Microsoft Note: for immediate children of this directory automatically created, no exception is thrown for the above statement.
                ' https://docs.microsoft.com/en-us/dotnet/api/system.io.directory.createdirectory?view=net-5.0
                IO.Directory.CreateDirectory(filePath)
            End If
            ' One log file per calendar day. ToShortDateString follows the current culture, so
            ' slashes are replaced with underscores to keep them out of the path. Cultures that
            ' use dots or dashes keep those unchanged.
            filePath = IO.Path.Combine(filePath, "ServiceLog_" & DateTime.Now.Date.ToShortDateString().Replace("/", "_") & ".txt")
            Debug.WriteLine("Bus log filePath = " & filePath)

            _busStep = "logErrors"
            BUS_OBJECT.logErrors(filePath)

            Debug.WriteLine("initializeBusListener")
            timeoutSetting = 120
            ' A busTimeout value that CInt cannot convert throws here, and the timeout falls back
            ' to 120.
            Try
                timeoutSetting = CInt(Configuration.ConfigurationManager.AppSettings.Item("busTimeout"))
            Catch ex As Exception
                timeoutSetting = 120
            End Try
            _busStep = "InitializeBusListener(timeout=" & CStr(timeoutSetting) & ")"
            BUS_OBJECT.InitializeBusListener(timeoutSetting)


            _busStep = "initializeBusSender"
            Debug.WriteLine("initializeBusSender")
            BUS_OBJECT.initializeBusSender()


            ''''''' Verify the subscription topic exists in Azure, if not it is created
            Dim blCheck As Boolean = False
            Dim strException As String = ""
            ' A failed subscription check is only recorded for the diagnostic message below. It
            ' does not count as a bus failure.
            Try
                blCheck = BUS_OBJECT.CheckIfTopicSubscriptionExists(_login.getAzureBusAddress(), _login.AzureBusReceiverTopic(), activeSelection.agent.agent_uuid)
            Catch ex As Exception
                strException = ex.Message
            End Try

            ''' Display debug status
            Dim _verifyConfigPath As String = ""
            Try
                ' Same layout rule as the registry file: a build output folder ending in "bin"
                ' holds mcegold.dbc directly, and an installed copy keeps it under "Req". The path
                ' is used only for the diagnostic message.
                If Application.StartupPath.ToLower().EndsWith("bin") Then
                    _verifyConfigPath = System.IO.Path.Combine(_uiAssemblyLocation, "mcegold.dbc")
                Else
                    _verifyConfigPath = System.IO.Path.Combine(_uiAssemblyLocation, "Req", "mcegold.dbc")
                End If
            Catch
                _verifyConfigPath = "<unable to resolve>"
            End Try

            ' The success details appear only while mcegold.diag exists in the UI folder. The
            ' exclamation icon marks a subscription that could not be verified.
            If isDiagnosticMode = True Then
                MessageBox.Show("Bus initialization completed." & System.Environment.NewLine & _
                    "Assembly: " & _busAssemblyPath & System.Environment.NewLine & _
                    "DBC File: " & _verifyConfigPath & System.Environment.NewLine & _
                    "Receiver: " & _login.AzureBusReceiverTopic() & System.Environment.NewLine & _
                    "Sender: " & _login.AzureBusSenderTopic() & System.Environment.NewLine & _
                    "Subscription: " & activeSelection.agent.agent_uuid & System.Environment.NewLine & _
                    "Subscription verified in Azure: " & blCheck.ToString() & _
                    If(strException = "", "", System.Environment.NewLine & "Verify error: " & strException), _
                    "Bus Status", MessageBoxButtons.OK, If(blCheck = False, MessageBoxIcon.Exclamation, MessageBoxIcon.Information))
            End If


        Catch ex As Exception
            ' Everything below only builds a report. Without diagnostic mode the user sees nothing
            ' beyond what Debug.DisplayError does.
            Debug.DisplayError(ex, "Bus Load Error")

            ' ---- Build a detailed failure message for the user ----
            Dim _errSb As New System.Text.StringBuilder()
            _errSb.AppendLine("=== BUS INITIALIZATION FAILED ===")
            _errSb.AppendLine()
            _errSb.AppendLine("Failed at step: " & _busStep)
            _errSb.AppendLine("Exception type: " & ex.GetType().FullName)
            _errSb.AppendLine("Message: " & ex.Message)
            _errSb.AppendLine()


            ' Walks the whole InnerException chain and numbers each level from 1, so the deepest
            ' cause is listed last.
            Dim inner As Exception = ex.InnerException
            Dim depth As Integer = 1
            While inner IsNot Nothing
                _errSb.AppendLine("--- Inner Exception " & CStr(depth) & " ---")
                _errSb.AppendLine("Type: " & inner.GetType().FullName)
                _errSb.AppendLine("Message: " & inner.Message)
                inner = inner.InnerException
                depth += 1
            End While

            ' Bus connection details (may be empty if failure was early)
            _errSb.AppendLine()
            _errSb.AppendLine("=== CONFIGURATION ===")
            ' Each configuration value is read in its own Try because _login or its getters may be
            ' what failed. One bad getter then cannot hide the others.
            Try
                _errSb.AppendLine("Bus Address: " & _login.getAzureBusAddress())
            Catch
                _errSb.AppendLine("Bus Address: <unavailable>")
            End Try
            Try
                _errSb.AppendLine("Receiver Topic: " & _login.AzureBusReceiverTopic())
            Catch
                _errSb.AppendLine("Receiver Topic: <unavailable>")
            End Try
            Try
                _errSb.AppendLine("Sender Topic: " & _login.AzureBusSenderTopic())
            Catch
                _errSb.AppendLine("Sender Topic: <unavailable>")
            End Try
            Try
                _errSb.AppendLine("Agent UUID: " & activeSelection.agent.agent_uuid)
            Catch
                _errSb.AppendLine("Agent UUID: <unavailable>")
            End Try

            ' Assembly folder info
            _errSb.AppendLine()
            _errSb.AppendLine("=== ASSEMBLY INFO ===")
            _errSb.AppendLine("Assembly folder: " & _busAssemblyPath)
            ' Only checks that each listed assembly exists and reports its size; versions are not
            ' compared. An empty or Nothing folder, which getComponentAssemblyLocation gives for
            ' an unknown component, lands in the warning branch.
            If Not String.IsNullOrEmpty(_busAssemblyPath) AndAlso IO.Directory.Exists(_busAssemblyPath) Then
                Dim requiredDlls As String() = {
                    "busInterface.dll",
                    "Microsoft.IdentityModel.Clients.ActiveDirectory.dll",
                    "Microsoft.IdentityModel.Clients.ActiveDirectory.Platform.dll",
                    "Microsoft.Azure.ServiceBus.dll",
                    "Microsoft.ServiceBus.dll",
                    "Newtonsoft.Json.dll",
                    "System.IdentityModel.Tokens.Jwt.dll"
                }
                _errSb.AppendLine("Critical DLL check:")
                For Each dll As String In requiredDlls
                    Dim _pFull As String = IO.Path.Combine(_busAssemblyPath, dll)
                    If IO.File.Exists(_pFull) Then
                        Dim _pFi As New IO.FileInfo(_pFull)
                        _errSb.AppendLine("  OK    " & dll & " (" & CStr(_pFi.Length) & " bytes)")
                    Else
                        _errSb.AppendLine("  MISSING  " & dll)
                    End If
                Next
            Else
                _errSb.AppendLine("  WARNING: Assembly folder does not exist or is empty")
            End If

            'Log stack trace for developers
            _errSb.AppendLine()
            _errSb.AppendLine("=== STACK TRACE ===")
            _errSb.AppendLine(ex.StackTrace)

            ' The failure report is shown only in diagnostic mode.
            If isDiagnosticMode = True Then
                MessageBox.Show(_errSb.ToString(), "Bus Status - ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub


    Private Function filterVersionForSplash(mcegold_version As String) As String
        Dim local_var_version As Version
        Dim local_var_version_segment_2 As String
        Dim local_var_version_segment_4 As String


        If Not Version.TryParse(mcegold_version, local_var_version) Then
            Return mcegold_version
        End If
        local_var_version_segment_2 = local_var_version.Major
        local_var_version_segment_4 = local_var_version.Minor
        Dim local_value_version_3 As String
        local_value_version_3 = CStr(local_var_version.Build)

        mcegold_version = local_var_version_segment_2 & "." & local_var_version_segment_4 & "." & local_value_version_3

        Return mcegold_version
    End Function


    Private Sub SetupDisplayMode()
        ' Both halves must hold: Tester display mode or the -analyst switch, and an app mode of
        ' Tester or Analyst. With -analyst but a MasterTechnician app mode, the full menus are
        ' built instead.
        If (_login.SelectedDisplayMode = BelmemexDisplayMode.Tester Or Me._analystMode) And (Me.GetAppMode = Global.belmemex.util.AppMode.Tester Or Me.GetAppMode = Global.belmemex.util.AppMode.Analyst) Then
            Me.IsMdiContainer = True
            Me.Text = MultiLang.Translate("MCEGold Lite")

            StartAnalystGUI()

            ' isSimplifiedMode becomes True here, while RunningInSimplified stays False because it
            ' only matches the suite name "simple". Code that needs SimplifiedMenuController has
            ' to test RunningInSimplified.
            Me._suiteName = "analyst"

            'Set simplified GUI as active
            Me.isSimplifiedMode = True

        Else
            ' Here the form becomes an MDI container only for the "simple" suite. AddForm and
            ' StartAnalystGUI switch MDI on later when they need it.
            Me.IsMdiContainer = Me.RunningInSimplified

            ConstructUIMenus()

        End If
        '------------------- END LAUNCH Analyst MGT GUI ------------------------------'

    End Sub

    ''' <summary>
    ''' Gets the version for MCEGOLD using the seutp.isn
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getMceGoldVersionFromISN() As String
        Dim dsAppInfo As New DataSet
        Dim strFileLocation As String = System.IO.Path.Combine(activeSelection.BasePath, "utility", "setup.isn")
        Dim strVersion As String = ""
        Try
            dsAppInfo = General.getEncodedXMLFileWithUnknownEncoding(strFileLocation)

            ' The version comes from the first AppInfo row, and errors are rethrown to the caller.
            strVersion = dsAppInfo.Tables("AppInfo").Rows(0).Item("version")
            Return strVersion
        Catch ee As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Parse command line arguments and save any useful information provided
    ''' </summary>
    ''' <remarks>Currently supported: -am</remarks>
    Private Sub ParseCommandLineArgs()
        ' Arguments match exactly, ignoring case, and anything else is ignored. Both switches may
        ' be given together, and a later argument never resets a mode already set.
        Try
            Debug.WriteLine("command line args -----------------")

            ' print each command line argument
            For Each commLineArg As String In My.Application.CommandLineArgs
                Debug.WriteLine(commLineArg)

                If commLineArg.ToLower.Equals("-am") Then
                    Debug.WriteLine("Setting to Account Manager mode...")
                    _startMode = UIMode.AccountManager
                End If

                If commLineArg.ToLower.Equals("-analyst") Then
                    Debug.WriteLine("Setting to analyst mode...")
                    _analystMode = True
                End If

            Next

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Handles the basic loading of menus from the registry file.
    ''' </summary>
    ''' <remarks>Supercedes piecemeal menu availability and assignment.</remarks>
    Public Sub InitializeSimplifiedMenus()

        'Setup simplified mode the simplified control panel
        Me._simplifiedControlPanel = New SimplifiedMenuController(ReferenceObjects.CreateReferenceObject(Me))


        Me._simplifiedControlPanel.LoadSimplifiedInterfaceControlPanel(Me)
    End Sub


    ''' <summary>
    ''' Control the initialization of tester (whether local, remote or network) mode settings for the app.
    ''' </summary>
    ''' <param name="registry_memory_stream"></param>
    ''' <remarks></remarks>
    Private Sub InitializeTester(ByVal registry_memory_stream As IO.MemoryStream)

        ' Just a simple timer, nothing else.
        Dim local_values_timer_stopwatch As Stopwatch

        ' ------ TESTER REQUIREMENTS ----------
        ' If user is a Tester, run extra tester-specific methods.

        local_values_timer_stopwatch = Stopwatch.StartNew

        Dim isInitializer As IModeInitializer

        ' The mode-specific initializer runs before the site records are ensured, and receives the
        ' registry stream for its own setup.
        isInitializer = TesterInitializerFactory.Create(New UiWrapper(Me))

        isInitializer.RunModeSpecificTesterInitialization(registry_memory_stream)

        local_values_timer_stopwatch.Stop()
        Debug.DisplayTimer("+--RunModeSpecificTesterInitialization", local_values_timer_stopwatch)

        local_values_timer_stopwatch = Stopwatch.StartNew

        ' Site, site-type, database and enterprise records are created only in the modes that
        ' isAppModeTester accepts.
        If Me.isAppModeTester Then
            Me.updateSiteInfoForTesters()
        End If

        local_values_timer_stopwatch.Stop()
        Debug.DisplayTimer("+--updateSiteInfoForTesters", local_values_timer_stopwatch)

        ' ------ END TESTER!!! REQUIREMENTS ----------SUB AREA
        '--------------------------------------

        Try
            ' The calibration file and the probe list share one Try. A failing calibration load
            ' skips the probe read and leaves dsServerProbes unchanged.
            ZenroLin.belmemex.ui.CalFileLoader.LoadCalFile(Me)
            activeSelection.dsServerProbes = _pdo.getTestProbeDataset()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Function GetDssSerialNumber() As Integer
        Return Me.Licensing.SerialNumber
    End Function
    'Burden of proof for any time zone specific items
    Private Sub SetTimeZoneSpecificSettings()

        ' Row 0 of each preference table is taken as the only setting. An empty table throws out
        ' of this method.
        Dim timeZoneInfo As AgentPreferences.TimezoneSelectionRow = _belmemexPrefs.AgentPreferences.TimezoneSelection(0)

        ' UseLocal is set False here. SetPdoTimeInfo below reads it together with tzName.
        _timeZone.UseLocal = False
        _timeZone.tzName = timeZoneInfo.Id

        timeZoneInfo = Nothing

        Dim dateTimeFormatInfo As AgentPreferences.SystemRow = _belmemexPrefs.AgentPreferences.System(0)

        _dateTimeFormat.UseLocal = dateTimeFormatInfo.isSystemDateTimeFormat
        ' Several patterns can be stored in one string separated by "|". For example,
        ' "dd/MM/yyyy|yyyy-MM-dd" becomes two date patterns.
        _dateTimeFormat.DatePattern = dateTimeFormatInfo.UserDefinedDateFormat.Split("|"c)
        _dateTimeFormat.TimePattern = dateTimeFormatInfo.UserDefinedTimeFormat.Split("|"c)

        dateTimeFormatInfo = Nothing

        'Push the uselocal value to the timezoneinformation
        BelmemexTimeZoneInformation.SelectedTimeZone = Global.belmemex.util.TimeZoneHelper.GetSelectedTimeZone(Me)

        ' Must stay after _timeZone and the selected timezone are set, because it reads them to
        ' give both pdo objects their timezone.
        Me.SetPdoTimeInfo()

    End Sub

    'This code was copied from VAPS and modified to fit MCEGOLD.
    Private Sub LoadAndSelectLanguages()
        Try
            ' Step 1: Tell the MultiLang class where to look for the languaged XML file
            MultiLang.LoadLanguageFile(Me._uiAssemblyLocation)

            ' Step 2: Identify the user-saved language preference (if any)
            Dim savedLanguageCode As String = My.Settings.LastSelectedLanguageCode

            ' Declare a Default Culture Info of U.S. English
            Dim targetCultureInfo As New Globalization.CultureInfo("en-US")

            ' If they have saved a language preference, override the default culture info.
            If String.IsNullOrEmpty(savedLanguageCode) = False Then

                ' A saved code that is not a valid culture name throws here and ends in the catch
                ' below, which skips initApplicationLanguage. A valid culture without an available
                ' language entry falls back to en-US.
                Dim previouslySelectedCulture As New Globalization.CultureInfo(savedLanguageCode)
                If MultiLang.AvailableCultures.ContainsKey(previouslySelectedCulture) Then
                    targetCultureInfo = previouslySelectedCulture
                End If

            End If

            ' Step 3: The MultiLang object will store away the chosen language, we can ignore the return value
            MultiLang.initApplicationLanguage(targetCultureInfo)

        Catch ex As Exception
            Debug.WriteLine("Encountered the available languages file corrupt:")
            Debug.DisplayError(ex, "")

            InformUser.ProgramError(MultiLang.Translate("Due to an operating system conflict or security changes, the available languages has been reset to default settings. If you had language packs installed, you will be required to re-install them."), MultiLang.Translate("Error"))
        End Try

    End Sub

    ''' <summary>
    ''' Finds and returns the file location in a specific component.
    ''' An Empty String is returned if the file is not found.
    ''' </summary>
    ''' <param name="file_name">Nome of file.</param>
    ''' <param name="component_name">Name of component file is contained in.</param>
    ''' <returns>String Path to the file.  An empty string if file is not found.</returns>
    ''' <remarks></remarks>
    Public Function GetFileLocation(ByVal file_name As String, Optional ByVal component_name As String = "ui") As String
        Dim file_location As String

        ' An unknown component name gives Nothing from getComponentAssemblyLocation. Path.Combine
        ' then throws ArgumentNullException instead of returning "".
        file_location = System.IO.Path.Combine(Me.getComponentAssemblyLocation(component_name), file_name)

        If System.IO.File.Exists(file_location) Then
            Return file_location
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Ensure that if the OS supports visual styles (i.e. Windows XP) they are enabled ONLY if we need to... otherwise exception is thrown.
    ''' That way, windows classic 2000 style will be rendered for 2000 machines.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableVisualStyles()
        Try
            If Me.IsVisualStylesReady Then
                Application.EnableVisualStyles()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Determines whether the current OS supports visual styles.
    ''' The major version must be > 5 for new themes to be applied.
    ''' </summary>
    ''' <returns>True if the visual styles are ready to be used... otherwise false</returns>
    ''' <remarks></remarks>
    Public Function IsVisualStylesReady() As Boolean

        Dim strOSVersion As String = Global.belmemex.util.General.getOSInformation(True, True)

        Dim version_array As String() = strOSVersion.Split("."c)
        ' Only the major number counts: "5.1" gives False and "6.1" gives True. A version string
        ' that does not start with a number throws, which EnableVisualStyles catches.
        Dim numeric_version As Integer = CInt(version_array(0))

        If (numeric_version > 5) Then
            Return True
        End If
        Return False
    End Function


    Public Sub UpdateTextStatus(ByVal text As String)
        ' Requires the splash screen to exist. Before it is created this throws.
        Me._frmSplash.LabelStatus.Text = text
    End Sub

    Private Sub LoadRegistryFile(ByVal ui_start_mode As UIMode)
        ' Any other UIMode leaves _regFileName unchanged.
        Select Case ui_start_mode
            Case UIMode.MCEGold
                Me._regFileName = "mcegold.reg"
            Case UIMode.AccountManager
                Me._regFileName = "mcegoldam.reg"
        End Select
    End Sub

    ''' <summary>
    ''' Reads the registry file and makes sure its globals basedir matches the folder above the UI
    ''' assembly, rewriting the file when it does not. It then copies basedir and the optional
    ''' calbasedir into activeSelection. Returns False only when the XML cannot be read into the
    ''' DataSet.
    ''' </summary>
    Public Function VerifyPathsExistenceInRegFile() As Boolean
        Dim ds As New DataSet
        Dim memStream As New IO.MemoryStream

        If Application.StartupPath.ToLower().EndsWith("bin") Then
            General.getEncodedXMLFile(System.IO.Path.Combine(Me._uiAssemblyLocation, Me._regFileName), memStream)
        Else
            General.getEncodedXMLFile(System.IO.Path.Combine(Me._uiAssemblyLocation, "Req", Me._regFileName), memStream)
        End If

        Try
            'imports an xml not an mcr
            ds.ReadXml(memStream)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try

        ' The base folder is the parent of the UI folder, one more level up when running from
        ' "bin": "X\App\UI" gives "X\App", and "X\Src\UI\bin" gives "X\Src". A location without
        ' any separator makes Substring throw.
        Dim baseDirectory As String = Me._uiAssemblyLocation.Substring(0, Me._uiAssemblyLocation.LastIndexOf(System.IO.Path.DirectorySeparatorChar))
        If Me._uiAssemblyLocation.ToLower.EndsWith("bin") Then
            baseDirectory = System.IO.Directory.GetParent(baseDirectory).ToString()
        End If

        'Check to see if the column exist
        If ds.Tables("globals").Columns.Contains("basedir") = False Then
            ' Adding the column first lets the comparison below read basedir from files written
            ' before that column existed. The globals table still needs at least one row.
            ds.Tables("globals").Columns.Add("basedir")
            ds.Tables("globals").AcceptChanges()
        End If

        ' The file is rewritten only when basedir is empty or differs ignoring case, so a moved
        ' installation corrects its registry file on the next start.
        If ds.Tables("globals").Rows(0).Item("basedir").ToString = "" Or ds.Tables("globals").Rows(0).Item("basedir").ToString.ToLower <> baseDirectory.ToLower Then
            ds.Tables("globals").Rows(0).Item("basedir") = baseDirectory

            ' Switched location of target reg file based on execution path.
            If Application.StartupPath.ToLower().EndsWith("bin") Then
                General.WriteEncodedXMLFile(ds.GetXml, System.IO.Path.Combine(Application.StartupPath, Me._regFileName))
            Else
                General.WriteEncodedXMLFile(ds.GetXml, System.IO.Path.Combine(Me._uiAssemblyLocation, "Req", Me._regFileName))
            End If

        End If

        'load global values
        activeSelection.BasePath = ds.Tables("globals").Rows(0).Item("basedir")

        ' calbasedir is optional. When it is absent, calPath keeps its previous value.
        If ds.Tables("globals").Columns.Contains("calbasedir") Then
            activeSelection.calPath = ds.Tables("globals").Rows(0).Item("calbasedir")
        End If

        Return True
    End Function

    Public Sub DisplayLicenseeAndModeType()
        _frmSplash.LabelLicensedTo.Text = Me._licensing.LicensedToName
        _frmSplash.LabelAppMode.Text = Me._licensing.AppModeName
        If activeSelection.appMode = Global.belmemex.util.AppMode.MasterTechnician Then
            _frmSplash.LabelModel.Text = Me._licensing.ModelName
        Else
            _frmSplash.LblModelCaption.Visible = False
        End If
        ' DoEvents repaints the splash screen while startup still runs on the UI thread.
        Application.DoEvents()
    End Sub
    'Creates the Title Banner string from the active selection
    '
    Private Function CreateTitleBannerString() As String
        Dim ValidationMod As String
        ' Web-service connections show only the service address. Direct connections show the mode
        ' text plus server:database. Any nonzero isPractice appends the translated " Validate".
        If _pdo.connectToken.IsWebServices Then
            ValidationMod = "  (" & Me.activeSelection.WSHTTPAddress & ")"
        Else
            ValidationMod = activeSelection.appModeText & "  (" & _pdo.connectToken.server & ":" & _pdo.connectToken.database & ")"
        End If

        If activeSelection.isPractice Then
            ValidationMod &= MultiLang.Translate(" Validate")
        End If

        Return ValidationMod

    End Function

    Public Sub SetTitleText(Optional ByVal text As String = Nothing)
        Dim setText As String = "MCEGold - " & CreateTitleBannerString()
        ' In VB a string compared with Nothing treats Nothing as "", so an empty text also adds
        ' nothing. Only non-empty text is appended as " - text".
        If text <> Nothing Then
            setText = String.Format("{0} - {1}", setText, text)
        End If
        Me.Text = setText
    End Sub

    Public Sub ConstructUIMenus()
        Dim uiConstruction As New UIConstruction(Me, _makComponent)
        Dim reg_file_path As String = System.IO.Path.Combine(_uiAssemblyLocation, "Req", "UIComp.xml")

        uiConstruction.BuildMenus(reg_file_path, activeSelection.appMode, _suiteName, _componentArrayList)
    End Sub

    Public Function RunningInSimplified() As Boolean

        ' _suiteName must be set before this is called, or this line throws. "simple" is matched
        ' ignoring case.
        If Me._suiteName.ToLower.Equals("simple") Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Outside simple mode this does nothing. Every added button first resets the panel to the idle
    ''' button state, the same set TestEnded applies.
    ''' </summary>
    Public Sub AddButtonToSimplePanel(ByRef button_to_add As Button, ByVal hash_code As Integer)

        Try

            'Set all the buttons to "True Hides" as the default
            If Me.RunningInSimplified Then

                'save display state before creating initial button state set.
                Dim button_state_collection As New Global.belmemex.util.SimpleControlPanelButtonsState(True)
                Dim button_state As Global.belmemex.util.SimpleControlPanelButtonsState = button_state_collection

                button_state.ComposeNote.SetValues(True, True)
                button_state.GoBack.SetValues(True, True)

                button_state.TestSelection.SetValues(False, False)
                button_state.FaultZone.SetValues(False, False)
                button_state.TestHistory.SetValues(False, False)

                button_state.MessageCenter.SetValues(True, True)


                Me.SimplifiedMenuController.SetButtonEnabledState(button_state_collection)

                Me.SimplifiedMenuController.AddButtonToPanel(button_to_add, hash_code)

            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to setup the control panel!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub HideToolBar()
        _toolBar1.Hide()
    End Sub

    Public Sub ShowToolBar()
        _toolBar1.Show()
    End Sub

    Public Sub LoadTechComponentInfo(ByRef dss_memory_stream As IO.MemoryStream)
        Dim dss_doc As New System.Xml.XmlDocument
        Dim doc_component_nodes As System.Xml.XmlNodeList
        Dim component_info_doc As String

        Dim read_node As System.Xml.XmlTextReader

        Try
            ' The stream may already have been read, so it is rewound before loading. Only the
            ' first tech_component element is used. Without one, TechComponent is left as it was.
            dss_memory_stream.Position = 0
            dss_doc.Load(dss_memory_stream)

            doc_component_nodes = dss_doc.GetElementsByTagName("tech_component")
            If doc_component_nodes.Count > 0 Then
                component_info_doc = dss_doc.GetElementsByTagName("tech_component").Item(0).OuterXml
                read_node = New System.Xml.XmlTextReader(component_info_doc, System.Xml.XmlNodeType.Document, Nothing)

                activeSelection.TechComponent.ReadXml(read_node)

                If activeSelection.TechComponent.Tables.Count > 0 Then
                    _frmSplash.SetActivatedTechLabel(activeSelection.TechComponent.Tables)
                End If

            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The enterprise id, selection and pdo references are all set before initialize, which runs
    ''' last.
    ''' </summary>
    Public Sub InitAgentRights()
        Dim __entID As Integer = Me.Licensing.EnterpriseID()
        activeSelection.agentrights.setEnterpriseId(__entID)
        activeSelection.agentrights.setActiveSelectionRef(activeSelection)
        activeSelection.agentrights.setpdoRef(_pdo)
        activeSelection.agentrights.initialize()
    End Sub

    Public Sub SetSPVersion()
        ' spVersion is replaced only when it already holds a value. A Nothing spVersion stays
        ' Nothing, and GetSpVersionFromActiveSelection treats that like "".
        If activeSelection.spVersion IsNot Nothing Then
            activeSelection.spVersion = Me.Licensing.ServicePackVersion
        End If

    End Sub
    Public Sub SetSRVersion()
        If activeSelection.srVersion IsNot Nothing Then
            activeSelection.srVersion = Me.Licensing.SpecialReleaseVersion
        End If

    End Sub
    Public Sub EnableComponentFeatures(ByRef dss_memory_stream As IO.MemoryStream)
        Dim dss_component_access As New System.Xml.XmlDocument
        Dim component_nodes As System.Xml.XmlNodeList

        Try
            dss_memory_stream.Position = 0
            dss_component_access.Load(dss_memory_stream)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Was unable to enable the modules."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' An internal licence enables every component and ignores the componentAccess list. This
        ' check follows the XML load, so an unreadable stream enables nothing even for an internal
        ' licence.
        If Me.IsInternal Then
            Me._makComponent.EnableAllComponents()
            Exit Sub
        End If

        component_nodes = dss_component_access.GetElementsByTagName("componentAccess")
        If component_nodes.Count > 0 Then

            'Do a loop and fill array with componentID irrespective of using a dataset or DOM
            Dim compAccessDS As New DataSet
            Dim compNodeTextReader As System.Xml.XmlTextReader
            Dim strNodeList As String
            Dim oneComponentNode As System.Xml.XmlNode
            Dim compAccessRow As DataRow

            ' The nodes are wrapped in one root element so DataSet.ReadXml sees a single document
            ' and puts every componentAccess into one table. A repeated componentNumber just
            ' enables the same component again.
            strNodeList = "<component_features>"

            For Each oneComponentNode In component_nodes
                strNodeList += oneComponentNode.OuterXml
            Next
            strNodeList += "</component_features>"

            compNodeTextReader = New System.Xml.XmlTextReader(strNodeList, System.Xml.XmlNodeType.Document, Nothing)
            compAccessDS.ReadXml(compNodeTextReader)

            For Each compAccessRow In compAccessDS.Tables(0).Rows
                Me._makComponent.EnableComponent(CType(compAccessRow.Item("componentNumber"), Integer))
            Next

        End If
    End Sub

    Delegate Sub updateDetailStatusLabelCallback(ByVal newString As String)

    Public Sub updateDetailStatusLabel(ByVal value As String)

        ' Calls from other threads are re-posted to the splash screen's thread with BeginInvoke,
        ' which returns without waiting for the update.
        If _frmSplash.LabelStatus.InvokeRequired = True Then
            Dim d As New updateDetailStatusLabelCallback(AddressOf updateDetailStatusLabel)
            _frmSplash.updateStatusLabel.BeginInvoke(d, New Object() {value})
        Else
            _frmSplash.updateStatusLabel.Text = value
        End If

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Runs database checks to ensure that a database is up to date.
    ''' </summary>
    ''' <param name="ui_start_mode">UIMode of the program.</param>
    ''' <param name="status_label">Optional, status label to write output to.</param>
    ''' <param name="detail_status_label">Optional, detail status label to write output to.</param>
    ''' <returns>0 if test passes, -1 on failure, -2 on failure of NULL pdo.</returns>
    ''' <remarks></remarks>
    Public Function RunDatabaseChecksAndUpdates(ByVal ui_start_mode As UIMode, _
                                                Optional ByVal status_label As Label = Nothing, _
                                                Optional ByRef detail_status_label As Label = Nothing) _
                                                As Integer

        ' If Error, set return_value to the error that occurred, return should be low value.
        'If 0 return the current version otherwise -1
        Dim db_version_info_set As New DataSet
        Dim prev_value As DataRow
        Dim pdo As Object = Nothing
        Dim connection_database As String
        Dim upgrade_db_version_valid As Boolean

        Dim return_value As Integer = 0

        'SystemPreferences Export variables
        Dim page_setup_memory_stream As IO.MemoryStream
        Dim page_setup_reader As IO.BinaryWriter

        Dim emptyByteArray() As Byte
        Dim databaseInfoDataSet As DataSet
        Dim licensedType, dataModified As String

        'This catch-all is to correct the messy database incompatibilities
        ' In some cases, the version is not readable
        Try

            ' Technician mode checks its local copy of the database, so it needs _localPDO.
            ' Without one the method returns -2 before touching any data. All other modes use the
            ' main _pdo.
            If activeSelection.appMode = Global.belmemex.util.AppMode.Technician Then
                If _localPDO Is Nothing Then
                    Return -2
                Else
                    pdo = _localPDO
                End If
            Else
                pdo = _pdo
            End If

            connection_database = pdo.connectToken.Database

            db_version_info_set = pdo.getTableDataList("db_info")

            ' Remember!  If you have received updates you cannot remove row_index 0 if it is still there!
            '  Do NOT remove the line below
            Dim db_version_info_to_delete_rows As DataRow() = db_version_info_set.Tables("db_info").Select("version_id='-1' or version_id='0'")

            ' The placeholder rows with version_id -1 or 0 are removed before the version test
            ' below reads Rows(0). Left in place, a placeholder could sit at row 0 and fail the
            ' greater-than-1001 test on a usable database. The removal only changes this in-memory
            ' DataSet, which getdbVersion replaces further down, and it is never written back.
            For Each prev_value In db_version_info_to_delete_rows
                db_version_info_set.Tables("db_info").Rows.Remove(prev_value)
                db_version_info_set.AcceptChanges()
            Next

            ' Because pre 1002 databases objects had to be in the DBO schema
            ' avoid the pre 3.1.0 db drop issue

            Dim is_fixed_db_version_valid As Boolean = False
            If db_version_info_set IsNot Nothing Then
                If db_version_info_set.Tables("db_info").Rows.Count > 0 Then
                    If db_version_info_set.Tables("db_info").Columns.Contains("version_id") Then
                        ' Only a first remaining version_id above 1001 passes: 1001 is refused and
                        ' 1002 is accepted. A db_info set without rows or without a version_id
                        ' column leaves the flag False, and the method returns -1 after the
                        ' message.
                        If CInt(db_version_info_set.Tables("db_info").Rows(0).Item("version_id")) > 1001 Then
                            is_fixed_db_version_valid = True
                        End If
                    End If
                End If
            End If

            If is_fixed_db_version_valid = False Then
                Application.DoEvents()
                MessageBox.Show(MultiLang.TranslateFormat("The local database version is not supported by this update.{0}Please contact BelmeMex tech support.{0}MCEGold will now close.", Environment.NewLine),
                                MultiLang.Translate("Database Update Error"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)

                Return -1
            End If




            If Me.HasLocalDatabase Then
                Dim sql_smo_interface As New Global.belmemex.util.SQLSMO_Interface
                sql_smo_interface.initialize(pdo.connectToken, False)
                Try

                ' The column is created as varchar(12) when it is absent, and converted when it
                ' exists with an integer type, because the code below stores strings such as
                ' "1005.-1.-1" in it. The second argument is 0 for the add case and 1 for the
                ' conversion.
                If db_version_info_set.Tables("db_info").Columns.Contains("db_version") = False Then
                    sql_smo_interface.modify_db(connection_database, _
                                                0, _
                                                "db_info", _
                                                "db_version", _
                                                "varchar", _
                                                12, _
                                                True)

                Else
                    If db_version_info_set.Tables(0).Columns("db_version").DataType.FullName.ToLower.Contains("int") Then

                        sql_smo_interface.modify_db(connection_database, _
                                                    1, _
                                                    "db_info", _
                                                    "db_version", _
                                                    "varchar", _
                                                    12, _
                                                    True)

                    End If

                End If
                Finally
                    sql_smo_interface.closeConnection()
                End Try
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

        ' getdbVersion replaces the set read above, so the row removals and column checks there do
        ' not carry over. A Nothing result skips the normalisation below and leaves
        ' CurrentDBVersion as it was.
        db_version_info_set = pdo.getdbVersion()

        If db_version_info_set Is Nothing Then
            upgrade_db_version_valid = False
        Else
            upgrade_db_version_valid = True
        End If

        If upgrade_db_version_valid Then
            ' db_version is forced into three dot-separated parts so later version comparisons see
            ' one shape. A NULL or empty value with version_id 1005 becomes "1005.-1.-1". Any
            ' other value that does not split into exactly three parts has ".-1.-1" appended.
            If db_version_info_set.Tables(0).Rows(0)("db_version") Is System.DBNull.Value Then
                db_version_info_set.Tables(0).Rows(0)("db_version") = db_version_info_set.Tables(0).Rows(0)("version_id") & ".-1.-1"
            ElseIf db_version_info_set.Tables(0).Rows(0)("db_version").ToString = "" Then
                db_version_info_set.Tables(0).Rows(0)("db_version") = db_version_info_set.Tables(0).Rows(0)("version_id") & ".-1.-1"
            ElseIf db_version_info_set.Tables(0).Rows(0)("db_version").ToString.Split("."c).Length <> 3 Then
                Try
                    db_version_info_set.Tables(0).Rows(0)("db_version") = db_version_info_set.Tables(0).Rows(0)("db_version") & ".-1.-1"
                Catch ex As Exception
                    Debug.DisplayError(ex, "")
                End Try

            End If

            activeSelection.CurrentDBVersion = db_version_info_set.Tables(0).Rows(0).Item("db_version")
        End If

        Debug.WriteLine("activeSelection.CurrentDBVersion = " & activeSelection.CurrentDBVersion)


        ' These checks apply only to a direct database connection in Technician or
        ' MasterTechnician mode. Web-service connections and all other modes go straight to the
        ' delta update section.
        If pdo.connectToken.IsWebServices = False Then

            If activeSelection.appMode = Global.belmemex.util.AppMode.Technician Or activeSelection.appMode = Global.belmemex.util.AppMode.MasterTechnician Then


                'Setup SystemPreferences Export variables
                page_setup_memory_stream = New System.IO.MemoryStream

                'Associate a memory stream with the Binary Writer
                page_setup_reader = New System.IO.BinaryWriter(page_setup_memory_stream)

                'Get the Database version by getting the dataset from the database
                databaseInfoDataSet = New DataSet()

                dataModified = ""
                'imports an xml not an mcr
                'CHECK TO SEE IF DB_INFO AREADY EXISTS when  upgrading from pre 1002 db
                Debug.WriteLine("B4 DataByte")
                If db_version_info_set.Tables(0).Rows(0).Item("data_value").ToString <> "" Then
                    emptyByteArray = System.Text.Encoding.ASCII.GetBytes(db_version_info_set.Tables(0).Rows(0).Item("data_value"))
                    page_setup_memory_stream.Write(emptyByteArray, 0, emptyByteArray.Length)
                    page_setup_memory_stream.Position = 0
                    databaseInfoDataSet.ReadXml(page_setup_memory_stream)
                Else
                    databaseInfoDataSet = Nothing
                End If
                If databaseInfoDataSet Is Nothing Then
                    Debug.WriteLine("dsDBValue Is Nothing")
                Else
                    Debug.WriteLine("dsDBValue Is SOMETHING")
                End If
                Debug.WriteLine("after DataByte")

                dataModified = getRDMSMode(pdo.connectToken)

                Debug.WriteLine("B4 LicensedType")
                ' The licence type stored in data_value is checked only for version_id above 1003.
                ' A database typed "MSDE" must report "desktop engine" from getRDMSMode. An empty
                ' result from a failed probe also fails this test and returns -1.
                If db_version_info_set.Tables(0).Rows(0).Item("version_id") > 1003 Then
                    If Not (databaseInfoDataSet Is Nothing) Then
                        If databaseInfoDataSet.Tables.Contains("database_type") Then
                            licensedType = "MSDE"
                            licensedType = databaseInfoDataSet.Tables("database_type").Rows(0).Item("name")
                            Debug.WriteLine("LicensedType = " & licensedType)
                            If licensedType = "MSDE" Then
                                If dataModified.ToLower <> "desktop engine" Then
                                    MessageBox.Show(MultiLang.Translate("This product is licensed for MSDE."), _
                                                    MultiLang.Translate("Invalid Database Server Type"), _
                                                    MessageBoxButtons.OK, _
                                                    MessageBoxIcon.Error)
                                    Return -1
                                End If
                            End If
                        End If
                    End If
                End If

                ' Version 1003 passes both gates: it is too low for the licence-type check above
                ' and not low enough for this rejection. Version 1002 is refused here even though
                ' it passed the earlier greater-than-1001 test.
                If upgrade_db_version_valid = False Or db_version_info_set.Tables(0).Rows(0).Item("version_id") < 1003 Then
                    MessageBox.Show(MultiLang.Translate("Login Failed!...Network database upgrade is required... Please contact system administrator."), MultiLang.Translate("Login Failed"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return -1
                End If
            End If
        End If

        ' ------- Updates the Delta file values if necessary ------'
        ' --------- Make sure NEVER to put this "inside" any other area. 
        If ui_start_mode = UIMode.MCEGold Then
            ' This section sits outside the connection and app-mode branches above, so it runs
            ' whenever the UI was started as MCEGold. Only Analyst mode applies updates; the other
            ' modes only compare versions.
            If activeSelection.appMode = Global.belmemex.util.AppMode.Analyst Then
                Dim objDBUpdate As New Global.belmemex.util.clsDBUpdate(Me, 1, System.IO.Path.Combine(_uiAssemblyLocation, "Req"), pdo.connectToken)
                Dim blCheckDBUpdates As Boolean = False
                Dim force_overwrite As Boolean

                Debug.WriteLine("b4 objDBUpdate.checkDBUpdate")
                ' A -1 from checkDBStructure skips every follow-up step and becomes the method's
                ' return value. Otherwise return_value keeps what checkDBStructure returned,
                ' unless the final version comparison turns it into -1.
                return_value = objDBUpdate.checkDBStructure(db_version_info_set, activeSelection.appMode, activeSelection.DBVersion, force_overwrite, blCheckDBUpdates, _frmSplash.LabelStatus, Nothing, Nothing, Nothing)
                Debug.WriteLine("after objDBUpdate.checkDBUpdate")
                Dim success_update_db_info_table As Boolean

                If return_value = -1 Then

                Else
                    If force_overwrite = True Then
                        pdo.editdbVersion(db_version_info_set)
                        activeSelection.CurrentDBVersion = db_version_info_set.Tables(0).Rows(0).Item("db_version")
                    End If

                    objDBUpdate.checkUserRightsDef(db_version_info_set, False)
                    objDBUpdate.appendDBInfoIntegrationInfo()

                    'we check the database for references to the default program version string
                    success_update_db_info_table = objDBUpdate.checkReferencesUpdateRoutine(activeSelection.CurrentDBVersion, activeSelection.DBVersion, blCheckDBUpdates,
                                                                                           status_label, detail_status_label, False, "", Nothing, Nothing)

                    If success_update_db_info_table Then
                        db_version_info_set.Tables(0).Rows(0).Item("db_version") = activeSelection.CurrentDBVersion
                        pdo.editdbVersion(db_version_info_set)
                    End If

                    ' Even after a successful update pass, any difference between the stored
                    ' db_version and the version this build expects is reported and returned as
                    ' -1.
                    If db_version_info_set.Tables(0).Rows(0).Item("db_version") <> activeSelection.DBVersion Then
                        MessageBox.Show(MultiLang.Translate("Database could not be updated."), MultiLang.Translate("Database Version"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        return_value = -1
                    Else
                    End If
                End If
            Else
                'Run a version comparison so DataSync doesn't clobber a potentially new datastore
                If activeSelection.CurrentDBVersion <> activeSelection.DBVersion Then
                    ' Outside Analyst mode a version mismatch only warns, and only Technician sees
                    ' the warning. The return value is left unchanged.
                    Select Case activeSelection.appMode
                        Case Global.belmemex.util.AppMode.Technician
                            MessageBox.Show(MultiLang.TranslateFormat("Current local database does not match the version on the network.{0}Current local data must be updated before DataSync can be used.", Environment.NewLine),
                                            MultiLang.Translate("Mismatch Database Version"),
                                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Select

                End If
            End If

        End If

        Return return_value
    End Function

    Public Function updateAdminPasswordToDefault(ByVal conn_token As Global.belmemex.util.ConnectionToken) As Boolean

        Dim succesful_update As Boolean = False

        Try

            Dim smo_interface As New Global.belmemex.util.SQLSMO_Interface
            Dim error_string As String = ""

            Dim tempPassword As String = ""

            Dim temp_byte_array As Byte() = Nothing

            Dim str_plain_password As String = "12345"
            General.WriteEncodedXMLFile(str_plain_password, temp_byte_array)
            ' The column holds the encoded bytes (image), as the data layer writes them and the log-in reads them.
            tempPassword = "0x" & BitConverter.ToString(temp_byte_array).Replace("-", "")

            ' Only an Administrator without a password (as pjtConvert's Newdb writes him) gets it: one set is kept.
            Dim sql_script_string As String = "update belmemex_agent set password=" & tempPassword & " where logon='Administrator' and isnull(datalength(password), 0) = 0"

            smo_interface.initialize(conn_token, True, error_string)
            succesful_update = smo_interface.SMOScriptExecute(conn_token.Database, sql_script_string, False, True)
            smo_interface.closeConnection()
            smo_interface = Nothing
        Catch ex As Exception
        End Try

        ' Returns True only when the script reports success. Any exception, including one from
        ' initialize, is swallowed and leaves the result False.
        Return succesful_update

    End Function

    Public Sub OpenLoginScreen(ByRef display_mode_selected As Integer)

        Try
            Dim filePath As String

            If Application.StartupPath.ToLower().EndsWith("bin") Then
                ' Path.Combine with a one-element array returns that element unchanged, so
                ' filePath is the UI folder itself.
                filePath = System.IO.Path.Combine(New String() {Me._uiAssemblyLocation})
            Else
                filePath = System.IO.Path.Combine(Me._uiAssemblyLocation, "Req")
            End If

            Me._login = New LoginDialog(ReferenceObjects.CreateReferenceObject(Me), Me._seatManagement)
            ' The login dialog works with a clone of the main pdo, which is kept as _localPDO.
            Me._localPDO = Me._pdo.clone()
            Me._login.formInitialize(filePath, Me._localPDO, Me._licensing)
            Me._login.isLoginOk = False

            'Using separate thread... need to lock down the UI
            Me._frmSplash.Visible = False

            ' The loop ends only once isLoginOk is True. Whether the login succeeded is read
            ' afterwards from loginStatusIsOk.
            While Me._login.isLoginOk = False

                Me._login.ShowDialog()

                Me._isNewEnterprise = Me._login.isNewEnterprise
                display_mode_selected = Me._login.DisplayModeSelected

                If Me._login.IsDisposed = False Then
                    Me._login.Close()
                End If

            End While

            If Me._login.loginStatusIsOk = False Then
                Me._cancelFromLogin = True

                ' End stops the process at once, without the Closing event or any further cleanup.
                ' It is skipped only when ProgramClosing asks to cancel, for example while a test
                ' form is open.
                If Me.ProgramClosing = False Then
                    End
                End If

            End If

            'Get the application mode defined in the DEFAULT XML file
            Me._appmode = Me._login.AppModeSelected

        Catch ex As Exception
            Debug.DisplayError(ex, "")

            ' Any exception during login ends the process unconditionally.
            Me._login.loginStatusIsOk = False
            Me._cancelFromLogin = True

            End

        End Try

    End Sub

    ''' <summary>
    ''' Technician counts as a tester mode here and also as a network mode in isNetworkAppMode.
    ''' </summary>
    Public Function isAppModeTester() As Boolean
        If activeSelection.appMode = Global.belmemex.util.AppMode.Analyst Or activeSelection.appMode = Global.belmemex.util.AppMode.Tester Or activeSelection.appMode = Global.belmemex.util.AppMode.Technician Or activeSelection.appMode = Global.belmemex.util.AppMode.Workstation Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function isNetworkAppMode() As Boolean

        'Prior to TimeZone work, isAppModeTester may have returned true for 
        'the MasterTechnician application with the Analyst suite.  If there are
        'problems getting the network information of the MasterTech that needs to
        'be accomodated below.
        If activeSelection.appMode = Global.belmemex.util.AppMode.Technician Then
            Return True
        ElseIf activeSelection.appMode = Global.belmemex.util.AppMode.MasterTechnician Then
            Return True
        ElseIf activeSelection.appMode = Global.belmemex.util.AppMode.Workstation Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function isStationTester() As Boolean
        If activeSelection.appMode = Global.belmemex.util.AppMode.Workstation Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Determines whether the current programs app mode uses a local database.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Technician, Tester, and Analyst use local databases.</remarks>
    Function HasLocalDatabase() As Boolean
        If activeSelection.appMode = Global.belmemex.util.AppMode.Technician Then
            Return True
        ElseIf activeSelection.appMode = Global.belmemex.util.AppMode.Tester Then
            Return True
        ElseIf activeSelection.appMode = Global.belmemex.util.AppMode.Analyst Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns a boolean value informing whether the workstation software (usually MCEGold).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsWorkstationInstalled() As Boolean
        Debug.WriteLine("Appmode: " & activeSelection.appMode)
        Debug.WriteLine("isStationTester: " & isStationTester())
        Debug.WriteLine("RunningInSimplified: " & RunningInSimplified())

        ' Uses the licensed app mode, not activeSelection.appMode. The debug lines above print the
        ' selection values for comparison.
        If Me.Licensing.AppMode = Global.belmemex.util.AppMode.Workstation Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function AllowedToRunTests() As Boolean

        ' A matching tester always allows tests. A tester that is found but does not match allows
        ' them only with an internal licence. Otherwise only isPractice values 1 or 255 allow
        ' them, so TesterFound alone with isPractice 0 gives False.
        If TesterMatch Then
            Return True
        Else
            If TesterFound And Me.Licensing.IsInternal Then
                Return True
            ElseIf (activeSelection.isPractice = 1 Or activeSelection.isPractice = 255) Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Determines if a component is accessible or not
    ''' </summary>
    ''' <param name="component_number"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function checkComponentAccess(ByVal component_number As Int16,
                                         Optional ByVal show_message As Boolean = False) As Boolean
        Return _makComponent.checkComponentAccess(component_number, show_message)
    End Function
    Private Sub updateSiteInfoForTesters()

        Dim sn As String
        Dim siteCode As String
        Dim dsTemp As New DataSet
        Dim NewRowTemp As DataRow
        Dim dsNewRowTemp As New DataSet
        Try
            ' All steps share one Try. A failure in one step skips the records after it, and the
            ' next startup retries whichever records are still missing.
            sn = Licensing.SerialNumber
            ' The site code is the enterprise id in hex followed by the serial number in hex, each
            ' converted with width 8. It keys the site databases and the site row below.
            siteCode = General.convertDecimalToHex(Me.Licensing.EnterpriseID, 8) & General.convertDecimalToHex(sn, 8)

            'site types
            dsTemp = _pdo.getSiteTypeList()
            ' Each record is created only when it is missing, so repeated startups add nothing.
            ' The order matters: the site type and the enterprise are created before the site row
            ' that refers to them.
            Dim rows() As DataRow = dsTemp.Tables(0).Select("st_db_site = '000003F0066FD34F' AND st_db_id = 0 AND st_type_code = 1")
            If rows.Length = 0 Then
                dsNewRowTemp = New DataSet
                dsNewRowTemp = _pdo.getSiteTypeTemplate
                NewRowTemp = dsNewRowTemp.Tables(0).NewRow()
                NewRowTemp.Item("st_db_site") = "000003F0066FD34F"
                NewRowTemp.Item("st_db_id") = 0
                NewRowTemp.Item("st_type_code") = 1
                NewRowTemp.Item("name") = "Field Tester"
                NewRowTemp.Item("mobile_yn") = "Y"
                NewRowTemp.Item("gmt_last_updated") = "2007-01-10T08:30:00.000000000"
                NewRowTemp.Item("last_upd_db_site") = "000003F0066FD34F"
                NewRowTemp.Item("last_upd_db_id") = 1
                dsNewRowTemp.Tables(0).Rows.Add(NewRowTemp)
                _pdo.createSiteType(dsNewRowTemp, , activeSelection.site.site_code)
            End If

            'Site Databases
            dsTemp = New DataSet
            dsTemp = _pdo.getSiteDatabaseList()
            ' One site database list serves both lookups, db_id 0 and db_id 1. Inserting one of
            ' them does not change the other's check.
            rows = dsTemp.Tables(0).Select("db_site = '" & siteCode & "' AND db_id = 0")
            If rows.Length = 0 Then
                dsNewRowTemp = New DataSet
                dsNewRowTemp = _pdo.getSiteDatabaseTemplate
                NewRowTemp = dsNewRowTemp.Tables(0).NewRow()
                NewRowTemp.Item("db_site") = siteCode
                NewRowTemp.Item("db_id") = 0
                NewRowTemp.Item("name") = "Tester " & sn & " Reference Database"
                dsNewRowTemp.Tables(0).Rows.Add(NewRowTemp)
                _pdo.createSiteDatabase(dsNewRowTemp, , , activeSelection.site.site_code)
            End If
            rows = dsTemp.Tables(0).Select("db_site = '" & siteCode & "' AND db_id = 1")
            If rows.Length = 0 Then
                dsNewRowTemp = New DataSet
                dsNewRowTemp = _pdo.getSiteDatabaseTemplate
                NewRowTemp = dsNewRowTemp.Tables(0).NewRow()
                NewRowTemp.Item("db_site") = siteCode
                NewRowTemp.Item("db_id") = 1
                NewRowTemp.Item("name") = "Tester " & sn & " Database"
                dsNewRowTemp.Tables(0).Rows.Add(NewRowTemp)
                _pdo.createSiteDatabase(dsNewRowTemp, , , activeSelection.site.site_code)
            End If

            'Enterprise
            dsTemp = New DataSet
            dsTemp = _pdo.getEnterpriseList()
            rows = dsTemp.Tables(0).Select("enterprise_id = " & Me.Licensing.EnterpriseID)
            If rows.Length = 0 Then
                dsNewRowTemp = New DataSet
                dsNewRowTemp = _pdo.getEnterpriseTemplate
                NewRowTemp = dsNewRowTemp.Tables(0).NewRow()
                NewRowTemp.Item("enterprise_id") = Me.Licensing.EnterpriseID
                NewRowTemp.Item("ent_db_site") = "0000000000000000"
                NewRowTemp.Item("ent_db_id") = 2
                NewRowTemp.Item("ent_type_code") = 3
                NewRowTemp.Item("user_tag_ident") = Me.Licensing.LicensedToName
                NewRowTemp.Item("name") = Me.Licensing.LicensedToName
                dsNewRowTemp.Tables(0).Rows.Add(NewRowTemp)
                _pdo.createEnterprise(dsNewRowTemp, , , activeSelection.site.site_code)
            End If

            'Sites
            dsTemp = New DataSet
            dsTemp = _pdo.getsitesList()
            rows = dsTemp.Tables(0).Select("site_code = '" & siteCode & "'")
            If rows.Length = 0 Then
                Dim dotNetGUID As System.Guid = Nothing 'UI Guid object
                dotNetGUID = System.Guid.NewGuid()

                dsNewRowTemp = New DataSet
                dsNewRowTemp = _pdo.getSiteTemplate
                NewRowTemp = dsNewRowTemp.Tables(0).NewRow()
                NewRowTemp.Item("site_code") = siteCode
                NewRowTemp.Item("UUID") = dotNetGUID.ToString
                NewRowTemp.Item("enterprise_id") = Me.Licensing.EnterpriseID
                ' The serial number must convert to an Int32, or Convert.ToInt32 throws and the
                ' site row is not created.
                NewRowTemp.Item("site_id") = Convert.ToInt32(sn)
                NewRowTemp.Item("st_db_site") = "000003F0066FD34F"
                NewRowTemp.Item("st_db_id") = 0
                NewRowTemp.Item("st_type_code") = 1
                NewRowTemp.Item("user_tag_ident") = "Tester " & sn
                NewRowTemp.Item("name") = Me.Licensing.LicensedToName
                NewRowTemp.Item("template_yn") = "N"
                dsNewRowTemp.Tables(0).Rows.Add(NewRowTemp)
                _pdo.createSite(dsNewRowTemp, , , activeSelection.site.site_code)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Private function used by the OpenLoginScreen to convert the
    ''' Registry File into a Datset for later processing.
    ''' </summary>
    ''' <param name="reg_memory_stream"></param>
    ''' <returns>Returns a Boolean.  False if unable to convert reg file.</returns>
    ''' <remarks>  Used by the Public Sub OpenLoginScreen to access register to display fields.</remarks>
    Private Function InitializeStartUpComponent(ByRef reg_memory_stream As IO.MemoryStream) As Boolean
        Dim dsReturn As New DataSet
        Dim strStartUpComponent, strBaseDir As String
        Dim dtStartUpMethodInterface, objStartUpComponent As Object
        Dim strStartUpMethodName As String
        Dim dr As DataRow
        Dim dtAssemblyComponents As DataRow()
        Dim strInterfaceLocation As String

        Try
            reg_memory_stream.Position = 0

            dsReturn.ReadXml(reg_memory_stream)
            strBaseDir = CType(dsReturn.Tables("globals").Rows(0).Item("basedir"), String)

            For Each dr In dsReturn.Tables("startup").Rows
                ' Each startup component fails on its own. A missing assembly row, an unreadable
                ' interface file or an error in the startup method is logged, and the loop moves
                ' on. The method still returns True.
                Try
                    dtStartUpMethodInterface = Nothing

                    strStartUpComponent = CType(dr.Item("ComponentName"), String)

                    dtAssemblyComponents = dsReturn.Tables("assembly").Select("ComponentName='" & strStartUpComponent & "'")

                    strInterfaceLocation = CType(dtAssemblyComponents(0).Item("InterfaceLocation"), String)
                    ' basedir and InterfaceLocation are joined by plain concatenation, so one of
                    ' them must supply the path separator.
                    strStartUpMethodName = getStartUpMethodName(strBaseDir + strInterfaceLocation)
                    objStartUpComponent = getComponentRef(strStartUpComponent)

                    _frmSplash.LabelStatus.Text = MultiLang.TranslateFormat("Initializing {0}...", strStartUpComponent)
                    Application.DoEvents()

                    ' Components without a startup method, or without a loaded reference, are
                    ' skipped. The interface argument always goes in as Nothing.
                    If strStartUpMethodName.Trim() <> "" And objStartUpComponent IsNot Nothing Then
                        objStartUpComponent.methodinterface(strStartUpMethodName, dtStartUpMethodInterface)
                    End If
                Catch ex As Exception
                    Debug.DisplayError(ex, "")
                End Try
            Next


            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Function used to gather the StarupMethod from the metadata defintions in a .xdef
    ''' </summary>
    ''' <param name="interface_file_full_path">
    ''' Full path to the xdef file to be examined
    ''' </param>
    ''' <returns>Returns a String to identify the Start up method as the text contents (position) of the Start Up Method xdef element</returns>
    ''' <remarks>
    ''' A valid Start Up Method will be returned. If none is found a null string will be returned.
    ''' </remarks>
    Public Function getStartUpMethodName(ByVal interface_file_full_path As String) As String
        Dim mcegoldInterfaceTextReader As System.Xml.XmlTextReader = Nothing

        Try
            mcegoldInterfaceTextReader = New System.Xml.XmlTextReader(interface_file_full_path)
            ' With no resolver, external DTDs and entities referenced by the file are not fetched.
            mcegoldInterfaceTextReader.XmlResolver = Nothing
            CompFileReaderShifter.SetReaderToSuite(mcegoldInterfaceTextReader, _suiteName)

            mcegoldInterfaceTextReader.WhitespaceHandling = System.Xml.WhitespaceHandling.None

            'Need and exit point for components without a StartUp Method in order to exit the While loop if none found.
            While mcegoldInterfaceTextReader.Read()
                Select Case mcegoldInterfaceTextReader.NodeType
                    Case System.Xml.XmlNodeType.Element
                        Select Case mcegoldInterfaceTextReader.Name.ToLower()
                            ' The first StartUpMethod element wins. If the method attribute is
                            ' missing, the reader stays on the element, whose Value is "", so ""
                            ' is returned.
                            Case "StartUpMethod".ToLower()
                                mcegoldInterfaceTextReader.MoveToAttribute("method")
                                mcegoldInterfaceTextReader.ReadAttributeValue()
                                Return mcegoldInterfaceTextReader.Value
                            Case "suite"
                                'If there is not a StartUp Method for the component exit the loop.  Null string will be passed back.
                                Return ""
                        End Select
                End Select
            End While
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            If mcegoldInterfaceTextReader IsNot Nothing Then
                mcegoldInterfaceTextReader.Close()
            End If
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Component update and reload for application preferences.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReloadPreferences()
        ' The preferences are rebuilt for the current agent before the time settings are
        ' reapplied, because SetTimeZoneSpecificSettings reads _belmemexPrefs.
        _belmemexPrefs = New BelmemexPreferences(Me, activeSelection.agent.agent_uuid, activeSelection.agent.agent_org_site)
        SetTimeZoneSpecificSettings()

    End Sub

    'This sub maintains the timezone of the pdo
    Public Sub SetPdoTimeInfo()
        ' The local pdo exists only in some modes, so it is updated only when set. When set, it
        ' always gets the same zone as the main pdo.
        If _timeZone.UseLocal Then
            _pdo.TimeZone = BelmemexTimeZoneInformation.CurrentTimeZone
            If _localPDO IsNot Nothing Then _localPDO.TimeZone = BelmemexTimeZoneInformation.CurrentTimeZone
        Else
            _pdo.TimeZone = BelmemexTimeZoneInformation.FindSystemTimeZoneById(_timeZone.tzName)
            If _localPDO IsNot Nothing Then _localPDO.TimeZone = BelmemexTimeZoneInformation.FindSystemTimeZoneById(_timeZone.tzName)
        End If
    End Sub

    Private Function getParentFolderName(ByVal path As String) As String
        Return System.IO.Directory.GetParent(path).ToString
    End Function

    Public Function checkLockoutComponent(ByRef component_name As String) As Boolean
        Return Licensing.checkLockoutComponent(component_name)
    End Function

    Public Function checkLockoutAssetType(ByRef belmemex_asset_type As String) As Boolean
        Return Licensing.checkLockoutAssetType(belmemex_asset_type)
    End Function

    Public Function getComponentRef(ByVal component_name As String) As Object
        ' Only the exact uppercase "UI" returns this form. "ui" in lowercase goes through the
        ' component list, which matches ignoring case. getComponentAssemblyLocation, by contrast,
        ' accepts "ui" in any case.
        If component_name = "UI" Then
            Return Me
        End If

        For Each obj As ComponentRefAttributes In _componentRefArrayList
            If component_name.ToLower = obj.componentName.ToLower Then
                Return obj.ref
            End If
        Next
        Return Nothing
    End Function

    Public Function getComponentAssemblyLocation(ByVal component_name As String) As String
        If component_name.ToLower = "ui" Then
            Return Me._uiAssemblyLocation
        Else

            For Each obj As ComponentRefAttributes In _componentRefArrayList
                If component_name.ToLower = obj.componentName.ToLower Then
                    ' Returns the folder that holds the component's service assembly. An unknown
                    ' name returns Nothing.
                    Return getParentFolderName(obj.ServiceLocation)
                End If
            Next
        End If

        Return Nothing
    End Function

#Region " Program Startup "

    ''' <summary>
    ''' This function and subroutine are being used so that we aren't overly
    ''' loading the Main function.  It now only contains commands that start
    ''' or create the UI.
    ''' 
    ''' The purpose of this function and subroutine was to Refactor the Main function
    ''' 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Sub Main()
        'If running with VAPS, MCEGold should allow multiple running instances.

        ' if there is more than one instance, find out if we are allowed multiple instances
        Dim allowMultipleInstances As Boolean = False

        'Obtain the array of instances for mcegold.exe
        Dim instanceCount As Integer = GetProcessInstanceCount("MCEGold")

        ' The process count includes this one, so a count above 1 means another MCEGold is already
        ' running. Several instances are allowed only when MCEGold.dss beside the executable lists
        ' componentNumber 7 under componentAccess.
        allowMultipleInstances = isAllowMultipleInstances()

        'Confirm that we do not allow multiple instances and that there is more than 1 running instance
        If instanceCount > 1 And allowMultipleInstances = False Then

            'Only allow a single instance of MCEGold
            MessageBox.Show(MultiLang.Translate("Only one instance of MCEGold can be started."), _
                MultiLang.Translate("MCEGold"), _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation)

            'exit the current instance
            End
        Else
            'creates the main form, i.e. "mcegold"
            Application.Run(New MainForm)
        End If

    End Sub

    Public Shared Function isAllowMultipleInstances() As Boolean
        Dim dss_stream As New IO.MemoryStream
        Dim put_mulit_instance_instance As Boolean = False

        Dim dss_object As DataSet
        Dim mulit_instance_instance_rows As DataRow()
        Dim file_path As String

        file_path = System.IO.Path.Combine(Application.StartupPath, "MCEGold.dss")
        ' When getEncodedXMLFile reports failure, or the componentAccess table is absent, the
        ' single-instance rule stays in force.
        If General.getEncodedXMLFile(file_path, dss_stream) Then
            dss_object = New DataSet
            dss_object.ReadXml(dss_stream)
            dss_stream.Close()

            If dss_object.Tables.Contains("componentAccess") Then
                mulit_instance_instance_rows = dss_object.Tables("componentAccess").Select("componentNumber='7'")
                If mulit_instance_instance_rows.Length > 0 Then
                    put_mulit_instance_instance = True
                End If
            End If
        End If

        Return put_mulit_instance_instance
    End Function

    Public Shared Function GetProcessInstanceCount(ByVal process_name As String) As Integer
        ' Process names carry no ".exe" and are compared ignoring case.
        Dim app_processes As Process() = Process.GetProcesses
        Dim app_process As Process
        Dim instance_count As Integer

        instance_count = 0
        For Each app_process In app_processes
            If LCase(General.GetProgramName(app_process)) = process_name.ToLower Then
                instance_count += 1
            End If
        Next

        Return instance_count
    End Function

#End Region

#Region " User Rights "

    ''' <summary>
    ''' Only the menu names listed below are touched. Every other item keeps its current visibility.
    ''' </summary>
    Public Sub updateMenuItems()
        Dim need_technician, write_user As Boolean
        Dim belmemexMenuItem As BelmemexMenuItem

        need_technician = CheckRights(agentRightsEnum.EditAsset)
        write_user = CheckRights(agentRightsEnum.User_write)

        For Each belmemexMenuItem In _menuItemRefArrayList
            Select Case belmemexMenuItem.name.ToLower
                Case "addasset"
                    belmemexMenuItem.Visible = write_user

                Case "asset"
                    ' The asset menu needs at least one of the two rights and a selected segment.
                    If need_technician = False And write_user = False Then
                        belmemexMenuItem.Visible = False
                    Else
                        If activeSelection.asset.asset_segment_uuid Is Nothing Then
                            belmemexMenuItem.Visible = False

                        Else
                            belmemexMenuItem.Visible = True
                        End If
                    End If

                    'segment rights
                Case "addsegment", "movesegment", "removesegment", "editsegment", "segment"
                    belmemexMenuItem.Visible = need_technician

                    'asset warning settings
                Case "warningsettings"
                    If activeSelection.asset.asset_UUID Is Nothing Then
                        belmemexMenuItem.Visible = False
                    Else
                        If activeSelection.NodeType = "asset" Then
                            belmemexMenuItem.Visible = True
                        Else
                            belmemexMenuItem.Visible = False
                        End If
                    End If

                    'asset model manager
                Case "showmodelmanager"
                    belmemexMenuItem.Visible = False
                    ' The item is visible only when component 4 is accessible. The Tag records
                    ' that component number on the item.
                    belmemexMenuItem.Tag = "comp_id=4"
                    Dim asset_model_module As Boolean = Me.checkComponentAccess(4)
                    If asset_model_module Then
                        belmemexMenuItem.Visible = True
                    End If
                Case "addassetfrommodel"
                    ' This item is hidden in every case.
                    belmemexMenuItem.Visible = False
            End Select
        Next
    End Sub

    Public Function CheckRights(ByVal right_id As agentRightsEnum, Optional ByVal site_code As String = "") As Boolean
        ' Analyst mode bypasses agent rights entirely, for any site code.
        If activeSelection.appMode = Global.belmemex.util.AppMode.Analyst Then
            Return True
        End If

        Return activeSelection.agentrights.checkRights(right_id, site_code)
    End Function

#End Region

#Region " Menu Controls, Loading, and Closing Methods "

    '******************************************************************************
    '* The following should be the structure of how the form_load action events 
    '  should be run.
    '* Load startup forms --- this may have to go after all the login stuff because 
    '  startup may actually corrupt the login window if any windows are operating
    '  on first startup. IE.  Start in Simple Mode... Re-run startup, you may have
    '  windows where they shouldn't be in simple mode.  Such as default or open
    '  test window.
    'Don't close or dispos this form.
    '******************************************************************************

    ''' <summary>
    ''' Main form_load operations
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs)

        ' This is where we handle the check that the user logins in correctly.
        If Me._login.isLoginOk = False Then
            ' Either flag being False closes the form before anything else loads.
            MainForm.Close()
            Exit Sub
        End If

        If Me._login.loginStatusIsOk = False Then
            MainForm.Close()
            Exit Sub
        End If

        'Not really needed... but let's set it here to truth.
        Me._testFormOpen = False
        ' _login is released here. Code that reads _login, such as the bus setup,
        ' InitializeLocalPdo and SetupDisplayMode, has to run before this handler.
        Me._login = Nothing

        ResizeStartupForms()

    End Sub

    ''' <summary>
    ''' After login... we can resize the app to the correct size based on the agent info
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResizeStartupForms()
        Try
            Dim formEnumerator As IEnumerator = Me.OpenFormData.FormEnumerator
            While formEnumerator.MoveNext()
                ' Each form is resized in its own Try, so one failing form does not stop the rest.
                ' Only BelmemexForm instances are resized, using _userWorkspace.
                Try
                    If TypeOf (formEnumerator.Current.ref) Is BelmemexForm Then
                        DirectCast(formEnumerator.Current.ref, BelmemexForm).ResizeForm(Me._userWorkspace)
                    End If
                Catch ex As Exception
                    Debug.DisplayError(ex, "Error in MainForm.ResizeStartupForms() INSIDE the enumerator")
                End Try

            End While
        Catch ex As Exception
            Debug.DisplayError(ex, "Error in MainForm.ResizeStartupForms()")
        End Try
    End Sub

    ''' <summary>
    ''' Function to create UI Workspace for given user
    ''' </summary>
    ''' <param name="agent_uuid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetUserWorkspace(ByVal agent_uuid As String) As DataSet
        Dim workspace As New DataSet
        Dim dtWorkspace As New DataTable
        Dim dr As DataRow

        ' Sizes and positions are stored as strings between 0 and 1, marked with is_percent
        ' "true". ResizeForm reads them from this table.
        dtWorkspace.Columns.Add("name")
        dtWorkspace.Columns.Add("is_percent")
        dtWorkspace.Columns.Add("width")
        dtWorkspace.Columns.Add("height")
        dtWorkspace.Columns.Add("xlocation")
        dtWorkspace.Columns.Add("ylocation")

        'Initialize default workspace for MCEGold
        dr = dtWorkspace.NewRow
        With dr
            .Item("name") = "FormSiteNavigator"
            .Item("is_percent") = "true"
            .Item("width") = "0.5"
            .Item("height") = "0.975"
            .Item("xlocation") = "0"
            .Item("ylocation") = "0"
        End With
        dtWorkspace.Rows.Add(dr)
        dr = dtWorkspace.NewRow
        With dr
            .Item("name") = "FormNotes"
            .Item("is_percent") = "true"
            .Item("width") = "0.5"
            .Item("height") = "0.475"
            .Item("xlocation") = "0.5"
            .Item("ylocation") = "0.5"
            ' In Tester mode the notes window moves to the right 40% at full height (x 0.6, width
            ' 0.4). FormWatchListLocal fills the left 60% next to it.
            If (activeSelection.appMode = Global.belmemex.util.AppMode.Tester) Then ' don't need watch lists in practice mode
                .Item("xlocation") = "0.6"
                .Item("width") = "0.4"
                .Item("ylocation") = "0.0"
                .Item("height") = "1"
            End If
        End With
        dtWorkspace.Rows.Add(dr)
        dr = dtWorkspace.NewRow
        With dr
            .Item("name") = "FormWatchList"
            .Item("is_percent") = "true"
            .Item("width") = "0.5"
            .Item("height") = "0.5"
            .Item("xlocation") = ".5"
            .Item("ylocation") = "0"
        End With
        dtWorkspace.Rows.Add(dr)
        dr = dtWorkspace.NewRow
        With dr
            .Item("name") = "FormWatchListLocal"
            .Item("is_percent") = "true"
            .Item("width") = "0.6"
            .Item("height") = "1"
            .Item("xlocation") = "0"
            .Item("ylocation") = "0"
        End With
        dtWorkspace.Rows.Add(dr)

        workspace.Tables.Add(dtWorkspace)
        workspace.AcceptChanges()

        Return workspace
    End Function

    Private Sub AddToollblStatus()
        _lblStatus.Name = "Status Text"
        ' The label spans the status bar width minus 520 pixels, starting 330 pixels in. A
        ' 1280-pixel bar gives a 760-pixel label ending at 1090, which leaves 190 pixels on the
        ' right.
        _lblStatus.Width = statusBar1.Size.Width - 520
        _lblStatus.Location = New Point(330, 7)
        statusBar1.Controls.Add(_lblStatus)
    End Sub

    ''' <summary>
    ''' Main form_closing operations
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        'Cleanup all entities that were created in the program.

        e.Cancel = ProgramClosing()

    End Sub

    ''' <summary>
    ''' Runs the shutdown steps without closing the form itself. Returns True when they were not
    ''' cancelled.
    ''' </summary>
    Public Function CloseProgram() As Boolean
        Return Not ProgramClosing()
    End Function

    ''' <summary>
    ''' Returns True to cancel closing and False to let it go on. Only an open test or the user
    ''' pressing Cancel keeps the program open. Errors during cleanup are shown, and closing still
    ''' proceeds.
    ''' </summary>
    Private Function ProgramClosing() As Boolean
        Dim closeComponent As ComponentAttributes
        Dim componentFileInfo, interfaceFileInfo As IO.FileInfo
        Dim componentOBJ As Object

        Try

            ' The open-test check comes first so nothing is shut down while a test is running.
            If Me._testFormOpen Then
                MessageBox.Show(MultiLang.Translate("There is a test still in progress."), MultiLang.Translate("Still Testing"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return True
            End If

            ' After a cancelled login or a timed-out session there is no confirmation, and the bus
            ' is not closed.
            If Me._cancelFromLogin = False Then
                If Me._isPDOSessionTimedOut = False Then
                    If MessageBox.Show(MultiLang.Translate("The MCEGold application is closing.  Continue closing?"), MultiLang.Translate("Close MCEGold"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Cancel Then
                        Return True
                    End If

                    If BUS_OBJECT IsNot Nothing Then
                        Try
                            ' Shut down the asynchronous service bus listening and sending processes.
                            Dim t1 As Task = New Task(Sub() BUS_OBJECT.CloseComponent())
                            ' The bus is closed on a task, but Wait blocks the UI thread until
                            ' CloseComponent finishes. Its exceptions arrive wrapped in an
                            ' AggregateException and are dropped here.
                            t1.Start()
                            t1.Wait()

                        Catch ex As Exception
                            ' suppress exceptions... don't care; it's just cleanup.
                        End Try

                    End If
                End If
            End If

            ' DetachOnShutdown runs only for an Analyst session started as MCEGold, with a
            ' connection token and loaded system preferences.
            If Me.UIStartMode = UIMode.MCEGold Then
                If activeSelection.appMode = Global.belmemex.util.AppMode.Analyst Then
                    If _pdo.connectToken IsNot Nothing Then
                        If Me.SystemPreferences IsNot Nothing Then
                            Dim dso As New DetachOnShutdown(Me.SystemPreferences, ReferenceObjects.CreateReferenceObject(Me))
                            dso.HandleDetach()
                        End If
                    End If
                End If

            End If

            For Each closeComponent In _componentArrayList

                componentFileInfo = New IO.FileInfo(closeComponent.ServiceLocation)
                interfaceFileInfo = New IO.FileInfo(closeComponent.InterfaceLocation.Trim())

                ' Components whose service or interface file is gone are not closed. A Nothing
                ' reference from getComponentRef fails inside the Try and is skipped the same way.
                If componentFileInfo.Exists = True And interfaceFileInfo.Exists = True Then
                    componentOBJ = getComponentRef(closeComponent.ComponentName)
                    Try
                        ' MCIRunM stays open in MasterTechnician mode.
                        If activeSelection.appMode = Global.belmemex.util.AppMode.MasterTechnician AndAlso closeComponent.ComponentName = "MCIRunM" Then
                            ' Skip closing MCIRun if in MasterTech mode
                            Continue For
                        End If
                        componentOBJ.methodinterface("closecomponent", Nothing)
                    Catch ex As Exception
                        'Continue to the next component closeout.
                    End Try
                End If
            Next closeComponent


            If _isPDOSessionTimedOut = False Then
                ' The seat is released only in network modes, with a valid web token, after a real
                ' login. A timed-out session skips the release.
                If isNetworkAppMode() = True And Me.m_isWebTokenValid = True And _cancelFromLogin = False Then
                    'end the session for Seat Management
                    _seatManagement.ReleaseSeat(activeSelection.agent.agent_org_site, _
                                                    activeSelection.agent.agent_uuid, _
                                                    activeSelection.sessionID)

                End If
            End If

        Catch err As Exception

            'Write the call stack to a file.
            Debug.DisplayError(err, "")

            MessageBox.Show(MultiLang.Translate("Error Closing MCEGold:") & ControlChars.Lf & err.Message, MultiLang.Translate("Program Close Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return False
    End Function

    Public Sub SavePreferences()
        ' Before preferences are loaded nothing is saved, not even the language. The default save
        ' location then follows the saved preference.
        If Me._belmemexPrefs IsNot Nothing Then
            Me._belmemexPrefs.SavePreferences()
            My.Settings.LastSelectedLanguageCode = MultiLang.SelectedCulture.ToString
            My.Settings.Save()

            UpdateDefaultSaveLocation(_belmemexPrefs.AgentPreferences.System(0).DefaultSaveLocation)
        End If
    End Sub

    Public Sub CloseMainApp()
        Debug.WriteLine("Me.close is being called")
        Me.Close()
        Debug.WriteLine("Me.close completed")
    End Sub

    'Disables certain elements on both the 
    'MainMenu and MainToolBar
    Public Sub TestFormLoading()
        Dim i As Integer
        Dim istest As Boolean

        For i = 0 To _toolBar1.Buttons.Count - 1
            ' Every toolbar button's Tag must expose istest. A button without one throws before
            ' _testFormOpen is set.
            istest = _toolBar1.Buttons.Item(i).Tag.istest
            If istest Then
                _toolBar1.Buttons.Item(i).Enabled = False
            End If
        Next
        _testFormOpen = True
    End Sub

    Public Sub TestFormUnloading()
        ' The flag is cleared before the loop, so a failing button cannot leave closing blocked.
        _testFormOpen = False
        Dim i As Integer
        Dim istest As Boolean
        For i = 0 To _toolBar1.Buttons.Count - 1
            istest = _toolBar1.Buttons.Item(i).Tag.istest
            If istest Then
                _toolBar1.Buttons.Item(i).Enabled = True
            End If
        Next
    End Sub

    Private Function IsMDIChildrenMaximized() As Boolean
        Dim childformmaximized As Boolean = False
        For Each childform As Object In Me.MdiChildren
            If childform.WindowState = FormWindowState.Maximized Then
                childformmaximized = True
                Exit For
            End If
        Next
        Return childformmaximized
    End Function

    Private Function HasMDIChildren() As Boolean
        If Me.MdiChildren.Length > 0 Then
            HasMDIChildren = True
        Else
            HasMDIChildren = False
        End If
    End Function

    ''' <summary>
    ''' Sets the Main window to hide un-needed objects when in test mode.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TestInProgress()

        ' The MSeries battery monitor is disabled for the duration of the test, and TestEnded
        ' enables it again.
        SetMSeriesBatteryMonitorEnabledState(False)

        If Me.RunningInSimplified Then
            'save display state before creating initial button state set.
            Dim button_state_collection As New Global.belmemex.util.SimpleControlPanelButtonsState(True)
            Dim button_state As Global.belmemex.util.SimpleControlPanelButtonsState = button_state_collection
            ' During a test, compose note, go back and message center get False as their second
            ' value. Hiding the control box removes the caption-bar close button. TestEnded
            ' restores both.
            button_state.ComposeNote.SetValues(True, False)
            button_state.GoBack.SetValues(True, False)

            button_state.TestSelection.SetValues(False, False)
            button_state.FaultZone.SetValues(False, False)
            button_state.TestHistory.SetValues(False, False)

            button_state.MessageCenter.SetValues(True, False)

            Me.SimplifiedMenuController.SetButtonEnabledState(button_state_collection)

            Me.ControlBox = False

        End If

    End Sub

    ''' <summary>
    ''' Sets the Main window to clean up un-needed objects after cleaning up test mode.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TestEnded()

        SetMSeriesBatteryMonitorEnabledState(True)

        If Me.RunningInSimplified Then

            'save display state before creating initial button state set.
            Dim button_state_collection As New Global.belmemex.util.SimpleControlPanelButtonsState(True)
            Dim button_state As Global.belmemex.util.SimpleControlPanelButtonsState = button_state_collection
            button_state.ComposeNote.SetValues(True, True)
            button_state.GoBack.SetValues(True, True)

            button_state.TestSelection.SetValues(False, False)
            button_state.FaultZone.SetValues(False, False)
            button_state.TestHistory.SetValues(False, False)

            button_state.MessageCenter.SetValues(True, True)

            Me.SimplifiedMenuController.SetButtonEnabledState(button_state_collection)

            Me.ControlBox = True

        End If

    End Sub

    ''' <summary>
    ''' Disables or enables the battery monitor in the MSeries Bottom Bar
    ''' </summary>
    ''' <param name="is_enabled">Boolean, true for enabled.</param>
    ''' <remarks></remarks>
    Private Sub SetMSeriesBatteryMonitorEnabledState(ByVal is_enabled As Boolean)

        Try

            If Me.isMSeries Then
                ' Grab the reference for MCIRunM
                Dim MCIRunM As Object = getComponentRef("MCIRunM")
                If MCIRunM IsNot Nothing Then
                    ' The monitor is touched only when GetAndUpdateBatteryStatus(True) reports
                    ' True.
                    If MCIRunM.GetAndUpdateBatteryStatus(True) = True Then
                        Dim BatteryMonitor As Object = MCIRunM.BatteryMonitor
                        BatteryMonitor.enabled = is_enabled
                    End If
                End If
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, String.Format("An error occurred while attempting to set MSeries bottom bar enabled to {0}", is_enabled))
        End Try

    End Sub

    ''' <summary>
    ''' Belmemex Method for setting the main window status panel text.
    ''' </summary>
    ''' <param name="text"></param>
    ''' <remarks></remarks>
    Public Sub UpdatelblStatus(Optional ByVal text As String = "")
        Try
            ' Only Nothing hides the label. The default "" leaves an empty label visible.
            If text IsNot Nothing Then
                _lblStatus.Text = text
                _lblStatus.Visible = True
            Else
                _lblStatus.Text = ""
                _lblStatus.Visible = False
            End If

            statusBar1.Refresh()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' get all open child windows to loop through and close
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CloseAllMDIChildren()
        Dim wind As Object
        Try
            ' MdiChildren returns an array, so closing children does not disturb the loop. The
            ' first exception stops the remaining closes without notice.
            For Each wind In Me.MdiChildren
                wind.close()
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Sub UpdateAssetCondition(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal severity_name As String, ByVal severity_color As String, ByVal severity_rank As String)

        Dim window_form As Object
        Dim args As New Global.belmemex.util.events.UpdateAssetHealthEvents.UpdateAssetHealthArgs
        With args
            .AssetOrgSite = asset_org_site
            .HealthName = severity_name
            .HealthLevelRank = severity_rank
            .HealthRGBColor = severity_color
            .AssetUUID = asset_UUID
        End With

        ' The health event is raised before the open windows are updated. Windows are called
        ' late-bound, and those without UpdateAssetCondition are skipped.
        Global.belmemex.util.events.UpdateAssetHealthEvents.RaiseAssetHealthChanged(args)

        Try
            For Each window_form In Me.MdiChildren
                Try
                    window_form.UpdateAssetCondition(asset_UUID, asset_org_site, as_db_site, as_db_id, as_type_code, severity_name, severity_color, severity_rank)
                Catch ex As Exception
                    ' Some forms do not implement an UpdateAssetCondition method, suppress the error
                End Try
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets an asset's health level through the data layer, by the signed-in agent (Diagnostic's fault-zone list, Set
    ''' Asset Health, which passes the name and level it showed), and shows the new level in the open windows that show
    ''' asset health (their UpdateAssetHealth).
    ''' </summary>
    Public Sub UpdateAssetHealthLevel(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal health_level_id As Integer, ByVal health_name As String, ByVal health_level As String, ByVal pdo As Object)
        If Not pdo.editAssetHealthLevel(asset_org_site, asset_UUID, health_level_id, activeSelection.agent.agent_org_site, activeSelection.agent.agent_uuid, activeSelection.site.site_code) Then Exit Sub
        Dim health_color As String = ""
        Global.belmemex.util.General.GetHealthLevel(pdo, asset_org_site, asset_UUID, health_level_id, health_name, health_color)
        For Each window_form As Object In Me.MdiChildren
            Try
                window_form.UpdateAssetHealth(asset_UUID, asset_org_site, health_name, health_color, health_level_id.ToString)
            Catch ex As Exception
                ' Windows that show no asset health have no UpdateAssetHealth.
            End Try
        Next
    End Sub

#Region " Process Method Interface "

    Public Sub AssetSelectionNotification(Optional ByVal override_cache As Boolean = False, _
                                          Optional ByVal interface_parameter As Object = Nothing)

        ' The Static cache lives as long as the form and starts as "0", so the first real asset
        ' always passes. The same uuid is ignored unless override_cache is True. The cache is set
        ' only after the broadcast, so an exception before it leaves the next call free to run.
        Static cached_asset_uuid As String = 0

        Try

            If activeSelection.asset.asset_UUID Is Nothing Then
                Exit Sub
            End If

            If cached_asset_uuid = activeSelection.asset.asset_UUID Then
                If override_cache = False Then
                    'ignore multiple calls from different methods that initiate the same notification
                    Exit Sub
                End If
            End If

            Call DisableAutoTestButtons()

            ' After menu items' flags are set/reset, pass the message to all searchitems
            Me.CallMethodInterface("AssetSelectionNotification", interface_parameter)

            'assign the cache
            cached_asset_uuid = activeSelection.asset.asset_UUID
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Executes a UI or component's method.
    ''' </summary>
    ''' <param name="method_name">String name of the method</param>
    ''' <param name="component_name">String name of the component containing method</param>
    ''' <param name="menu_object_array">Array of objects</param>
    ''' <remarks></remarks>
    Public Sub executeMethod(ByVal method_name As String, ByVal component_name As String, Optional ByRef menu_object_array As Object() = Nothing)

        Dim componentRef As ComponentRefAttributes

        Try

            ' Only lowercase "ui" goes to uiMethods, and component names are matched
            ' case-sensitively. The first match handles the call, and a name that matches nothing
            ' is ignored silently.
            If component_name = "ui" Then
                uiMethods(method_name)
                Exit Sub
            End If

            For Each componentRef In _componentRefArrayList
                If componentRef.componentName = component_name Then

                    Try

                        If componentRef.ref IsNot Nothing Then
                            componentRef.ref.methodInterface(method_name, menu_object_array)
                        Else
                            MessageBox.Show(MultiLang.TranslateFormat("Please install/verify the {0} component if you would like to use this feature.", component_name),
                                            MultiLang.Translate("Error"),
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning)
                        End If

                    Catch ex As NullReferenceException
                        ' Only a NullReferenceException from the component is reported here. Other
                        ' exceptions reach the outer catch, which shows their message.
                        MessageBox.Show(MultiLang.TranslateFormat("An error occurred: {0}", ex.Message), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try

                    'found the correct component terminate the loop
                    Exit For
                End If
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "-- Exception Reached MainForm --")
            MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Perform a UI Method
    ''' </summary>
    ''' <param name="method_name"></param>
    ''' <remarks></remarks>
    Private Sub uiMethods(ByVal method_name As String)

        ' Method names are matched case-sensitively, and unknown names are ignored. Exceptions,
        ' such as a missing AssetManager for showSearchPreferences, propagate to the outer catch
        ' in executeMethod.
        Select Case method_name

            Case "uiclose"
                Me.Close()

            Case "timezone"
                'Instantiate and show the timezone Information
                Dim frmTimeZone As New TimeZoneForm()
                Me.AddForm(frmTimeZone)
                frmTimeZone.setUiRef(Me)
                frmTimeZone.setpdoRef(getComponentRef("pdl"))
                frmTimeZone.init()
                frmTimeZone.Show()

            Case "tile"
                Me.LayoutMdi(MdiLayout.TileVertical)

            Case "tileCascade"
                Me.LayoutMdi(MdiLayout.Cascade)

            Case "closeChildren"
                Me.CloseAllMDIChildren()

            Case "showSearchPreferences"
                Dim AssetMgrObject As Object = getComponentRef("AssetManager")
                AssetMgrObject.methodinterface("showSearchPreferences")

            Case "simplifiedui"
                Me.StartAnalystGUI()

        End Select

    End Sub

    Private Sub StartAnalystGUI()

        Try

            ' The container and its business layers are built only once. Later calls, such as the
            ' simplifiedui menu, reuse the container and only attach its form again.
            If Me.SimpleContainer Is Nothing Then
                Dim pdlRef As Object = getComponentRef("pdl")

                ' The reference holder must be initialized before the business layers are built,
                ' because TestSetupBL takes ReferenceHolder.Pdl.
                LantaNor.ReferenceHolder.InitializePdo(Me._appmode, Me.Licensing, activeSelection.agent, pdlRef.getPDOLocation, Me._pdo.connectToken)

                Dim currentAppMode As Global.belmemex.util.AppMode = activeSelection.appMode

                Dim refs As ReferenceObjects = ReferenceObjects.CreateReferenceObject(Me)

                Dim _CurrentSiteInfo As New ZenroLin.SiteInfo.CurrentSiteInfo(activeSelection.site.site_code)
                CurrentAppInfo.Initialize(Me.GetAppMode, refs)

                Dim _CurrentAgentInfo As New ZenroLin.AgentInfo.CurrentAgentInfo(activeSelection.agent.agent_org_site, activeSelection.agent.agent_uuid)

                Dim _watchListBusinessLayer As New BelteDor.AssetManager.WatchListBL(New LantaNor.AssetManager.WatchListDAL)
                Dim _messageBusinessLayer As New BelteDor.Messaging.MessagesBL(New LantaNor.Messaging.MessagesDAL, _CurrentAgentInfo, _CurrentSiteInfo)
                Dim _searchBusinessLayer As New BelteDor.AssetManager.SearchBL(New LantaNor.AssetManager.SearchDAL)
                Dim _testSetupBusinessLayer As New BelteDor.AssetManager.TestSetupBL(New LantaNor.Emax.EmaxTestSetupDAL, LantaNor.ReferenceHolder.Pdl)
                Dim _assetInfoBusinessLayer As New BelteDor.AssetManager.AssetInfoBL(New LantaNor.AssetManager.AssetInfoDal)
                Dim _schedulerBusinessLayer As New BelteDor.Scheduler.SchedulerBL(New LantaNor.Scheduler.SchedulerDAL)
                Dim _agentBusinessLayer As New BelteDor.Agent.AgentInfoBL(New LantaNor.Agent.AgentInfoDAL)

                Me.SimpleContainer = New MCEGoldGUI.Simplified.SimpleContainerController(refs, _watchListBusinessLayer, _messageBusinessLayer, _searchBusinessLayer,
                                                                              _testSetupBusinessLayer, _assetInfoBusinessLayer,
                                                                              _schedulerBusinessLayer, _agentBusinessLayer)

                MCEGoldGUI.GLOBALS.References = refs
            End If

            Dim simpleFormRef As Form = Me.SimpleContainer.GetContainerForm

            IsMdiContainer = True
            simpleFormRef.MdiParent = Me
            ' A MaximumSize of 0 by 0 removes the size limit so the docked form can fill its
            ' parent.
            simpleFormRef.MaximumSize = New Drawing.Size(0, 0)
            If simpleFormRef.Parent IsNot Nothing Then
                simpleFormRef.Size = simpleFormRef.Parent.Size
            End If

            simpleFormRef.FormBorderStyle = FormBorderStyle.None
            simpleFormRef.ControlBox = False
            simpleFormRef.ShowIcon = True
            simpleFormRef.MinimizeBox = False
            simpleFormRef.MaximizeBox = False
            simpleFormRef.Dock = DockStyle.Fill

            If simpleFormRef.MdiParent IsNot Nothing Then
                If simpleFormRef.MainMenuStrip IsNot Nothing Then
                    simpleFormRef.MainMenuStrip.Hide()
                End If

                CObj(simpleFormRef.MdiParent).hidetoolbar()
                If simpleFormRef.MainMenuStrip IsNot Nothing Then
                    simpleFormRef.MainMenuStrip.Show()
                End If
                CObj(simpleFormRef.MdiParent).showtoolbar()
            Else
                'if we are not an mdi form, we must be in non-maximized state.
                simpleFormRef.WindowState = FormWindowState.Normal
            End If

            simpleFormRef.Dock = DockStyle.Fill

            Me.AddForm(simpleFormRef)

            Me.SimpleContainer.Show()

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' This method sets 13BA
    ''' </summary>
    ''' <remarks>
    ''' 13BA- Private sub to disableautotestbuttons from mainform processmethodinterface method
    ''' </remarks>
    Private Sub DisableAutoTestButtons()
        Static disabled_asset_type_ids() As Integer = New Integer() {1}

        Try
            Dim enable_button As Boolean = True

            For Each disabledTypeId As Integer In disabled_asset_type_ids
                ' For an asset whose type id is in the list (1), the two auto-test buttons end up
                ' enabled. Any other asset type disables them, because Enabled is set to Not
                ' enable_button.
                If activeSelection.asset.belmemex_as_type_id = disabledTypeId Then
                    enable_button = False
                    Exit For
                End If
            Next

            For Each tool_bar_button As ToolBarButton In _toolBar1.Buttons
                ' Every toolbar button Tag must be a ToolBarTagData. Otherwise the cast fails, and
                ' the remaining buttons keep their state.
                Dim tool_bar_data As ToolBarTagData = CType(tool_bar_button.Tag, ToolBarTagData)
                If tool_bar_data.IsTest And (tool_bar_data.Method.ToLower = "TestAutoFaultZones".ToLower() Or tool_bar_data.Method.ToLower = "ShowMCEAutoTestButton".ToLower()) Then
                    tool_bar_button.Enabled = Not enable_button
                End If
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub RefreshAndUpdateInfo(ByVal refresh_object As Object)
        Try
            Me.CallMethodInterface("RefreshAndUpdateInfo", refresh_object)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Initiates the method interface for all components of a registered method
    ''' </summary>
    ''' <param name="interface_name"></param>
    ''' <remarks></remarks>
    Private Sub CallMethodInterface(ByVal interface_name As String, ByVal interfaee_parameter As Object)


        ' Every loaded component receives the call. A component that fails, or has no reference,
        ' is skipped without notice.
        For Each component_ref As ComponentRefAttributes In _componentRefArrayList
            Try
                component_ref.ref.methodinterface(interface_name, interfaee_parameter)
            Catch ex As Exception
                'Continue onto the next component, if any fail
            End Try
        Next

    End Sub


    Public Sub SiteSelectionNotification()
        Try
            If activeSelection.site Is Nothing Then
                Exit Sub
            End If

            Call CallMethodInterface("SiteSelectionNotification", Nothing)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub SegmentSelectionNotification()
        Try
            If activeSelection.segment Is Nothing Then
                Exit Sub
            End If

            Call CallMethodInterface("SegmentSelectionNotification", Nothing)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub UpdateAssetName(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal new_name As String)

        Dim window_form As Object

        Try
            For Each window_form In Me.MdiChildren
                Try
                    window_form.updateassetname(asset_UUID, asset_org_site, as_db_site, as_db_id, as_type_code, new_name)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub UpdateAssetNamePlate(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String)

        Dim window_form As Object

        Try
            For Each window_form In Me.MdiChildren
                Try
                    window_form.UpdateAssetNamePlate(asset_UUID, asset_org_site, as_db_site, as_db_id, as_type_code)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

#End Region

#End Region

#Region " Properties "


    Private Function getRDMSMode(ByVal connect_token As Global.belmemex.util.ConnectionToken) As String
        Dim retval As String
        Dim sqlsmo As New Global.belmemex.util.SQLSMO_Interface

        retval = ""

        Try
            sqlsmo.initialize(connect_token, False)
            ' The mode is read from retval after the call. Any failure gives "", which the MSDE
            ' licence check treats as a mismatch.
            sqlsmo.RDMS_Info("0", "0", "0", retval, "0", "0", "0")
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            retval = ""
        End Try

        Return retval
    End Function


    Public Function GetAppMode() As Global.belmemex.util.AppMode
        Return activeSelection.appMode
    End Function

#End Region

#Region " Member Control Operations "

    ''' <summary>
    ''' Public function to return the collection of controls 
    ''' that reside on this form
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUIControls() As Control.ControlCollection
        Return Me.Controls
    End Function

#End Region

#Region " Belmemex Public Method Interfaces "

    ''' <summary>
    ''' ReadOnly Function used to determine if user is MCE Failure support... Internal staff.
    ''' </summary>
    ''' <returns>Returns a Boolean value.</returns>
    ''' <remarks></remarks>
    Public Function IsInternal() As Boolean
        Return Me.Licensing.IsInternal
    End Function

    ''' <summary>
    ''' Readonly Property that gets the Z Number in the DSS file and returns a string.
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function GetDssZNumber() As String
        Return CStr(Me.Licensing.Z8Number)
    End Function

    Public Function ContainsEMaxTech() As Boolean
        Return activeSelection.TechComponent.Tables.Contains("emax")
    End Function

    ''' <summary>
    ''' Ensure the MCE Tech table (which holds the component version, expected file
    ''' and expected size).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsMCETech() As Boolean
        Return activeSelection.TechComponent.Tables.Contains("mce")
    End Function

    ''' <summary>
    ''' Return the belmemex tech component DataSet for getting various installed component versions.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTechComponentDS() As DataSet
        Return activeSelection.TechComponent
    End Function

    Public Function GetFileSaveLocation() As String
        Return Me._fileSaveLocation.GetFileSaveLocation
    End Function


    ''' <summary>
    ''' This gives back the true path
    ''' </summary>
    ''' <returns>String: path without filename</returns>
    ''' <remarks>      
    ''' Modified to get the true (Not Win7 Alternate Profile based) system Path for the My Docs directory.
    ''' My Documents is no longer an emunerated value in Win7 it is switched to Personal.  
    ''' The SpecialFolder property of the OpenFileDialog no longer identifies with the  Personal emuneration value.
    ''' Instead when selecting from the UI the path is pointing underneath %windir% under App Data roaming... 
    ''' When it should actually be point to %HomePath%:\Users\<user>\Documents\
    ''' Additionally with the included manifest for Win7, explicit UAC permissions are no longer are needed to access from path.
    ''' Check the belmemex.util.FileSaveLocation module for how we're handling with the API call
    ''' </remarks>
    Public Function GetDefaultFileSaveLocation() As String
        Return Me._fileSaveLocation.GetDefaultFileSaveLocation
    End Function

    Public Sub UpdateDefaultSaveLocation(ByVal save_path As String)
        Me._fileSaveLocation.UpdateDefaultSaveLocation(save_path)
    End Sub

    Public Function GetPathDirectory(ByVal path As String) As String
        Return Me._fileSaveLocation.GetPathDirectory(path)
    End Function

    Private Sub DataRetrievalFinished_Handler(ByVal sender As Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs)
        Me.SetToDefaultCursor()
    End Sub

    Private Sub DataRetrievalStarted_Handler(ByVal sender As Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs)
        Me.SetCursorToWait()

        ' The progress window runs on its own thread with its own modal loop, so it stays visible
        ' while the UI thread is busy. DataRetrievalFinished only restores the cursor.
        Dim doing_work_thread As New Threading.Thread(AddressOf OpenProgressWindow)
        doing_work_thread.Start(sender)
    End Sub

    Private Sub OpenProgressWindow(ByVal params As Object)
        Try
            Dim doing_work_form As New DoingWork
            doing_work_form.FormInitialize(params)

            doing_work_form.ShowDialog()

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    Public Sub SetCursorToWait()
        Me.Cursor = Cursors.WaitCursor
    End Sub

    Public Sub SetToDefaultCursor()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Allows the forms to access the Z8 Number in order to set the TesterID
    ''' Should be more correctly named getTesterId().
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTesterIdFromCDKey() As String
        Return CStr(_licensing.SerialNumber)
    End Function

    ''' <summary>
    ''' Adds a form to the root MDI window
    ''' </summary>
    ''' <param name="form"></param>
    ''' <remarks></remarks>
    Public Sub AddForm(ByRef form As Form)
        Try
            ' MDI is switched on each time, so a form can be added even when startup left the main
            ' form a plain window.
            Me.IsMdiContainer = True
            form.MdiParent = Me

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Exposes the clientsize property and returns the Client Size... no clue why it is set to private by default.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetWorkspaceSize() As Drawing.Size
        Return Me.MdiClientSize
    End Function

#End Region

#Region " -- BELMEMEX Specific methodology and structure -- "

    Private Function GetSpVersionFromActiveSelection(ByVal active_selection As Global.belmemex.util.selection.ActiveSelection) As String
        Dim sp_version_string As String = ""

        ' In VB a Nothing spVersion compares equal to "", so it gives an empty string; "3" gives "
        ' SP 3".
        If active_selection.spVersion <> "" Then
            sp_version_string = " SP " & active_selection.spVersion
        End If

        Return sp_version_string
    End Function

    Private Function GetSrVersionFromActiveSelection(ByVal active_selection As Global.belmemex.util.selection.ActiveSelection) As String
        Dim sr_version_string As String = ""

        If active_selection.srVersion <> "" Then
            sr_version_string = " SR " & active_selection.srVersion
        End If

        Return sr_version_string
    End Function

    Private Sub GetMceGoldVersion(ByRef ui_version As String)
        If Not Application.StartupPath.ToLower().EndsWith("bin") Then

            ' Only an installed copy reads setup.isn. When running from "bin", ui_version is left
            ' as it was passed in.
            ui_version = Me.getMceGoldVersionFromISN()
        End If
    End Sub

    Private Function FormatVersionForSplash(ByVal mcegold_version As String, _
                                            ByVal sp_version_string As String, _
                                            ByVal sr_version_string As String) As String
        Dim mcegold_ui_version_splash As String

        mcegold_ui_version_splash = Me.filterVersionForSplash(mcegold_version)

        ' With both parts set the result reads like "Version: 4.2.17 SP 3 SR 1".
        Return MultiLang.Translate("Version: ") & _
                mcegold_ui_version_splash & _
                sp_version_string & sr_version_string

    End Function

    Private Function getRegistryToMemoryStream(ByVal ui_assembly_location As String,
                                               ByVal reg_file_name As String) _
                                               As IO.MemoryStream
        Dim reg_memory_stream As New IO.MemoryStream

        ' Same "bin" versus "Req" layout rule as VerifyPathsExistenceInRegFile.
        If Application.StartupPath.ToLower().EndsWith("bin") Then
            General.getEncodedXMLFile(IO.Path.Combine(ui_assembly_location, reg_file_name), reg_memory_stream)
        Else
            General.getEncodedXMLFile(IO.Path.Combine(ui_assembly_location, "Req", reg_file_name), reg_memory_stream)
        End If

        Return reg_memory_stream

    End Function

    Private Function LoadComponentList(ByVal reg_memory_stream As IO.MemoryStream) _
                                                As List(Of ComponentAttributes)
        Dim component_list As List(Of ComponentAttributes)
        Dim component_data_set As DataSet

        ' The stream is rewound first because it may already have been read.
        reg_memory_stream.Position = 0

        component_list = New List(Of ComponentAttributes)

        component_data_set = New DataSet
        component_data_set.ReadXml(reg_memory_stream)

        Dim reg_file As New RegFile(component_data_set)
        component_list = reg_file.GetComponentsList
        ' With no components listed, the process ends at once through End, without any closing
        ' events.
        If component_list.Count = 0 Then
            End
        End If

        Return component_list

    End Function

    Private Sub InitializeLocalPdo(ByVal app_mode As Global.belmemex.util.AppMode, ByRef local_pdo As Object)

        ' The data layer puts the signed-in agent on the tests it is given to save (its AgentId), and the licence's
        ' enterprise and serial number on the rows it makes (a new site's code).
        _pdo.setAgent = activeSelection.agent
        _pdo.setLicensing = _licensing
        ' Only Technician gets a local pdo. It is taken from the login dialog and initialized in
        ' Tester mode, and every other mode clears it.
        If app_mode = Global.belmemex.util.AppMode.Technician Then
            local_pdo = _login.getlocalPDO()
            If local_pdo IsNot Nothing Then

                'If originally in technician mode, setup the pdo object here
                local_pdo.inititializePDO(Global.belmemex.util.AppMode.Tester, Me.Licensing, activeSelection.agent, local_pdo.getPDOLocation)

            End If
        Else
            local_pdo = Nothing
        End If

    End Sub

#End Region

End Class
End Namespace
