' Shows eccentricity test data in the time domain. The window has a chart with three series, a
' separate legend chart, a grid of five RMS values, a zoom combo with a scroll bar, and menus for
' saving, printing, exporting and corrections. After construction the caller supplies the location
' and report references, then FormInitialize runs the calculation, fills atd.eccen.TD, builds the
' charts, caches their series and builds the chart dataset used for reports. DisplayChanged
' repeats the value, grid and chart steps after data is corrected. Most chart state lives in
' atd.eccen.TD, and isFormInitialize keeps the zoom and scroll events from acting until setup has
' finished.
Option Strict Off
Option Explicit On
Imports ZenroLin.belmemex.emax

Imports belmemex.util

Public Class EccentricityTimeDomainForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData, ZenroLin.Simplified.IFormStackable

#Region "Public Variables"
    ''' <summary>
    ''' Stays False until FormInitialize has built the charts and the combo items. The zoom and
    ''' scroll handlers do nothing while it is False, and DisplayUpdater.UpdateEccen receives it as
    ''' well.
    ''' </summary>
    Public isFormInitialize As Boolean
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Source of the UI object and the component references; it is passed on to the base class, the
    ''' graph builder, the calculation and the corrections dialog.
    ''' </summary>
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Builds the time-domain chart and its legend. It is created in the constructor, so it exists
    ''' before FormInitialize or DisplayChanged call TimeDomain.
    ''' </summary>
    Private _eccenGraphs As EccentricityGraphs
    ''' <summary>
    ''' Calculation object made in FormInitialize; its CalcEccenTimeDomain result decides whether
    ''' initialization goes on.
    ''' </summary>
    Private eccen As calculations.Eccen
    Private Pdo As Object
    ''' <summary>
    ''' Late-bound report component set through setReportRef. AddReportInfo and AddGraphInfo read
    ''' label text from its getReportLabelDef, so it must be set before FormInitialize, or those
    ''' tables get no rows.
    ''' </summary>
    Private Report As Object
    ''' <summary>
    ''' Late-bound charting component used for sliders, zoom, patterns, markers, image saving and
    ''' the chart dataset. It is fetched in the constructor and fetched again in FormInitialize.
    ''' </summary>
    Private _chartingRef As Object
#End Region
#Region "Public Variables"

    Friend assemblyLocation As String ' This string contains the directory for the executables.

#End Region
    ''' <summary>
    ''' Cached series 0, 1 and 2 of the primary chart group, taken right after each TimeDomain
    ''' build. ChgSeriesStatus shows or hides them, so they must be re-read whenever the chart is
    ''' rebuilt.
    ''' </summary>
    Private cLineChart_I1 As C1.Win.C1Chart.ChartDataSeries
    Private cLineChart_I2 As C1.Win.C1Chart.ChartDataSeries
    Private cLineChart_I3 As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Matching series in ChartLegend; their LegendEntry flag follows the same checkboxes as the
    ''' chart series.
    ''' </summary>
    Private cLinelegend_I1 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_I2 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_I3 As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Public, and created in initMenu before isSaveDataEnabled(Me, atd) runs with this form.
    ''' </summary>
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem

    Private menuBar As New MenuStrip
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem
    Public WithEvents showGraphMenu As ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Public WithEvents ctxtMenuShowAll As New MenuItem
#Region " Constructor / Destructor Logic "
    ''' <summary>
    ''' Stores refs and the test data before InitializeComponent, then creates the graph builder and
    ''' gets the charting component. No chart or data work happens until FormInitialize.
    ''' </summary>
    Public Sub New(ByRef activeTestData As ActiveTestData, ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs
        atd = activeTestData
        InitializeComponent()
        _eccenGraphs = New EccentricityGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub
#End Region
#Region "Private references"
    Private ReadOnly Property UI As Object
        Get
            Return (_refs.UI)
        End Get
    End Property

#End Region
#Region "Public properties"

    ''' <summary>
    ''' Directory passed to ReportTitle.Generate and to the corrections dialog; set it before
    ''' FormInitialize so the report titles can be built.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set

    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        Me.Pdo = pdo
    End Sub

    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            Report = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this only swaps the atd reference; the grid and charts keep their old content until
    ''' FormInitialize or DisplayChanged runs again.
    ''' </summary>
    Public Property ActiveTestData() As ActiveTestData
        Get
            Return (atd)
        End Get
        Set(ByVal value As ActiveTestData)
            atd = value
        End Set
    End Property
#End Region

    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            Return True
        End Get
    End Property

#Region "Public Methods"
    ''' <summary>
    ''' Marks this form as the selected one by storing its hash code and the Emax group name in the
    ''' UI's open-form data.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        UI.openFormData.selectedForm = GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    ''' <summary>
    ''' Builds the File, Edit, View, Options and Window menus in that order, then attaches the strip
    ''' to the form. Several steps depend on earlier ones: the save items exist before
    ''' isSaveDataEnabled is called, the View menu exists before its buttons are built, BaselineMenu
    ''' is assigned before CreateSetBaseLineMenu receives this form, and WindowsMenu is added before
    ''' AddWindowItemToAll.
    ''' </summary>
    Private Sub initMenu()
        ' Create the 'File' menu

        Dim fileMenu As ToolStripMenuItem = menuBar.Items.Add("&" & MultiLang.Translate("File"))
        Dim ClipboardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, New EventHandler(AddressOf showInClipBoardMenu_Click))
        Dim saveChartDataAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, New EventHandler(AddressOf saveChartDataAsMenu_Click), Keys.Control Or Keys.Shift Or Keys.S)
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, New EventHandler(AddressOf SaveTestDataMenu_Click), Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, New EventHandler(AddressOf SaveChangedDataMenu_Click), Keys.Control Or Keys.Alt Or Keys.S)
        Dim SaveBitmapAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf saveBitmapMenu_Click))
        Dim PrintPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf printPreviewMenu_Click))
        Dim PrintMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf printMenu_Click))
        Dim ExportToExcelMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, New EventHandler(AddressOf saveAsExcelMenu_Click))
        Dim closeMenu As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New EventHandler(AddressOf closeMenu_Click), Keys.Control Or Keys.X)
        Dim closeAllMenu As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, New EventHandler(AddressOf closeAllMenu_Click), Keys.Control Or Keys.Shift Or Keys.X)

        With fileMenu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveChartDataAsMenu)
            .Add(SaveBitmapAsMenu)

            .Add(New ToolStripSeparator())
            .Add(PrintPreviewMenu)
            .Add(PrintMenu)
            .Add(New ToolStripSeparator())
            .Add(closeMenu)
            .Add(closeAllMenu)
        End With

        FormControlSharedMethods.isSaveDataEnabled(Me, atd)

        ' Create the "Edit" menu
        Dim editMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Edit"))
        Dim NotesMenu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf NotesMenu_Click), Keys.Control Or Keys.M)
        With editMenu.DropDownItems
            .Add(NotesMenu)
        End With

        ViewMenu = menuBar.Items.Add(MultiLang.Translate("View"))

        ' The form id for the current test type picks which view buttons are generated; the same
        ' id is used for the window list and for drag-drop.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.eccen.TD.FormID(atd.com.m_TestTypeId))

        Dim OptionsMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Options"))
        Dim correctMenu As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New EventHandler(AddressOf CorrectDisplayedDataMenu_click))
        With OptionsMenu.DropDownItems
            .Add(correctMenu)
            .Add(New ToolStripSeparator)
        End With

        ' Assigned to the public field before CreateSetBaseLineMenu(Me, atd) runs, which receives
        ' this form.
        BaselineMenu = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line"))

        CreateSetBaseLineMenu(Me, atd)

        Dim GraphLineStyleMenu As ToolStripMenuItem = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))
        ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New EventHandler(AddressOf ShowPatternsMenu_Click))
        ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New EventHandler(AddressOf ShowMarkersMenu_Click))
        With GraphLineStyleMenu.DropDownItems
            .Add(ShowPatternsMenu)
            .Add(ShowMarkersMenu)
        End With

        menuBar.Items.Add(WindowsMenu)
        AddWindowItemToAll(Me, atd, atd.eccen.TD.FormID(atd.com.m_TestTypeId))
        Me.Controls.Add(menuBar)
        Me.MainMenuStrip = menuBar

        Me.MainMenuStrip = New MenuStrip
    End Sub


#Region " Menu Strip Buttons "

    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub


    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveTestData()

    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    ''' <summary>
    ''' Asks for a target file, with a default name of data_ followed by the current year, month,
    ''' day, hour, minute and second. It then fills a new off-screen FarPoint sheet from the primary
    ''' chart group's series list and saves it as Excel. If SaveExcel returns False, a translated
    ''' error is shown. A cancelled dialog does nothing, and exceptions go to the caller.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Exports the current data to an Excel file, with all the data

        Try

            Dim tempSheet As New FarPoint.Win.Spread.FpSpread

            Dim saveas As New SaveFileDialog
            With saveas
                .DefaultExt = "xml"
                .CheckFileExists = False
                .InitialDirectory = UI.GetFileSaveLocation
                .Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
                .Title = MultiLang.Translate("Save Data")
                .FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
                If (.ShowDialog = Windows.Forms.DialogResult.OK) Then
                    ' The chosen path becomes the new default save location before the export
                    ' runs, so a failed save still moves it.
                    UI.UpdateDefaultSaveLocation(.FileName)
                    ExportToExcel.SaveChartDataToExcel(atd, Text, tempSheet, chart.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)
                    If Not tempSheet.SaveExcel(.FileName) Then
                        MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                    End If
                End If

            End With

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Uses the form caption as the image name and the chart header. A caption with exactly one
    ''' '|', such as "A | B", gives "B"; any other caption is used whole. Errors are shown, not
    ''' thrown.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim fileName = Text
            Dim strArr As String() = fileName.Split(New Char() {"|"c})
            If (strArr.Length = 2) Then fileName = strArr(1).Trim()
            chart.Header.Text = fileName
            chart.Header.Visible = True

            _chartingRef.saveChartToFileDialog(chart, fileName)
            chart.Header.Visible = True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Print and Print Preview differ only in the argument passed to the shared Print routine: 0
    ''' here, -1 for preview.
    ''' </summary>
    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Print(0)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Print(-1)
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)


    End Sub

    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' CloseAll is set before closing so that Form_Closed sees it and releases the child forms as
    ''' well.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        atd.com.CloseAll = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills a diagnostic message with the test's asset site, section id, test type, asset name and
    ''' UUID. It then hands the message by late binding to the Messaging component's
    ''' methodInterface. Errors are shown, not thrown.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Diag As Object
        Dim dM As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Try



            Diag = UI.getComponentRef("Messaging")

            dM.AssetOrgSite = atd.com.m_AssetOrgSite
            dM.MsgTypeId = 1
            dM.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            dM.TestTypeID = atd.com.m_TestTypeId
            dM.AssetName = atd.com.m_AssetName
            dM.AssetUUID = atd.com.m_AssetUUID

            Diag.methodInterface("composeDiagnosticMsg", dM)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' When the UI's active selection has tech type id 9, a notice is shown and no dialog opens.
    ''' Otherwise a modal corrections dialog opens with this form as its ISaveTestData target. It is
    ''' given the test data, this form, the UI and the assembly location, and its FormInitialize is
    ''' called before it is shown. Using disposes it on return.
    ''' </summary>
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Using dlg As New FormCorrectionsDialog(_refs, CType(Me, ISaveTestData))
        With dlg
            .SetActiveTestData = atd
            .SetParentForm = Me
            .setUiRef(UI)
            .SetAssemblyLocation = assemblyLocation
            .FormInitialize()
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog(Me)
        End With
        End Using
    End Sub

    ''' <summary>
    ''' Refreshes the eccentricity display through DisplayUpdater, passing the initialization flag,
    ''' then marks the test data as not saved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()

        DisplayUpdater.UpdateEccen(atd, isFormInitialize)

        FormControlSharedMethods.setDataSaved(atd, False)

    End Sub

#End Region

#Region "Menu Strip sub procedures"
    ''' <summary>
    ''' Flips the Checked state; the pattern and marker handlers read the new state right after.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Applies the toggled pattern state to both the chart and the legend with the same group and
    ''' range, so the legend swatches stay matched to the plotted lines, then redraws both.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)
        _chartingRef.SetPatternUse(chart, atd.eccen.TD.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.eccen.TD.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub


    ''' <summary>
    ''' Same as the pattern toggle, but for markers on both the chart and the legend.
    ''' </summary>
    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.eccen.TD.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.eccen.TD.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub


#End Region
#End Region

#Region "Form Window Control"
    ''' <summary>
    ''' The sender's text is read late-bound under Option Strict Off and used to bring the form of
    ''' that name to the front.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub
    ' This routine should eventually go back into forms since it has to do with a form and its display
    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub
#End Region

#Region "Form Initialization"

    ''' <summary>
    ''' Children are released only when Close All has set the flag; a plain Close leaves them open.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        If atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    Public Sub showForm()
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' Returns False when CalcEccenTimeDomain fails and True after the whole setup; any exception
    ''' is rethrown. Order matters here. Values are copied before the grid reads them, and the chart
    ''' is built before its series are cached. The series are cached before the checkboxes are set,
    ''' because setting Checked raises CheckedChanged and ChgSeriesStatus uses those fields.
    ''' </summary>
    Function FormInitialize() As Boolean

        Dim tmpMsg As String
        Try

            Dim myseriesList As C1.Win.C1Chart.ChartDataSeriesCollection
            Dim scaleCntr As Integer
            Dim myseriesList1 As C1.Win.C1Chart.ChartDataSeriesCollection

            '''' Grid initialization
            tmpMsg = "Init Grid"
            Spreads.defaultGridSetup(gridRMS, 1)

            '''' Reference initialization
            tmpMsg = "Init References"
            _chartingRef = UI.getComponentRef("Charting")


            tmpMsg = "Init Calculation Obscure Classes"

            ' Built from the references and the test data, after which CalcEccenTimeDomain
            ' computes the results. A False result ends initialization with False, and nothing
            ' else on the form is filled.
            eccen = New calculations.Eccen(_refs, atd)

            tmpMsg = "Get Differential Results"

            If _
                eccen.CalcEccenTimeDomain = False Then _
                Return False
            ' This should now be done in the initial call from the datavault object

            ' GetResultsArrayData moves the data from the atd to locally declared variables.
            GetResultsArrayData()

            tmpMsg = "Init Spectrum Grid"
            ' Writes the five RMS values just copied into atd.eccen.TD to the grid.
            InitGridSpectrum()

            tmpMsg = "Init Time Domain Charts"
            ' Builds the primary and legend charts from atd.eccen; the first three series of each
            ' primary group are then cached for show and hide.
            _eccenGraphs.TimeDomain(chart, ChartLegend, atd.eccen)
            myseriesList = chart.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.SeriesList

            cLineChart_I1 = myseriesList(0)
            cLineChart_I2 = myseriesList(1)
            cLineChart_I3 = myseriesList(2)

            myseriesList1 = ChartLegend.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.SeriesList

            cLinelegend_I1 = myseriesList1(0)
            cLinelegend_I2 = myseriesList1(1)
            cLinelegend_I3 = myseriesList1(2)

            ' Index 0 reads "Full" and index n, for n from 1 to 8, reads "x" followed by 2^n. So
            ' index 2 is "x 4" and index 7 is "x 128".
            tmpMsg = "Adding scale divisor to combobox"
            cboScale.Items.Add(MultiLang.Translate("Full"))
            For scaleCntr = 1 To 8
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ scaleCntr))
            Next scaleCntr

            ' Shaft_Diff tests start at index 2 and all other tests at index 7. Setting
            ' SelectedIndex raises the change handler, but isFormInitialize is still False, so
            ' ChartZoom is skipped; the SetSlider call below applies the zoom instead.
            If atd.com.m_TestTypeId = BelmemexTestTypes.Shaft_Diff Then
                cboScale.SelectedIndex = 2
            Else
                cboScale.SelectedIndex = 7
            End If

            ' Init zoom slider bar ScrollHChart

            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
            ' The slider maximum is recomputed from the data span and the view width that
            ' SetSlider has just set.
            ResetHorizontalScroll()


            ' Init checkbox chkI1 to True
            tmpMsg = "Init checkbox data"
            ' Each assignment raises CheckedChanged, so the three series and their legend entries
            ' are shown through ChgSeriesStatus.
            chkI1.Checked = True
            chkI2.Checked = True
            chkI3.Checked = True

            ' Init Gap/Probe display, pull this retrieval code out of here
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.eccen.ProbeSetting, Nothing)
            ' A fresh dataset replaces any earlier one. CreateChartDataSet prepares it, and
            ' AddReportInfo and AddGraphInfo then look up its ReportInfo and GraphInfo tables by
            ' name. Each of the three Add steps swallows its own errors, so a missing table or
            ' reference leaves rows out without failing initialization.
            atd.eccen.TD.dsChartXML = New DataSet("CurrentTimeDomain")

            _chartingRef.CreateChartDataSet(atd.eccen.TD.dsChartXML)


            AddChartInfo()
            ' Append the reportInfo table to the dataset 
            AddReportInfo()
            AddGraphInfo()

            'Added check to prevent unnecessary update of displayed data
            isFormInitialize = True

            ' Translate the spreadsheet
            Spreads.defaultGridSetup(gridRMS, 1)
            MultiLang.TranslateSpreadSheet(gridRMS)
            Me.ChartLegend.Header.Text = MultiLang.Translate("Legend")

            ' FormId is set from the test type's form id, the same value used for the menus and
            ' for drag-drop.
            FormId = atd.eccen.TD.FormID(atd.com.m_TestTypeId)

            ' Starts in graph-only mode: the bottom panel is hidden and the form shrinks by the
            ' panel's height, provided the graph-only item is not already checked.
            MenuShowGraphOnly()
            FormInitialize = True
        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "DetailedGraphEvents"

    ''' <summary>
    ''' The maximum is ten times the number of view widths that fit in the data maximum. For
    ''' example, a data maximum of 1000 and a view of 250 give 40. CInt rounds to the nearest
    ''' integer, with halves going to even. A zero view width makes the quotient infinite, and CInt
    ''' then throws.
    ''' </summary>
    Private Sub ResetHorizontalScroll()
        ' Resets the maximum value for the slider in scrollbar
        ScrollHChart.Maximum = CInt((GetDataMaxX() / GetViewingRange()) * 10)
        ScrollHChart.SmallChange = 1
        ScrollHChart.LargeChange = 2
    End Sub

    ''' <summary>
    ''' Width of the visible X range; HandleHorizontalScroll keeps this width fixed while it moves
    ''' the window.
    ''' </summary>
    Private Function GetViewingRange() As Double
        Return chart.ChartArea.AxisX.Max - chart.ChartArea.AxisX.Min
    End Function

    ''' <summary>
    ''' Rebuilds values, grid and charts after the data changes. The zoom is reset to index 2
    ''' whatever the test type, and the slider maximum is not recomputed here. Any exception is
    ''' reported, and the display may be left partly updated.
    ''' </summary>
    Public Sub DisplayChanged()

        Try
            Dim myDetailedSeriesListTmp As C1.Win.C1Chart.ChartDataSeriesCollection
            Dim myLegendSeriesListTmp As C1.Win.C1Chart.ChartDataSeriesCollection

            ' Repeats the FormInitialize steps without recalculating. It copies the values,
            ' refills the grid, calls TimeDomain again and re-reads the cached series, so the
            ' fields point at the series of the chart as it now stands.
            GetResultsArrayData()

            InitGridSpectrum()

            _eccenGraphs.TimeDomain(chart, ChartLegend, atd.eccen)
            myDetailedSeriesListTmp = chart.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.SeriesList

            cLineChart_I1 = myDetailedSeriesListTmp(0)
            cLineChart_I2 = myDetailedSeriesListTmp(1)
            cLineChart_I3 = myDetailedSeriesListTmp(2)

            myLegendSeriesListTmp = ChartLegend.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.SeriesList

            cLinelegend_I1 = myLegendSeriesListTmp(0)
            cLinelegend_I2 = myLegendSeriesListTmp(1)
            cLinelegend_I3 = myLegendSeriesListTmp(2)

            ' Reapplies the checkbox states to the rebuilt series, because the checkboxes keep
            ' their values across the rebuild and raise no event here.
            setLinesToShow()

            ' Init zoom slider bar ScrollHChart
            cboScale.SelectedIndex = 2
            ' The zoom goes back to index 2, "x 4". If the index was not already 2, the change
            ' handler also runs ChartZoom and stores the index, since isFormInitialize is True by
            ' now.
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.eccen.ProbeSetting, Nothing)


            ' Updates the probe values already stored in the chart dataset instead of adding them
            ' again, as AddChartInfo did.
            _chartingRef.EditChartInfo(atd.eccen.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)


        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Applies each checkbox's current Checked value to its chart series and legend entry.
    ''' ChgSeriesStatus only reads that state, so it gives the same result however often it runs for
    ''' a box.
    ''' </summary>
    Private Sub setLinesToShow()
        ' Check for lines to show
        Dim chkBoxes As CheckBox() = {chkI1, chkI2, chkI3}
        Dim i As Int16

        For i = 0 To chkBoxes.GetUpperBound(0)
            ChgSeriesStatus(chkBoxes(i))
            ChgSeriesStatus(chkBoxes(i))
        Next
    End Sub

    ''' <summary>
    ''' Adds seven rows of name, label and value to the ReportInfo table. Labels come from the
    ''' DataAnalysis_Header row of the report label definitions, and values come from the test data.
    ''' The Title value is the short title followed by the asset name and the test time in
    ''' parentheses, for example "T (A - D)". CreatedDate is today's date as MM/dd/yyyy, not the
    ''' test date. Any error, such as a missing table or an unset Report, is swallowed and keeps
    ''' only the rows added so far.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim _reportInfo As DataTable
            Dim _rowReportInfo As DataRow
            Dim dsReportLabels As DataSet

            _reportInfo = atd.eccen.TD.dsChartXML.Tables("ReportInfo")


            dsReportLabels = Report.getReportLabelDef()


            _rowReportInfo = _reportInfo.NewRow
            _rowReportInfo.Item("Name") = "Title"
            _rowReportInfo.Item("Display_Name") = dsReportLabels.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            Dim title As String = ReportTitle.Generate(assemblyLocation, atd.eccen.TD.FormID(atd.com.m_TestTypeId), "ShortTitle")
            _rowReportInfo.Item("Value") = String.Concat(title, " (", atd.com.m_AssetName, " - ", atd.com.m_GMTDisplayTestDateTime, ")")
            _reportInfo.Rows.Add(_rowReportInfo)

            _rowReportInfo = _reportInfo.NewRow
            _rowReportInfo.Item("Name") = "TestName"
            _rowReportInfo.Item("Display_Name") = dsReportLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            _rowReportInfo.Item("Value") = ReportTitle.Generate(assemblyLocation, atd.eccen.TD.FormID(atd.com.m_TestTypeId), "FullTitle")
            _reportInfo.Rows.Add(_rowReportInfo)

            _rowReportInfo = _reportInfo.NewRow()
            _rowReportInfo.Item("Name") = "Reporter"
            _rowReportInfo.Item("Display_Name") = dsReportLabels.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            _rowReportInfo.Item("Value") = atd.com.m_AgentName
            _reportInfo.Rows.Add(_rowReportInfo)

            _rowReportInfo = _reportInfo.NewRow()
            _rowReportInfo.Item("Name") = "CreatedDate"
            _rowReportInfo.Item("Display_Name") = dsReportLabels.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            _rowReportInfo.Item("Value") = Format(Now, "MM/dd/yyyy")
            _reportInfo.Rows.Add(_rowReportInfo)

            _rowReportInfo = _reportInfo.NewRow
            _rowReportInfo.Item("Name") = "TestDate"
            _rowReportInfo.Item("Display_Name") = dsReportLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            _rowReportInfo.Item("Value") = atd.com.m_GMTDisplayTestDateTime
            _reportInfo.Rows.Add(_rowReportInfo)

            _rowReportInfo = _reportInfo.NewRow
            _rowReportInfo.Item("Name") = "AssetName"
            _rowReportInfo.Item("Display_Name") = dsReportLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            _rowReportInfo.Item("Value") = atd.com.m_AssetName
            _reportInfo.Rows.Add(_rowReportInfo)

            _rowReportInfo = _reportInfo.NewRow
            _rowReportInfo.Item("Name") = "AssetLocation"
            _rowReportInfo.Item("Display_Name") = dsReportLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            _rowReportInfo.Item("Value") = atd.com.m_AssetLocation
            _reportInfo.Rows.Add(_rowReportInfo)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds the probe label and value to the chart dataset, so it must run after lblValProbeSetting
    ''' is filled. Errors are swallowed.
    ''' </summary>
    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.eccen.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds one GraphInfo row for the XY plot with an empty scale. UpdateGraphInfo writes into row
    ''' 0, so this row must be the first in the table.
    ''' </summary>
    Private Sub AddGraphInfo()

        Try
            Dim _graphInfo As DataTable
            Dim _rowGraphInfo As DataRow
            Dim dsReportLabels As DataSet


            _graphInfo = atd.eccen.TD.dsChartXML.Tables("GraphInfo")

            dsReportLabels = Report.getReportLabelDef()

            _rowGraphInfo = _graphInfo.NewRow
            _rowGraphInfo.Item("ShowGraph") = "True"
            _rowGraphInfo.Item("Name") = "Current Time Domain"
            _rowGraphInfo.Item("Type") = "XYPlot"
            _rowGraphInfo.Item("Displayed_Data") = ""
            _rowGraphInfo.Item("Scale_Display_Name") = dsReportLabels.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            _rowGraphInfo.Item("Scale") = ""
            _graphInfo.Rows.Add(_rowGraphInfo)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the combo's current item into the first GraphInfo row, or an empty string for index 0
    ''' ("Full"); for example, index 3 stores "x 8". It fails silently when the table or the row is
    ''' absent.
    ''' </summary>
    Private Sub UpdateGraphInfo()

        Try
            Dim _graphInfo As DataTable

            _graphInfo = atd.eccen.TD.dsChartXML.Tables("GraphInfo")

            If cboScale.SelectedIndex = 0 Then
                _graphInfo.Rows(0).Item("Scale") = ""
            Else
                _graphInfo.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Ignored until isFormInitialize is True, so scroll changes made during setup do not move the
    ''' view.
    ''' </summary>
    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ScrollHChart.ValueChanged
        If isFormInitialize Then HandleHorizontalScroll()
    End Sub

    ''' <summary>
    ''' X bounds of the data in the primary chart group, used for the slider range and for clamping.
    ''' </summary>
    Private Function GetDataMaxX() As Double
        Return chart.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.MaxX
    End Function

    Private Function GetDataMinX() As Double
        Return chart.ChartGroups(atd.eccen.TD.chGroup_Prm).ChartData.MinX
    End Function

    ''' <summary>
    ''' Moves the fixed-width view so that slider value 0 shows the start of the data and the
    ''' highest reachable value shows its end.
    ''' </summary>
    Private Sub HandleHorizontalScroll()
        Dim dataMaxX As Double = GetDataMaxX()
        Dim dataMinX As Double = GetDataMinX()

        ' The divisor is the highest value the user can reach, Maximum - LargeChange + 1. For
        ' data 0..1000 and a view of 250, Maximum is 40, the divisor is 39 and the step is
        ' 750 / 39, about 19.2 units. Value 39 then shows 750..1000.
        Dim SliderMax As Double = ScrollHChart.Maximum - ScrollHChart.LargeChange + 1

        If SliderMax > 0 Then
            Dim SliderScalar As Double = (dataMaxX - GetViewingRange() - dataMinX) / SliderMax
            Dim NewViewingMin As Double
            Dim NewViewingMax As Double

            NewViewingMin = SliderScalar * ScrollHChart.Value + dataMinX
            NewViewingMax = NewViewingMin + GetViewingRange()

            ' Clamped to the data bounds, so the axis never extends past the data; a clamp narrows
            ' the view rather than shifting it.
            chart.ChartArea.AxisX.Min = Math.Max(NewViewingMin, dataMinX)
            chart.ChartArea.AxisX.Max = Math.Min(NewViewingMax, dataMaxX)

        Else
            ' A divisor of 0 or less, for example Maximum 1 with LargeChange 2, skips the move and
            ' only writes a debug line.
            Debug.WriteLine("Was about to divide by 0 with SliderMax in Charting.SliderScroll()")
        End If
    End Sub

    ''' <summary>
    ''' Zooms the X axis to the chosen factor through ChartZoom, passing the scroll bar along. It
    ''' then keeps the index in atd.eccen.TD.ScaleIndex, reading sender late-bound.
    ''' </summary>
    Private Sub CboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScale.SelectedIndexChanged
        ' Called when zoom factor has changed (or initally through InitDetailedGraph)
        If isFormInitialize Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.TD.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
            atd.eccen.TD.ScaleIndex = sender.SelectedIndex
        End If

    End Sub


    Private Sub chkI1_CheckChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkI1.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkI2_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkI2.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkI3_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkI3.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    ''' <summary>
    ''' Maps the checkbox by name to its chart series and legend series. Checked shows the line and
    ''' its legend entry, and unchecked hides both. Names other than chkI1 to chkI3 change nothing.
    ''' The cached series must be set first, which FormInitialize does before it checks the boxes.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal chkBox As CheckBox)

        Dim newstatus As Boolean
        Dim Noshow As C1.Win.C1Chart.SeriesDisplayEnum

        newstatus = chkBox.Checked

        Noshow = C1.Win.C1Chart.SeriesDisplayEnum.Hide

        If newstatus Then
            Noshow = C1.Win.C1Chart.SeriesDisplayEnum.Show
        End If

        Select Case chkBox.Name
            Case "chkI1"
                cLineChart_I1.Display = Noshow
                cLinelegend_I1.LegendEntry = newstatus
            Case "chkI2"
                cLineChart_I2.Display = Noshow
                cLinelegend_I2.LegendEntry = newstatus
            Case "chkI3"
                cLineChart_I3.Display = Noshow
                cLinelegend_I3.LegendEntry = newstatus
            Case Else

        End Select

    End Sub

#End Region

#Region "Add Data to spreadsheets"

    ''' <summary>
    ''' Copies five RMS results from atd.com.vType into the time-domain fields that the grid reads;
    ''' call it before InitGridSpectrum.
    ''' </summary>
    Private Sub GetResultsArrayData()
        atd.eccen.TD.CurrentTotRMS1_TimeDomain = atd.com.vType.CurrentTotRMS1_32
        atd.eccen.TD.CurrentTotRMS2_TimeDomain = atd.com.vType.CurrentTotRMS2_36
        atd.eccen.TD.CurrentTotRMS3_TimeDomain = atd.com.vType.CurrentTotRMS3_40
        atd.eccen.TD.CurrentTotRMSAvg_TimeDomain = atd.com.vType.CurrentTotRMSavg_44
        atd.eccen.TD.CurrentTotRMSImbal_TimeDomain = atd.com.vType.CurrentTotRMSImbal_106

    End Sub

    ''' <summary>
    ''' Writes the five values to rows 1 to 5 of column 1 using "#.00". So 3.456 shows as 3.46, and
    ''' 0.5 shows as .50 with no leading zero.
    ''' </summary>
    Private Sub InitGridSpectrum()
        Dim sheet As FarPoint.Win.Spread.SheetView = gridRMS.ActiveSheet
        sheet.Cells(1, 1).Text = Format(atd.eccen.TD.CurrentTotRMS1_TimeDomain, "#.00")
        sheet.Cells(2, 1).Text = Format(atd.eccen.TD.CurrentTotRMS2_TimeDomain, "#.00")
        sheet.Cells(3, 1).Text = Format(atd.eccen.TD.CurrentTotRMS3_TimeDomain, "#.00")
        sheet.Cells(4, 1).Text = Format(atd.eccen.TD.CurrentTotRMSAvg_TimeDomain, "#.00")
        sheet.Cells(5, 1).Text = Format(atd.eccen.TD.CurrentTotRMSImbal_TimeDomain, "#.00")
    End Sub

#End Region

    ''' <summary>
    ''' Builds a two-item shortcut menu with Show All checked at first, matching a form whose bottom
    ''' panel is visible.
    ''' </summary>
    Public Sub AddContextMenus()
        Try
            ' Handles "Show Graph Only" shortcut menu choice
            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False

            ' Handles "Show All" shortcut menu choice
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True

            ' Handles the shortcut menu
            showGraphMenu = New ContextMenu
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)

            ' Load the shortcut menu for the form
            Me.ContextMenu = showGraphMenu
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Leaves at once when the form already shows all, so the height is added only once. Otherwise
    ''' it shows the bottom panel and grows the form by the panel's height; with a 150 panel, a
    ''' height of 450 becomes 600.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked = True Then Exit Sub
        PanelBottom.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Me.Width = Me.Width
        Me.Height = Me.Height + PanelBottom.Height
    End Sub

    ''' <summary>
    ''' Mirror of MenuShowAll: hides the bottom panel and shrinks the form by the panel's height,
    ''' but only when the form is not already graph-only.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked = True Then Exit Sub
        PanelBottom.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Me.Width = Me.Width
        Me.Height = Me.Height - PanelBottom.Height

    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub
    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    ''' <summary>
    ''' Clicking the chart, or opening the shortcut menu, brings this form to the front.
    ''' </summary>
    Private Sub chart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chart.Click
        BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles showGraphMenu.Popup
        BringToFront()
    End Sub

    ''' <summary>
    ''' Starts a chart drag-drop on a left-button drag when Ctrl alone is held, or when the pointer
    ''' is over the chart's legend region. Ctrl with another modifier does not match. The form id is
    ''' passed twice, along with the current zoom index.
    ''' </summary>
    Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso ((Control.ModifierKeys = Keys.Control) Or (chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.Legend)) Then
            Dim charts As C1.Win.C1Chart.C1Chart() = {chart, ChartLegend}
            FormControlSharedMethods.PerformChartDoDragDrop(atd, chart, atd.eccen.TD.FormID(atd.com.m_TestTypeId), atd.eccen.TD.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
        End If
    End Sub
#Region "SaveDataEvent"

    ''' <summary>
    ''' Wraps the test data in SaveEccentricityData and hands it to SaveTest; returns True whenever
    ''' SaveTest returns without throwing.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SaveEccentricityData(atd))
        Return True
    End Function
#End Region


    ''' <summary>
    ''' The IFormStackable close and show calls map straight onto the form's own Close and Show.
    ''' </summary>
    Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
        Me.Close()
    End Sub
    Public Overloads Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
        MyBase.Show()
    End Sub
End Class
