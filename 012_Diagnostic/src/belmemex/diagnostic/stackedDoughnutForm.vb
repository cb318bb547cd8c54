' Shows an asset's fault zones as two nested doughnut rings in one chart. The inner ring has one
' equal-sized slice per "Abstract" row. The outer ring shows the "Details" rows of the chosen
' fault zone, split into up to four subdivisions that are picked with buttons. loadFaultZoneForm
' must run before the form is used: it stores the dataset, reads the asset fields, builds the
' FaultZoneMessageHandler, raises last-test-date events and draws the chart. The click, hover and
' border routines share the selected-index and last-hover fields so that the selected slice of
' each ring keeps a thick border.
Imports belmemex.util.selection
Imports belmemex.util.events.UpdateAssetHealthEvents
Imports belmemex.util.events
Imports System.Windows.Forms.DataVisualization.Charting
Namespace belmemex.diagnostic
Partial Public Class stackedDoughnutForm
    Implements ZenroLin.Simplified.IFormStackable
    ''' <summary>
    ''' Asset fields copied from the first "AssetInfo" row by getAssetInfo. They feed the message
    ''' handler, the last-test lookup, the window title and the request built by the Refresh menu
    ''' item.
    ''' </summary>
    Private _AssetTypeID, _AssetOrgSite, _AssetName As String
    Private _AssetUUID As String
    Private _ASDBID, _ASDBSite, _ASTypeCode, _UserAssetID As String
    Private _AssetLocation As String
    ''' <summary>
    ''' Point index and ocularArea value of the slice that Chart1_MouseMove last found under the
    ''' pointer.
    ''' </summary>
    Private _lastIndex As Integer
    Private _lastArea As Integer
    ''' <summary>
    ''' Index of the slice in each ring that setPieSliceBorderColors draws with a 3-pixel black
    ''' border. Both go back to 0 whenever a ring is rebuilt.
    ''' </summary>
    Private _selectedInnerIndex As Integer
    Private _selectedOuterIndex As Integer

    ''' <summary>
    ''' Dataset given to loadFaultZoneForm. The code reads its "AssetInfo", "Abstract" and "Details"
    ''' tables.
    ''' </summary>
    Private _faultZoneDS As DataSet
    ''' <summary>
    ''' Created in loadFaultZoneForm from the asset fields. Every description, recommendation, raw
    ''' data and test history request goes through it, so it must exist before the chart is built.
    ''' </summary>
    Private _messageHandler As FaultZoneMessageHandler
    Private _severityName As String

    Private _dsSelectedAssetLastTestDS As DataSet = New DataSet
    Private _refObjects As ReferenceObjects
    ''' <summary>
    ''' Passed to the embedded test controls and, in simplified mode only, to the raw data and test
    ''' history views.
    ''' </summary>
    Private _testHistoryController As Object

    Public Enum assetInfo
        assetId
        assetOrgSite
        assetTypedId
        assetName
        assetLoction
        ASDBID
        AsTypeCoed
        userAssetId
    End Enum
    Public Enum faultZoneMessageList
        descriptionLabel
        faultZoneLabel
        faultZoneDescriptionTextBox
    End Enum
    ''' <summary>
    ''' Stored in each ChartArea.Tag and compared after CInt in the mouse handlers, so outerArea is
    ''' 0 and innerArea is 1.
    ''' </summary>
    Public Enum ocularArea
        outerArea
        innerArea
    End Enum
    Public Enum ocularSeries
        outerArea
        innerArea
    End Enum
    ''' <summary>
    ''' Indexes into the two-element String array kept in each subdivision button's Tag: 0 is the
    ''' SubZone name and 1 is the FaultZone_ID.
    ''' </summary>
    Public Enum subDivisionTag
        subDivisionName
        subDivisionFaultzoneID
    End Enum
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' InitializeComponent runs first because the later lines use the menu item and the embedded
    ''' test controls. The asset health handler added at the end is removed again in
    ''' CloseFormStackable and in FormClosing.
    ''' </summary>
    Public Sub New(ByRef ref_objects As ReferenceObjects, Optional test_history_controller As Object = Nothing)
        InitializeComponent()
        _refObjects = ref_objects
        _testHistoryController = test_history_controller

        _pdoObject = ref_objects.Pdo
        _uiObject = ref_objects.UI
        _reportObject = ref_objects.GetComponentRef("Report")

        ' In simplified mode the older fault zone list menu entry is hidden.
        If _refObjects.UI.isSimplifiedMode = True Then
            Me.removeOldFaultZoneMenuItem()
        End If
        LastMceTestControl1.Initialize(_refObjects, _refObjects.ActiveAsset, True, test_history_controller, True)
        LastEmaxTestControl1.Initialize(_refObjects, _refObjects.ActiveAsset, True, test_history_controller, True)
        ConditionCodeControl1.Initialize(_refObjects, _refObjects.ActiveAsset, Nothing)
        AddHandler UpdateAssetHealthEvents.AssetHealthChanged, AddressOf UpdateAssetHealthHandler

    End Sub
    Private Sub removeOldFaultZoneMenuItem()
        FaultZoneListViewToolStripMenuItem.Visible = False
    End Sub
    ''' <summary>
    ''' The order matters. getAssetInfo fills the asset fields that the message handler constructor
    ''' and LastTestTaken read, and loadStackedDoughnutChart needs both _faultZoneDS and
    ''' _messageHandler. Calling this again, as Refresh does, replaces the handler and rebuilds the
    ''' whole chart.
    ''' </summary>
    Public Sub loadFaultZoneForm(ByVal faultzone_dataset As DataSet)
        _faultZoneDS = faultzone_dataset
        getAssetInfo(_faultZoneDS)
        _messageHandler = New FaultZoneMessageHandler(_refObjects, _AssetOrgSite, _AssetUUID, _AssetTypeID)
        LastTestTaken()
        Me.Text = _AssetName
        loadStackedDoughnutChart(_faultZoneDS)
    End Sub
    ''' <summary>
    ''' Displays preview pane dates
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LastTestTaken()
        Dim oData As Object
        Dim oMeasurement As Object
        Dim lastMceTestDateArgs As New Global.belmemex.util.events.UpdateLastMceTestDate.lastMceTestDateArgs
        Dim lastEmaxTestDateArgs As New Global.belmemex.util.events.UpdateLastEmaxTestDate.lastEmaxTestDateArgs
        lastEmaxTestDateArgs.AssetUUID = _AssetUUID
        lastEmaxTestDateArgs.AssetOrgSite = _AssetOrgSite

        lastMceTestDateArgs.AssetUUID = _AssetUUID
        lastMceTestDateArgs.AssetOrgSite = _AssetOrgSite


        ' The process layer is fetched as a late-bound Object, so its Test, LastTestClassEvent and
        ' getLastTestEvents members are resolved only at run time.
        Dim PLDao As Object = _uiObject.getComponentRef("ProcessLayer")


        ' Any failure while fetching the events is written to the debug output, and the method
        ' returns without raising a date event.
        Try
            Dim tmpDAO As Object
            tmpDAO = PLDao.Test
            oData = PLDao.LastTestClassEvent

            oData = tmpDAO.getLastTestEvents(_AssetOrgSite, _AssetUUID)

        Catch ex As Exception
            Debug.WriteLine("failed to retrieve PL for SITENAV 3" + ex.ToString())
            Exit Sub
        End Try


        ' Each measurement raises the preview pane event for its class with its Recorded value.
        ' TechClassID "1" goes to the MCE date and "2" to the Emax date; other class IDs are
        ' skipped.
        For Each oMeasurement In oData.oMeasurement

            If oMeasurement.oTechClassType.TechClassID = "1" Then
                UpdateLastMceTestDate.RaiseLastMCeTestDatePreviewPane(oMeasurement.Recorded)
            ElseIf oMeasurement.oTechClassType.TechClassID = "2" Then
                UpdateLastEmaxTestDate.RaiseLastEmaxTestDatePreviewPane(oMeasurement.Recorded)
            End If


        Next oMeasurement

    End Sub
    ''' <summary>
    ''' Only row 0 of "AssetInfo" is read. Apart from AssetUUID, which goes through ToString, the
    ''' columns are assigned to String fields by implicit conversion, so a DBNull in any of them
    ''' raises an InvalidCastException.
    ''' </summary>
    Private Sub getAssetInfo(ByVal asset_dataset As DataSet)
        Dim parentRow As DataRow
        parentRow = asset_dataset.Tables("AssetInfo").Rows(0)
        _AssetUUID = parentRow("AssetUUID").ToString
        _AssetOrgSite = parentRow("AssetOrgSite")
        _AssetTypeID = parentRow("AssetTypeID")
        _AssetName = parentRow("AssetName")
        _AssetLocation = parentRow("AssetLocation")
        _ASDBID = parentRow("as_db_id")
        _ASDBSite = parentRow("as_db_site")
        _ASTypeCode = parentRow("as_type_code")
        _UserAssetID = parentRow("user_asset_id")
        parentRow = Nothing
    End Sub

    ''' <summary>
    ''' A hit on a slice or its label is routed by the ring's area tag. A left click on the inner
    ''' ring selects that zone, resets the outer selection to 0, hides the subdivision buttons with
    ''' the first one highlighted, and redraws the outer ring. A right click there opens the context
    ''' menu and hands both menu items the slice's tag array. A left click on the outer ring shows
    ''' that slice's details; a right click hides the menu.
    ''' </summary>
    Private Sub Chart1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseDown

        Dim result As HitTestResult = Chart1.HitTest(e.X, e.Y)
        If (((result.ChartElementType = ChartElementType.DataPoint) Or (result.ChartElementType = ChartElementType.DataPointLabel))) Then
            Select Case CInt(result.ChartArea.Tag)
                Case stackedDoughnutForm.ocularArea.innerArea
                    Dim selectedFaultZoneTag(0) As Object
                    Dim selectedFaultzoneID As Integer
                    ' Inner slice tags are two-element arrays built in addInnerSeries: element 0
                    ' is FaultZone_Id and element 1 is severity_rank.
                    selectedFaultZoneTag = Chart1.Series("INNER_SERIES").Points(result.PointIndex).Tag
                    selectedFaultzoneID = selectedFaultZoneTag(0)
                    If (e.Button = Windows.Forms.MouseButtons.Right) Then
                        ContextMenuStrip1.Show(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y)
                        recommendationMI.Tag = selectedFaultZoneTag
                        descriptionMI.Tag = selectedFaultZoneTag
                    Else
                        _selectedInnerIndex = result.PointIndex
                        _selectedOuterIndex = 0

                        subDivisionOneBT.Visible = False
                        subDivisionTwoBT.Visible = False
                        subDivisionThreeBT.Visible = False
                        subDivisionFourBT.Visible = False

                        subDivisionOneBT.BackColor = Color.LightGray
                        subDivisionTwoBT.BackColor = Color.White
                        subDivisionThreeBT.BackColor = Color.White
                        subDivisionFourBT.BackColor = Color.White
                        loadOuterChartData(Chart1, selectedFaultzoneID)
                    End If

                Case stackedDoughnutForm.ocularArea.outerArea
                    If (e.Button = Windows.Forms.MouseButtons.Right) Then
                        ContextMenuStrip1.Hide()
                    Else
                        _selectedOuterIndex = result.PointIndex
                        Me.displaySelectedSliceData(Chart1.Series("OUTER_SERIES"), result.PointIndex)
                    End If


            End Select
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the outer ring for one fault zone. The query selects every "Details" row with that
    ''' FaultZone_ID. The first subzone among them sets up the buttons and decides which rows become
    ''' slices. A zero-valued point is then appended, and slice 0's details are shown.
    ''' </summary>
    Private Sub loadOuterChartData(ByRef pie_chart As DataVisualization.Charting.Chart, ByVal fault_zone_id As Integer)
        pie_chart.Series("OUTER_SERIES").Points.Clear()
        Chart1.ChartAreas("OUTER_AREA").Visible = True

        ' The LINQ query is deferred, so it is evaluated again each time it is enumerated: once in
        ' getFirstSubDivisionInDataRows and once in addPieSlicesWithData.
        Dim query = From faultZoneDetail In _faultZoneDS.Tables("Details") _
                                     Where faultZoneDetail("FaultZone_ID") = fault_zone_id _
                                    Select faultZoneDetail


        Dim faultzoneSelected As String
        faultzoneSelected = getFirstSubDivisionInDataRows(query)


        addPieSlicesWithData(query, pie_chart.Series("OUTER_SERIES"), faultzoneSelected)
        ' displayMessage fills the labels with the zone description, but displaySelectedSliceData
        ' right after overwrites the same three labels. What stays on screen is the first slice's
        ' description.
        displayMessage(fault_zone_id)
        pie_chart.Series("OUTER_SERIES").Points.AddY(0)
        displaySelectedSliceData(pie_chart.Series("OUTER_SERIES"), 0)
    End Sub
    ''' <summary>
    ''' Adds one slice per row whose SubZone equals default_sub_division. Every slice gets Y = 1, so
    ''' slices are equal in size whatever the reading. loopCounter is the index of the point just
    ''' added, which holds only because callers pass a series that is new or freshly cleared.
    ''' </summary>
    Private Sub addPieSlicesWithData(ByVal pie_data_list As Object,
                                     ByRef chart_series As System.Windows.Forms.DataVisualization.Charting.Series,
                                     Optional ByVal default_sub_division As String = Nothing)

        Dim faultzoneTagObj As New FaultZoneTagLoader
        Dim loopCounter As Integer
        loopCounter = 0
        For Each faultZoneDetailObj In pie_data_list
            Dim formattedValue As String
            Dim faultZoneDetail As DataRow = faultZoneDetailObj
            ' When Value converts to a number it is shown with two decimals, for example "3.14159"
            ' becomes "3.14". Otherwise the raw text is shown unchanged.
            Try
                Dim sanity As Double = Convert.ToDouble(faultZoneDetail("Value"))
                formattedValue = Format(Val(faultZoneDetail("Value")), "0.00")
            Catch ex As Exception
                formattedValue = faultZoneDetail("Value").ToString
            End Try


            ' Rows of other subzones are skipped. A kept row's label puts TestTypeLabel on the
            ' first line and the formatted value on the second.
            If default_sub_division = faultZoneDetail("SubZone") Then
                'value instead of LineReading

                chart_series.Points.AddXY(faultZoneDetail("TestTypeLabel") + Environment.NewLine + formattedValue, 1)
                ' The color comes from the Win32 color integer in backColor. The tag from
                ' FaultZoneTagLoader is what displaySelectedSliceData and the raw data and test
                ' history buttons later use.
                chart_series.Points(loopCounter).Color = ColorTranslator.FromWin32(CInt(faultZoneDetail("backColor")))
                chart_series.Points(loopCounter).Tag = faultzoneTagObj.loadFaultzoneTag(faultZoneDetail)
                loopCounter = loopCounter + 1
            End If

        Next
    End Sub
    ''' <summary>
    ''' Reads the FaultZoneTag stored on the point at tag_index and looks up the description for its
    ''' BelmemexMlocBaseTypeId. It writes that description to the labels and stores the tag on both
    ''' buttons, so their click handlers know which measurement to open. Both buttons are enabled
    ''' here.
    ''' </summary>
    Private Sub displaySelectedSliceData(ByVal chart_series As System.Windows.Forms.DataVisualization.Charting.Series, Optional ByVal tag_index As Integer = 0)
        Dim fzTag As New FaultZoneTag
        Dim descriptionList As List(Of String)
        Dim directionMessageList As New List(Of String)
        viewRawDataBT.Enabled = True
        viewTestHistoryBT.Enabled = True

        fzTag = chart_series.Points(tag_index).Tag
        descriptionList = _messageHandler.DisplayMlocDescription(fzTag.BelmemexMlocBaseTypeId)
        setDecriptionLablesAndTextBox(descriptionList)
        viewTestHistoryBT.Tag = fzTag
        viewRawDataBT.Tag = fzTag

    End Sub
    ''' <summary>
    ''' Shows the fault zone description returned by the message handler in the three labels.
    ''' </summary>
    Private Sub displayMessage(ByVal fault_zone_id As Integer)
        Dim messageList As List(Of String)
        messageList = _messageHandler.DisplayFZDescription(fault_zone_id)
        setDecriptionLablesAndTextBox(messageList)
    End Sub

    ''' <summary>
    ''' Walks the rows in order and counts a new subdivision each time SubZone differs from the
    ''' previous row's. Each one fills the next button with its name and a {SubZone, FaultZone_ID}
    ''' tag; changes after the fourth are ignored. Example: SubZone values A, A, B, C, A fill four
    ''' buttons with A, B, C, A. Buttons one and two become visible only when a second subzone
    ''' appears. Returns the first row's SubZone, or "" when there are no rows.
    ''' </summary>
    Private Function getFirstSubDivisionInDataRows(ByVal row_collection As EnumerableRowCollection(Of DataRow)) As String
        Dim subZoneName As String

        Dim subDivisionCount As Integer = 0
        Dim subdivision As String = ""
        Dim firstSubdivision As String = ""
        For Each row As DataRow In row_collection
            subdivision = row("SubZone")
            ' subZoneName is unassigned on the first row; OrElse keeps it from being compared
            ' until subDivisionCount is above 0.
            If subDivisionCount = 0 OrElse subZoneName <> subdivision Then
                Select Case subDivisionCount
                    Case 0
                        subDivisionOneBT.Tag = New String() {subdivision, row("FaultZone_ID")}
                        subDivisionOneBT.Text = subdivision
                        firstSubdivision = subdivision
                        subDivisionCount += 1
                    Case 1
                        ' An empty second subzone that follows one named "eccentricity" (any case,
                        ' surrounding spaces ignored) is labelled "RIC". Its tag still holds the
                        ' empty name, which is what the click handler filters on.
                        If subdivision = "" Then
                            If subZoneName.ToLower.Trim = "eccentricity" Then
                                subDivisionTwoBT.Text = "RIC"
                            Else
                                subDivisionTwoBT.Text = subdivision
                            End If
                        Else
                            subDivisionTwoBT.Text = subdivision
                        End If

                        subDivisionTwoBT.Tag = New String() {subdivision, row("FaultZone_ID")}
                        subDivisionOneBT.Visible = True
                        subDivisionTwoBT.Visible = True
                        subDivisionCount += 1
                    Case 2
                        subDivisionThreeBT.Text = subdivision
                        subDivisionThreeBT.Tag = New String() {subdivision, row("FaultZone_ID")}
                        subDivisionThreeBT.Visible = True
                        subDivisionCount += 1
                    Case 3
                        subDivisionFourBT.Text = subdivision
                        subDivisionFourBT.Tag = New String() {subdivision, row("FaultZone_ID")}
                        subDivisionFourBT.Visible = True
                        subDivisionCount += 1
                End Select
                subZoneName = subdivision
            End If

        Next
        getFirstSubDivisionInDataRows = firstSubdivision
    End Function
    ''' <summary>
    ''' The list must have at least three entries: 0 goes to the description label, 1 to the fault
    ''' zone label and 2 to the info label.
    ''' </summary>
    Private Sub setDecriptionLablesAndTextBox(ByVal messages_list As List(Of String))
        descriptionLB.Text = messages_list(0)
        faultzoneLB.Text = messages_list(1)
        infoLabel.Text = messages_list(2)
    End Sub
    ''' <summary>
    ''' Clears and rebuilds the whole chart. The inner series is added before the outer one because
    ''' addOuterSeries reads the tag of inner point 0 to pick the zone shown first. Both selection
    ''' indexes start at 0, so the first slice of each ring gets the thick border.
    ''' </summary>
    Private Sub loadStackedDoughnutChart(ByVal faultzone_dataset As DataSet)

        Chart1.ChartAreas.Clear()
        Chart1.Series.Clear()
        Chart1.Legends.Clear()

        Dim outerbasedoughnut_width As Single
        Dim innerbasedoughnut_width As Single
        outerbasedoughnut_width = 50
        innerbasedoughnut_width = 45


        ' The second argument gives the plot size in percent of the area; addOuterChartArea uses
        ' it for the plot size.
        addOuterChartArea(Chart1, 1050)
        addInnerChartArea(Chart1, 530)

        addInnerSeries(Chart1, faultzone_dataset, innerbasedoughnut_width)
        addOuterSeries(Chart1, outerbasedoughnut_width)

        _selectedInnerIndex = 0
        _selectedOuterIndex = 0


        setPieSliceBorderColors(Chart1.Series("INNER_SERIES").Points, Color.Black, 1, _selectedInnerIndex)
        setPieSliceBorderColors(Chart1.Series("OUTER_SERIES").Points, Color.Black, 1, _selectedOuterIndex)


    End Sub
    ''' <summary>
    ''' The placement is set by fixed values. The area is a 29 by 29 percent box at (37, 36), and
    ''' its plot is 182 percent wide and high, offset by -41.9 and -42.5 percent, so the plot
    ''' reaches past the area's edges. The background image is loaded from Req under the Diagnostic
    ''' component's assembly location and drawn centered at its own size.
    ''' </summary>
    Private Sub addInnerChartArea(ByRef doughnut_chart As DataVisualization.Charting.Chart, ByVal inner_size As Single)
        Dim inner_chart_area As New DataVisualization.Charting.ChartArea("INNER_AREA")
        Dim innerSizePosition As Integer
        innerSizePosition = 182
        ' Set position and inner position
        inner_chart_area.Position = New DataVisualization.Charting.ElementPosition(37, 36, 29, 29)
        inner_chart_area.InnerPlotPosition = New DataVisualization.Charting.ElementPosition(-41.9, -42.5, innerSizePosition, innerSizePosition)
        Dim belmemexLogoImage As String
        belmemexLogoImage = IO.Path.Combine(_refObjects.UI.getComponentAssemblyLocation("Diagnostic"), "Req", "belmemex_logo.png")
        inner_chart_area.BackImage = belmemexLogoImage
        inner_chart_area.BackImageAlignment = DataVisualization.Charting.ChartImageAlignmentStyle.Center
        inner_chart_area.BackImageWrapMode = DataVisualization.Charting.ChartImageWrapMode.Unscaled

        inner_chart_area.BackColor = Color.White
        inner_chart_area.Tag = ocularArea.innerArea
        doughnut_chart.ChartAreas.Add(inner_chart_area)
    End Sub
    ''' <summary>
    ''' The area is a 10 by 10 percent box at (50, 45). With outer_size 1050 the plot is left = (25
    ''' - 1050) / 2 = -512.5, top = (100 - 1050) / 2 = -475, with width and height of 1050 percent.
    ''' The area starts hidden; addOuterSeries and the click handlers make it visible.
    ''' </summary>
    Private Sub addOuterChartArea(ByRef doughnut_chart As DataVisualization.Charting.Chart, ByVal outer_size As Single)
        Dim outerArea As New DataVisualization.Charting.ChartArea("OUTER_AREA")

        ' Set position and inner position
        outerArea.Position = New DataVisualization.Charting.ElementPosition(50, 45, 10, 10)
        outerArea.InnerPlotPosition = New DataVisualization.Charting.ElementPosition((25 - outer_size) / 2, (100 - outer_size) / 2, outer_size, outer_size)
        outerArea.BackColor = Color.White
        outerArea.Tag = ocularArea.outerArea

        outerArea.Visible = False
        Chart1.ChartAreas.Add(outerArea)
    End Sub
    ''' <summary>
    ''' Builds the first outer ring the same way as loadOuterChartData, but on a new series that is
    ''' added to the chart only at the end. INNER_SERIES must already be in the chart with at least
    ''' one point, and the first "Abstract" row's zone is the one shown.
    ''' </summary>
    Private Sub addOuterSeries(ByRef doughnut_chart As DataVisualization.Charting.Chart, _
                               ByVal outerbase_doughnut_width As Single)

        Dim faultzoneTagId As Integer
        Dim defaultSubDivision As String

        Dim doughnutSeries As New DataVisualization.Charting.Series("OUTER_SERIES")
        doughnutSeries.ChartArea = "OUTER_AREA"
        doughnutSeries.ChartType = DataVisualization.Charting.SeriesChartType.Doughnut

        ' DoughnutRadius is the ring thickness as a percentage of the radius: 50 here against 45
        ' for the inner ring.
        doughnutSeries("DoughnutRadius") = outerbase_doughnut_width

        doughnutSeries.BorderColor = Color.Black
        doughnutSeries.SmartLabelStyle.Enabled = True
        Dim pieDataSet As New DataSet
        Dim table As DataTable = pieDataSet.Tables("Details")

        Chart1.ChartAreas("OUTER_AREA").Visible = True
        subDivisionOneBT.Visible = False
        subDivisionTwoBT.Visible = False
        subDivisionThreeBT.Visible = False
        subDivisionFourBT.Visible = False

        subDivisionOneBT.BackColor = Color.LightGray
        subDivisionTwoBT.BackColor = Color.White
        subDivisionThreeBT.BackColor = Color.White
        subDivisionFourBT.BackColor = Color.White

        Dim selectedFaultZoneTag(1) As Object
        ' Reads the zone ID from element 0 of inner point 0's tag, that is, from the first
        ' "Abstract" row.
        selectedFaultZoneTag = Chart1.Series("INNER_SERIES").Points(0).Tag
        faultzoneTagId = selectedFaultZoneTag(0)

        Dim query = From faultZoneDetail In _faultZoneDS.Tables("Details") _
                                      Where faultZoneDetail("FaultZone_ID") = faultzoneTagId _
                                     Select faultZoneDetail


        defaultSubDivision = getFirstSubDivisionInDataRows(query)
        addPieSlicesWithData(query, doughnutSeries, defaultSubDivision)
        displayMessage(faultzoneTagId)
        ' As in every ring rebuild, a zero-valued point follows the slices, so it takes no arc.
        ' displaySelectedSliceData then reads point 0, the first real slice.
        doughnutSeries.Points.AddY(0)
        displaySelectedSliceData(doughnutSeries)

        doughnut_chart.Series.Add(doughnutSeries)
    End Sub
    ''' <summary>
    ''' Adds one slice per "Abstract" row, each with Y = 1 so that all zones get equal arcs. Each
    ''' slice is labelled with FaultZone and colored from the Win32 color integer in backColor.
    ''' </summary>
    Private Sub addInnerSeries(ByRef doughnut_chart As DataVisualization.Charting.Chart, ByVal faultzone_dataset As DataSet, ByVal innerbase_doughnut_width As Single)
        Dim doughnutSeries As New DataVisualization.Charting.Series("INNER_SERIES")
        doughnutSeries.ChartArea = "INNER_AREA"
        doughnutSeries.ChartType = DataVisualization.Charting.SeriesChartType.Doughnut
        doughnutSeries("DoughnutRadius") = innerbase_doughnut_width
        doughnutSeries.BorderColor = Color.Black

        doughnutSeries.SmartLabelStyle.Enabled = True
        Dim rowCount As Integer = 0
        Dim row As DataRow
        For Each row In faultzone_dataset.Tables("Abstract").Rows
            ' Dim customTag(1) gives a two-element array with indexes 0 and 1. The mouse handlers
            ' and addOuterSeries read the zone ID from element 0.
            Dim customTag(1) As Object
            customTag(0) = row("FaultZone_Id")
            customTag(1) = row("severity_rank")
            doughnutSeries.Points.AddXY(row("FaultZone"), 1)
            doughnutSeries.Points(rowCount).Tag = customTag
            doughnutSeries.Points(rowCount).Color = ColorTranslator.FromWin32(CInt(row("backColor")))
            rowCount = rowCount + 1
        Next

        doughnutSeries.Points.AddY(0)

        doughnut_chart.Series.Add(doughnutSeries)
    End Sub


    ''' <summary>
    ''' Requests fresh fault zone data for the same asset through the Diagnostic method interface,
    ''' using the fields saved by getAssetInfo, with showreport off. A Nothing result leaves the
    ''' form unchanged. Any other result is treated as a DataSet, and the whole form is reloaded
    ''' from it.
    ''' </summary>
    Private Sub RefreshToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshToolStripMenuItem.Click
        Dim returnDS As DataSet
        Dim faultzoneMO As Global.belmemex.util.methodInterfaceObjects.FaultZonesByAsset
        Dim retValue As Object
        Dim methodInterfaceVar As New Diagnostic

        methodInterfaceVar.setpdoRef(_refObjects.Pdo)
        methodInterfaceVar.setUiRef(_refObjects.UI)
        faultzoneMO = New Global.belmemex.util.methodInterfaceObjects.FaultZonesByAsset

        faultzoneMO.showreport = False
        faultzoneMO.AssetUUID = _AssetUUID
        faultzoneMO.AssetOrgSite = _AssetOrgSite
        faultzoneMO.BelmeMexAssetTypeID = _AssetTypeID
        faultzoneMO.AssetName = _AssetName
        'requires by fault zone form
        faultzoneMO.AssetLocation = _AssetLocation
        faultzoneMO.as_db_site = _ASDBSite
        faultzoneMO.as_db_id = _ASDBID
        faultzoneMO.as_Type_Code = _ASTypeCode
        faultzoneMO.UserAssetTag = _UserAssetID

        retValue = methodInterfaceVar.methodInterface("FaultZonesByAsset", faultzoneMO)

        If retValue IsNot Nothing Then
            returnDS = retValue
            loadFaultZoneForm(returnDS)

        End If


    End Sub

    ''' <summary>
    ''' Gives hover feedback. Over a slice or its label the cursor becomes a hand and that slice
    ''' gets a 3-pixel BlueViolet border. Elsewhere the cursor is an arrow, and both rings return to
    ''' black 1-pixel borders with the selected slices at 3 pixels.
    ''' </summary>
    Private Sub Chart1_MouseMove(sender As Object, e As MouseEventArgs) Handles Chart1.MouseMove


        Dim result As HitTestResult = Chart1.HitTest(e.X, e.Y)
        If (((result.ChartElementType = ChartElementType.DataPoint) Or (result.ChartElementType = ChartElementType.DataPointLabel))) Then
            Me.Cursor = Cursors.Hand
            Dim areaOuterIndex As Integer
            Dim thePoint As DataVisualization.Charting.DataPoint
            areaOuterIndex = CInt(result.ChartArea.Tag)

            ' While the pointer stays on the same slice of the same ring as last time, both rings
            ' are redrawn with normal borders before the hover border is set again.
            If (_lastIndex = result.PointIndex And _lastArea = areaOuterIndex) Then
                setPieSliceBorderColors(Chart1.Series("INNER_SERIES").Points, Color.Black, 1, _selectedInnerIndex)
                setPieSliceBorderColors(Chart1.Series("OUTER_SERIES").Points, Color.Black, 1, _selectedOuterIndex)
            End If

            Select Case areaOuterIndex
                Case stackedDoughnutForm.ocularArea.innerArea
                    thePoint = Chart1.Series("INNER_SERIES").Points(result.PointIndex)
                    setHoveredPieSliceBorderColor(thePoint, Color.BlueViolet, 3, _selectedInnerIndex)
                    Chart1.Series("INNER_SERIES").Points(result.PointIndex) = thePoint
                    _lastArea = stackedDoughnutForm.ocularArea.innerArea

                Case stackedDoughnutForm.ocularArea.outerArea
                    thePoint = Chart1.Series("OUTER_SERIES").Points(result.PointIndex)
                    setHoveredPieSliceBorderColor(thePoint, Color.BlueViolet, 3, _selectedOuterIndex)
                    Chart1.Series("OUTER_SERIES").Points(result.PointIndex) = thePoint
                    _lastArea = stackedDoughnutForm.ocularArea.outerArea

            End Select

            _lastIndex = result.PointIndex
        Else
            Me.Cursor = Cursors.Arrow
            setPieSliceBorderColors(Chart1.Series("INNER_SERIES").Points, Color.Black, 1, _selectedInnerIndex)
            setPieSliceBorderColors(Chart1.Series("OUTER_SERIES").Points, Color.Black, 1, _selectedOuterIndex)
        End If

    End Sub
    ''' <summary>
    ''' Sets only the border color and width of the given point.
    ''' </summary>
    Private Sub setHoveredPieSliceBorderColor(ByRef pie_slice_datapoint As DataVisualization.Charting.DataPoint,
                                      ByVal pie_border_color As Color,
                                      ByVal border_width As Integer,
                                      ByVal selected_index As Integer)
        pie_slice_datapoint.BorderColor = pie_border_color
        pie_slice_datapoint.BorderWidth = border_width

    End Sub
    ''' <summary>
    ''' Walks the points in order. The point at selected_index gets a black 3-pixel border; every
    ''' other point gets the given color and width. Example: selected_index 2 over four points gives
    ''' points 0, 1 and 3 a width of 1 and point 2 a width of 3.
    ''' </summary>
    Private Sub setPieSliceBorderColors(ByRef pie_points_datapoint_collection As DataVisualization.Charting.DataPointCollection,
                                        ByVal pie_border_color As Color,
                                        ByVal border_width As Integer,
                                        ByVal selected_index As Integer)
        Dim index As Integer = 0
        For Each piePoint In pie_points_datapoint_collection
            If selected_index <> index Then
                piePoint.BorderColor = pie_border_color
                piePoint.BorderWidth = border_width
                index = index + 1
            Else
                piePoint.BorderColor = Color.Black
                piePoint.BorderWidth = 3
                index = index + 1
            End If

        Next
    End Sub


#Region "Button Events"


    ''' <summary>
    ''' Late-bound references taken from ReferenceObjects in the constructor; LastTestTaken reaches
    ''' the process layer through _uiObject.
    ''' </summary>
    Private _pdoObject As Object
    Private _reportObject As Object
    Private _uiObject As Object
    ''' <summary>
    ''' Acts only after displaySelectedSliceData has stored a slice tag. In simplified mode the test
    ''' history controller is passed along; otherwise Nothing is passed.
    ''' </summary>
    Private Sub viewRawDataBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewRawDataBT.Click
        If viewRawDataBT.Tag IsNot Nothing Then
            If _refObjects.UI.isSimplifiedMode = True Then
                _messageHandler.showTestSelectionRawData(viewRawDataBT.Tag, True, _testHistoryController)
            Else
                _messageHandler.showTestSelectionRawData(viewRawDataBT.Tag, False, Nothing)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Follows the same pattern as the raw data button, but opens the test history view for the
    ''' stored slice tag.
    ''' </summary>
    Private Sub viewTestHistoryBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewTestHistoryBT.Click
        If viewTestHistoryBT.Tag IsNot Nothing Then
            If _refObjects.UI.isSimplifiedMode = True Then
                _messageHandler.showTestSelectionTestHistory(viewTestHistoryBT.Tag, True, _testHistoryController)
            Else
                _messageHandler.showTestSelectionTestHistory(viewTestHistoryBT.Tag, False, Nothing)
            End If
        End If



    End Sub
    ''' <summary>
    ''' Shows only the first subdivision's rows in the outer ring. The ring is cleared and this
    ''' button highlighted, and the SubZone name and FaultZone_ID come from the button Tag set by
    ''' getFirstSubDivisionInDataRows. The query filters on both values before addPieSlicesWithData
    ''' checks the name again. The outer selection returns to 0, so the thick border lands on the
    ''' first slice, whose details are shown.
    ''' </summary>
    Private Sub subDivisionOneBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles subDivisionOneBT.Click
        Dim defaultSubDivision As String
        Dim faultzoneTagId As Integer
        'clear outer series
        _selectedOuterIndex = 0
        Chart1.Series("OUTER_SERIES").Points.Clear()
        Chart1.ChartAreas("OUTER_AREA").Visible = True

        subDivisionTwoBT.BackColor = Color.White
        subDivisionThreeBT.BackColor = Color.White
        subDivisionFourBT.BackColor = Color.White
        subDivisionOneBT.BackColor = Color.LightGray

        defaultSubDivision = subDivisionOneBT.Tag(subDivisionTag.subDivisionName)
        faultzoneTagId = subDivisionOneBT.Tag(subDivisionTag.subDivisionFaultzoneID)


        Dim query = From faultZoneDetail In _faultZoneDS.Tables("Details") _
                                      Where faultZoneDetail("FaultZone_ID") = faultzoneTagId And faultZoneDetail("SubZone") = defaultSubDivision _
                                     Select faultZoneDetail
        addPieSlicesWithData(query, Chart1.Series("OUTER_SERIES"), defaultSubDivision)

        displayMessage(faultzoneTagId)
        Chart1.Series("OUTER_SERIES").Points.AddY(0)
        displaySelectedSliceData(Chart1.Series("OUTER_SERIES"), 0)

        setPieSliceBorderColors(Chart1.Series("OUTER_SERIES").Points, Color.Black, 1, _selectedOuterIndex)

    End Sub
    ''' <summary>
    ''' Same steps as subDivisionOneBT_Click for the second subdivision. When the button reads
    ''' "RIC", the tag still filters on the empty SubZone name.
    ''' </summary>
    Private Sub subDivisionTwoBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles subDivisionTwoBT.Click
        Dim defaultSubDivision As String
        Dim faultzoneTagId As Integer

        'clear outer series
        _selectedOuterIndex = 0
        Chart1.Series("OUTER_SERIES").Points.Clear()
        Chart1.ChartAreas("OUTER_AREA").Visible = True

        subDivisionOneBT.BackColor = Color.White
        subDivisionThreeBT.BackColor = Color.White
        subDivisionFourBT.BackColor = Color.White
        subDivisionTwoBT.BackColor = Color.LightGray

        defaultSubDivision = subDivisionTwoBT.Tag(subDivisionTag.subDivisionName)
        faultzoneTagId = subDivisionTwoBT.Tag(subDivisionTag.subDivisionFaultzoneID)

        Dim query = From faultZoneDetail In _faultZoneDS.Tables("Details") _
                                      Where faultZoneDetail("FaultZone_ID") = faultzoneTagId And faultZoneDetail("SubZone") = defaultSubDivision _
                                     Select faultZoneDetail
        addPieSlicesWithData(query, Chart1.Series("OUTER_SERIES"), defaultSubDivision)

        displayMessage(faultzoneTagId)
        Chart1.Series("OUTER_SERIES").Points.AddY(0)
        displaySelectedSliceData(Chart1.Series("OUTER_SERIES"), 0)

        setPieSliceBorderColors(Chart1.Series("OUTER_SERIES").Points, Color.Black, 1, _selectedOuterIndex)
    End Sub
    ''' <summary>
    ''' Same steps as subDivisionOneBT_Click for the third subdivision.
    ''' </summary>
    Private Sub subDivisionThreeBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles subDivisionThreeBT.Click
        Dim defaultSubDivision As String
        Dim faultzoneTagId As Integer

        'clear outer series
        _selectedOuterIndex = 0
        Chart1.Series("OUTER_SERIES").Points.Clear()
        Chart1.ChartAreas("OUTER_AREA").Visible = True

        subDivisionOneBT.BackColor = Color.White
        subDivisionThreeBT.BackColor = Color.LightGray
        subDivisionFourBT.BackColor = Color.White
        subDivisionTwoBT.BackColor = Color.White

        defaultSubDivision = subDivisionThreeBT.Tag(subDivisionTag.subDivisionName)
        faultzoneTagId = subDivisionThreeBT.Tag(subDivisionTag.subDivisionFaultzoneID)

        Dim query = From faultZoneDetail In _faultZoneDS.Tables("Details") _
                                      Where faultZoneDetail("FaultZone_ID") = faultzoneTagId And faultZoneDetail("SubZone") = defaultSubDivision _
                                     Select faultZoneDetail
        addPieSlicesWithData(query, Chart1.Series("OUTER_SERIES"), defaultSubDivision)

        displayMessage(faultzoneTagId)
        Chart1.Series("OUTER_SERIES").Points.AddY(0)
        displaySelectedSliceData(Chart1.Series("OUTER_SERIES"), 0)

        setPieSliceBorderColors(Chart1.Series("OUTER_SERIES").Points, Color.Black, 1, _selectedOuterIndex)
    End Sub
    ''' <summary>
    ''' Same steps as subDivisionOneBT_Click for the fourth subdivision.
    ''' </summary>
    Private Sub subDivisionFourBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles subDivisionFourBT.Click
        Dim defaultSubDivision As String
        Dim faultzoneTagId As Integer

        'clear outer series
        _selectedOuterIndex = 0
        Chart1.Series("OUTER_SERIES").Points.Clear()
        Chart1.ChartAreas("OUTER_AREA").Visible = True

        subDivisionOneBT.BackColor = Color.White
        subDivisionThreeBT.BackColor = Color.White
        subDivisionFourBT.BackColor = Color.LightGray
        subDivisionTwoBT.BackColor = Color.White

        defaultSubDivision = subDivisionFourBT.Tag(subDivisionTag.subDivisionName)
        faultzoneTagId = subDivisionFourBT.Tag(subDivisionTag.subDivisionFaultzoneID)

        Dim query = From faultZoneDetail In _faultZoneDS.Tables("Details") _
                                      Where faultZoneDetail("FaultZone_ID") = faultzoneTagId And faultZoneDetail("SubZone") = defaultSubDivision _
                                     Select faultZoneDetail
        addPieSlicesWithData(query, Chart1.Series("OUTER_SERIES"), defaultSubDivision)

        displayMessage(faultzoneTagId)
        Chart1.Series("OUTER_SERIES").Points.AddY(0)
        displaySelectedSliceData(Chart1.Series("OUTER_SERIES"), 0)

        setPieSliceBorderColors(Chart1.Series("OUTER_SERIES").Points, Color.Black, 1, _selectedOuterIndex)
    End Sub

#End Region


    ''' <summary>
    ''' Opens the fault zone list form on a new ReferenceObjects built from the same UI. It shares
    ''' this form's dataset and message handler, is centered on screen, and is registered with the
    ''' UI before it is shown.
    ''' </summary>
    Private Sub listFaultZoneViewLB_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim formFaultZones As FormFaultZones
        Dim tempPdmacontrollerFaultZones As ReferenceObjects = ReferenceObjects.CreateReferenceObject(_refObjects.UI)
        formFaultZones = New FormFaultZones(tempPdmacontrollerFaultZones)
        formFaultZones.FormInitialize(_faultZoneDS, _messageHandler)
        formFaultZones.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        _refObjects.UI.addform(formFaultZones)
        formFaultZones.Show(False)
    End Sub

    ''' <summary>
    ''' Detaches the asset health handler and closes the form. MyBase.Close raises FormClosing,
    ''' whose handler runs the same RemoveHandler.
    ''' </summary>
    Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
        RemoveHandler UpdateAssetHealthEvents.AssetHealthChanged, AddressOf UpdateAssetHealthHandler
        MyBase.Close()
    End Sub

    ''' <summary>
    ''' Satisfies IFormStackable by showing the form modeless.
    ''' </summary>
    Public Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' Same steps as listFaultZoneViewLB_LinkClicked; in simplified mode the constructor hides this
    ''' menu item.
    ''' </summary>
    Private Sub FaultZoneListViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FaultZoneListViewToolStripMenuItem.Click
        Dim formFaultZones As FormFaultZones
        Dim tempPdmacontrollerFaultZones As ReferenceObjects = ReferenceObjects.CreateReferenceObject(_refObjects.UI)
        formFaultZones = New FormFaultZones(tempPdmacontrollerFaultZones)
        formFaultZones.FormInitialize(_faultZoneDS, _messageHandler)
        formFaultZones.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        _refObjects.UI.addform(formFaultZones)
        formFaultZones.Show(False)
    End Sub

    ''' <summary>
    ''' Subscribed in the constructor; the body is empty, so asset health changes have no effect on
    ''' this form.
    ''' </summary>
    Private Sub UpdateAssetHealthHandler(ByVal args As UpdateAssetHealthArgs)
    End Sub

    ''' <summary>
    ''' Detaches the handler however the form is closed, including by the user.
    ''' </summary>
    Private Sub stackedDoughnutForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        RemoveHandler UpdateAssetHealthEvents.AssetHealthChanged, AddressOf UpdateAssetHealthHandler
    End Sub

    ''' <summary>
    ''' Each enter/leave pair switches between the hand and arrow cursors over a clickable button.
    ''' </summary>
    Private Sub viewRawDataBT_MouseEnter(sender As Object, e As EventArgs) Handles viewRawDataBT.MouseEnter
        Me.Cursor = Cursors.Hand

    End Sub

    Private Sub viewRawDataBT_MouseLeave(sender As Object, e As EventArgs) Handles viewRawDataBT.MouseLeave
        Me.Cursor = Cursors.Arrow

    End Sub

    Private Sub viewTestHistoryBT_MouseEnter(sender As Object, e As EventArgs) Handles viewTestHistoryBT.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub viewTestHistoryBT_MouseLeave(sender As Object, e As EventArgs) Handles viewTestHistoryBT.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub subDivisionTwoBT_MouseEnter(sender As Object, e As EventArgs) Handles subDivisionTwoBT.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub subDivisionTwoBT_MouseLeave(sender As Object, e As EventArgs) Handles subDivisionTwoBT.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub subDivisionOneBT_MouseEnter(sender As Object, e As EventArgs) Handles subDivisionOneBT.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub subDivisionOneBT_MouseLeave(sender As Object, e As EventArgs) Handles subDivisionOneBT.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub subDivisionThreeBT_MouseEnter(sender As Object, e As EventArgs) Handles subDivisionThreeBT.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub subDivisionThreeBT_MouseLeave(sender As Object, e As EventArgs) Handles subDivisionThreeBT.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub subDivisionFourBT_MouseEnter(sender As Object, e As EventArgs) Handles subDivisionFourBT.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub subDivisionFourBT_MouseLeave(sender As Object, e As EventArgs) Handles subDivisionFourBT.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Uses the tag array stored when an inner slice was right-clicked. Element 0 is the zone ID,
    ''' and element 1, which for inner slices is severity_rank, is passed as the second argument.
    ''' The messages appear in a modal dialog that is disposed once it closes.
    ''' </summary>
    Private Sub recommendationMI_Click(sender As Object, e As EventArgs) Handles recommendationMI.Click
        Dim faultZoneMessageDisplayer As New FaultZoneMessageDisplayer
        Dim messageList As List(Of String)
        Dim selectedFaultZoneTag(1) As Object
        Dim faultzoneTagId As String
        Dim metricLocationId As Integer

        selectedFaultZoneTag = recommendationMI.Tag
        faultzoneTagId = selectedFaultZoneTag(0)
        metricLocationId = selectedFaultZoneTag(1)

        messageList = _messageHandler.DisplayFZRecommendation(faultzoneTagId, metricLocationId)
        faultZoneMessageDisplayer.loadMessage(messageList)
        faultZoneMessageDisplayer.StartPosition = FormStartPosition.CenterParent
        faultZoneMessageDisplayer.ShowDialog()
        faultZoneMessageDisplayer.Dispose()
    End Sub

    ''' <summary>
    ''' Shows the description of the zone in element 0 of the right-clicked slice's tag in a modal
    ''' dialog, which is disposed after it closes.
    ''' </summary>
    Private Sub descriptionMI_Click(sender As Object, e As EventArgs) Handles descriptionMI.Click
        Dim faultZoneMessageDisplayer As New FaultZoneMessageDisplayer
        Dim messageList As List(Of String)
        Dim selectedFaultZoneTag(1) As Object
        Dim faultzoneTagId As String

        selectedFaultZoneTag = descriptionMI.Tag
        faultzoneTagId = selectedFaultZoneTag(0)

        messageList = _messageHandler.DisplayFZDescription(faultzoneTagId)
        faultZoneMessageDisplayer.loadMessage(messageList)
        faultZoneMessageDisplayer.StartPosition = FormStartPosition.CenterParent
        faultZoneMessageDisplayer.ShowDialog()
        faultZoneMessageDisplayer.Dispose()
    End Sub

    ''' <summary>
    ''' Hides the menu as soon as the pointer leaves it.
    ''' </summary>
    Private Sub ContextMenuStrip1_MouseLeave(sender As Object, e As EventArgs) Handles ContextMenuStrip1.MouseLeave
        ContextMenuStrip1.Hide()
    End Sub
End Class
End Namespace
