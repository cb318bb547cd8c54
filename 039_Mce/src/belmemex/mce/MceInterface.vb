' Acts as the single entry point through which the host application opens MCE test and data forms,
' exports bar-to-bar results to a spreadsheet, applies voltage limits from security credentials
' and runs module startup. The host first stores references to the data-access object, the UI
' object, the report and the current test selection through the setters; nearly every other method
' reads these late-bound, so they must be set before forms are opened. Data-view methods build a
' form from reference objects derived from the UI, initialize it, and either show it and keep it
' in child or return it unshown for stacking. Test methods also need the test setup DataSet
' carried by the test selection. openChartForm first rebuilds the active test-history selection
' from a chart record and only then dispatches to the matching data-form initializer.
Imports Mce.belmemex.mce.calibraton
Imports ZenroLin.Simplified
Imports belmemex
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects
Namespace belmemex.mce
''' <summary>
''' The collaborators are held as Object, so every call through pdo, ui, child and TestSelection is
''' late-bound and only resolved when that line runs.
''' </summary>
Public Class MceInterface

    Private pdo As Object
    Private report As Object
    Private ui As Object
    ''' <summary>
    ''' Holds the form most recently shown by one of the init methods; each successful call
    ''' overwrites it, and nothing here closes the previous one.
    ''' </summary>
    Private child As Object
    Private TestSelection As Object
    ''' <summary>
    ''' Shared instance handed out by GetInstance, so all callers share the same references and
    ''' child.
    ''' </summary>
    Private Shared myInstance As MceInterface
    ''' <summary>
    ''' Base folder that startup combines with "Req" to find the local calibration file; it must be
    ''' set through setLocation before startup runs.
    ''' </summary>
    Friend assemblyLocation As String

    ''' <summary>
    ''' Creates the instance on the first call and returns that same object on every later call.
    ''' </summary>
    Friend Shared Function GetInstance() As MceInterface
        If myInstance Is Nothing Then
            myInstance = New MceInterface()
        End If
        Return myInstance
    End Function

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the data-access object that all dataset queries in this class go through; the ByRef
    ''' parameter is only read, so the caller's variable is never changed.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo As Object)
        Me.pdo = pdo
    End Sub


    ''' <summary>
    ''' Stores the UI object used for form registration, mode checks, the active selection and
    ''' component lookup; nearly every method depends on it being set first.
    ''' </summary>
    Public Sub setUiRef(ByRef UI As Object)
        Me.ui = UI
    End Sub


    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            report = value
        End Set
    End Property

    ''' <summary>
    ''' The selection supplies test_setup to every test form; initFormStandardTest may also write a
    ''' freshly queried setup back into it.
    ''' </summary>
    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal value As Object)
            TestSelection = value
        End Set
    End Property

    ''' <summary>
    ''' Passes o to the form as its chart ID and registers the form with the UI before initializing
    ''' it. The form is shown, kept as child and followed by a UI refresh only when
    ''' FormInitialize(1) returns True; otherwise it stays registered but is never shown.
    ''' </summary>
    Friend Sub initFormPIData(Optional ByVal o As Object = Nothing)

        Dim pi As New PIData(ReferenceObjects.CreateReferenceObject(ui))
        pi.setChartID = o
        ui.addform(pi)
        If pi.FormInitialize(1) Then
            pi.Show()
            child = pi
            ui.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Builds a PI data form bound to dataArgs and returns it unshown so the caller can stack it;
    ''' the result of FormInitialize is not checked here.
    ''' </summary>
    Friend Function GetPIData(ByVal dataArgs As ZenroLin.TestDataIdentifierArgs) As ZenroLin.Simplified.IFormStackable
        Dim piForm As New PIDataForm(ReferenceObjects.CreateReferenceObject(ui), dataArgs)
        piForm.FormInitialize()

        Return piForm
    End Function

    ''' <summary>
    ''' Same pattern as GetPIData: the form is built for dataArgs, initialized and returned without
    ''' being shown.
    ''' </summary>
    Friend Function GetStepVoltageData(ByVal dataArgs As ZenroLin.TestDataIdentifierArgs) As ZenroLin.Simplified.IFormStackable
        Dim stepVoltageForm As New StepVoltageDataForm(ReferenceObjects.CreateReferenceObject(ui), dataArgs)
        stepVoltageForm.FormInitialize()

        Return stepVoltageForm
    End Function

    Friend Function GetRICData(ByVal dataArgs As ZenroLin.TestDataIdentifierArgs) As ZenroLin.Simplified.IFormStackable
        Dim ricForm As New RICDataForm(ReferenceObjects.CreateReferenceObject(ui), dataArgs)
        ricForm.FormInitialize()
        Return ricForm
    End Function

    Friend Function GetBarToBarData(ByVal dataArgs As ZenroLin.TestDataIdentifierArgs) As ZenroLin.Simplified.IFormStackable
        Dim btbForm As New BarToBarDataForm(ReferenceObjects.CreateReferenceObject(ui), dataArgs)
        btbForm.FormInitialize()
        Return btbForm
    End Function

    ''' <summary>
    ''' Unlike the PI, step-voltage and bar-to-bar variants, this ignores o and never sets a chart
    ''' ID, and the form is not registered through addform.
    ''' </summary>
    Friend Sub initFormRICData(Optional ByVal o As Object = Nothing)
        Dim MCERICData As New RICData(ReferenceObjects.CreateReferenceObject(ui))
        If MCERICData.FormInitialize(1) Then
            child = MCERICData
            child.Show()
            ui.Refresh()
        End If
    End Sub

    Friend Sub initFormStepVoltageData(Optional ByVal o As Object = Nothing)
        Dim MCEStepVoltData As New StepVoltageData(ReferenceObjects.CreateReferenceObject(ui))
        MCEStepVoltData.setChartID = o
        If MCEStepVoltData.FormInitialize(1) Then
            child = MCEStepVoltData
            child.Show()
            ui.Refresh()
        End If
    End Sub

    Friend Sub initFormBarToBarData(Optional ByVal o As Object = Nothing)
        Dim btbData As New BarToBarData(ReferenceObjects.CreateReferenceObject(ui))
        btbData.setChartID = o
        If btbData.FormInitialize(1) Then
            child = btbData
            child.Show()
            ui.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' In simplified mode the test runs on the calling thread. Otherwise it runs on a new thread
    ''' whose culture is set through MultiLang, so translated text on that thread matches the UI's
    ''' language.
    ''' </summary>
    Friend Sub initFormPITest()
        If ui.runningInSimplified() Then
            PITestNonMultiThread()
        Else

            Dim newThread As Threading.Thread = Nothing
            Try
                newThread = New Threading.Thread(AddressOf PITestNonMultiThread)
                MultiLang.SetThreadsCulture(newThread)
                newThread.Start()
            Catch ex As Exception
                newThread.Abort()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks the create-standard-data right first and stops with a message when it is missing. It
    ''' then builds the test identifier from the active test-history record and opens the standard
    ''' data form as a dialog. Any exception ends up in an error message box.
    ''' </summary>
    Friend Sub initFormStandardData(ByVal testHistoryFormHashCode As Integer)
        Try
            'check for standard data creation rights
            Dim checkRightsResult As Boolean = ui.activeselection.agentrights.checkrights(agentRightsEnum.CreateStandardData)
            If Not checkRightsResult Then
                MessageBox.Show(MultiLang.Translate("You do no have sufficient rights to perform that action"), MultiLang.Translate("Insufficient Rights"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Site and UUID identify the asset, while section, test type and GMT date narrow the
            ' record to one test.
            Dim dataArgs As ZenroLin.TestDataIdentifierArgs = New ZenroLin.TestDataIdentifierArgs
            dataArgs.Selection = New ZenroLin.SelectionIdentifier( _
                                    ui.activeselection.testhistory.asset_org_site, _
                                    ui.activeselection.testhistory.asset_UUID _
                                    )
            dataArgs.SectionType = ui.activeselection.testhistory.belmemex_as_sect_id
            dataArgs.TestType = ui.activeselection.testhistory.test_type_id ' Values are matched between Simplified And Classic
            dataArgs.TestDate = ui.activeselection.testhistory.gmt_date_time

            Dim standardTestDataHandler As IStandardTestDataHandler = New StandardTestDataHandler(ui, pdo, dataArgs)
            Dim standardTestForm As New StandardTestData(ui, pdo, standardTestDataHandler)
            standardTestForm.InitFormAsDialogBox()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error occurred: ") & ex.Message, MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as initFormStandardData, except the caller supplies dataArgs and a missing right
    ''' is reported through InformUser.ProgramError rather than a message box.
    ''' </summary>
    Friend Sub GetStandardTestData(ByVal dataArgs As ZenroLin.TestDataIdentifierArgs)
        Try
            'check for standard data creation rights
            Dim checkRightsResult As Boolean = ui.activeselection.agentrights.checkrights(agentRightsEnum.CreateStandardData)
            If Not checkRightsResult Then
                Call InformUser.ProgramError(MultiLang.Translate("You do no have sufficient rights to perform that action"), MultiLang.Translate("Insufficient Rights"))
                Exit Sub
            End If

            Dim standardTestDataHandler As IStandardTestDataHandler = New StandardTestDataHandler(ui, pdo, dataArgs)
            Dim standardTestForm As New StandardTestData(ui, pdo, standardTestDataHandler)
            standardTestForm.InitFormAsDialogBox()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error occurred: ") & ex.Message, MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Brackets the PI test with TestFormLoading and TestFormUnloading on the UI. In classic mode
    ''' ShowDialog blocks until the form closes, so unloading follows the close. In simplified mode
    ''' Show returns at once, so unloading runs right after the form appears.
    ''' </summary>
    Private Sub PITestNonMultiThread()
        Dim PITst As New PITest(ReferenceObjects.CreateReferenceObject(ui))

        ' This flag is process-wide; turning it off stops Windows Forms from raising
        ' InvalidOperationException on cross-thread control access for every form, which lets a
        ' form created on the worker thread touch controls owned by the UI thread.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        ui.TestFormLoading()
        Try

            PITst.setTestSelectionRef = TestSelection
            PITst.UI = ui
            ' TestSelection must already be set; the setup is read late-bound and passed to the
            ' form together with mode 2.
            Dim mytestsetup As DataSet = TestSelection.test_setup
            PITst.FormInitialize(2, mytestsetup)
            If ui.RunningInSimplified() Then
                PITst.Show()
            Else
                PITst.ShowDialog()
            End If

        Catch ex As Exception
            Call Debug.displayerror(ex)
            ui.TestFormUnloading()
        End Try
        ui.TestFormUnloading()

    End Sub
    ''' <summary>
    ''' Initializes and shows the step-voltage test without checking the result of FormInitialize,
    ''' then keeps the form as child.
    ''' </summary>
    Friend Sub initFormStepVoltageTest()
        Dim steptst As New StepVoltageTest(ReferenceObjects.CreateReferenceObject(ui))

        steptst.setTestSelectionRef = TestSelection
        Dim mytestsetup As DataSet = TestSelection.test_setup
        steptst.FormInitialize(2, mytestsetup)

        child = steptst
        child.show()
    End Sub

    Friend Sub initFormRICTest()
        Dim Rictst As New RICTest(ReferenceObjects.CreateReferenceObject(ui))
        ' The form stays hidden while FormInitialize loads the setup and is shown only afterwards.
        Rictst.Hide()
        Rictst.setTestSelectionRef = TestSelection
        Dim mytestsetup As DataSet = TestSelection.test_setup
        Rictst.FormInitialize(2, mytestsetup)
        Rictst.Show()
        child = Rictst
    End Sub

    ''' <summary>
    ''' The same reference objects go to both the constructor and setReferences. The Show argument
    ''' is False in simplified mode and True otherwise, the same switch initFormStandardTest uses.
    ''' </summary>
    Friend Sub initFormBarToBarTest()
        Dim refObjects As ReferenceObjects = ReferenceObjects.CreateReferenceObject(ui)
        Dim btbtest As New BarToBarTest(refObjects)


        btbtest.setReferences(refObjects)
        btbtest.setTestSelectionRef = TestSelection
        Dim mytestsetup As DataSet = TestSelection.test_setup
        btbtest.FormInitialize(2, mytestsetup)
        If ui.runningInSimplified Then
            btbtest.Show(False)
        Else
            btbtest.Show(True)
        End If

        child = btbtest
    End Sub

    ''' <summary>
    ''' Same sequence as initFormBarToBarTest, but the M-series form also receives the shared
    ''' OpenFormData instance before initialization.
    ''' </summary>
    Friend Sub initFormBarToBarTestMSeries()
        Dim refObjects As ReferenceObjects = ReferenceObjects.CreateReferenceObject(ui)
        Dim btbtest As New BarToBarTestMSeries(refObjects)


        btbtest.setReferences(refObjects)
        btbtest.setOpenFormData(OpenFormData.GetInstance())
        btbtest.setTestSelectionRef = TestSelection
        Dim mytestsetup As DataSet = TestSelection.test_setup
        btbtest.FormInitialize(2, mytestsetup)
        If ui.runningInSimplified Then
            btbtest.Show(False)
        Else
            btbtest.Show(True)
        End If

        child = btbtest
    End Sub

    ''' <summary>
    ''' Returns the setup cached on TestSelection when there is one, and otherwise queries it by
    ''' asset. Unlike initFormStandardTest, the queried result is not stored back into the
    ''' selection.
    ''' </summary>
    Private Function GetTestSetup(ByVal asset_org_siteVal As String, ByVal asset_UUIDVal As String) As DataSet

        If TestSelection IsNot Nothing Then
            If TestSelection.test_setup IsNot Nothing Then
                Return TestSelection.test_setup
            End If
        End If
        Return pdo.getTestSetupDatasetByAsset(asset_org_siteVal, asset_UUIDVal)
    End Function

    ''' <summary>
    ''' The auto-test path always queries a fresh setup and leaves the selection's cache untouched.
    ''' The normal path fills the cache once and then reuses it. The form is disposed when
    ''' initialization fails or LoadStatus is False, and child is assigned only after a successful
    ''' initialization.
    ''' </summary>
    Friend Sub initFormStandardTest(Optional is_auto_test_button As Boolean = False)
        Dim Stdtest As New StandardTest(ReferenceObjects.CreateReferenceObject(ui))
        Stdtest.setTestSelectionRef = TestSelection
        ui.addform(Stdtest)

        ' The asset is taken from the active asset selection, not from the test-history record.
        Dim internal_asset_org_site As String = ui.activeSelection.asset.asset_org_site
        Dim internal_asset_UUID As String = ui.activeSelection.asset.asset_UUID
        Dim testSetup As DataSet
        If is_auto_test_button Then
            testSetup = pdo.getTestSetupDatasetByAsset(internal_asset_org_site, internal_asset_UUID)
        Else
            If TestSelection.test_setup Is Nothing Then
                TestSelection.test_setup = pdo.getTestSetupDatasetByAsset(internal_asset_org_site, internal_asset_UUID)
            End If
            testSetup = TestSelection.test_setup
        End If

        If Stdtest.FormInitialize(2, testSetup, is_auto_test_button) Then

            child = Stdtest
            If Stdtest.LoadStatus Then
                If ui.runninginsimplified Then
                    Stdtest.Show(False)
                Else
                    Stdtest.Show(True)
                End If
            Else
                Stdtest.Dispose()
            End If
        Else
            Stdtest.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' o is used twice: cast to ChartInfoForReport for the lookups, and indexed as o(0) for the
    ''' chart type code. Each lookup takes the first matching row, so an unknown asset, section or
    ''' test type throws an index error, which lands in the catch and is displayed.
    ''' </summary>
    Friend Sub openChartForm(ByVal o)
        Dim tmp = New TestHistoryActiveSelection
        Try
            Dim chartinfo As ChartInfoForReport = o

            Dim myAssetManager = ui.getComponentRef("AssetManager")

            ' The asset is looked up by UUID alone, with an empty site filter.
            Dim asset As DataSet = pdo.getAssetsList("", chartinfo.AssetUUID)

            Dim mysections As DataSet = pdo.getBelmeMexSectionsByAssetList(chartinfo.AssetOrgSite, chartinfo.AssetUUID)

            Dim mytesttype As DataSet = pdo.getBelmeMexTestTypesBySectionList(chartinfo.belmemex_as_sect_id)
            Dim as_db_siteVal As String = asset.Tables("asset").Rows(0).Item("as_db_site")
            Dim as_db_idVal As String = asset.Tables("asset").Rows(0).Item("as_db_id")
            Dim as_Type_CodeVal As String = asset.Tables("asset").Rows(0).Item("as_type_code")
            ' The filter is built by concatenation, so section 7 gives "belmemex_as_sect_id = 7".
            Dim foundrows As DataRow() = mysections.Tables("section_by_asset_id").Select("belmemex_as_sect_id = " & chartinfo.belmemex_as_sect_id)
            Dim belmemex_as_sect_nameVal As String = foundrows(0)("belmemex_as_sect_name")
            foundrows = mytesttype.Tables("q_belmemex_test_type_by_asset_section").Select("test_type_id = " & chartinfo.TestTypeID)
            Dim test_nameVal As String = foundrows(0)("test_name")
            Dim belmemex_class_nameVal As String = "MCE"
            tmp.AssetOrgSite = chartinfo.AssetOrgSite
            tmp.as_db_site = as_db_siteVal
            tmp.as_db_id = as_db_idVal
            tmp.as_Type_Code = as_Type_CodeVal
            tmp.date_time = chartinfo.GMTTestDateTime
            tmp.belmemex_as_sect_id = chartinfo.belmemex_as_sect_id
            tmp.belmemex_as_sect_name = belmemex_as_sect_nameVal
            tmp.belmemex_class_name = belmemex_class_nameVal
            tmp.test_name = test_nameVal
            tmp.test_type_id = chartinfo.TestTypeID
            tmp.AssetUUID = chartinfo.AssetUUID

            ' The selection is pushed to the asset manager before any form opens, so the data
            ' forms see the chart's asset, section, test type and date.
            myAssetManager.methodInterface("setTestHistoryActiveSelection", tmp)

            ' Dispatches on the code text and passes it on as the chart ID. The three 1009xx codes
            ' share the step-voltage form and the four 1004xx codes share the RIC form. Any other
            ' code still updates the selection but opens no form.
            Select Case o(0).ToString
                Case "100201"
                    initFormPIData(o(0))
                Case "100901"
                    initFormStepVoltageData(o(0))
                Case "100902"
                    initFormStepVoltageData(o(0))
                Case "100903"
                    initFormStepVoltageData(o(0))
                Case "100101"
                    initFormBarToBarData(o(0))
                Case "100401", "100402", "100403", "100404"
                    initFormRICData(o(0))
            End Select
        Catch ex As Exception
            Call Debug.displayerror(ex)
        End Try

    End Sub

    ''' <summary>
    ''' When the "mce" security table has a row whose Voltage is above zero, list values with
    ''' ts_list_id 15 that exceed that voltage are deleted from the setup. For example, Voltage 1000
    ''' removes the values 2500 and 5000 but keeps 500 and 1000. A missing table or an empty table
    ''' leaves the dataset untouched.
    ''' </summary>
    Friend Sub CheckTestSetupLockout(ByRef dsTestSetup As DataSet)
        If ui.activeSelection.AppSecurity.Tables.Contains("mce") Then
            'modification to allow test voltage settings less than nameplate only for the MCE module
            Dim MceCredentials As DataRow() = ui.activeSelection.AppSecurity.Tables("mce").Select()
            If MceCredentials.Length > 0 Then
                Dim MceMinimumVoltageValue As Integer = MceCredentials(0)("Voltage")

                If MceMinimumVoltageValue > 0 Then
                    Dim rowsToRemove As DataRow() = dsTestSetup.Tables("q_belmemex_ts_list_values").Select("ts_list_id = 15 AND ts_list_value > " + MceMinimumVoltageValue.ToString)
                    For Each row As DataRow In rowsToRemove
                        row.Delete()
                    Next
                End If
                ' Commits the deletions so the rows are gone from the table instead of being
                ' marked Deleted. It runs even when Voltage is zero and commits every pending
                ' change in the dataset, so later GetChanges calls will not see them.
                dsTestSetup.AcceptChanges()

            End If
        End If
    End Sub

    Friend Function NEWLINE() As String
        NEWLINE = Environment.NewLine
    End Function

    ''' <summary>
    ''' Forwards the asset setup to ClsUtil, which holds it for later use.
    ''' </summary>
    Friend Sub setAssetTestSetup(ByRef asset_test_setup_dataset As DataSet)
        ClsUtil.SetAssetTestSetup(asset_test_setup_dataset)
    End Sub

    Friend Sub setModelTestSetup(ByRef model_test_setup_dataset As DataSet)
        ClsUtil.SetModelTestSetup(model_test_setup_dataset)
    End Sub
    ''' <summary>
    ''' The first block sets up the MCERunNet component. In M-series mode it stops the whole startup
    ''' when no tester is found outside practice mode; in other modes it calls setZNumber. Any error
    ''' in that block resets ZNumber to 0 and TesterFound to False. The separate second block syncs
    ''' the calibration file on station testers, so a failure there does not undo the hardware
    ''' state.
    ''' </summary>
    Friend Sub startup()
        ' instantiate each class
        Try
            Dim MCERUNNET = ui.getcomponentref("MCERunNet")
            MCERUNNET.setup()

            If ui.isMSeries Then
                If ui.ActiveSelection.hardWare.TesterFound = False And ui.activeselection.ispractice = False Then
                    Call InformUser.CheckTesterConnection(MessageBoxButtons.OK)
                    ' Returning here also skips the calibration sync below.
                    Exit Sub
                End If
            Else
                setZNumber()
            End If
        Catch ex As Exception
            Call Debug.displayerror(ex)
            ui.ActiveSelection.hardWare.ZNumber = 0
            ui.ActiveSelection.hardWare.TesterFound = False
        End Try

        Try
            If ui.IsStationTester Then

                Dim dataSync = ui.getComponentRef("DataSync")
                ' If assemblyLocation was never set, Path.Combine throws ArgumentNullException,
                ' which the catch below displays.
                Dim calibFile As New Global.Mce.belmemex.mce.calibraton.MceLocalCalibrationFile(System.IO.Path.Combine(assemblyLocation, "Req"))
                dataSync.methodinterface("SynchMceCalFileWithDatabase", calibFile)

            End If
        Catch ex As Exception
            Call Debug.displayerror(ex)
        End Try
    End Sub
    ''' <summary>
    ''' In M-series mode this runs the GUI de-energized check through MCIRunM and returns False
    ''' whatever the outcome, with errors only displayed. In every other mode it returns True
    ''' without checking.
    ''' </summary>
    Private Function PerformDeEnergizedCheck() As Boolean
        'DeEnergized check is required only in 3-Series
        If ui.isMseries Then
            Try
                Dim mcirun = ui.getComponentRef("MCIRunM")
                mcirun.GuiDeEnergizedCheck()
            Catch ex As Exception
                Call Debug.DisplayError(ex, "Error when performing de-energized check")
            End Try
            PerformDeEnergizedCheck = False
        Else
            PerformDeEnergizedCheck = True
        End If

    End Function

    ''' <summary>
    ''' Copies the first sheet of dataGrid into a new sheet, adds a nameplate block to its right and
    ''' saves it as an Excel file. The grid's columns 0 to C-1 hold data, column C stays blank, C+1
    ''' holds labels and C+2 holds values, which is why five extra columns are allocated.
    ''' </summary>
    Public Sub SaveBarToBarDataToExcel(ByVal dataGrid As FarPoint.Win.Spread.FpSpread, ByVal assetUUID As String, ByVal assetOrgSite As String,
                                    ByVal motorSection As String, ByVal spanValue As String, Optional ByVal sheetTitle As String = "Bar to Bar Test Data")

        Dim saveFileDialog As New SaveFileDialog
        saveFileDialog.DefaultExt = "xml"
        saveFileDialog.CheckFileExists = False
        saveFileDialog.InitialDirectory = ui.GetFileSaveLocation
        saveFileDialog.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
        saveFileDialog.Title = MultiLang.Translate("Save Data")
        ' The default file name carries a timestamp to the second, such as
        ' data_20240101120000.xls, so repeated exports do not collide.
        saveFileDialog.FileName = "data_" + Format(Now, "yyyyMMddHHmmss") & ".xls"
        If saveFileDialog.ShowDialog() = DialogResult.OK Then
            ' The chosen folder is remembered before the save is attempted, even if the save later
            ' fails.
            ui.UpdateDefaultSaveLocation(saveFileDialog.FileName)
            Try
                Dim Sp As New FarPoint.Win.Spread.FpSpread 'FpSpread instance as the source tabular data
                Dim asset_summary_dataset As DataSet = pdo.getBelmeMexAssetSummaryList(assetOrgSite, assetUUID)
                Dim fpSheet As New FarPoint.Win.Spread.SheetView 'New FarPoint sheet instance to hold the destination tabular data
                Dim blankRowCount As Integer
                If asset_summary_dataset.Tables.Contains("q_belmemex_as_sum") Then
                    blankRowCount = asset_summary_dataset.Tables("q_belmemex_as_sum").Rows.Count
                Else
                    blankRowCount = 3
                End If
                fpSheet.ColumnCount = dataGrid.Sheets(0).ColumnCount + 5
                fpSheet.RowCount = dataGrid.Sheets(0).RowCount + blankRowCount
                ' For example, a 10-row grid with 6 summary rows gives 16 rows, which is raised to
                ' 20; a total of exactly 19 is kept as it is.
                If fpSheet.RowCount < 19 Then
                    fpSheet.RowCount = 20
                End If
                fpSheet.SheetName = sheetTitle

                For row As Integer = 0 To dataGrid.Sheets(0).RowCount - 1
                    For column As Integer = 0 To dataGrid.Sheets(0).ColumnCount - 1
                        fpSheet.Cells(row, column).Value = dataGrid.Sheets(0).Cells(row, column).Value
                    Next
                    ' The row is copied first, then checked. The first row whose column 1 is null
                    ' or empty gets "Not Tested" and ends the copy, so later grid rows are left
                    ' out.
                    If fpSheet.Cells(row, 1).Value Is Nothing OrElse (TypeOf fpSheet.Cells(row, 1).Value Is String AndAlso CStr(fpSheet.Cells(row, 1).Value) = "") Then
                        fpSheet.Cells(row, 1).Value = MultiLang.Translate("Not Tested")
                        Exit For
                    End If
                Next
                ' Starting one column past the data leaves column C as a blank separator.
                Dim cellCounter As Integer = dataGrid.Sheets(0).ColumnCount + 1
                ' Stays 0 when there is no summary table, so Motor Section and Span then land in
                ' rows 0 and 1.
                Dim nameplateCounter As Integer

                If asset_summary_dataset.Tables.Contains("q_belmemex_as_sum") Then

                    Dim assetVals As DataSet = pdo.getAssetsList("", assetUUID)
                    ' The asset's type id picks a localized abbreviation in the select below; any
                    ' id outside 1 to 8 shows "N/A".
                    Dim belmemexAssetTypeId As Integer = assetVals.Tables("asset").Rows(0)("belmemex_as_type_id")

                    ' Row 0 carries the header across the label and value columns, row 1 carries
                    ' the type, and the summary rows start at row 2.
                    fpSheet.Models.Span.Add(0, cellCounter, 1, 2)
                    fpSheet.Cells(0, cellCounter).Value = MultiLang.Translate("Nameplate Information")
                    fpSheet.Cells(0, cellCounter).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    fpSheet.Cells(1, cellCounter).Value = MultiLang.Translate("Type")
                    Dim typeDesc As String
                    Select Case belmemexAssetTypeId
                        Case Is = 1 ' AC Motor
                            typeDesc = MultiLang.Translate("AC Mtr.")
                            Exit Select
                        Case Is = 2 ' Sync Motor
                            typeDesc = MultiLang.Translate("Sync Mtr.")
                            Exit Select
                        Case Is = 3 ' Wound Motor
                            typeDesc = MultiLang.Translate("Wound Mtr.")
                            Exit Select
                        Case Is = 4 ' DC Motor
                            typeDesc = MultiLang.Translate("DC Mtr.")
                            Exit Select
                        Case Is = 5 ' AC Generator
                            typeDesc = MultiLang.Translate("AC Gen.")
                            Exit Select
                        Case Is = 6 ' Sync Generator
                            typeDesc = MultiLang.Translate("Sync Gen.")
                            Exit Select
                        Case Is = 7 ' Wound Generator
                            typeDesc = MultiLang.Translate("Wound Gen.")
                            Exit Select
                        Case Is = 8 ' DC Generator
                            typeDesc = MultiLang.Translate("DC Gen.")
                            Exit Select
                        Case Else 'or default
                            typeDesc = MultiLang.Translate("N/A")
                            Exit Select
                    End Select

                    fpSheet.Cells(1, cellCounter + 1).Value = typeDesc
                    fpSheet.Cells(1, cellCounter).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    fpSheet.Cells(1, cellCounter + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    nameplateCounter = 2

                    For Each nameplaterow As DataRow In asset_summary_dataset.Tables("q_belmemex_as_sum").Rows
                        fpSheet.Cells(nameplateCounter, cellCounter).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                        fpSheet.Cells(nameplateCounter, cellCounter + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                        fpSheet.Cells(nameplateCounter, cellCounter).Value = nameplaterow("belmemex_point_name_abbr").ToString
                        fpSheet.Cells(nameplateCounter, cellCounter + 1).Value = nameplaterow("data_value").ToString
                        nameplateCounter = nameplateCounter + 1
                    Next
                    ' Leaves one blank row between the summary rows and the Motor Section and Span
                    ' rows; with 6 summary rows they end at row 7, leaving row 8 blank, so Motor
                    ' Section and Span land in rows 9 and 10.
                    nameplateCounter = nameplateCounter + 1
                End If

                fpSheet.Cells(nameplateCounter, cellCounter).Value = MultiLang.Translate("Motor Section")
                fpSheet.Cells(nameplateCounter, cellCounter + 1).Value = motorSection
                fpSheet.Columns(cellCounter + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                nameplateCounter = nameplateCounter + 1
                fpSheet.Cells(nameplateCounter, cellCounter).Value = MultiLang.Translate("Span")
                fpSheet.Cells(nameplateCounter, cellCounter + 1).Value = spanValue
                fpSheet.Columns(cellCounter + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                nameplateCounter = nameplateCounter + 1
                ' Every column is set to the widest preferred width found. If GetPreferredWidth
                ' throws, the widest value found so far is used.
                Dim columnWidth As Integer = 0
                Try
                    For column As Integer = 0 To fpSheet.ColumnCount - 1
                        If columnWidth < fpSheet.Columns(column).GetPreferredWidth Then
                            columnWidth = fpSheet.Columns(column).GetPreferredWidth
                        End If
                    Next
                Catch ex As Exception
                    columnWidth = columnWidth
                End Try
                For column As Integer = 0 To fpSheet.ColumnCount - 1
                    fpSheet.Columns(column).Width = columnWidth
                Next

                fpSheet.Protect = False

                Sp.Sheets.Add(fpSheet) 'Populate the FpSpread instance with this sheet
                ' The Boolean returned by SaveExcel picks between the success message and the
                ' failure message.
                If Sp.SaveExcel(saveFileDialog.FileName) Then
                    MessageBox.Show(MultiLang.Translate("Data saved successfully to an Excel file."), MultiLang.Translate("File Save Successful"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Else
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save the data as an Excel file."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If


            Catch ex As Exception
                Call Debug.DisplayError(ex)
            End Try
        End If
    End Sub

    Public Function GetPhaseOrder3to1() As Short
        Return 13
    End Function

    ''' <summary>
    ''' Returns True in internal, validation or development mode. Otherwise it reads Voltage from
    ''' the first "mce" credential row and returns True when it is 0 or at least 5000: 0 gives True,
    ''' 1000 gives False, 5000 gives True. Unlike CheckTestSetupLockout, it does not check that the
    ''' table exists or has rows, so a lookup failure throws to the caller.
    ''' </summary>
    Friend Function ModuleEnabledFor5kv() As Boolean
        'If MCE is run in Internal, Validation mode, or Developer mode 
        'turn test voltage limit of instrument
        If ui.licensing.isInternal Or ui.licensing.isValidation Or ui.DevelopmentMode Then
            Debug.WriteLine("Enabling max voltage on the tester since running in at least one of the following: Internal/Validation/Development")
            Return True
        End If
        'check credentials to see if voltage limit is disabled for this user
        Dim credentials As DataSet = ui.activeselection.appsecurity
        Dim mceCredentials = credentials.Tables("mce").Select()
        Dim credentialvalue As Integer = mceCredentials(0).Item("Voltage")

        If credentialvalue = 0 Or credentialvalue >= 5000 Then
            Return True
        End If
        Return False


    End Function

End Class
End Namespace
