' Displays one rotor influence test in a form with scalar labels, an LIR or eccentricity warning,
' an XY chart, a polar chart and a legend chart whose pair series are toggled by three checkboxes.
' FormInitialize drives setup. It loads the test fields, reads the increment and frequency, and
' fills the scalar labels and the warning. It then loads the over-range thresholds and lays the
' raw samples onto an increment grid in _rawData, while _rawData2 keeps every sample for the
' standard deviation. Chart data, zoom and scrolling go through the late-bound _charting object,
' and the checkbox handlers change the cached chart-series fields. Dragging from either chart
' hands the graph to UI, and updateAssetInfo refreshes the caption only for a matching asset.
Option Explicit On

Imports ZenroLin
Imports C1.Win.C1Chart
Imports belmemex.util.MultiLang
Imports belmemex.util

Namespace belmemex.mce
Public Class RICDataForm
    Implements ZenroLin.Simplified.IFormStackable


    Private cLinePolarIndImbalance As ChartDataSeries
    Private _charting As Object
    Private _AA As Object

    Private _assetSiteId As String
    Private _assetUUID As String
    Private _assetName As String
    Private _assetLocation As String
    Private _gmtDateTime As String
    Private _formatedDisDT As String
    Private _belmemexAssetSectionId As Integer
    Private _belmemexAssetSectionName As String

    Private _agentName As String
    Private _testName As String
    Private _testTypeId As Integer
    Private _belmemexAssetTypeID As String

    Private _testDataDS As DataSet
    ''' <summary>
    ''' Four rows per column: raw12, phase12, raw13 and phase13 in that order. setGlobalRawData
    ''' redimensions it to one column per increment step, with -1 in all four rows marking a step
    ''' that has no sample or was over range.
    ''' </summary>
    Private _rawData(3, 0) As Single
    ''' <summary>
    ''' Same four rows as _rawData but one column per raw23 sample, in sample order and without
    ''' placeholders, so over-range samples are still here; it feeds ClsCalc.CalcStdDev.
    ''' </summary>
    Private _rawData2(3, 0) As Single

    Private _graphInfoXY(2) As String
    Private _graphInfoP(2) As String

    'Used in comboalarm updating as feedback
    Private _healthName As String
    Private _healthColor As Integer
    Private _HealthLevelID As Integer

    Private _asDBID As String
    Private _asDBSite As String
    Private _asTypeCode As String

    Private _ricChartDS As DataSet

    Private _grpMain As Byte = 0

    Private _cLineXYInd_12 As ChartDataSeries
    Private _cLineXYInd_13 As ChartDataSeries
    Private _cLineXYInd_23 As ChartDataSeries
    Private _cLineXY3StdDev As ChartDataSeries
    Private _cLineXY4StdDev As ChartDataSeries
    Private _cLineXYIndImbalance As ChartDataSeries
    Private _cLinePolarInd_12 As ChartDataSeries
    Private _cLinePolarInd_13 As ChartDataSeries
    Private _cLinePolarInd_23 As ChartDataSeries
    Private _cLinePolar3StdDev As ChartDataSeries
    Private _cLinePolar4StdDev As ChartDataSeries
    Private _cLinelegendInd_12 As ChartDataSeries
    Private _cLineLegendInd_13 As ChartDataSeries
    Private _cLineLegendInd_23 As ChartDataSeries
    Private _cLineLegend3StdDev As ChartDataSeries
    Private _cLineLegend4StdDev As ChartDataSeries
    Private _cLineLegendIndImbalance As ChartDataSeries

    ''' <summary>
    ''' Group index 0 holds the pair and standard-deviation series, and group 1 holds the imbalance
    ''' series, in both ChartXY and ChartLegend.
    ''' </summary>
    Private _chartGroupPrm As Byte = 0
    Private _chartGroupSec As Byte = 1

    Private _belmemexMlocTypeIDResPhas12 As Integer
    Private _belmemexMlocTypeIDResPhas13 As Integer
    Private _belmemexMlocTypeIDResPhas23 As Integer
    Private _exceptionDataSet As DataSet
    Private _overRangeDataSet As DataSet
    Private _AASettingsByAsset As DataSet
    Private _AASettingsGlobalDS As DataSet
    Private _refBelmeMexTestTextDS As DataSet

    ''' <summary>
    ''' Filled by setOverrangeGlobalProperties and read by DoesRowContainOutOfRange; a threshold
    ''' only counts while its Exists flag is True, so an old value is ignored when no over-range row
    ''' matched.
    ''' </summary>
    Private _overRangeExists_Ind12 As Boolean
    Private _overRangeVal_Ind12 As Single
    Private _overRangeExists_Ind13 As Boolean
    Private _overRangeVal_Ind13 As Single
    Private _overExists_Ind23 As Boolean
    Private _overRangeVal_Ind23 As Single

    Private ReadOnly Property UI As Object
        Get
            Return references.UI
        End Get
    End Property

    ''' <summary>
    ''' Returned as Object, so calls such as getBelmeMexAssetSummaryList are resolved at run time
    ''' rather than checked when compiled.
    ''' </summary>
    Private ReadOnly Property pdo As Object
        Get
            Return references.Pdo
        End Get
    End Property

    Dim references As ReferenceObjects
    Dim selectedTest As ZenroLin.TestDataIdentifierArgs

    ''' <summary>
    ''' referenceObject and dataArgs are stored before InitializeComponent, so UI and pdo already
    ''' resolve should any handler run during designer setup. No data is loaded here; FormInitialize
    ''' must be called separately.
    ''' </summary>
    Public Sub New(ByRef referenceObject As ReferenceObjects, ByVal dataArgs As ZenroLin.TestDataIdentifierArgs)

        ' This call is required by the Windows Form Designer.

        references = referenceObject
        selectedTest = dataArgs

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub FormInitialize()

        Dim ds As DataSet
        Dim drFilters() As System.Data.DataRow
        Dim LIR As Boolean, Eccen As Boolean
        Dim valueText As String = ""
        Dim belmemexHealthLevelID As Integer
        Dim increment As Single, frequency As Single
        Dim anyRowIsOver As Boolean = False
        Dim stdDev As Double, meanValue As Double
        Dim lcStatusDevFact As Integer, deviationFactorDP As Integer, lcStatusAveInd As Integer
        Dim deviationFactor As Single, averageInd As Single
        Dim averageDP As Integer

        Try
            ' Runs first because the steps below read fields such as _testDataDS, _testName,
            ' _assetSiteId and _belmemexAssetSectionName, which no other code here assigns.
            Call setglobalProperties()
            Text = Global.belmemex.util.MultiLang.TranslateFormat("Data History | {0} ({1} - {2})", _testName, _assetName, _formatedDisDT)

            ds = pdo.getBelmeMexAssetSummaryList(_assetSiteId, _assetUUID)

            ' Mloc 91 gives the increment and mloc 32 the frequency; each Select must return a
            ' row, or drFilters(0) throws and the outer Catch shows the error box with the form
            ' only partly filled.
            drFilters = _testDataDS.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = 91")
            increment = drFilters(0).Item("data_value")
            drFilters = _testDataDS.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = 32")
            frequency = drFilters(0).Item("data_value")

            lblValMotSect.Text = _belmemexAssetSectionName
            lblValIncr.Text = increment.ToString(ClsUtil.BuildDecimalFormatString(2))
            lblValFreq.Text = frequency.ToString()

            ' Fills the three pair labels as a side effect and returns the rest through ByRef
            ' arguments, which the two status checks and the warning label below depend on.
            getTestScalarDataValues(lcStatusDevFact, deviationFactor, deviationFactorDP, lcStatusAveInd, averageInd, averageDP, LIR, Eccen)
            LocalLIREccenCheck(LIR, Eccen)

            ' An lc_status of 0 gives plain text formatted to the row's decimal places; any other
            ' status hands the value, its status and mloc 25 to AddAlertAlarm to build the text.
            If lcStatusDevFact = 0 Then
                valueText = deviationFactor.ToString(ClsUtil.BuildDecimalFormatString(deviationFactorDP))
            Else
                AddAlertAlarm(deviationFactor, valueText, belmemexHealthLevelID, CInt(deviationFactor), 25, lcStatusDevFact, "q_belmemex_test_scalar_data")
            End If
            lblValDevFact.Text = valueText

            If lcStatusAveInd = 0 Then
                valueText = averageInd.ToString(ClsUtil.BuildDecimalFormatString(averageDP))
            Else
                AddAlertAlarm(averageInd, valueText, belmemexHealthLevelID, CInt(averageInd), 7, lcStatusAveInd, "q_belmemex_test_scalar_data")
            End If
            lblValAverage.Text = valueText

            ' Must run before setGlobalRawData, because DoesRowContainOutOfRange inside it reads
            ' the thresholds and flags set here.
            setOverrangeGlobalProperties()
            setGlobalRawData(increment, anyRowIsOver)

            ' Works on _rawData2, which holds every sample exactly once, so the -1 grid
            ' placeholders in _rawData play no part in the mean or deviation.
            ClsCalc.CalcStdDev(_rawData2, meanValue, stdDev, 3, 0, 0)
            ' When any sample crossed an over-range threshold the deviation text comes from
            ' AddAlertAlarm with the deviation factor's status; otherwise it is the plain value to
            ' two decimals.
            If anyRowIsOver Then
                AddAlertAlarm(stdDev, valueText, belmemexHealthLevelID, CInt(deviationFactor), 25, lcStatusDevFact, "q_belmemex_test_scalar_data")
            Else
                valueText = stdDev.ToString("F2")
            End If
            lblValStd.Text = valueText

            Call initializeChartData(increment, meanValue, stdDev)
            ' A new DataSet named "RIC" is handed to the late-bound CreateChartDataSet;
            ' UpdateGraphInfo later expects it to hold a "GraphInfo" table with at least two rows.
            _ricChartDS = New DataSet("RIC")
            _charting.CreateChartDataSet(_ricChartDS)

            'default configuration for three data series
            Try
                ' Setting Checked raises CheckedChanged only when the value changes, and the
                ' handlers then call SetSeries12, SetSeries13 and SetSeries23; any error here is
                ' swallowed so the rest of the form still opens.
                chk12.Checked = True
                chk13.Checked = True
                chk23.Checked = True

            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Any failure in the steps above stops setup at that point and is both logged and
            ' shown to the user.
            Debug.DisplayError(ex, "")

            System.Windows.Forms.MessageBox.Show(Translate("Error in initalizing form"),
                Translate("RIC Data"),
                System.Windows.Forms.MessageBoxButtons.OK,
                System.Windows.Forms.MessageBoxIcon.Error)
        End Try

    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        ' Records Mce.name as the active selection group on UI whenever the form gains focus,
        ' before the base handler raises GotFocus.
        UI.activeFormSelectionGroup = Mce.name
        MyBase.OnGotFocus(e)
    End Sub

    ''' <summary>
    ''' The empty body does not call MyBase.OnClosing, so the form's Closing event is not raised
    ''' from here and e.Cancel is left unchanged.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)

    End Sub

    ''' <summary>
    ''' The frequency from mloc 32 is the ref_value key. For each of mlocs 38, 119 and 120, the
    ''' first "overrange_list" row with tech class 1, the current tester's tech type and boundary
    ''' 'U' supplies the threshold. No match clears the flag.
    ''' </summary>
    Private Sub setOverrangeGlobalProperties()
        Dim drFilters() As System.Data.DataRow
        Dim filterStr As String
        Dim value As Single
        drFilters = _testDataDS.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = 32")
        value = drFilters(0).Item("data_value")

        ' ref_value is matched as text, so the Single must format exactly as stored; for example,
        ' a frequency of 60 becomes '60'.
        filterStr = String.Format("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '{0}' And belmemex_mloc_type_id = '38' And ref_value = '{1}' And boundary = 'U'", GetBelmemexTechTypeId.CurrentTester, value)
        drFilters = _overRangeDataSet.Tables("overrange_list").Select(filterStr)
        If (drFilters.Length > 0) Then
            _overRangeExists_Ind12 = True
            _overRangeVal_Ind12 = drFilters(0).Item("ovr_value")
        Else
            _overRangeExists_Ind12 = False
        End If

        filterStr = String.Format("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '{0}' And belmemex_mloc_type_id = '119' And ref_value = '{1}' And boundary = 'U'", GetBelmemexTechTypeId.CurrentTester, value)
        drFilters = _overRangeDataSet.Tables("overrange_list").Select(filterStr)
        If (drFilters.Length > 0) Then
            _overRangeExists_Ind13 = True
            _overRangeVal_Ind13 = drFilters(0).Item("ovr_value")
        Else
            _overRangeExists_Ind13 = False
        End If

        filterStr = String.Format("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '{0}' And belmemex_mloc_type_id = '120' And ref_value='{1}' And boundary = 'U'", GetBelmemexTechTypeId.CurrentTester, value)
        drFilters = _overRangeDataSet.Tables("overrange_list").Select(filterStr)
        If (drFilters.Length > 0) Then
            _overExists_Ind23 = True
            _overRangeVal_Ind23 = drFilters(0).Item("ovr_value")
        Else
            _overExists_Ind23 = False
        End If

    End Sub

    ''' <summary>
    ''' Worked example with Increment 0.5 and raw23 {0.0, 0.4, 1.6}: 1.6 / 0.5 = 3.2, so arrCol is 4
    ''' and columns 0 to 4 exist. Column 0 takes sample 0. Column 1 takes sample 1, since 0.8 rounds
    ''' to 1. Column 2 is a -1 placeholder because sample 2 rounds to 3. Column 3 takes sample 2,
    ''' and column 4 is -1 because all samples are used.
    ''' </summary>
    Private Sub setGlobalRawData(Increment As Single, ByRef AnyRowIsOver As Boolean)

        Dim raw12() As Single
        Dim phase12() As Single
        Dim raw13() As Single
        Dim phase13() As Single
        Dim raw23() As Single
        Dim arrCol As Long

        Dim drFilters() As System.Data.DataRow
        Dim Row As Integer = 0

        Dim numOfRows As Double
        Dim nanIndicator As Boolean = False

        ' Reset so the caller sees True only if a sample in this call crossed a threshold.
        AnyRowIsOver = False

        ' Each ml_type_code must have a row whose raw_data holds a Single array; a missing row
        ' throws at drFilters(0).
        drFilters = _testDataDS.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 46")
        raw12 = drFilters(0).Item("raw_data")
        drFilters = _testDataDS.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 48")
        phase12 = drFilters(0).Item("raw_data")

        drFilters = _testDataDS.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 47")
        raw13 = drFilters(0).Item("raw_data")
        drFilters = _testDataDS.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 49")
        phase13 = drFilters(0).Item("raw_data")

        drFilters = _testDataDS.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 191")
        raw23 = drFilters(0).Item("raw_data")

        ' Sets the total number of rows requiered.
        numOfRows = Val(Format((raw23(raw23.Length - 1) / Increment), "#.0000"))
        ' Rounding the ratio to four places first keeps a Single result such as 3.00000012 from
        ' becoming an extra column through Math.Ceiling. Increment must be nonzero.
        arrCol = Math.Ceiling(numOfRows)
        ReDim _rawData(3, arrCol)
        ' Sized by sample count rather than by grid columns, so each sample is written once at its
        ' own index Row.
        ReDim _rawData2(3, raw23.Length - 1)

        ' Row advances when raw23(Row) rounds to grid step r or an earlier step, so each raw23 entry
        ' is consumed in order at its nearest grid step. raw12, phase12, raw13 and phase13 are
        ' indexed by Row and must be at least as long as raw23.
        For r As Integer = 0 To arrCol
            Dim incr As Single
            Dim rawData23 As Single

            ' incr is the grid time for column r. The test below rounds the sample time divided by
            ' Increment with Math.Round, which rounds half to even, so a ratio of 2.5 falls on
            ' step 2 and 3.5 on step 4.
            incr = (r * Increment)

            ' Once Row reaches raw23.Length, every remaining column is a placeholder.
            If raw23.Length <= Row Then
                nanIndicator = True
            Else
                rawData23 = raw23(Row)
                nanIndicator = False
            End If

            If nanIndicator = True Then
                'add Null to the array
                _rawData(0, r) = -1.0F
                _rawData(1, r) = -1.0F
                _rawData(2, r) = -1.0F
                _rawData(3, r) = -1.0F
            ElseIf Math.Round(rawData23 / Increment) <= r Then
                'add the values to the array where Increment is nearest the current Row's Raw in milliseconds
                Dim rowContainsOverRange As Boolean = DoesRowContainOutOfRange(raw12(Row), phase12(Row), raw13(Row))
                If rowContainsOverRange Then
                    _rawData(0, r) = -1.0F
                    _rawData(1, r) = -1.0F
                    _rawData(2, r) = -1.0F
                    _rawData(3, r) = -1.0F

                    AnyRowIsOver = True
                Else
                    _rawData(0, r) = raw12(Row)
                    _rawData(1, r) = phase12(Row)
                    _rawData(2, r) = raw13(Row)
                    _rawData(3, r) = phase13(Row)
                End If

                _rawData2(0, Row) = raw12(Row)
                _rawData2(1, Row) = phase12(Row)
                _rawData2(2, Row) = raw13(Row)
                _rawData2(3, Row) = phase13(Row)
                ' Advances only when a sample is placed, so at most one sample lands in each
                ' column, and samples that round to an earlier step catch up one column at a time.
                Row += 1
            Else
                'add Null to the array as a place holder
                _rawData(0, r) = -1.0F
                _rawData(1, r) = -1.0F
                _rawData(2, r) = -1.0F
                _rawData(3, r) = -1.0F
            End If
        Next
    End Sub

    ''' <summary>
    ''' The deviation factor, average and flags come from fixed mloc ids 25, 7, 115 and 114. The
    ''' three per-pair values come from the ids held in the _belmemexMlocTypeIDResPhas fields.
    ''' </summary>
    Private Sub getTestScalarDataValues(ByRef LCStatus_DevFact As Integer, ByRef DeviationFactor As Single, ByRef DeviationFactorDP As Integer,
                                        ByRef LCStatus_AveInd As Integer, ByRef Average As Single, ByRef AverageDP As Integer, ByRef LIR As Boolean, ByRef Eccen As Boolean)
        Dim drFilters() As System.Data.DataRow


        Dim value12 As Single
        Dim value13 As Single
        Dim value23 As Single
        Dim dp12 As Integer
        Dim dp13 As Integer
        Dim dp23 As Integer

        Dim scalarMlocLIR As Integer = 115
        Dim scalarMlocEccen As Integer = 114

        ' The three pair ids come from the _belmemexMlocTypeIDResPhas fields and are joined into
        ' the filter as numbers; each must match a scalar row, or drFilters(0) throws.
        drFilters = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & _belmemexMlocTypeIDResPhas12)
        value12 = drFilters(0).Item("data_value")
        dp12 = drFilters(0).Item("decimal_point")

        drFilters = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & _belmemexMlocTypeIDResPhas13)
        value13 = drFilters(0).Item("data_value")
        dp13 = drFilters(0).Item("decimal_point")

        drFilters = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & _belmemexMlocTypeIDResPhas23)
        value23 = drFilters(0).Item("data_value")
        dp23 = drFilters(0).Item("decimal_point")

        drFilters = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = 25")
        DeviationFactor = drFilters(0).Item("data_value")
        DeviationFactorDP = drFilters(0).Item("decimal_point")
        LCStatus_DevFact = drFilters(0).Item("lc_status")

        drFilters = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = 7")
        Average = drFilters(0).Item("data_value")
        AverageDP = drFilters(0).Item("decimal_point")
        LCStatus_AveInd = drFilters(0).Item("lc_status")

        drFilters = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & scalarMlocLIR)
        ' The Object data_value is compared late-bound with 1, so only a value equal to 1 sets the
        ' flag and any other value clears it.
        If (drFilters(0).Item("data_value") = 1) Then
            LIR = True
        Else
            LIR = False
        End If

        drFilters = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & scalarMlocEccen)
        If (drFilters(0).Item("data_value") = 1) Then
            Eccen = True
        Else
            Eccen = False
        End If

        ' The pair labels are written here rather than returned, so this must run on the UI thread
        ' after InitializeComponent.
        lblValRes12.Text = value12.ToString(ClsUtil.BuildDecimalFormatString(dp12))
        lblValRes13.Text = value13.ToString(ClsUtil.BuildDecimalFormatString(dp13))
        lblValRes23.Text = value23.ToString(ClsUtil.BuildDecimalFormatString(dp23))

    End Sub

    ''' <summary>
    ''' Each active threshold is inclusive: with a threshold of 100, a value of exactly 100 counts
    ''' as over. The first argument is tested against the Ind12 threshold, the second against Ind13
    ''' and the third against Ind23. Any single hit returns True, and with no flags set it returns
    ''' False.
    ''' </summary>
    Private Function DoesRowContainOutOfRange(tempRawInd12 As Single, tempRawInd13 As Single, tempRawInd23 As Single) As Boolean
        Dim returnValue As Boolean = False

        If _overRangeExists_Ind12 Then
            If tempRawInd12 >= _overRangeVal_Ind12 Then
                returnValue = True
            End If
        End If
        If _overRangeExists_Ind13 Then
            If tempRawInd13 >= _overRangeVal_Ind13 Then
                returnValue = True
            End If
        End If
        If _overExists_Ind23 Then
            If tempRawInd23 >= _overRangeVal_Ind23 Then
                returnValue = True
            End If
        End If


        Return returnValue

    End Function

    ''' <summary>
    ''' Exits unless all five identifiers match this form's asset. It then takes user_tag_ident from
    ''' the first "asset" row and rebuilds the caption in the same format FormInitialize uses.
    ''' </summary>
    Public Sub updateAssetInfo(asset_UUID As String, asset_org_site As String, as_db_site As String, as_db_id As String, as_type_code As String, dsAsset As DataSet)
        'update the label values
        If asset_UUID <> _assetUUID Or asset_org_site <> _assetSiteId Or as_db_id <> _asDBID Or as_db_site <> _asDBSite Or as_type_code <> _asTypeCode Then
            'not my asset
            Exit Sub
        End If

        _assetName = dsAsset.Tables("asset").Rows(0).Item("user_tag_ident")

        'update the form form caption
        Me.Text = Global.belmemex.util.MultiLang.TranslateFormat("Data History | {0} ({1} - {2})", _testName, _assetName, _formatedDisDT)

    End Sub

    ''' <summary>
    ''' The colour row is the first row in table 0 whose text_name equals "True", since the Boolean
    ''' is concatenated as text. display_color holds "R,G,B", so "255,0,0" gives red. LIR wins when
    ''' both flags are set, and when no colour row is found the label keeps its current BackColor.
    ''' </summary>
    Private Sub LocalLIREccenCheck(ByVal LIR As Boolean, ByVal Eccen As Boolean)
        Dim ColorArray As String()
        Dim displayColor As Color
        displayColor = New Color
        Dim drFilters() As System.Data.DataRow = Nothing
        If _refBelmeMexTestTextDS IsNot Nothing Then
            If LIR = True Or Eccen = True Then
                drFilters = _refBelmeMexTestTextDS.Tables(0).Select("text_name='" & True & "'")
                If drFilters.Length > 0 Then
                    ColorArray = drFilters(0).Item("display_color").ToString().Split(","c)
                    displayColor = System.Drawing.Color.FromArgb(CInt(ColorArray(0)), CInt(ColorArray(1)), CInt(ColorArray(2)))
                Else
                    drFilters = Nothing
                End If
            End If
        End If
        If LIR = True Then
            lblTestError.Visible = True
            lblTestError.Text = Translate("* Possible Low Influence Rotor *")
            If drFilters IsNot Nothing Then lblTestError.BackColor = displayColor

        ElseIf Eccen = True Then
            lblTestError.Visible = True
            lblTestError.Text = Translate("* Possible Eccentricity Or Concentric Wound Motor *")
            If drFilters IsNot Nothing Then lblTestError.BackColor = displayColor

        Else
            lblTestError.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Flips Checked, so each click toggles the item whatever its prior state.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As System.Windows.Forms.ToolStripMenuItem)
        'this should be global and will be used to process the selection on/off on selection(click) of the menu items
        With menuitem
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' When checked, the pair shows in the XY, polar and legend charts. When unchecked, it is
    ''' hidden in the XY and polar charts and its legend entry is set to Exclude. The cached series
    ''' fields must be assigned before a checkbox changes, or this throws a NullReferenceException.
    ''' </summary>
    Private Sub SetSeries12()
        Dim seriesDisplaySelected As SeriesDisplayEnum
        Dim seriesDisplayNotSelected As SeriesDisplayEnum
        If chk12.Checked = True Then
            seriesDisplaySelected = SeriesDisplayEnum.Show
            seriesDisplayNotSelected = SeriesDisplayEnum.Show
        Else
            seriesDisplaySelected = SeriesDisplayEnum.Hide
            seriesDisplayNotSelected = SeriesDisplayEnum.Exclude
        End If
        _cLineXYInd_12.Display = seriesDisplaySelected
        _cLinePolarInd_12.Display = seriesDisplaySelected
        _cLinelegendInd_12.Display = seriesDisplayNotSelected
    End Sub

    Private Sub SetSeries13()
        Dim seriesDisplaySelected As SeriesDisplayEnum
        Dim seriesDisplayNotSelected As SeriesDisplayEnum
        If chk13.Checked = True Then
            seriesDisplaySelected = SeriesDisplayEnum.Show
            seriesDisplayNotSelected = SeriesDisplayEnum.Show
        Else
            seriesDisplaySelected = SeriesDisplayEnum.Hide
            seriesDisplayNotSelected = SeriesDisplayEnum.Exclude
        End If
        _cLineXYInd_13.Display = seriesDisplaySelected
        _cLinePolarInd_13.Display = seriesDisplaySelected
        _cLineLegendInd_13.Display = seriesDisplayNotSelected
    End Sub

    Private Sub SetSeries23()
        Dim seriesDisplaySelected As SeriesDisplayEnum
        Dim seriesDisplayNotSelected As SeriesDisplayEnum
        If chk23.Checked = True Then
            seriesDisplaySelected = SeriesDisplayEnum.Show
            seriesDisplayNotSelected = SeriesDisplayEnum.Show
        Else
            seriesDisplaySelected = SeriesDisplayEnum.Hide
            seriesDisplayNotSelected = SeriesDisplayEnum.Exclude
        End If
        _cLineXYInd_23.Display = seriesDisplaySelected
        _cLinePolarInd_23.Display = seriesDisplaySelected
        _cLineLegendInd_23.Display = seriesDisplayNotSelected
    End Sub

    ''' <summary>
    ''' Applies one display value to all six 3- and 4-standard-deviation series so the XY, polar and
    ''' legend charts stay in step.
    ''' </summary>
    Private Sub SetStdDev()
        Dim seriesDisplaySelected As SeriesDisplayEnum
        _cLineXY3StdDev.Display = seriesDisplaySelected
        _cLineXY4StdDev.Display = seriesDisplaySelected
        _cLinePolar3StdDev.Display = seriesDisplaySelected
        _cLinePolar4StdDev.Display = seriesDisplaySelected
        _cLineLegend3StdDev.Display = seriesDisplaySelected
        _cLineLegend4StdDev.Display = seriesDisplaySelected
    End Sub

    ''' <summary>
    ''' Copies line style, symbol style, display, label and legend entry from the first five primary
    ''' series of ChartXY onto ChartLegend, then does the same for series 0 of the secondary group.
    ''' This makes the legend chart mirror the XY chart, and both charts need at least five primary
    ''' and one secondary series.
    ''' </summary>
    Private Sub InitiateChartLegend()
        'XY
        Dim chartGroupXY As ChartGroup = ChartXY.ChartGroups(_chartGroupPrm)
        Dim chartSeriesXY As ChartDataSeriesCollection = chartGroupXY.ChartData.SeriesList

        Dim chartGroupLegend As ChartGroup = ChartLegend.ChartGroups(_chartGroupPrm)
        Dim chartSeriesLegend As ChartDataSeriesCollection = chartGroupLegend.ChartData.SeriesList

        For i As Integer = 0 To 4
            chartSeriesLegend(i).LineStyle = chartSeriesXY(i).LineStyle
            chartSeriesLegend(i).SymbolStyle = chartSeriesXY(i).SymbolStyle
            chartSeriesLegend(i).Display = chartSeriesXY(i).Display
            chartSeriesLegend(i).Label = chartSeriesXY(i).Label
            chartSeriesLegend(i).LegendEntry = chartSeriesXY(i).LegendEntry
        Next i

        ' The legend slots are in name order: slot 1 is 1-3 and slot 2 is 2-3. Keep these
        ' assignments in step with the series order in ChartXY.
        _cLinelegendInd_12 = chartSeriesLegend(0)
        _cLineLegendInd_13 = chartSeriesLegend(1)
        _cLineLegendInd_23 = chartSeriesLegend(2)
        _cLineLegend3StdDev = chartSeriesLegend(3)
        _cLineLegend4StdDev = chartSeriesLegend(4)

        Dim chartGroupXYSec As ChartGroup = ChartXY.ChartGroups(_chartGroupSec)
        Dim chartSeriesXYSec As ChartDataSeriesCollection = chartGroupXYSec.ChartData.SeriesList
        Dim chartGroupLegendSec As ChartGroup = ChartLegend.ChartGroups(_chartGroupSec)
        Dim chartSeriesLegendSec As ChartDataSeriesCollection = chartGroupLegendSec.ChartData.SeriesList

        _cLineLegendIndImbalance = chartSeriesLegendSec(0)
        chartSeriesLegendSec(0).LineStyle = chartSeriesXYSec(0).LineStyle
        chartSeriesLegendSec(0).SymbolStyle = chartSeriesXYSec(0).SymbolStyle
        chartSeriesLegendSec(0).Display = chartSeriesXYSec(0).Display
        chartSeriesLegendSec(0).Label = chartSeriesXYSec(0).Label
        chartSeriesLegendSec(0).LegendEntry = chartSeriesXYSec(0).LegendEntry


    End Sub

    Private Sub RICData_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub

    Private Sub chk12_CheckedChanged(sender As Object, e As System.EventArgs) Handles chk12.CheckedChanged
        SetSeries12()
    End Sub
    Private Sub chk13_CheckedChanged(sender As Object, e As System.EventArgs) Handles chk13.CheckedChanged
        SetSeries13()
    End Sub
    Private Sub chk23_CheckedChanged(sender As Object, e As System.EventArgs) Handles chk23.CheckedChanged
        SetSeries23()
    End Sub
    ''' <summary>
    ''' Clears ShowGraph, Type and Displayed_Data for GraphInfo rows 0 and 1, and Scale for row 0
    ''' only. _ricChartDS must already exist, so this can only run after FormInitialize.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        ''''FROM PREVIOUS DATA, NOT SURE IF NEEDED OR NOT''''
        Dim titleString As String = ""
        Dim infoTable As DataTable
        infoTable = _ricChartDS.Tables("GraphInfo")
        infoTable.Rows(0)("ShowGraph") = "False"
        infoTable.Rows(0)("Type") = ""
        infoTable.Rows(0)("Displayed_Data") = ""
        infoTable.Rows(0)("Scale") = ""

        infoTable.Rows(1)("ShowGraph") = "False"
        infoTable.Rows(1)("Type") = ""
        infoTable.Rows(1)("Displayed_Data") = ""
        '''''''END OLD CODE'''''
    End Sub

    Private Sub cboScale_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        ' Zoom acts on the primary group's X axis through the late-bound _charting object, with
        ' the combo's selected index and the slider passed along.
        _charting.chartzoom(ChartXY.ChartArea.AxisX, ChartXY.ChartGroups(_chartGroupPrm), cboScale.SelectedIndex, GraphSlider)
    End Sub

    Private Sub GraphSlider_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphSlider.ValueChanged
        ' Scrolling uses the same X axis and primary group as the zoom above, so both controls act
        ' on one view.
        _charting.SliderScroll(ChartXY.ChartArea.AxisX, ChartXY.ChartGroups(_chartGroupPrm), GraphSlider)
    End Sub

    Private Sub ChartPolar_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ChartPolar.MouseMove
        If e.Button = MouseButtons.Left Then
            ' A left-button drag starts when Ctrl alone is held or the pointer is over chart
            ' region 1. ModifierKeys must equal Control exactly, so Ctrl+Shift does not count, and
            ' Or evaluates both sides.
            If ModifierKeys = Keys.Control Or ChartPolar.ChartRegionFromCoord(e.X, e.Y) = 1 Then
                ' DoDragDrop runs a modal loop until the drop ends. The polar chart passes
                ' "100402" where the XY chart passes "100401"; the other arguments are the same.
                DoDragDrop(MCEGraphing.SetDragDropGraphInUI(UI, ChartPolar, "100402", _assetSiteId, _assetUUID, _testTypeId, _gmtDateTime, _belmemexAssetSectionId, pdo, _formatedDisDT, _assetName, "Rotor Influence Check"), DragDropEffects.All)

            End If
        End If

    End Sub

    Private Sub ChartXY_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ChartXY.MouseMove
        If e.Button = MouseButtons.Left Then
            If ModifierKeys = Keys.Control Or ChartXY.ChartRegionFromCoord(e.X, e.Y) = 1 Then
                DoDragDrop(MCEGraphing.SetDragDropGraphInUI(UI, ChartXY, "100401", _assetSiteId, _assetUUID, _testTypeId, _gmtDateTime, _belmemexAssetSectionId, pdo, _formatedDisDT, _assetName, "Rotor Influence Check"), DragDropEffects.All)

            End If
        End If

    End Sub

#Region "Form Operations -----------------------------------------------------------------------------------------"

    ''' <summary>
    ''' Close starts the form's closing sequence, which passes through the empty OnClosing override
    ''' above.
    ''' </summary>
    Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
        Close()
    End Sub

    ''' <summary>
    ''' The splitter is placed only after MyBase.Show, so Width reflects the shown form. Width / 2
    ''' is a Double rounded half to even into an Integer, so a width of 801 gives 400. Failures are
    ''' logged and ignored.
    ''' </summary>
    Overloads Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show

        MyBase.Show()
        'Catch the errors as this is only formatting
        Try
            GraphSplitter.SplitPosition = Me.Width / 2
        Catch
            Debug.Danger("Could not set splitter location")
        End Try

    End Sub


#End Region


End Class
End Namespace
