' Shows a three-phase power test as a phasor chart with a companion legend chart and a nine-row
' value grid, and lets the user show or hide each of the nine current, line-to-neutral and
' line-to-line quantities. FormInitialize has to run after construction: it has PowerGraphs draw
' both charts, caches the chart series, labels and legend entries by fixed index, fills the grid
' and builds the chart dataset that printing and report output use. Checkbox changes, the group
' and phase toggle buttons and the marker menu all lead into ChgSeriesStatus. ChgSeriesStatus sets
' the cached series and then calls cmdButtonDisplay so the toggle buttons match the boxes.
' DisplayChanged redraws after corrections, fetches the references again and reapplies the current
' checkbox states.
Option Strict Off
Option Explicit On
Imports C1.Win.C1Chart
Imports belmemex.util
Imports ZenroLin

''' <summary>
''' Implements ISaveTestData through SaveTestData, and IFormStackable through showForm and
''' CloseFormStackable.
''' </summary>
Public Class PowerPhasorForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData, ZenroLin.Simplified.IFormStackable
    ''' <summary>
    ''' Becomes True only when FormInitialize reaches its end without an exception; nothing here
    ''' sets it back to False.
    ''' </summary>
    Public isFormInitialize As Boolean
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Late-bound reference to the "Charting" component. With Option Strict Off, its calls
    ''' (CreateChartDataSet, AddChartInfo, EditChartInfo, SetMarkerUseForPower,
    ''' saveChartToFileDialog) are resolved at run time, so a wrong member name fails only when the
    ''' call runs.
    ''' </summary>
    Private _chartingRef As Object
    Dim TestSelection As Object
    Dim _powerGraphs As PowerGraphs
    Friend assemblyLocation As String
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' Each array holds one quantity's three series from the primary chart group. For quantity
    ''' position k, index 0 is series k, and indexes 1 and 2 are series k+9 and k+18. The positions
    ''' run I1=0, I2=1, I3=2, V1=3, V2=4, V3=5, V12=6, V23=7, V13=8.
    ''' </summary>
    Dim cLine_I1(2) As ChartDataSeries
    Dim cLine_I2(2) As ChartDataSeries
    Dim cLine_I3(2) As ChartDataSeries
    Dim cLine_V1(2) As ChartDataSeries
    Dim cLine_V2(2) As ChartDataSeries
    Dim cLine_V3(2) As ChartDataSeries
    Dim cLine_V12(2) As ChartDataSeries
    Dim cLine_V23(2) As ChartDataSeries
    Dim cLine_V13(2) As ChartDataSeries
    ''' <summary>
    ''' Chart labels 0 to 8, in the same quantity order as the series; ChgSeriesStatus makes each
    ''' one visible exactly when its quantity's checkbox is checked.
    ''' </summary>
    Dim cLabel_I1 As C1.Win.C1Chart.Label
    Dim cLabel_I2 As C1.Win.C1Chart.Label
    Dim cLabel_I3 As C1.Win.C1Chart.Label
    Dim cLabel_V1 As C1.Win.C1Chart.Label
    Dim cLabel_V2 As C1.Win.C1Chart.Label
    Dim cLabel_V3 As C1.Win.C1Chart.Label
    Dim cLabel_V12 As C1.Win.C1Chart.Label
    Dim cLabel_V23 As C1.Win.C1Chart.Label
    Dim cLabel_V13 As C1.Win.C1Chart.Label
    ''' <summary>
    ''' Legend-chart series 0 to 8, in the same order; their LegendEntry flag follows the checkbox,
    ''' so unchecked quantities drop out of the legend.
    ''' </summary>
    Dim cLineLegend_I1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_I2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_I3 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V3 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V12 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V23 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V13 As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' Read by ChgSeriesStatus and ShowMarkersMenu_Click; ChgSeriesStatus treats Nothing here the
    ''' same as markers off.
    ''' </summary>
    Dim ShowPatternsMenu As ToolStripMenuItem
    Dim ShowMarkersMenu As ToolStripMenuItem
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Dim menuBar As New MenuStrip
    Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

    ''' <summary>
    ''' atd is assigned before InitializeComponent. PowerGraphs and the charting reference are
    ''' created only afterwards, and nothing in the constructor draws the chart; drawing and all
    ''' series caching wait for FormInitialize.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects, ByRef testData As ZenroLin.belmemex.emax.ActiveTestData)
        MyBase.New(refs)

        _refs = refs
        atd = testData

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Initialize the form controls
        MultiLang.TranslateSpreadSheet(gridPhasor)

        _powerGraphs = New PowerGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub

    ''' <summary>
    ''' The steps run in a required order. The charts are drawn before series are cached, and series
    ''' are cached before the checkboxes are set, because setting a checkbox fires ChgSeriesStatus
    ''' on those references. The dataset is created before AddChartInfo and AddGraphInfo write into
    ''' it. Any exception is displayed and then rethrown, so True comes back only when every step
    ''' succeeded.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try
            Dim i As Short

            Dim csc As C1.Win.C1Chart.ChartDataSeriesCollection
            Dim csc2 As C1.Win.C1Chart.ChartDataSeriesCollection
            Dim cl As C1.Win.C1Chart.ChartLabels

            Dim mygrid As FarPoint.Win.Spread.FpSpread = gridPhasor
            Spreads.defaultGridSetup(mygrid, FarPoint.Win.Spread.OperationMode.ReadOnly)
            gridPhasor = mygrid

            Dim elPower As PowerGraphs = _powerGraphs
            ' Draws the phasor chart and the legend chart from the test data; every fixed index
            ' used below depends on the series and label order this call leaves in the charts.
            elPower.Phasor(chart, ChartLegend, atd)
            csc = chart.ChartGroups(atd.power.Phasor.chGroup_Prm).ChartData.SeriesList


            '****************Added 7-7-06 so that I could color the vectors to match the legend colors
            For i = 0 To 2
                cLine_I1(i) = csc.Item(0 + (i * 9))
                cLine_I2(i) = csc.Item(1 + (i * 9))
                cLine_I3(i) = csc.Item(2 + (i * 9))
                cLine_V1(i) = csc.Item(3 + (i * 9))
                cLine_V2(i) = csc.Item(4 + (i * 9))
                cLine_V3(i) = csc.Item(5 + (i * 9))
                cLine_V12(i) = csc.Item(6 + (i * 9))
                cLine_V23(i) = csc.Item(7 + (i * 9))
                cLine_V13(i) = csc.Item(8 + (i * 9))
            Next i
            ' The legend chart holds only the nine base series, at indexes 0 to 8, so no marker
            ' offsets apply here.
            csc2 = Me.ChartLegend.ChartGroups(atd.power.Phasor.chGroup_Prm).ChartData.SeriesList
            cLineLegend_I1 = csc2.Item(0)
            cLineLegend_I2 = csc2.Item(1)
            cLineLegend_I3 = csc2.Item(2)
            cLineLegend_V1 = csc2.Item(3)
            cLineLegend_V2 = csc2.Item(4)
            cLineLegend_V3 = csc2.Item(5)
            cLineLegend_V12 = csc2.Item(6)
            cLineLegend_V23 = csc2.Item(7)
            cLineLegend_V13 = csc2.Item(8)

            cl = chart.ChartLabels
            cLabel_I1 = cl.Item(0)
            cLabel_I2 = cl.Item(1)
            cLabel_I3 = cl.Item(2)
            cLabel_V1 = cl.Item(3)
            cLabel_V2 = cl.Item(4)
            cLabel_V3 = cl.Item(5)
            cLabel_V12 = cl.Item(6)
            cLabel_V23 = cl.Item(7)
            cLabel_V13 = cl.Item(8)

            'Labels
            lblValProbeSetting.Text = GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)

            ' Each assignment that changes a box fires the shared CheckedChanged handler, which
            ' shows or hides that quantity. Setting the three line-to-line boxes to True first
            ' makes the later False a real change, whatever their designer state was. Their
            ' handler therefore always runs, and V12, V23 and V13 always start hidden.
            chkI1.Checked = True
            chkI2.Checked = True
            chkI3.Checked = True
            chkV1.Checked = True
            chkV2.Checked = True
            chkV3.Checked = True
            chkV12.Checked = True
            chkV23.Checked = True
            chkV13.Checked = True
            chkV12.Checked = False
            chkV23.Checked = False
            chkV13.Checked = False

            ' DisplayData must have at least 18 elements, since FillPhasorGrid reads up to index
            ' 17.
            FillPhasorGrid(atd.power.Phasor.DisplayData)

            'Namplate information and Chart Header
            InitializeNamePlateData()
            ' A new dataset replaces any earlier one on every call. CreateChartDataSet has to
            ' prepare it before AddChartInfo, and before AddGraphInfo looks up its GraphInfo
            ' table.
            atd.power.Phasor.dsChartXML = New DataSet("InRushStartUp")

            _chartingRef.CreateChartDataSet(atd.power.Phasor.dsChartXML)
            AddChartInfo()
            AddGraphInfo()

            chart.ChartArea.AxisY.TickLabels = C1.Win.C1Chart.TickLabelsEnum.None

            isFormInitialize = True
            MultiLang.TranslateSpreadSheet(gridPhasor)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")

            FormId = atd.power.Phasor.FormID(atd.com.m_TestTypeId)
            ' In evaluation mode, a failed capture check only shows the message that
            ' IsPowerTestCaptureValid wrote into badpaerror; initialization still continues to the
            ' end.
            If atd.com.m_Mode = ZenroLin.belmemex.emax.Mode.EVALUATION Then
                Dim badpaerror = ""
                If Not PowerTestImbalanceCheck.IsPowerTestCaptureValid(atd.com, badpaerror) Then
                    InformUser.ProgramError(badpaerror, MultiLang.Translate("Invalid Data Capture"))
                End If
            End If


            ' Collapses the view to the graph. If AddContextMenus has already run, Show Graph Only
            ' is already checked, and this call returns without hiding the panel or changing the
            ' height.
            MenuShowGraphOnly()


        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw
        End Try
        Return True
    End Function
    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    ''' <summary>
    ''' Sets the shared CloseAll flag before closing, so that Form_Closed releases the child forms
    ''' tied to this test.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        atd.com.CloseAll = True
        Me.Close()
    End Sub

    Private Sub SaveTestDataMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveTestData()
    End Sub

    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    ''' <summary>
    ''' The file name is stamped with the current time to the second. Nothing is written unless the
    ''' dialog is confirmed. The chosen folder is stored as the new default before the sheet is
    ''' built, so it is kept even if the Excel save then fails.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim newGrid As New FarPoint.Win.Spread.FpSpread
        Dim fd As New SaveFileDialog

        fd.DefaultExt = "xml"
        fd.CheckFileExists = False
        fd.InitialDirectory = UI.GetFileSaveLocation
        fd.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
        fd.Title = MultiLang.Translate("Save Data")
        fd.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") + ".xls"
        If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            UI.UpdateDefaultSaveLocation(fd.FileName)
            saveDataToExcel(newGrid)
            If Not newGrid.SaveExcel(fd.FileName) Then
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lays out one sheet: row 0 is a title spanning two columns and row 1 is the asset type. Then
    ''' comes one row per summary row (abbreviation, value), one empty row, and a cell-by-cell copy
    ''' of the phasor grid. Example: four summary rows fill rows 2 to 5, addrow ends at 6, the blank
    ''' row makes it 7, and grid cell (0,0) lands at sheet cell (7,0).
    ''' </summary>
    Private Sub saveDataToExcel(ByVal newGrid As FarPoint.Win.Spread.FpSpread)
        Dim sht As New FarPoint.Win.Spread.SheetView
        sht.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        sht.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Dim addrow As Integer
        Dim dstmp As DataSet
        Dim pdoRef As Object = atd.GetPDORef
        Dim uiRef As Object = atd.GetUIRef
        Dim orgSite As String = atd.com.m_AssetOrgSite
        Dim assetUUID As String = atd.com.m_AssetUUID

        'get Name Plate data
        dstmp = pdoRef.getBelmeMexAssetSummaryList(orgSite, assetUUID)
        Try
            ' Without the summary table nothing is laid out, and newGrid receives no sheet.
            If dstmp.Tables.Contains("q_belmemex_as_sum") Then
                ' Only the first summary row supplies the site and id used to fetch the asset
                ' record; Rows(0) throws on an empty table, and the Catch then displays the error
                ' with no sheet added.
                Dim myAssetOrgSite As String = CStr(dstmp.Tables("q_belmemex_as_sum").Rows(0).Item("asset_org_site"))
                Dim myAssetUUID As String = dstmp.Tables("q_belmemex_as_sum").Rows(0).Item("asset_UUID").ToString
                Dim asstbl As DataSet = pdoRef.getAssetsList(orgSite, myAssetUUID)
                Dim AssetType As Integer = CInt(asstbl.Tables("asset").Rows(0).Item("belmemex_as_type_id"))


                'this one puts the summary nameplate data at the top of the sheet
                sht.Models.Span.Add(0, 0, 1, 2)
                sht.Cells(0, 0).Value = MultiLang.Translate("Nameplate Information")
                sht.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                sht.Cells(1, 0).Value = MultiLang.Translate("Type")
                Dim myNameplateTypeLabel As String
                ' Type ids outside 1 to 8 fall through to "N/A".
                Select Case AssetType
                    Case 1 ' AC Mtr.
                        myNameplateTypeLabel = MultiLang.Translate("AC Mtr.")
                    Case 2 ' Sync Mtr
                        myNameplateTypeLabel = MultiLang.Translate("Sync Mtr.")
                    Case 3 ' Wound Mtr.
                        myNameplateTypeLabel = MultiLang.Translate("Wound Mtr.")
                    Case 4 ' DC Mtr.
                        myNameplateTypeLabel = MultiLang.Translate("DC Mtr.")
                    Case 5 ' AC Gen.
                        myNameplateTypeLabel = MultiLang.Translate("AC Gen.")
                    Case 6 ' Sync Gen
                        myNameplateTypeLabel = MultiLang.Translate("Sync Gen.")
                    Case 7 ' Wound Gen.
                        myNameplateTypeLabel = MultiLang.Translate("Wound Gen.")
                    Case 8 ' DC Gen.
                        myNameplateTypeLabel = MultiLang.Translate("DC Gen.")
                    Case Else
                        myNameplateTypeLabel = MultiLang.Translate("N/A")
                End Select
                sht.Cells(1, 1).Value = myNameplateTypeLabel
                sht.Cells(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                sht.Cells(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right

                addrow = 2
                For Each dr As DataRow In dstmp.Tables("q_belmemex_as_sum").Rows
                    sht.Cells(addrow, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    sht.Cells(addrow, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    sht.Cells(addrow, 0).Value = dr("belmemex_point_name_abbr").ToString
                    sht.Cells(addrow, 1).Value = dr("data_value").ToString
                    addrow += 1
                Next
                addrow += 1

                Dim i As Integer = 0
                Dim y As Integer = 0
                For i = 0 To gridPhasor_Sheet1.RowCount - 1
                    For y = 0 To gridPhasor_Sheet1.ColumnCount - 1
                        sht.Cells(i + addrow, y).Value = gridPhasor_Sheet1.Cells(i, y).Value
                    Next
                Next

                Dim j As Integer = 0
                Dim ColHeadWidth As Integer = 0

                ' Finds the largest preferred width among all columns and then applies it to every
                ' column; for preferred widths 80, 120 and 95, all three become 120.
                For j = 0 To sht.ColumnCount - 1
                    If ColHeadWidth < sht.Columns(j).GetPreferredWidth Then
                        ColHeadWidth = CInt(sht.Columns(j).GetPreferredWidth)
                    End If
                Next

                For j = 0 To sht.ColumnCount - 1
                    sht.Columns(j).Width = ColHeadWidth
                Next

                sht.Protect = False
                newGrid.Sheets.Add(sht)
                InformUser.Info(MultiLang.Translate("Excel file saved successfully."), MultiLang.Translate("File Saved"))
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' When the caption has exactly one '|', the trimmed text after it becomes the image title, so
    ''' "Emax | Power Phasor" gives "Power Phasor". Captions with no bar or with several bars are
    ''' used whole. The chart header is made visible only for the save, and both the success and the
    ''' error path hide it again.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim fTitle As String = Me.Text
            Dim spl As String() = fTitle.Split("|"c)
            If spl.Length = 2 Then
                fTitle = spl(1).Trim
            End If
            chart.Header.Text = fTitle
            chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(chart, fTitle)
            chart.Header.Visible = False
        Catch ex As Exception
            chart.Header.Visible = False
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(True)
    End Sub

    ''' <summary>
    ''' Prepares both charts and both grids through PrintingPreparation and hands them, with
    ''' dsChartXML, to the report service; IsPreview chooses preview over direct printing.
    ''' dsChartXML is created only in FormInitialize, so printing depends on that having run.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        Dim printChart As C1.Win.C1Chart.C1Chart
        Dim printLegendChart As C1.Win.C1Chart.C1Chart
        Dim printNamePlate As FarPoint.Win.Spread.FpSpread
        Dim printPhasor As FarPoint.Win.Spread.FpSpread

        'Chart
        printChart = PrintingPreparation.PrepareChart(chart)

        'Legend Chart
        printLegendChart = PrintingPreparation.PrepareChart(Me.ChartLegend)

        'Name Plate Grid
        printNamePlate = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)

        'Phasor Grid
        printPhasor = PrintingPreparation.PrepareGrid(gridPhasor, False, False)

        _refs.Report.showPowerPhasorReport( _
            printChart, printLegendChart, _
            printNamePlate, printPhasor, _
            atd.power.Phasor.dsChartXML, _
            IsPreview)
    End Sub

    ''' <summary>
    ''' Opens an advisory diagnostic message through the late-bound Messaging component, prefilled
    ''' with this test's site, section, test type and asset identifiers; any failure is displayed
    ''' and not rethrown.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim _msgMgt As Object
        Dim elMsg As New methodInterfaceObjects.composeDiagnosticMsg

        Try
            _msgMgt = UI.getComponentRef("Messaging")

            With elMsg
                .AssetOrgSite = atd.com.m_AssetOrgSite
                .MsgTypeId = CStr(eMsgType.Advisory)
                .BelmemexAssetSectionId = CStr(atd.com.m_BelmemexAssetSectionId)
                .TestTypeID = atd.com.m_TestTypeId
                .AssetName = atd.com.m_AssetName
                .AssetUUID = atd.com.m_AssetUUID
            End With
            _msgMgt.methodInterface("composeDiagnosticMsg", elMsg)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Flips the marker menu check and updates marker use on both charts through the charting
    ''' component. Then, for each of the nine base series that is currently shown, it sets the two
    ''' marker series (i+9 and i+18) to match the menu. Marker series of hidden base series are left
    ''' alone; ChgSeriesStatus hides those whenever it hides the base series.
    ''' </summary>
    Private Sub ShowMarkersMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Short
        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUseForPower( _
        chart, atd.power.Phasor.chGroup_Prm, 9, 9, ShowMarkersMenu.Checked, , 5)
        _chartingRef.SetMarkerUseForPower( _
        ChartLegend, atd.power.Phasor.chGroup_Prm, 0, 9, ShowMarkersMenu.Checked, , 8)
        For i = 0 To 8
            With chart.ChartGroups(atd.power.Phasor.chGroup_Prm).ChartData
                If .SeriesList.Item(i).Display = SeriesDisplayEnum.Shown Then
                    If ShowMarkersMenu.Checked Then
                        .SeriesList.Item(i + 9).Display = SeriesDisplayEnum.Shown
                        .SeriesList.Item(i + 18).Display = SeriesDisplayEnum.Shown
                    Else
                        .SeriesList.Item(i + 9).Display = SeriesDisplayEnum.Hidden
                        .SeriesList.Item(i + 18).Display = SeriesDisplayEnum.Hidden
                    End If
                End If
            End With
        Next i
    End Sub

    ''' <summary>
    ''' When the active selection's test history has tech_type_id 9, a "Not Available" notice is
    ''' shown instead of the dialog. Otherwise the corrections dialog opens modally, centred on this
    ''' form, and is disposed as soon as it closes.
    ''' </summary>
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        With New FormCorrectionsDialog(_refs, Me)
            .SetActiveTestData = atd
            .SetParentForm = Me
            .setUiRef(UI)
            .SetAssemblyLocation = assemblyLocation
            .FormInitialize()
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog(Me)
            .Dispose()
        End With
    End Sub
    ''' <summary>
    ''' Reruns the power display update on atd with argument 1, then marks the test data as not
    ''' saved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdatePower(atd, 1)
        setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' Flips the item's Checked state. Callers read the new state right afterwards, so the toggle
    ''' has to happen before any chart updates.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As System.Windows.Forms.ToolStripMenuItem)
        With menuitem
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
    End Sub

    Public WriteOnly Property setReportRef() As Object
        Set(ByVal Value As Object)
        End Set
    End Property

    ''' <summary>
    ''' Only stores the value; no member shown here reads TestSelection.
    ''' </summary>
    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal Value As Object)
            TestSelection = Value
        End Set
    End Property
    Public Shadows Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = value
        End Set
    End Property
    ''' <summary>
    ''' Always True for this form.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Brings forward the form whose title matches the text of the clicked window menu item.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub

    ''' <summary>
    ''' A checked item means its view is open, so the form found in the form list under the item's
    ''' text is closed, if one is found. An unchecked item opens the view named by its Tag. sender
    ''' is late-bound and must expose Checked, Text and Tag.
    ''' </summary>
    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmObj As Object

        If sender.checked Then
            frmObj = FormControlSharedMethods.GetFormObjectFromFormList(sender.Text, atd)

            If Not frmObj Is Nothing Then
                frmObj.Close()
            End If

        Else
            InitializeSeperateViewForm(atd, sender.tag)
        End If
    End Sub

    ''' <summary>
    ''' Returns without any message when FormInitializer yields no form for the given interface
    ''' name.
    ''' </summary>
    Private Sub InitializeSeperateViewForm(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData, ByVal interfaceName As String)
        Dim frm As Object
        frm = FormInitializer.InitForm(atd, interfaceName)
        If frm IsNot Nothing Then
            frm.show()
        End If
    End Sub

    ''' <summary>
    ''' Child forms are released only when the close came through Close All, which set CloseAll
    ''' before closing.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    ''' <summary>
    ''' IFormStackable's Show entry point; it goes straight to the base form's Show.
    ''' </summary>
    Public Sub showForm() Implements ZenroLin.Simplified.IFormStackable.Show
        MyBase.Show()
    End Sub
    ''' <summary>
    ''' Redraws both charts from the current atd and fetches every series, legend and label
    ''' reference again. setLinesToShow then acts on whatever the charts now hold, rather than on
    ''' references taken before the redraw. After that the grid and probe label are refreshed, and
    ''' the chart dataset's info is edited in place instead of being added again. Unlike
    ''' FormInitialize, errors here are displayed and not rethrown.
    ''' </summary>
    Public Sub DisplayChanged()
        Try

            Dim elPhasor As PowerGraphs = _powerGraphs
            Dim i As Short
            Dim csc As C1.Win.C1Chart.ChartDataSeriesCollection
            Dim csc2 As C1.Win.C1Chart.ChartDataSeriesCollection
            Dim cl As C1.Win.C1Chart.ChartLabels
            elPhasor.Phasor(chart, ChartLegend, atd)
            csc = chart.ChartGroups(atd.power.Phasor.chGroup_Prm).ChartData.SeriesList

            '****************Added 7-7-06 so that I could color the vectors to match the legend colors

            For i = 0 To 2
                cLine_I1(i) = csc.Item(0 + (i * 9))
                cLine_I2(i) = csc.Item(1 + (i * 9))
                cLine_I3(i) = csc.Item(2 + (i * 9))
                cLine_V1(i) = csc.Item(3 + (i * 9))
                cLine_V2(i) = csc.Item(4 + (i * 9))
                cLine_V3(i) = csc.Item(5 + (i * 9))
                cLine_V12(i) = csc.Item(6 + (i * 9))
                cLine_V23(i) = csc.Item(7 + (i * 9))
                cLine_V13(i) = csc.Item(8 + (i * 9))
            Next i

            csc2 = Me.ChartLegend.ChartGroups(atd.power.Phasor.chGroup_Prm).ChartData.SeriesList

            cLineLegend_I1 = csc2.Item(0)
            cLineLegend_I2 = csc2.Item(1)
            cLineLegend_I3 = csc2.Item(2)
            cLineLegend_V1 = csc2.Item(3)
            cLineLegend_V2 = csc2.Item(4)
            cLineLegend_V3 = csc2.Item(5)
            cLineLegend_V12 = csc2.Item(6)
            cLineLegend_V23 = csc2.Item(7)
            cLineLegend_V13 = csc2.Item(8)

            cl = chart.ChartLabels
            cLabel_I1 = cl.Item(0)
            cLabel_I2 = cl.Item(1)
            cLabel_I3 = cl.Item(2)
            cLabel_V1 = cl.Item(3)
            cLabel_V2 = cl.Item(4)
            cLabel_V3 = cl.Item(5)
            cLabel_V12 = cl.Item(6)
            cLabel_V23 = cl.Item(7)
            cLabel_V13 = cl.Item(8)

            ' Must come after the references are fetched again, or the checkbox states would be
            ' applied to the series held from before the redraw.
            setLinesToShow()

            'then fill the grid
            FillPhasorGrid(atd.power.Phasor.DisplayData)
            lblValProbeSetting.Text = GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)
            _chartingRef.EditChartInfo(atd.power.Phasor.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs ChgSeriesStatus for each of the nine checkboxes, so the series, labels and legend
    ''' entries match the boxes and the toggle buttons are recomputed. Each call reads only the
    ''' box's current state, so the second call for a box produces the same display as the first.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim chks() As System.Windows.Forms.CheckBox
        Dim i As Short

        chks = {chkI1, chkI2, chkI3, chkV1, chkV2, chkV3, chkV12, chkV13, chkV23}
        For i = 0 To chks.GetUpperBound(0)
            ChgSeriesStatus(chks(i))
            ChgSeriesStatus(chks(i))
        Next
    End Sub

    ''' <summary>
    ''' Column 1 receives the nine RMS totals from atd.com.vType, and column 2 the matching
    ''' DisplayData values, both formatted to two decimals. Rows 1 to 9 follow the order I1, I2, I3,
    ''' V1, V2, V3, V12, V23, V13. Column 2 uses only odd indexes: 3, 7 and 11 for currents, 1, 5
    ''' and 9 for line-to-neutral, and 13, 15 and 17 for line-to-line.
    ''' </summary>
    Private Sub FillPhasorGrid(ByVal DisplayData() As Double)
        Dim myGrid As FarPoint.Win.Spread.SheetView
        myGrid = gridPhasor.Sheets(0)
        myGrid.Cells(1, 1).Text = Format(atd.com.vType.CurrentTotRMS1_32, "0.00")
        myGrid.Cells(2, 1).Text = Format(atd.com.vType.CurrentTotRMS2_36, "0.00")
        myGrid.Cells(3, 1).Text = Format(atd.com.vType.CurrentTotRMS3_40, "0.00")
        myGrid.Cells(4, 1).Text = Format(atd.com.vType.VoltLtNTotRMS1_18, "0.00")
        myGrid.Cells(5, 1).Text = Format(atd.com.vType.VoltLtNTotRMS2_22, "0.00")
        myGrid.Cells(6, 1).Text = Format(atd.com.vType.VoltLtNTotRMS3_26, "0.00")
        myGrid.Cells(7, 1).Text = Format(atd.com.vType.VoltLtLTotRMS1_1, "0.00")
        myGrid.Cells(8, 1).Text = Format(atd.com.vType.VoltLtLTotRMS2_5, "0.00")
        myGrid.Cells(9, 1).Text = Format(atd.com.vType.VoltLtLTotRMS3_9, "0.00")
        myGrid.Cells(1, 2).Text = Format(DisplayData(3), "0.00")
        myGrid.Cells(2, 2).Text = Format(DisplayData(7), "0.00")
        myGrid.Cells(3, 2).Text = Format(DisplayData(11), "0.00")
        myGrid.Cells(4, 2).Text = Format(DisplayData(1), "0.00")
        myGrid.Cells(5, 2).Text = Format(DisplayData(5), "0.00")
        myGrid.Cells(6, 2).Text = Format(DisplayData(9), "0.00")
        myGrid.Cells(7, 2).Text = Format(DisplayData(13), "0.00")
        myGrid.Cells(8, 2).Text = Format(DisplayData(15), "0.00")
        myGrid.Cells(9, 2).Text = Format(DisplayData(17), "0.00")


        ' The selected rotation depends only on the sign of PhaseRotationSeq: a negative value
        ' shows counter clockwise, and zero or positive shows clockwise.
        If atd.power.PhaseRotationSeq < 0 Then
            PicSelClock.Visible = False
            picselCounter.Visible = True
            lblSelectedRot.Text = MultiLang.Translate("Counter Clockwise")
        Else
            PicSelClock.Visible = True
            picselCounter.Visible = False
            lblSelectedRot.Text = MultiLang.Translate("Clockwise")
        End If

        ' The actual rotation compares the V3 and V2 values from column 2. For example,
        ' DisplayData(5)=120 and DisplayData(9)=240 gives counter clockwise, while equal values or
        ' a smaller index 9 value give clockwise.
        If DisplayData(9) > DisplayData(5) Then
            picActualClock.Visible = False
            picActualCounter.Visible = True
            lblActualRot.Text = MultiLang.Translate("Counter Clockwise")
        Else
            picActualClock.Visible = True
            picActualCounter.Visible = False
            lblActualRot.Text = MultiLang.Translate("Clockwise")
        End If
    End Sub

    ''' <summary>
    ''' All twelve group and phase On/Off buttons share this handler; PhaseSelection works out what
    ''' to change from the button's Name, so renaming a button breaks its action.
    ''' </summary>
    Private Sub cmdToggleIOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        cmdTogglePhase1Off.Click, cmdTogglePhase2Off.Click, cmdTogglePhase3Off.Click, _
        cmdToggleIOff.Click, cmdToggleVOff.Click, cmdToggleVVOff.Click, _
        cmdTogglePhase1On.Click, cmdTogglePhase2On.Click, cmdTogglePhase3On.Click, _
        cmdToggleIOn.Click, cmdToggleVOn.Click, cmdToggleVVOn.Click
        PhaseSelection(sender)
    End Sub

    ''' <summary>
    ''' Every quantity checkbox routes here, so programmatic Checked changes (from FormInitialize or
    ''' PhaseSelection) update the chart exactly like user clicks do.
    ''' </summary>
    Private Sub chkI3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI1.CheckedChanged, chkI2.CheckedChanged, chkI3.CheckedChanged, _
        chkV1.CheckedChanged, chkV2.CheckedChanged, chkV3.CheckedChanged, chkV2.CheckedChanged, _
        chkV12.CheckedChanged, chkV23.CheckedChanged, chkV13.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    ' this method, given a control that represents each phase, will toggle the on and off states based on name
    Private Sub PhaseSelection(c As System.Windows.Forms.Control)

        ' A name containing "off" in any letter case sets False, and any other name sets True. A
        ' group button covers one kind across all three phases. A phase button covers that phase's
        ' current, voltage and line-to-line box; for example, Phase2 sets I2, V2 and V23. Boxes
        ' already in the target state raise no CheckedChanged, so their display is not touched.
        Dim newState As Boolean = True
        If c.Name.ToLower.Contains("off") Then
            newState = False
        End If

        Select Case c.Name
            Case "cmdToggleIOff", "cmdToggleIOn"
                chkI1.Checked = newState
                chkI2.Checked = newState
                chkI3.Checked = newState
            Case "cmdToggleVOff", "cmdToggleVOn"
                chkV1.Checked = newState
                chkV2.Checked = newState
                chkV3.Checked = newState
            Case "cmdToggleVVOff", "cmdToggleVVOn"
                chkV12.Checked = newState
                chkV23.Checked = newState
                chkV13.Checked = newState
            Case "cmdTogglePhase1Off", "cmdTogglePhase1On"
                chkI1.Checked = newState
                chkV1.Checked = newState
                chkV12.Checked = newState
            Case "cmdTogglePhase2Off", "cmdTogglePhase2On"
                chkI2.Checked = newState
                chkV2.Checked = newState
                chkV23.Checked = newState
            Case "cmdTogglePhase3Off", "cmdTogglePhase3On"
                chkI3.Checked = newState
                chkV3.Checked = newState
                chkV13.Checked = newState
        End Select
    End Sub

    ''' <summary>
    ''' bHide is True when the box is checked and then means show. The base series and its label
    ''' follow the box, and so does its legend entry. The two marker series are shown only when the
    ''' box is checked and the marker menu exists and is checked. Example: chkV1 checked with
    ''' markers off shows series 3 and hides series 12 and 21. Names outside the nine return before
    ''' cmdButtonDisplay runs.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As System.Windows.Forms.CheckBox)
        Dim mySeriesNum As Integer = -1

        Dim bHide As Boolean = c.Checked
        Dim secondStatus As SeriesDisplayEnum = SeriesDisplayEnum.Hidden
        Dim thirdStatus As SeriesDisplayEnum = SeriesDisplayEnum.Hidden
        If bHide Then
            secondStatus = SeriesDisplayEnum.Shown
            If Not ShowMarkersMenu Is Nothing Then
                If ShowMarkersMenu.Checked Then thirdStatus = SeriesDisplayEnum.Shown
            End If
        End If

        Select Case c.Name
            Case "chkI1"
                cLine_I1(0).Display = secondStatus
                cLine_I1(1).Display = thirdStatus
                cLine_I1(2).Display = thirdStatus
                cLabel_I1.Visible = bHide
                cLineLegend_I1.LegendEntry = bHide
            Case "chkI2"
                cLine_I2(0).Display = secondStatus
                cLine_I2(1).Display = thirdStatus
                cLine_I2(2).Display = thirdStatus
                cLabel_I2.Visible = bHide
                cLineLegend_I2.LegendEntry = bHide
            Case "chkI3"
                cLine_I3(0).Display = secondStatus
                cLine_I3(1).Display = thirdStatus
                cLine_I3(2).Display = thirdStatus
                cLabel_I3.Visible = bHide
                cLineLegend_I3.LegendEntry = bHide
            Case "chkV1"
                cLine_V1(0).Display = secondStatus
                cLine_V1(1).Display = thirdStatus
                cLine_V1(2).Display = thirdStatus
                cLabel_V1.Visible = bHide
                cLineLegend_V1.LegendEntry = bHide
            Case "chkV2"
                cLine_V2(0).Display = secondStatus
                cLine_V2(1).Display = thirdStatus
                cLine_V2(2).Display = thirdStatus
                cLabel_V2.Visible = bHide
                cLineLegend_V2.LegendEntry = bHide
            Case "chkV3"
                cLine_V3(0).Display = secondStatus
                cLine_V3(1).Display = thirdStatus
                cLine_V3(2).Display = thirdStatus
                cLabel_V3.Visible = bHide
                cLineLegend_V3.LegendEntry = bHide
            Case "chkV12"
                cLine_V12(0).Display = secondStatus
                cLine_V12(1).Display = thirdStatus
                cLine_V12(2).Display = thirdStatus
                cLabel_V12.Visible = bHide
                cLineLegend_V12.LegendEntry = bHide
            Case "chkV23"
                cLine_V23(0).Display = secondStatus
                cLine_V23(1).Display = thirdStatus
                cLine_V23(2).Display = thirdStatus
                cLabel_V23.Visible = bHide
                cLineLegend_V23.LegendEntry = bHide
            Case "chkV13"
                cLine_V13(0).Display = secondStatus
                cLine_V13(1).Display = thirdStatus
                cLine_V13(2).Display = thirdStatus
                cLabel_V13.Visible = bHide
                cLineLegend_V13.LegendEntry = bHide
            Case Else
                Return
        End Select

        cmdButtonDisplay(c.Name)
    End Sub

    ''' <summary>
    ''' Recomputes enablement for the one group button pair and the one phase button pair that
    ''' include the named box. In each sum, the branches treat -3 as all three boxes checked (only
    ''' Off enabled) and 0 as none checked (only On enabled). Any other sum counts as mixed, with
    ''' both buttons enabled. Example: a change to chkV23 updates the VV pair from V12, V23 and V13,
    ''' and the Phase2 pair from I2, V2 and V23.
    ''' </summary>
    Private Sub cmdButtonDisplay(ByVal name As String)

        Dim i As Integer
        Dim TurnOn As String = MultiLang.Translate("On")
        Select Case name
            Case "chkI1", "chkI2", "chkI3"
                i = Val(chkI1.Checked) + Val(chkI2.Checked) + Val(chkI3.Checked)
                If i = -3 Then
                    cmdToggleIOff.Enabled = True
                    cmdToggleIOn.Enabled = False
                ElseIf i = 0 Then
                    cmdToggleIOff.Enabled = False
                    cmdToggleIOn.Enabled = True
                Else
                    cmdToggleIOff.Enabled = True
                    cmdToggleIOn.Enabled = True
                End If
            Case "chkV1", "chkV2", "chkV3"
                i = Val(chkV1.Checked) + Val(chkV2.Checked) + Val(chkV3.Checked)
                If i = -3 Then
                    cmdToggleVOff.Enabled = True
                    cmdToggleVOn.Enabled = False
                ElseIf i = 0 Then
                    cmdToggleVOff.Enabled = False
                    cmdToggleVOn.Enabled = True
                Else
                    cmdToggleVOff.Enabled = True
                    cmdToggleVOn.Enabled = True
                End If

            Case "chkV12", "chkV23", "chkV13"
                i = Val(chkV12.Checked) + Val(chkV23.Checked) + Val(chkV13.Checked)
                If i = -3 Then
                    cmdToggleVVOff.Enabled = True
                    cmdToggleVVOn.Enabled = False
                ElseIf i = 0 Then
                    cmdToggleVVOff.Enabled = False
                    cmdToggleVVOn.Enabled = True
                Else
                    cmdToggleVVOff.Enabled = True
                    cmdToggleVVOn.Enabled = True
                End If
            Case Else
                Return
        End Select

        TurnOn = MultiLang.Translate("On")
        ' Each box belongs to exactly one phase: I1, V1 and V12 to phase 1; I2, V2 and V23 to
        ' phase 2; I3, V3 and V13 to phase 3. This is the same grouping PhaseSelection uses.
        Select Case name
            Case "chkI1", "chkV1", "chkV12"
                i = Val(chkI1.Checked) + Val(chkV1.Checked) + Val(chkV12.Checked)
                If i = -3 Then
                    cmdTogglePhase1Off.Enabled = True
                    cmdTogglePhase1On.Enabled = False
                ElseIf i = 0 Then
                    cmdTogglePhase1Off.Enabled = False
                    cmdTogglePhase1On.Enabled = True
                Else
                    cmdTogglePhase1Off.Enabled = True
                    cmdTogglePhase1On.Enabled = True
                End If
            Case "chkI2", "chkV2", "chkV23"
                i = Val(chkI2.Checked) + Val(chkV2.Checked) + Val(chkV23.Checked)
                If i = -3 Then
                    cmdTogglePhase2Off.Enabled = True
                    cmdTogglePhase2On.Enabled = False
                ElseIf i = 0 Then
                    cmdTogglePhase2Off.Enabled = False
                    cmdTogglePhase2On.Enabled = True
                Else
                    cmdTogglePhase2Off.Enabled = True
                    cmdTogglePhase2On.Enabled = True
                End If
            Case "chkI3", "chkV3", "chkV13"
                i = Val(chkI3.Checked) + Val(chkV3.Checked) + Val(chkV13.Checked)
                If i = -3 Then
                    cmdTogglePhase3Off.Enabled = True
                    cmdTogglePhase3On.Enabled = False
                ElseIf i = 0 Then
                    cmdTogglePhase3Off.Enabled = False
                    cmdTogglePhase3On.Enabled = True
                Else
                    cmdTogglePhase3Off.Enabled = True
                    cmdTogglePhase3On.Enabled = True
                End If
            Case Else
                Return
        End Select
    End Sub
    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub InitializeNamePlateData()
        Try
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    'Add the report information to the chart dataset.
    'This information is used when the user selects the menu item to open a Report
    Private Sub AddReportInfo()
        Try
            Dim dt As DataTable
            Dim dr As DataRow
            Dim dsRpt As DataSet
            Dim refTitle As String

            ' Appends seven Name/Display_Name/Value rows to the ReportInfo table of dsChartXML,
            ' taking the display names from row 0 of DataAnalysis_Header. A missing table or an
            ' empty header throws partway through, and the error is displayed with the earlier
            ' rows left in place.
            dt = atd.power.Phasor.dsChartXML.Tables("ReportInfo")
            dsRpt = _refs.Report.getReportLabelDef

            dr = dt.NewRow
            dr("Name") = "Title"
            dr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            refTitle = ReportTitle.Generate(assemblyLocation, CInt(atd.power.Phasor.FormID(atd.com.m_TestTypeId)), "ShortTitle")
            ' The title value is the short title followed by the asset name and the test time in
            ' parentheses; for example, short title "T" and asset "Pump 1" give "T (Pump 1 - "
            ' plus the test time and ")".
            dr("Value") = refTitle & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "TestName"
            dr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            dr("Value") = ReportTitle.Generate(assemblyLocation, CInt(atd.power.Phasor.FormID(atd.com.m_TestTypeId)), "FullTitle")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "Reporter"
            dr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            dr("Value") = atd.com.m_AgentName
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "CreatedDate"
            dr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' The created date is the current local date in MM/dd/yyyy form, separate from the
            ' test date in the next row.
            dr("Value") = Format(Now, "MM/dd/yyyy")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "TestDate"
            dr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            dr("Value") = atd.com.m_GMTDisplayTestDateTime
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "AssetName"
            dr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            dr("Value") = atd.com.m_AssetName
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "AssetLocation"
            dr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            dr("Value") = atd.com.m_AssetLocation
            dt.Rows.Add(dr)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    'Add chart information to the chart dataset.
    'This information is used when the user selects the menu item to open a Chart
    Private Sub AddChartInfo()
        Try
            ' Uses the probe label's caption and value text, so lblValProbeSetting must already be
            ' filled, as FormInitialize does before calling this.
            _chartingRef.AddChartInfo(atd.power.Phasor.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    'Add graph information to the chart dataset.
    'This information is used when the user selects the menu item to open a Chart.
    'Along with adding the graph information to the dataset, this method also sets the default
    'value for the "show graph" and "displayed data".
    'The display values do not actually show up in a report but show up when the data are
    'exported to an Excel spreadsheet for Engineers to play with.
    Private Sub AddGraphInfo()
        Try
            Dim dt As DataTable
            Dim dr As DataRow
            Dim dsRpt As DataSet

            ' Adds a single GraphInfo row that marks the phasor graph as shown, with type "Pie",
            ' empty displayed-data and scale values, and the scale caption taken from row 0 of
            ' DataAnalysis_Report.
            dt = atd.power.Phasor.dsChartXML.Tables("GraphInfo")
            dsRpt = _refs.Report.getReportLabelDef

            dr = dt.NewRow
            dr("ShowGraph") = "True"
            dr("Name") = "Power Phasor"
            dr("Type") = "Pie"
            dr("Displayed_Data") = ""
            dr("Scale_Display_Name") = dsRpt.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            dr("Scale") = ""
            dt.Rows.Add(dr)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the form's context menu with the two view choices, starting with Show Graph Only
    ''' checked. It does not hide the bottom panel itself, so it should match the panel state at the
    ''' time it is called.
    ''' </summary>
    Public Sub AddContextMenus()
        ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
        ctxtMenuShowAll.Checked = False
        showGraphMenu = New ContextMenu
        showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
        showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
        Me.ContextMenu = showGraphMenu
    End Sub

    ''' <summary>
    ''' The checked guard stops repeated calls from growing the form twice. The height grows by
    ''' exactly the panel height that MenuShowGraphOnly removes, so the two methods must stay
    ''' paired.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked Then
            Exit Sub
        End If

        PanelBottom.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Me.Height += PanelBottom.Height
    End Sub

    ''' <summary>
    ''' The mirror of MenuShowAll: it hides the panel and shrinks the form by the same
    ''' PanelBottom.Height, and returns early when graph-only is already checked, so the form is
    ''' never shrunk twice.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked Then
            Exit Sub
        End If

        PanelBottom.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Me.Height -= PanelBottom.Height
    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    ''' <summary>
    ''' Clicking the chart raises this form above the other stacked forms.
    ''' </summary>
    Private Sub chart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' A left-button drag starts a chart drag-and-drop when Control is held or ChartRegionFromCoord
    ''' returns 1 for the pointer position; the form id is passed for both id arguments.
    ''' </summary>
    Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Control.ModifierKeys = Keys.Control Or chart.ChartRegionFromCoord(e.X, e.Y) = 1 Then
                Dim charts As C1.Win.C1Chart.C1Chart() = New C1.Win.C1Chart.C1Chart() {chart, ChartLegend}
                PerformChartDoDragDrop(atd, chart, atd.power.Phasor.FormID(atd.com.m_TestTypeId), atd.power.Phasor.FormID(atd.com.m_TestTypeId), -1, Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Retest is refused for auto tests. Otherwise the late-bound SpectrumAnalysis component is
    ''' asked to run "testpower". Any exception is displayed in detail and then followed by a
    ''' generic retest error box.
    ''' </summary>
    Private Sub btnRetest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If atd.com.isAutoTest = False Then
                Call CType(_refs.GetComponentRef(CStr(eFormName.SpectrumAnalysis)), Object).methodInterface("testpower", Nothing)
                Exit Sub
            Else
                MessageBox.Show(MultiLang.Translate("Retest not allowed on auto tests"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to run a Power Retest."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnShowTimeDomain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InitializeSeperateViewForm(atd, "PowerTimeDomain")
    End Sub

    Private Sub btnShowResults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InitializeSeperateViewForm(atd, "PowerResults")
    End Sub

    ''' <summary>
    ''' Always returns True; the save work, and any handling of its errors, belong to SaveTest with
    ''' a SavePowerData built from atd.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        Return True
    End Function
    ''' <summary>
    ''' IFormStackable's close entry point; closing this way still runs Form_Closed and its CloseAll
    ''' check.
    ''' </summary>
    Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shadows the base Show, so calls made through this type go straight to the base form's Show.
    ''' </summary>
    Public Shadows Sub Show()
        MyBase.Show()
    End Sub

End Class
