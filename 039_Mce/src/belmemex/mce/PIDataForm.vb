' Shows the results of one polarization index test in a form: the readings are charted, the DA
' ratio and polarization index appear in labels, and the data can be exported to Excel, saved as a
' chart image, dragged out as a graph or sent to the Messaging component.
' CalculateDaRatioAndPiIndex copies the saved DA ratio and PI rows into an alert/alarm batch
' template and builds the raw and averaged reading arrays. SetDADisplayValue and SetPIDisplayValue
' read that template and those arrays, so they only work after it has run. The raw/averaged
' checkboxes drive PIGraphData and SetChartYAxisMax, but only once _isInitialized is True. Asset
' and test identity come from the ReferenceObjects and TestDataIdentifierArgs given to the
' constructor.
Option Explicit On
Imports System.IO
Imports System.Math
Imports ZenroLin
Imports System.Globalization.CultureInfo
Imports belmemex.util.methodInterfaceObjects
Imports belmemex.util
Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports C1.Win.C1Chart
Namespace belmemex.mce
''' <summary>
''' Implements IFormStackable so that code holding the form only through that interface can show it
''' and close it.
''' </summary>
Public Class PIDataForm
    Inherits System.Windows.Forms.Form
    Implements ZenroLin.Simplified.IFormStackable

#Region "Enumerations"

#End Region

#Region "Declarations"

    Public PForm As Object
    ''' <summary>
    ''' Late-bound helper, so every call on it is resolved at run time. It saves the chart image,
    ''' zooms the X axis and scrolls it with the slider.
    ''' </summary>
    Dim _chartingObj As Object
    Dim _testDataDS As DataSet
    Dim _baselineTestDS As DataSet
    ''' <summary>
    ''' Template obtained from the Alert Alarm component. CalculateDaRatioAndPiIndex appends one
    ''' AABatchData row for each DA ratio (type 24) and PI (type 56) scalar, and the two
    ''' Set…DisplayValue methods read their status and value back from it.
    ''' </summary>
    Dim _calcAATemplateDataSet As DataSet
    Dim _assetName As String
    Dim _assetLocation As String
    Dim _agentName As String
    Dim _gmtDateTime As String
    Dim _formatedDisDT As String
    Dim _belmemexAssetSectionId As Integer
    Dim _belmemexAssetSectionName As String
    Dim _belmemexTechClassName As String
    Dim _testName As String
    Dim _testTypeId As Integer
    Dim _techTypeId As String
    Dim _healthName As String
    Dim _healthColor As Integer
    Dim _healthLevelID As Integer

    Dim _chartDataset As DataSet
    Dim _asDBSite As String
    Dim _asDBId As String
    Dim _asTypeCode As String
    Dim _isIndexTrans As Boolean = True
    Dim _indexDisplayColor As Integer
    Dim _isRatioTrans As Boolean = True
    Dim _ratioDisplayColor As Integer

    ''' <summary>
    ''' Index of the chart group that zooming, slider scrolling and the Y-axis maximum all act on.
    ''' </summary>
    Dim _chGroupPrm As Byte = 0
    Dim _chGroupSec As Byte = 1
    ''' <summary>
    ''' Running state of PiDaAveraging, carried from one call to the next.
    ''' CalculateDaRatioAndPiIndex resets it before it averages the readings in index order.
    ''' </summary>
    Dim _avgCount As Integer
    Dim _avgStarted As Boolean
    Dim _chartID As Object
    Dim _gridNamePlateSpread As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' The raw and averaged arrays have equal length and are indexed alike. The DA and PI
    ''' calculations read positions 5, 11 and 119, so those need at least 120 readings.
    ''' </summary>
    Dim _rawData() As Single
    Dim _averagedData() As Single
    ''' <summary>
    ''' The checkbox handlers redraw and rescale the chart only while this is True. Checkbox changes
    ''' made before that point are ignored.
    ''' </summary>
    Dim _isInitialized As Boolean = False

    ''' <summary>
    ''' Stays Nothing until CalculateDaRatioAndPiIndex runs. Until then LookupExceptionString fails
    ''' and returns the translated "Error".
    ''' </summary>
    Dim _alertAlarmObj As Object = Nothing
    ''' <summary>
    ''' Re-entrancy guard for PIGraphData. Checking a checkbox from inside that method raises its
    ''' CheckedChanged handler, which would otherwise start PIGraphData again.
    ''' </summary>
    Dim _displayingGraphData As Boolean = False

    Dim _referenceObjs As ReferenceObjects
    Dim _testDataArgs As TestDataIdentifierArgs
#End Region

#Region "PditConst"
    ''' <summary>
    ''' These four properties read through to the objects stored by the constructor. AssetSiteId and
    ''' AssetUUID are re-read on each use, so they follow whatever selection the args object
    ''' currently holds.
    ''' </summary>
    Private ReadOnly Property UI As Object
        Get
            Return _referenceObjs.UI
        End Get
    End Property

    Private ReadOnly Property pdo As Object
        Get
            Return _referenceObjs.Pdo
        End Get
    End Property

    Private ReadOnly Property AssetSiteId As String
        Get
            Return _testDataArgs.Selection.AssetOrgSite
        End Get
    End Property

    Private ReadOnly Property AssetUUID As String
        Get
            Return _testDataArgs.Selection.AssetUUID
        End Get
    End Property

    ''' <summary>
    ''' The references are stored before InitializeComponent. Any handler raised while the designer
    ''' code runs therefore already finds UI, pdo and the asset properties usable.
    ''' </summary>
    Public Sub New(ByRef referenceObject As ReferenceObjects, ByVal dataArgs As TestDataIdentifierArgs)

        _referenceObjs = referenceObject
        _testDataArgs = dataArgs

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Public Methods"
    Public WriteOnly Property setChartID() As Object
        Set(ByVal Value As Object)
            _chartID = Value
        End Set
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' Marks this form's group as the UI's active selection group before the base class raises
        ' GotFocus.
        UI.activeFormSelectionGroup = Mce.name
        MyBase.OnGotFocus(e)
    End Sub

    Public WriteOnly Property setParentForm() As Object
        Set(ByVal Value As Object)
            PForm = Value
        End Set
    End Property

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Puts the file name under an Icons folder in the reference location. For example, a location
    ''' "app" and the name "pi.ico" give "app\Icons\pi.ico" on Windows.
    ''' </summary>
    Private Function FullPathLocation(ByVal fileName As String) As String

        Return Path.Combine(_referenceObjs.Location, "Icons", fileName)

    End Function

    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            ' The window title has the form "Data History | test (asset - date)". Only when it
            ' splits into exactly two parts is the text after the bar used as the image title;
            ' otherwise the whole title is kept.
            Dim chartTitle As String = Me.Text
            Dim titleSplits() As String = chartTitle.Split("|"c)
            If titleSplits.Length = 2 Then
                chartTitle = titleSplits(1).Trim()
            End If
            ' The chart header is made visible only for the saved image and hidden again once the
            ' save dialog call returns.
            Me.Chart.Header.Text = chartTitle
            Me.Chart.Header.Visible = True
            _chartingObj.saveChartToFileDialog(Me.Chart, chartTitle)
            Me.Chart.Header.Visible = False
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Print(0)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Print(-1)
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.WaitCursor
        saveAsExcel()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub exitMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Close()
    End Sub
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Any failure, including a missing Messaging component, is reported, and no message is
    ''' composed.
    ''' </summary>
    Private Sub createMsgMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'pass the message parameters to the Messaging component
        Dim composeMsg As New composeDiagnosticMsg
        Dim detailTab As Object
        Try
            'get a reference to the Messaging component
            detailTab = UI.getComponentRef("Messaging")
            'assemble message parameters
            composeMsg.AssetOrgSite = AssetSiteId
            composeMsg.MsgTypeId = CStr(1)
            composeMsg.BelmemexAssetSectionId = CStr(Me._belmemexAssetSectionId)
            composeMsg.TestTypeID = CStr(Me._testTypeId)
            composeMsg.AssetName = _assetName
            composeMsg.AssetUUID = AssetUUID
            ' The request is dispatched by the name string through the component's
            ' methodInterface. A wrong name is therefore not caught by the compiler and only shows
            ' up at run time, through the Catch below.
            detailTab.methodInterface("composeDiagnosticMsg", composeMsg)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Index 0, "Full", means no zoom, and indices 1 to 4 are the zoom levels handed to chartzoom.
    ''' Setting SelectedIndex after Clear raises SelectedIndexChanged, so _chartingObj must already
    ''' be set when this runs.
    ''' </summary>
    Private Sub initScaleComboBox()
        cboScale.Items.Clear()
        cboScale.Items.Add(MultiLang.Translate("Full"))
        cboScale.Items.Add(MultiLang.Translate("x 2"))
        cboScale.Items.Add(MultiLang.Translate("x 4"))
        cboScale.Items.Add(MultiLang.Translate("x 8"))
        cboScale.Items.Add(MultiLang.Translate("x 16"))
        cboScale.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The status code and an empty output string go to the alert/alarm component's
    ''' lookupException, and its result is returned. Any failure, including _alertAlarmObj still
    ''' being Nothing, is reported and the translated "Error" is returned in its place.
    ''' </summary>
    Private Function LookupExceptionString(ByVal data_status As Integer) As String
        Try
            Dim strExceptionText As String = ""
            Return _alertAlarmObj.lookupException(data_status, strExceptionText)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return (MultiLang.Translate("Error"))
        End Try
    End Function

    ''' <summary>
    ''' The saved DA ratio (type 24) and polarization index (type 56) with their status, as the
    ''' alert/alarm batch holds them, and the readings (type 50) raw and averaged, as PIData reads them.
    ''' </summary>
    Private Sub CalculateDaRatioAndPiIndex()
        _alertAlarmObj = UI.getComponentRef("Alert Alarm")
        _calcAATemplateDataSet = _alertAlarmObj.getCalcAATemplate()
        ' The status copied into each batch row comes from lc_status. SetDADisplayValue and
        ' SetPIDisplayValue later take the first row of each type, so they rely on at least one
        ' row of each type being copied here.
        For Each scalarRow As DataRow In _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = 24 Or belmemex_mloc_type_id = 56")
            Dim aaRow As DataRow = _calcAATemplateDataSet.Tables("AABatchData").NewRow
            aaRow("asset_org_site") = AssetSiteId
            aaRow("asset_uuid") = AssetUUID
            aaRow("belmemex_mloc_id") = scalarRow("belmemex_mloc_id")
            aaRow("belmemex_mloc_type_id") = scalarRow("belmemex_mloc_type_id")
            aaRow("belmemex_as_sect_id") = _belmemexAssetSectionId
            aaRow("data_value") = scalarRow("data_value")
            aaRow("data_status") = scalarRow("lc_status")
            _calcAATemplateDataSet.Tables("AABatchData").Rows.Add(aaRow)
        Next
        ' Readings of measurement type 50. An empty result makes the ReDim below create a
        ' zero-length array, and the averaging loop then never runs.
        _rawData = MceTestDataLoader.RawValues(_testDataDS, 50)
        ReDim _averagedData(_rawData.Length - 1)
        ' PiDaAveraging keeps its window in these fields, and the value at index i depends on the
        ' calls for 0 to i-1. The fields must therefore be reset here and the loop must run in
        ' ascending order.
        _avgCount = 0
        _avgStarted = False
        For i As Integer = 0 To _rawData.Length - 1
            _averagedData(i) = PiDaAveraging(i, _rawData)
        Next
    End Sub

    ''' <summary>
    ''' Only the first scalar row is checked: Select("") returns all rows, and an empty table throws
    ''' here. A tech type of 7 gives True, while DBNull or any other value gives False.
    ''' </summary>
    Private Function DataIsMSeries() As Boolean
        Dim oTestDataRow As DataRow = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("")(0)

        If oTestDataRow("belmemex_tech_type_id") Is DBNull.Value Then
            Return False
        Else
            If oTestDataRow("belmemex_tech_type_id") = 7 Then Return (True)
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' The raw/averaged checkboxes and the raw DA/PI labels are visible only for tech type 7 data.
    ''' </summary>
    Private Sub FlipMSeriesControls()
        Dim IsMSeries As Boolean

        IsMSeries = DataIsMSeries()

        RawDataCheckBox.Visible = IsMSeries
        AveragedDataCheckBox.Visible = IsMSeries
        lblRawDataDA.Visible = IsMSeries
        lblRawDataPI.Visible = IsMSeries
    End Sub

    ''' <summary>
    ''' The dataset passed in is replaced at once by a fresh over-range list, so the caller's value
    ''' does not affect the result. Each reading becomes one row: its time, then either the reading
    ''' formatted for display or, at or above the over-range limit, the over-range display text.
    ''' </summary>
    Private Function GetAlertAlarms(ByVal over_range_dataset As DataSet, ByVal data_array() As Single, ByVal value_voltage As Integer, ByVal max_units As Integer, ByVal number_of_samples As Integer) As DataTable
        Dim cntr As Integer = 0
        Dim newrow As DataRow
        Dim result As String
        Dim AlertAlarmValue As Single
        Dim alert_alarm_tbl As New DataTable("RawData")
        alert_alarm_tbl.Columns.Add("Time")
        alert_alarm_tbl.Columns.Add("")
        over_range_dataset = pdo.getMlocOverRangeList()
        Dim belmemexTechTypeId As Integer
        ' The tech type used in the lookup is chosen from the first scalar row: DBNull gives 4, 6
        ' stays 6, and any other value uses ForPhaseToGround.
        Dim techId = _testDataDS.Tables("q_belmemex_test_scalar_data").Rows(0)("belmemex_tech_type_id")
        If techId Is DBNull.Value Then
            belmemexTechTypeId = 4
        Else
            If Integer.Parse(techId) = 6 Then
                belmemexTechTypeId = 6
            Else
                belmemexTechTypeId = GetBelmemexTechTypeId.ForPhaseToGround()
            End If
        End If
        ' The first over-range row matching class 1, this tech type, measurement type 56 and the
        ' test voltage supplies both the display text and the limit. If no row matches, the (0)
        ' index throws.
        result = over_range_dataset.Tables("overrange_list").Select("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '" & belmemexTechTypeId & "' And belmemex_mloc_type_id = '56' And ref_value = '" & value_voltage & "'")(0)("display")
        AlertAlarmValue = over_range_dataset.Tables("overrange_list").Select("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '" & belmemexTechTypeId & "' And belmemex_mloc_type_id = '56' And ref_value = '" & value_voltage & "'")(0)("ovr_value")
        While (cntr < data_array.Length)
            newrow = alert_alarm_tbl.NewRow()
            ' The time is (cntr + 1) times max_units / number_of_samples, and "/" here is floating
            ' division. For example, 600 units over 120 samples gives 5, 10, …, 600.
            newrow(0) = (cntr + 1) * (max_units / number_of_samples)
            If data_array(cntr) < AlertAlarmValue Then
                newrow(1) = ResolutionFormatter.FormatValueForResolution(data_array(cntr), 56, 3, value_voltage, 3)
            Else
                newrow(1) = result
            End If
            ' Expands a value written with a positive exponent into a plain number. For example,
            ' "1.5E+03" becomes "1500".
            newrow(1) = sciToStr(newrow(1).ToString())
            alert_alarm_tbl.Rows.Add(newrow)
            cntr = cntr + 1
        End While

        Return alert_alarm_tbl
    End Function

    ''' <summary>
    ''' called when current asset info is updated
    ''' </summary>
    Public Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, _
            ByVal as_db_id As String, ByVal as_type_code As String, ByVal asset_dataset As DataSet)
        Try
            ' Updates meant for any other asset or database entry are ignored. Because Or does not
            ' short-circuit, all five comparisons are evaluated every time.
            If asset_UUID <> AssetUUID Or asset_org_site <> AssetSiteId Or as_db_id <> _asDBId Or _
                as_db_site <> _asDBSite Or as_type_code <> _asTypeCode Then
                Exit Sub
            End If

            ' The asset name is taken from the first asset row. The title built here is the one
            ' that saveBitmapMenu_Click later splits at the bar.
            _assetName = CType(asset_dataset.Tables("asset").Rows(0)("user_tag_ident"), String)
            Me.Text = MultiLang.TranslateFormat("Data History | {0} ({1} - {2})", _testName, _assetName, _formatedDisDT)

            SetPIDATextBoxes()

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Error in updating asset info in PI Data form"), MultiLang.Translate("PI Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SetDADisplayValue()
        Dim eu_voltage_scale As Integer = 3
        Try
            Dim dataRows() As DataRow = _calcAATemplateDataSet.Tables("AABatchData").Select("belmemex_mloc_type_id = 24")
            ' A status of 0 means the saved value is valid. Any other status makes both labels
            ' show the exception text, looked up from the row's data_value converted to an
            ' integer.
            If dataRows(0)("data_status") = 0 Then
                Dim tempVoltage As Single
                tempVoltage = CType(dataRows(0)("data_value"), Single)
                Dim dischargeRatio As Single = _rawData(11) / _rawData(5)
                Dim av_dischargeRatio As Single = _averagedData(11) / _averagedData(5)
                ' The raw label shows the saved DA value. The averaged label shows averaged
                ' reading 11 divided by averaged reading 5, so 600 over 400 displays as 1.5.
                lblRawDataDA.Text = ResolutionFormatter.FormatValueForResolutionWithRefLookup(tempVoltage, 24, eu_voltage_scale, _testDataDS.Tables("q_belmemex_test_event_num_data"), 3)
                lblAveragedDataDA.Text = ResolutionFormatter.FormatValueForResolutionWithRefLookup(av_dischargeRatio, 24, eu_voltage_scale, _testDataDS.Tables("q_belmemex_test_event_num_data"), 3)
            Else
                Dim data_excptn_txt As String = LookupExceptionString(CType(dataRows(0)("data_value"), Integer))
                lblRawDataDA.Text = data_excptn_txt
                lblAveragedDataDA.Text = data_excptn_txt
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub SetPIDisplayValue()
        Dim eu_time_scale As Integer = 3
        Dim dataRows() As DataRow = _calcAATemplateDataSet.Tables("AABatchData").Select("belmemex_mloc_type_id = 56")
        If dataRows(0)("data_status") = 0 Then
            ' Both PI figures are computed from readings: reading 119 divided by reading 11. For
            ' example, 3000 over 1000 gives 3.0. No Try wraps this method, so a short array or a
            ' missing type 56 row throws to the caller.
            Dim RawPIValue As Single = _rawData(119) / _rawData(11)
            Dim AveragedPIIndex As Single = _averagedData(119) / _averagedData(11)
            lblRawDataPI.Text = ResolutionFormatter.FormatValueForResolutionWithRefLookup(RawPIValue, 56, eu_time_scale, _testDataDS.Tables("q_belmemex_test_event_num_data"), 3)
            lblAveragedDataPi.Text = ResolutionFormatter.FormatValueForResolutionWithRefLookup(AveragedPIIndex, 56, eu_time_scale, _testDataDS.Tables("q_belmemex_test_event_num_data"), 3)
        Else
            Dim data_excptn_txt As String = LookupExceptionString(CType(dataRows(0)("data_value"), Integer))
            lblRawDataPI.Text = data_excptn_txt
            lblAveragedDataPi.Text = data_excptn_txt
        End If

    End Sub
    ''' <summary>
    ''' Returns a weighted moving average of up to 15 readings, ending at index tests_completed.
    ''' Averaging starts once a reading reaches 20000 and restarts when a reading is 100 or less.
    ''' Any runtime error jumps to Merr, which exits without assigning a result, so the function
    ''' returns 0.
    ''' </summary>
    Public Function PiDaAveraging(ByVal tests_completed As Integer, ByVal test_results() As Single) As Single
        On Error GoTo Merr
        Dim num_avgs As Integer
        Dim sample1, sampleAvgNumber, SampleCounter As Integer
        Dim avg, test_result, test_divisor As Double
        Dim stValue As String
        Const AVG_SAMPLES As Double = 15
        Const AVG_VALUE As Double = 20000
        Const SOFT_START As Double = 100
        '#* Calculate 15-second average
        avg = 0
        test_result = test_results(tests_completed)
        ' The value passes through a String, so the conversions back to Double and Single use the
        ' current culture.
        stValue = test_results(tests_completed)
        If CType(stValue, Double) >= AVG_VALUE Then
            _avgStarted = True
        End If

        If _avgStarted Then
            ' A reading at or below 100 resets the window. It is then counted back in below as a
            ' single sample of weight 1, so the reading itself is returned.
            If test_result <= 100 Then
                _avgCount = 0
                _avgStarted = False
            End If
            ' _avgCount grows by one per call up to 15. The window therefore covers only the
            ' readings since averaging began: three calls in, it averages the last three.
            If _avgCount < AVG_SAMPLES Then
                _avgCount = _avgCount + 1
            End If
            test_divisor = 0
            ' At index 0 no earlier readings exist, so the raw value is returned unchanged.
            If tests_completed <> 0 Then
                sample1 = tests_completed - (_avgCount - 1)
                sampleAvgNumber = tests_completed
                SampleCounter = 0

                ' SampleCounter is the distance back from the newest reading. Distances 0 to 4
                ' weigh 1, distances 5 to 13 fall from 0.9 to 0.1, and distance 14 weighs 0.05.
                ' The divisor is at least 1, because the newest reading always has weight 1.
                For num_avgs = 1 To _avgCount
                    Select Case SampleCounter
                        Case 5
                            test_result = 0.9 * test_results(sampleAvgNumber)
                            test_divisor = test_divisor + 0.9
                        Case 6
                            test_result = 0.8 * test_results(sampleAvgNumber)
                            test_divisor = test_divisor + 0.8
                        Case 7
                            test_result = 0.7 * test_results(sampleAvgNumber)
                            test_divisor = test_divisor + 0.7
                        Case 8
                            test_result = 0.6 * test_results(sampleAvgNumber)
                            test_divisor = test_divisor + 0.6
                        Case 9
                            test_result = 0.5 * test_results(sampleAvgNumber)
                            test_divisor = test_divisor + 0.5
                        Case 10
                            test_result = 0.4 * test_results(sampleAvgNumber)
                            test_divisor = test_divisor + 0.4
                        Case 11
                            test_result = 0.3 * test_results(sampleAvgNumber)
                            test_divisor = test_divisor + 0.3
                        Case 12
                            test_result = 0.2 * test_results(sampleAvgNumber)
                            test_divisor = test_divisor + 0.2
                        Case 13
                            test_result = 0.1 * test_results(sampleAvgNumber)
                            test_divisor = test_divisor + 0.1
                        Case 14
                            test_result = 0.05 * test_results(sampleAvgNumber)
                            test_divisor = test_divisor + 0.05
                        Case Else
                            test_result = 1.0 * test_results(sampleAvgNumber)
                            test_divisor = test_divisor + 1.0
                    End Select
                    avg = avg + test_result
                    sampleAvgNumber = sampleAvgNumber - 1

                    SampleCounter = SampleCounter + 1
                Next
                ' Example: readings 30000, 20000 and 25000, each with weight 1, give 75000 / 3 =
                ' 25000.
                avg = avg / test_divisor
                test_result = avg
                stValue = test_result
            End If
        End If
        PiDaAveraging = stValue
        Exit Function
Merr:
        Dim errNumber As Integer = Err.Number
        Exit Function
        Resume
    End Function

    Private Sub UpdateGraphInfo()
        Dim graphInfo As DataTable = _chartDataset.Tables("GraphInfo")
        ' The Scale cell of the first GraphInfo row is left blank for "Full"; otherwise it holds
        ' the selected label, such as "x 4".
        If cboScale.SelectedIndex = 0 Then
            graphInfo.Rows(0)("Scale") = ""
        Else
            graphInfo.Rows(0)("Scale") = cboScale.SelectedItem
        End If

    End Sub

    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        _chartingObj.chartzoom(Me.Chart.ChartArea.AxisX, Me.Chart.ChartGroups(_chGroupPrm), Me.cboScale.SelectedIndex, Me.GraphSlider)
    End Sub

    Private Sub GraphSlider_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphSlider.ValueChanged
        _chartingObj.SliderScroll(Me.Chart.ChartArea.AxisX, Me.Chart.ChartGroups(_chGroupPrm), Me.GraphSlider)
    End Sub

    Private Sub DataGrid_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles DataGrid.CellDoubleClick
        ' Cancelling the default double-click action keeps the grid from entering edit mode this
        ' way.
        e.Cancel = True
    End Sub

    Private Sub Chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart.MouseMove

        If e.Button = MouseButtons.Left Then
            ' A drag starts when the left button moves with Ctrl held, or when the pointer is over
            ' the plot area. DoDragDrop blocks until the drop ends, and its result is not used.
            If Control.ModifierKeys = Keys.Control Or Me.Chart.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.PlotArea Then
                Dim dragObj As String = MCEGraphing.SetDragDropGraphInUI(UI, Me.Chart, "100201", AssetSiteId, AssetUUID, _
                                                                                    CStr(_testTypeId), _gmtDateTime, _
                                                                                    CStr(_belmemexAssetSectionId), pdo, _formatedDisDT, _assetName, "Polarization Index Test")
                Dim ret As DragDropEffects = Me.DoDragDrop(dragObj, DragDropEffects.All)

            End If

        End If
    End Sub

#End Region

#Region "Methods to Export Spread to Excel"

    ''' <summary>
    ''' Nothing is written if the dialog is cancelled. The chosen path also becomes the UI's default
    ''' save location.
    ''' </summary>
    Sub saveAsExcel()
        Dim saveFileDlg As New SaveFileDialog
        saveFileDlg.DefaultExt = "xls"
        saveFileDlg.CheckFileExists = False
        saveFileDlg.InitialDirectory = UI.GetFileSaveLocation()
        saveFileDlg.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
        saveFileDlg.Title = MultiLang.Translate("Save Data")
        saveFileDlg.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
        If (saveFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            UI.UpdateDefaultSaveLocation(saveFileDlg.FileName)
            Dim newSpread As New FarPoint.Win.Spread.FpSpread
            Dim linkListDS As DataSet = pdo.getBelmeMexAssetSummaryList(AssetSiteId, AssetUUID)
            Dim newsheet As New FarPoint.Win.Spread.SheetView
            Dim rowcount As Integer
            ' The sheet has five more columns than the grid, and grid rows plus summary rows (3 if
            ' the summary table is missing). A total below 19 is raised to 20. For example, 120
            ' grid rows and 10 summary rows give 130 rows.
            If linkListDS.Tables.Contains("q_belmemex_as_sum") Then
                rowcount = linkListDS.Tables("q_belmemex_as_sum").Rows.Count
            Else
                rowcount = 3
            End If
            newsheet.ColumnCount = DataGrid.Sheets(0).ColumnCount + 5
            newsheet.RowCount = DataGrid.Sheets(0).RowCount + rowcount
            If newsheet.RowCount < 19 Then
                newsheet.RowCount = 20
            End If
            newsheet.SheetName = Me.Text
            newsheet.Cells(0, 0).Value = "Seconds"
            newsheet.Cells(0, 1).Value = "Mohms"
            ' Grid cells are copied one row down, under the Seconds/Mohms headers in row 0.
            For ictrrows As Integer = 0 To DataGrid.Sheets(0).RowCount - 1
                For ictrcols As Integer = 0 To DataGrid.Sheets(0).ColumnCount - 1
                    newsheet.Cells(ictrrows + 1, ictrcols).Value = DataGrid.Sheets(0).Cells(ictrrows, ictrcols).Value
                Next
            Next

            Dim sTypeText As String
            Dim ictr1 As Integer
            Dim clmStart As Integer
            'clmStart will start from the last column
            clmStart = DataGrid.Sheets(0).ColumnCount + 1

            Try
                If linkListDS.Tables.Contains("q_belmemex_as_sum") Then
                    Dim NplateType As Integer
                    Dim assetDS As DataSet
                    assetDS = pdo.getAssetsList("", AssetUUID)
                    NplateType = CInt(assetDS.Tables("asset").Rows(0)("belmemex_as_type_id"))

                    newsheet.Models.Span.Add(0, clmStart, 1, 2)
                    newsheet.Cells(0, clmStart).Value = MultiLang.Translate("Nameplate Information")
                    newsheet.Cells(0, clmStart).HorizontalAlignment = CellHorizontalAlignment.Center

                    newsheet.Cells(1, clmStart).Value = MultiLang.Translate("Type")
                    ' Asset type ids 1 to 8 map to the motor and generator labels below; any other
                    ' id gives "N/A".
                    Select Case NplateType
                        Case 1  ' AC Motor
                            sTypeText = MultiLang.Translate("AC Mtr.")
                        Case 2    ' Sync Motor
                            sTypeText = MultiLang.Translate("Sync Mtr.")
                        Case 3   ' Wound Motor
                            sTypeText = MultiLang.Translate("Wound Mtr.")
                        Case 4   ' DC Motor
                            sTypeText = MultiLang.Translate("DC Mtr.")
                        Case 5 ' AC Generator
                            sTypeText = MultiLang.Translate("AC Gen.")
                        Case 6 ' Sync Generator
                            sTypeText = MultiLang.Translate("Sync Gen.")
                        Case 7  ' Wound Generator
                            sTypeText = MultiLang.Translate("Wound Gen.")
                        Case 8 ' DC Generator
                            sTypeText = MultiLang.Translate("DC Gen.")
                        Case Else
                            sTypeText = MultiLang.Translate("N/A")
                    End Select
                    newsheet.Cells(1, clmStart + 1).Value = sTypeText
                    newsheet.Cells(1, clmStart).HorizontalAlignment = CellHorizontalAlignment.Right
                    newsheet.Cells(1, clmStart + 1).HorizontalAlignment = CellHorizontalAlignment.Right

                    ictr1 = 2
                    For Each pointAbbrDR As DataRow In linkListDS.Tables("q_belmemex_as_sum").Rows
                        newsheet.Cells(ictr1, clmStart).HorizontalAlignment = CellHorizontalAlignment.Right
                        newsheet.Cells(ictr1, clmStart + 1).HorizontalAlignment = CellHorizontalAlignment.Right
                        newsheet.Cells(ictr1, clmStart).Value = pointAbbrDR("belmemex_point_name_abbr").ToString()
                        newsheet.Cells(ictr1, clmStart + 1).Value = pointAbbrDR("data_value").ToString()
                        ictr1 += 1
                    Next

                    ' A blank row is left after the summary. With 10 summary rows (rows 2 to 11),
                    ' Motor Section lands on row 13, Test on 14, DA Ratio on 15 and Polarization
                    ' on 16. If the summary table is missing, ictr1 stays 0 and these four rows
                    ' start at row 0.
                    ictr1 += 1
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try

            newsheet.Cells(ictr1, clmStart).Value = MultiLang.Translate("Motor Section")
            newsheet.Cells(ictr1, clmStart + 1).Value = Me.lblValMotSect.Text
            newsheet.Columns(clmStart + 1).HorizontalAlignment = CellHorizontalAlignment.Right

            ictr1 += 1
            newsheet.Cells(ictr1, clmStart).Value = MultiLang.Translate("Test")
            newsheet.Cells(ictr1, clmStart + 1).Value = Me.lblValVoltage.Text & MultiLang.Translate(" V")
            newsheet.Columns(clmStart + 1).HorizontalAlignment = CellHorizontalAlignment.Right
            ictr1 += 1
            newsheet.Cells(ictr1, clmStart).Value = MultiLang.Translate("DA Ratio")
            ' The export takes the raw DA and PI labels, not the averaged ones.
            newsheet.Cells(ictr1, clmStart + 1).Value = Me.lblRawDataDA.Text
            newsheet.Columns(clmStart + 1).HorizontalAlignment = CellHorizontalAlignment.Right
            ictr1 += 1
            newsheet.Cells(ictr1, clmStart).Value = MultiLang.Translate("Polarization")
            newsheet.Cells(ictr1, clmStart + 1).Value = Me.lblRawDataPI.Text
            newsheet.Columns(clmStart + 1).HorizontalAlignment = CellHorizontalAlignment.Right

            ' Every column gets the largest preferred width found. If measuring fails, whatever
            ' maximum was reached before the failure is used.
            Dim iMaxWidth As Integer = 0
            Try
                For icolumncnt As Integer = 0 To newsheet.ColumnCount - 1
                    If iMaxWidth < newsheet.Columns(icolumncnt).GetPreferredWidth() Then
                        iMaxWidth = CInt(newsheet.Columns(icolumncnt).GetPreferredWidth())
                    End If
                Next
            Catch ex As Exception

            End Try

            For icolumncnt As Integer = 0 To newsheet.ColumnCount - 1
                newsheet.Columns(icolumncnt).Width = iMaxWidth
            Next

            newsheet.Protect = False
            newSpread.Sheets.Add(newsheet)
            If newSpread.SaveExcel(saveFileDlg.FileName) = False Then
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the part after the first "E+" (any case) is used as the exponent. A negative exponent
    ''' such as "E-03" has no "E+", so the value is returned as is. An exponent too large for Long
    ''' makes the conversion throw, and the original string is returned.
    ''' </summary>
    Public Function sciToStr(ByVal value As String, Optional ByVal key As String = "E+") As String
        Dim num As Long
        Dim strs(3) As String
        sciToStr = value
        Try
            strs = Split(value.ToLower(), key.ToLower())
            If strs.Length > 1 Then
                ' The exponent is turned into a whole Long power of ten. For example, "03" gives
                ' 1000, which then multiplies the mantissa parsed by CDbl.
                num = CType(10 ^ CDbl(strs(1)), Long)
                sciToStr = CDbl(strs(0)) * num
            End If
        Catch ex As Exception
            Return value
        End Try

    End Function

#End Region

#Region "PI-Specific Data Graphing"

    Private Sub PIGraphData()
        If _displayingGraphData Then Exit Sub

        Try
            _displayingGraphData = True

            ' At least one series always stays checked. Checking Raw here raises
            ' RawData_CheckedChanged, but the guard makes that inner PIGraphData call return at
            ' once.
            If RawDataCheckBox.Checked = False And AveragedDataCheckBox.Checked = False Then
                RawDataCheckBox.Checked = True
            End If

            If RawDataCheckBox.Checked = True Then
                Me.Chart.ChartGroups.Group0.ChartData.SeriesList(0).Display = SeriesDisplayEnum.Show
            Else
                Me.Chart.ChartGroups.Group0.ChartData.SeriesList(0).Display = SeriesDisplayEnum.Hide
            End If
            Me.lblRawDataDA.Visible = Me.RawDataCheckBox.Checked
            Me.lblRawDataPI.Visible = Me.RawDataCheckBox.Checked

            ' Series 0 holds the raw data. For tech type 7 the averaged series is index 1; for
            ' other data both checkboxes address series 0, and the averaged setting, applied
            ' second, decides its display.
            Dim iOffset As Integer = 0
            If DataIsMSeries() = True Then
                iOffset = 1
            End If
            If AveragedDataCheckBox.Checked = True Then
                Me.Chart.ChartGroups.Group0.ChartData.SeriesList(iOffset).Display = SeriesDisplayEnum.Show
            Else
                If Me.Chart.ChartGroups.Group0.ChartData.SeriesList.Count > 1 Then
                    Me.Chart.ChartGroups.Group0.ChartData.SeriesList(iOffset).Display = SeriesDisplayEnum.Hide
                End If

            End If
            Me.lblAveragedDataDA.Visible = Me.AveragedDataCheckBox.Checked
            Me.lblAveragedDataPi.Visible = Me.AveragedDataCheckBox.Checked

        Catch ex As Exception
            Debug.DisplayError(ex, "Error in PITest.PIGraphData()")
        Finally
            _displayingGraphData = False
        End Try

    End Sub


    Private Sub AveragedData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AveragedDataCheckBox.CheckedChanged
        If _isInitialized = True Then
            PIGraphData()
            SetChartYAxisMax(Chart)
        End If
    End Sub

    Private Sub RawData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RawDataCheckBox.CheckedChanged
        If _isInitialized = True Then
            PIGraphData()
            SetChartYAxisMax(Chart)
        End If
    End Sub

    ''' <summary>
    ''' The Y maximum is the visible series' maximum plus 5%. A maximum of 2000 gives 2100. With Raw
    ''' unchecked, series 1 is used; if it does not exist, the error is only logged and the axis
    ''' keeps its old maximum.
    ''' </summary>
    Private Sub SetChartYAxisMax(ByRef c1_chart As C1Chart)
        Try
            Dim ymax As Double
            If RawDataCheckBox.Checked = False Then
                ymax = c1_chart.ChartGroups(_chGroupPrm).ChartData.SeriesList(1).MaxY + (c1_chart.ChartGroups(_chGroupPrm).ChartData.SeriesList(1).MaxY * 0.05)
            Else
                ymax = c1_chart.ChartGroups(_chGroupPrm).ChartData.SeriesList(0).MaxY + (c1_chart.ChartGroups(_chGroupPrm).ChartData.SeriesList(0).MaxY * 0.05)
            End If
            c1_chart.ChartArea.AxisY.Max = ymax
        Catch ex As Exception
            Debug.Info("PiRawDataCheckChanged")

        End Try
    End Sub

#End Region

#Region "IFormStackable"

    Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shadows Form.Show so that the IFormStackable Show call reaches the base form's Show.
    ''' </summary>
    Public Overloads Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
        MyBase.Show()
    End Sub

#End Region

End Class
End Namespace
