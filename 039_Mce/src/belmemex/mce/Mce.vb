' Acts as the component's entry point to a host application. The host first supplies the assembly
' location and references to a UI object, a pdo object and a report object. It then loads the
' component XML config, which isTestEnabled, isDataEnabled and getMethodName query by id. Host
' requests arrive as lowercase string names in methodInterface, which checks the active asset
' selection and then forwards the stored references and the request to the MceInterface object.
' ShowDataCapture and DisplayDataInterface map a test type to a capture form or a data view.
' Because _ui and _pdo are late-bound Objects, their setters must run before methodInterface.
Imports ZenroLin
Imports ZenroLin.Simplified
Imports ZenroLin.Simplified.Interfaces
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects

Namespace belmemex.mce
Public Class Mce : Implements IDisplayDataInterface
    Public testSelection As New FormTestSelect
    Private _ui As Object
    Private _pdo As Object
    Private _report As Object
    ''' <summary>
    ''' Rewritten by checkRights just before the auto-test button path reads it. It starts False,
    ''' and if checkRights throws, the previous value is kept.
    ''' </summary>
    Private _performTestRight As Boolean = False
    ''' <summary>
    ''' Shared across instances; it forms the config file name (mceComp.xml) and is the caption of
    ''' error boxes.
    ''' </summary>
    Friend Shared name As String = "mce"

    ''' <summary>
    ''' The same MceInterface object receives every forwarded request; methodInterface reapplies the
    ''' UI, pdo, report and location to it before each dispatch.
    ''' </summary>
    Private _componentInterface As MceInterface = MceInterface.GetInstance
    ''' <summary>
    ''' Root folder for the Req subfolder; it must be set through setLocation before the config,
    ''' alarm rules or object definitions are loaded.
    ''' </summary>
    Friend assemblyLocation As String

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo_ref As Object)
        _pdo = pdo_ref
    End Sub
    Public Sub setUiRef(ByRef ui_ref As Object)
        _ui = ui_ref
        ' The UI reference is also handed to GetBelmemexTechTypeId, which is shared rather than
        ' held per instance.
        GetBelmemexTechTypeId.UiRef = ui_ref
    End Sub
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            _report = value
        End Set
    End Property


    ''' <summary>
    ''' Filled only by loadConfigEmaxXml; its "Test" and "Data" tables are what isEnabled and
    ''' getMethodName search.
    ''' </summary>
    Private _configDS As New DataSet
    Public Sub loadConfigEmaxXml()
        ' Resolves to <assemblyLocation>\Req\mceComp.xml.
        Dim strFile As String = System.IO.Path.Combine(assemblyLocation, "Req", name & "Comp.xml")
        Try
            ' load the dataset
            _configDS.ReadXml(strFile)
        Catch ex As Exception
            ' On a bad or missing file, only a message is shown and the dataset keeps its old
            ' contents, which are empty on a first load, so every later isEnabled call returns
            ' False.
            MessageBox.Show(MultiLang.TranslateFormat("Please check the {0} file, this file cannot be Loaded.{1}The XML may not be properly formed...{1}Trying Location: {0}", strFile, Environment.NewLine), name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Function isTestEnabled(ByVal test_id As String) As Boolean
        Return isEnabled("Test", test_id)
    End Function
    Public Function isDataEnabled(ByVal test_id As String) As Boolean
        Return isEnabled("Data", test_id)
    End Function
    ''' <summary>
    ''' Looks up the first row whose id matches in the named table and reports whether its "enabled"
    ''' column reads "true" in any letter case. A missing table, failed query or no match all give
    ''' False.
    ''' </summary>
    Public Function isEnabled(ByVal table_name As String, ByVal test_id As String) As Boolean
        Dim dr As DataRow() = Nothing
        Try
            ' Single quotes are doubled so the id stays one literal; id O'Neil becomes the filter
            ' id = 'O''Neil'. If the table is not in the dataset, the call throws, a message is
            ' shown and dr stays Nothing.
            dr = _configDS.Tables(table_name).Select("id = '" & Replace(test_id, "'", "''") & "'")
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("DataSet query failed"), name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        If dr Is Nothing Then
            Return False
        Else
            If dr.Length = 0 Then
                Return False
            End If
        End If
        Dim test_true As String = "true"
        ' Only the first matching row counts if ids repeat; "True" or "TRUE" lower to "true" and
        ' enable, while "yes" or "1" do not.
        Dim enabled_string As String = dr(0).Item("enabled").ToLower
        If enabled_string = test_true Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same lookup as isEnabled, but it returns the row's "method" column in lowercase. It returns
    ''' Nothing when the query fails or finds no row, so callers must handle Nothing.
    ''' </summary>
    Public Function getMethodName(ByVal table_name As String, ByVal test_id As String) As String
        Dim dr As DataRow() = Nothing
        Try
            dr = _configDS.Tables(table_name).Select("id = '" & Replace(test_id, "'", "''") & "'")
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("DataSet query failed"), name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        If dr Is Nothing Then
            Return Nothing
        Else
            If dr.Length = 0 Then
                Return Nothing
            End If
        End If
        Dim method_string As String = dr(0).Item("method").ToLower
        Return method_string
    End Function

    ''' <summary>
    ''' Builds and initializes the capture form for the setup's test type; every case wraps the UI
    ''' reference in a new ReferenceObjects. AC Analyst reuses StandardTestForm but initializes its
    ''' analyst view instead. Unknown types and any exception during form construction return
    ''' Nothing.
    ''' </summary>
    Public Function ShowDataCapture(ByVal test_setup As ZenroLin.ITestSetup) As IFormStackable Implements IDisplayDataInterface.ShowDataCapture
        Try
            Dim ui_ref As New ReferenceObjects(_ui)
            Select Case test_setup.TestType
                Case BelmemexTestTypes.BarToBar
                    Dim test_form As New BarToBarTestForm(ui_ref, test_setup)
                    test_form.FormInitialize()
                    Return test_form
                Case BelmemexTestTypes.ACStandard
                    Dim test_form As New StandardTestForm(ui_ref, test_setup)
                    test_form.FormInitialize()
                    Return test_form
                Case BelmemexTestTypes.DCStandard, BelmemexTestTypes.Synchronous, BelmemexTestTypes.ResistorBank
                    Dim test_form As New StandardTestForm(ui_ref, test_setup)
                    test_form.FormInitialize()
                    Return test_form
                Case BelmemexTestTypes.PolarizationIndex
                    Dim test_form As New PITestForm(ui_ref, test_setup)
                    test_form.FormInitialize()
                    Return test_form
                Case BelmemexTestTypes.RIC
                    Dim test_form As New RICTestForm(ui_ref, test_setup)
                    test_form.FormInitialize()
                    Return test_form
                Case BelmemexTestTypes.StepVoltage
                    Dim test_form As New StepVoltageTestForm(ui_ref, test_setup)
                    test_form.FormInitialize()
                    Return test_form
                Case BelmemexTestTypes.ACAnalyst
                    Dim test_form As New StandardTestForm(ui_ref, test_setup)
                    test_form.FormInitializeAnalystView()
                    Return test_form
                Case Else
                    Debug.Warning("No test type that was handled by ShowDataCapture in MCE")
                    Return Nothing
            End Select


        Catch ex As Exception
            Debug.DisplayError(ex)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' AC Standard, DC Standard, Synchronous and Resistor Bank ask the interface for standard data
    ''' but hand back Nothing. PI, step voltage, RIC and bar-to-bar return whatever form the
    ''' interface produces. Unknown types log and return Nothing.
    ''' </summary>
    Public Function DisplayDataInterface(ByVal data_requested_args As ZenroLin.TestDataIdentifierArgs) As IFormStackable Implements IDisplayDataInterface.DisplayDataInterface
        Try
            Select Case data_requested_args.TestType
                Case BelmemexTestTypes.ACStandard
                    _componentInterface.GetStandardTestData(data_requested_args)
                    Return Nothing
                Case BelmemexTestTypes.PolarizationIndex
                    Return _componentInterface.GetPIData(data_requested_args)
                Case BelmemexTestTypes.StepVoltage
                    Return _componentInterface.GetStepVoltageData(data_requested_args)
                Case BelmemexTestTypes.RIC
                    Return _componentInterface.GetRICData(data_requested_args)
                Case BelmemexTestTypes.BarToBar
                    Return _componentInterface.GetBarToBarData(data_requested_args)
                Case BelmemexTestTypes.DCStandard, BelmemexTestTypes.Synchronous, BelmemexTestTypes.ResistorBank
                    _componentInterface.GetStandardTestData(data_requested_args)
                    Return Nothing
                Case Else
                    Debug.Danger("Didnt find the specified interface!: " & data_requested_args.TestType)
                    Return Nothing
            End Select
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Dispatches a named request. Names are trimmed and lowercased, so "ShowRICTest " matches
    ''' "showrictest". Most requests first pass an asset validity gate, then the shared interface is
    ''' refreshed with this object's references and the matching case runs. Unmatched names and most
    ''' cases return Nothing; only the chart, alarm, setup and close cases return a value.
    ''' </summary>
    Function methodInterface(ByVal interface_name As String, ByRef interface_object As Object) As Object
        If interface_name <> Nothing Then
            interface_name = interface_name.Trim.ToLower
        End If
        ' Answered before _ui is touched, so a new test selection form can be created even with no
        ' active selection.
        If interface_name.ToLower = "getNewFormTestSelect".ToLower Then Return New FormTestSelect
        '' continue with functionality only and only if there is a valid asset and segment id available.
        '---Begin Valid ID Test - this ensures no alarms are created
        '--- or any other record is touched without an asset id.
        Dim asset_id As String = _ui.activeSelection.asset.asset_UUID
        Dim segment_id As String = _ui.activeSelection.asset.asset_org_site

        ' Lifecycle, alarm and setup requests, selection notifications, startup, and any call made
        ' in multi-select mode skip the check that a single existing asset is selected. Every
        ' other request needs both ids and a nonzero asset count from pdo.
        If Not (
            interface_name = "closecomponent" Or
            interface_name = "setznumber" Or
            interface_name = "setassetalarm" Or
            interface_name = "setassettestsetup" Or
            interface_name = "setmodelalarm" Or
            interface_name = "setmodeltestsetup" Or
            _ui.activeSelection.isMultiSelectMode() Or
            interface_name.ToLower = "siteselectionnotification" Or interface_name.ToLower = "segmentselectionnotification" Or interface_name = "startup" Or interface_name = "assetselectionnotification") Then
            If asset_id Is Nothing Or segment_id Is Nothing Then
                ' Only the title differs: a non-asset node gets "Not an Asset", otherwise "No
                ' Asset Selected".
                If Not _ui.activeSelection.nodeType = "asset" Then
                    InformUser.NoAssetSelected("No Asset Selected", "You must first select an asset!")
                Else
                    InformUser.NoAssetSelected("Not an Asset", "You must first select an asset!")
                End If
                Return Nothing
            Else
                Dim count As Int32

                Try

                    count = _pdo.getAssetCount(segment_id, asset_id)
                    ' A count of zero for the site and asset pair is treated as a deleted asset,
                    ' and the request is dropped.
                    If count = 0 Then
                        MessageBox.Show(MultiLang.Translate("This Asset has been deleted"), MultiLang.Translate("Deleted Asset"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return Nothing
                    End If

                Catch ex As Exception

                    ' A failed count query is split into two cases through the AssetManager
                    ' component's connection test: a lost server connection or some other failure.
                    ' Both show a warning, log the error and drop the request.
                    Dim componentRef As Object = _ui.getComponentRef("AssetManager")
                    If Not componentRef.testConnection Then
                        MessageBox.Show(MultiLang.Translate("Could not connect to the Server. Please check your connection."), _
                                        MultiLang.Translate("Refresh Status"), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Warning)
                    Else
                        MessageBox.Show(MultiLang.Translate("Could not gather information connected to the asset."), _
                                        MultiLang.Translate("Refresh Status"), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Warning)

                    End If
                    Debug.DisplayError(ex, "")
                    Return Nothing

                End Try
            End If
        End If


        ' Pushed on every call so the interface always works against the current references,
        ' whichever Mce instance called it last.
        _componentInterface.setUiRef(_ui)
        _componentInterface.setpdoRef(_pdo)
        _componentInterface.setReportRef = _report
        _componentInterface.setLocation = assemblyLocation

        Select Case interface_name
            '-------------------------------------------------- DATA INTERFACES VIA CTRL D
            Case "showpolarizationindexdata"
                ' These data views open with Nothing; dielectric absorption data uses the same PI
                ' data form as polarization index.
                _componentInterface.initFormPIData(Nothing)
            Case "showdielecabsorpdata"
                _componentInterface.initFormPIData(Nothing)
            Case "showricdata"
                _componentInterface.initFormRICData(Nothing)
            Case "showstepvoltagedata"
                _componentInterface.initFormStepVoltageData(Nothing)
            Case "showbartobardata"
                _componentInterface.initFormBarToBarData(Nothing)

                '-------------------------------------------------- DATA INTERFACES VIA CTRL-F
            Case "showpolarizationindextest"
                ' Each test-form case takes the test selection from the component registered under
                ' "1" and gives it to the interface before opening the form, because the form
                ' initializers run after that reference is set.
                Dim tgc_ref As Object = _ui.getComponentRef("1")
                _componentInterface.setTestSelectionRef = tgc_ref.testSelection()
                _componentInterface.initFormPITest()
            Case "showstepvoltagetest"
                Dim tgc_ref As Object = _ui.getComponentRef("1")
                _componentInterface.setTestSelectionRef = tgc_ref.testSelection()
                _componentInterface.initFormStepVoltageTest()
            Case "showrictest"
                Dim tgc_ref As Object = _ui.getComponentRef("1")
                _componentInterface.setTestSelectionRef = tgc_ref.testSelection()
                _componentInterface.initFormRICTest()
            Case "showbartobartest"
                Dim tgc_ref As Object = _ui.getComponentRef("1")
                _componentInterface.setTestSelectionRef = tgc_ref.testSelection()
                ' Bar-to-bar testing uses a separate form initializer when the UI reports the M
                ' series.
                If _ui.isMSeries Then
                    _componentInterface.initFormBarToBarTestMSeries()
                Else
                    _componentInterface.initFormBarToBarTest()
                End If

            Case "showacstandardtest"
                Dim tgc_ref As Object = _ui.getComponentRef("1")
                _componentInterface.setTestSelectionRef = tgc_ref.testSelection()
                ' False here and for the other standard test kinds; only the auto-test button path
                ' at the end of this block passes True.
                _componentInterface.initFormStandardTest(False)
            Case "showdcstandardtest"
                Dim tgc_ref As Object = _ui.getComponentRef("1")
                _componentInterface.setTestSelectionRef = tgc_ref.testSelection()
                _componentInterface.initFormStandardTest(False)
            ' Unlike the other test cases, the combo DC test opens without fetching a test
            ' selection.
            Case "showDCComboTest".ToLower
                _componentInterface.initComboDcStandardTest()
            Case "showsynchronoustest"
                Dim tgc_ref As Object = _ui.getComponentRef("1")
                _componentInterface.setTestSelectionRef = tgc_ref.testSelection()
                _componentInterface.initFormStandardTest(False)
            Case "showresistorbanktest"
                Dim tgc_ref As Object = _ui.getComponentRef("1")
                _componentInterface.setTestSelectionRef = tgc_ref.testSelection()
                _componentInterface.initFormStandardTest(False)
            Case "showmceautotest"
                Dim tgc_ref As Object = _ui.getComponentRef("1")
                _componentInterface.setTestSelectionRef = tgc_ref.testSelection()
                _componentInterface.initFormStandardTest(False)

            Case "showmceautotestbutton"
                ' The auto-test button checks run in this order: locked-out asset type, test
                ' rights, asset node, single selection. The first failure shows a message and
                ' drops the request.
                If _ui.CheckLockoutAssetType(_ui.activeSelection.asset.belmemex_as_type_id) = True Then
                    MessageBox.Show(MultiLang.TranslateFormat("Tests are not allowed for {0}", _ui.activeSelection.asset.belmemex_as_type_name), MultiLang.Translate("Test Selection"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return Nothing
                End If

                ' Must run before the field is read, since the field holds only the result of the
                ' latest check.
                checkRights()
                If Not _performTestRight Then
                    MessageBox.Show(MultiLang.Translate("Not authorized to perform tests"), MultiLang.Translate("MCE"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return Nothing
                End If

                If Not _ui.activeSelection.nodeType = "asset" Then
                    InformUser.NoAssetSelected(MultiLang.Translate("MCE Auto Test"), "You must first select an asset!")
                    Return Nothing
                End If

                ' Needed here because multi-select mode let this request past the asset gate
                ' above.
                If _ui.activeSelection.isMultiSelectMode Then
                    InformUser.Info(MultiLang.Translate("Please Select only ONE Asset."), MultiLang.Translate("MCE Auto Test"))
                    Return Nothing
                End If

                Dim tgc_ref As Object = _ui.getComponentRef("1")
                _componentInterface.setTestSelectionRef = tgc_ref.testSelection()
                _componentInterface.initFormStandardTest(True)

            ' The interface's result is read as a pair: element 0 is the chart object and element
            ' 1 is its dataset. A Nothing result gives a return object with both empty but the
            ' same fixed ids.
            Case "getChartForReport".ToLower

                Dim gfr As New methodInterfaceObjects.ChartReportReturnObject
                Dim data As Object = _componentInterface.getChartForReport(interface_object)

                gfr.TechClassID = "1" ' hard coded - mce specific
                gfr.ReturnTypeID = "0" ' hard coded - mce specific

                If data Is Nothing Then
                    gfr.ReturnObject = Nothing 'null value
                    gfr.ReturnDataSet = Nothing 'null value
                Else
                    gfr.ReturnObject = data(0)
                    gfr.ReturnDataSet = data(1)
                End If
                Return gfr
            Case "openChartForm".ToLower
                _componentInterface.openChartForm(interface_object)
            Case "setassetalarm"
                ' interface_object is expected to be an mceEmaxInterfaceObject carrying the asset,
                ' alarm and global datasets; the alarm is built against Req\MCEAlarmRules.xml.
                Dim mei As mceEmaxInterfaceObject = interface_object
                Return General.setNewAssetAlarm(mei.asset_dataset, mei.alarm_row, mei.global_aa_dataSet, System.IO.Path.Combine(assemblyLocation, "Req", "MCEAlarmRules.xml"))
            Case "setassettestsetup"
                ' The setup cases hand the same interface_object back to the caller after the
                ' interface has processed it.
                _componentInterface.setAssetTestSetup(interface_object)
                Return interface_object
            Case "setmodelalarm"
                Dim mei As mceEmaxInterfaceObject = interface_object
                ' Same rules file as the asset alarm, but it passes the alarm dataset where the
                ' asset case passes a single alarm row.
                Return General.setNewModelAlarm(mei.asset_dataset, mei.alarm_dataset, mei.global_aa_dataSet, System.IO.Path.Combine(assemblyLocation, "Req", "MCEAlarmRules.xml"))
            Case "setmodeltestsetup"
                _componentInterface.setModelTestSetup(interface_object)
                Return interface_object

            Case "closecomponent"
                Return _componentInterface.ParkMCEShuttle
            Case "setZNumber".ToLower
                _componentInterface.setZNumber()
            Case "startup".ToLower
                _componentInterface.startup()
            Case "checkTestSetupLockout".ToLower
                _componentInterface.CheckTestSetupLockout(interface_object)

                '---------------------------------- called from data view or delete 
            Case "showacstandarddata"
                ' The detail form opens only when interface_object is a boxed Integer; any other
                ' type gets a "no detailed data" message instead.
                If interface_object.GetType Is GetType(Integer) Then
                    _componentInterface.initFormStandardData(interface_object)
                Else
                    MessageBox.Show(MultiLang.Translate("No detailed data exists for AC Standard Tests"), MultiLang.Translate("No Detailed Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "showdcstandarddata"
                If interface_object.GetType Is GetType(Integer) Then
                    _componentInterface.initFormStandardData(interface_object)
                Else
                    MessageBox.Show(MultiLang.Translate("No detailed data exists for DC Standard Tests"), MultiLang.Translate("No Detailed Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "showstandardtestdata"
                If interface_object.GetType Is GetType(Integer) Then
                    _componentInterface.initFormStandardData(interface_object)
                Else
                    MessageBox.Show(MultiLang.Translate("No detailed data exists for Standard Tests"), MultiLang.Translate("No Detailed Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "showsynchronousdata"
                ' Synchronous and resistor bank data pass interface_object to the detail form
                ' without the Integer check used above.
                _componentInterface.initFormStandardData(interface_object)
            Case "showresistorbankdata"
                _componentInterface.initFormStandardData(interface_object)
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Grants the right outright in REPORT app mode; in any other mode it asks the agent rights for
    ''' PerformTests.
    ''' </summary>
    Private Sub checkRights()
        Try
            If _ui.activeSelection.appMode <> Global.belmemex.util.AppMode.REPORT Then
                _performTestRight = _ui.activeselection.agentrights.checkRights(agentRightsEnum.PerformTests)
            Else
                _performTestRight = True
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Reads Req\AvailableObjectsDef.XML under the assembly location; any exception is swallowed
    ''' and Nothing is returned, so callers must test for Nothing.
    ''' </summary>
    Public Function getAvailableObjectsDef() As DataSet

        Try
            Dim ds As DataSet = Global.belmemex.util.General.getDatasetFromXMLFile(System.IO.Path.Combine(assemblyLocation, "Req"), "AvailableObjectsDef.XML")
            Return ds


        Catch ex As Exception
            Return Nothing
        End Try

    End Function


End Class
End Namespace
