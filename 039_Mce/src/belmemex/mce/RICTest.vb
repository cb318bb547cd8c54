' Runs and analyses a rotor influence check on a form: for each rotor angle row in the grid it
' keeps three phase readings in _phaseTestValues, and _anglesTested marks which rows hold real
' readings. The rotor span _RIC and the increment set the row count through FillOutDataGrid, which
' re-dimensions both arrays and _maxRow without keeping old values, so any increment or span
' change clears earlier readings unless they are copied back, as EndTest does. LocalLIREccenCheck
' combines the overrange limits loaded on frequency change with LIREccenCheck to fill the
' deviation factor, standard deviation and average labels and the _LIR/_ECN flags, which the
' read-only properties expose with the other test fields. Closing runs SaveTest first, which can
' cancel the close; otherwise the form is unregistered, the instrument is powered down and
' FinishTest is reported through _mceRunObj.
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports ZenroLin
Imports belmemex.util
Namespace belmemex.mce
''' <summary>
''' Rotor Influence Check
''' </summary>
''' <remarks></remarks>
Partial Public Class RICTest
    Inherits BelmemexForm

    ''' <summary>
    ''' Chart group index handed to _charting.SetMarkerUse when the legend is built.
    ''' </summary>
    Private _grpMain As Byte = 0
    ''' <summary>
    ''' Three-slot graph description; ShowXYPlotMenu_Click only rebuilds series visibility when slot
    ''' 2 holds "PhToPh".
    ''' </summary>
    Private _graphInfoXY(2) As String
    Private _graphInfoP(2) As String
    Private _menuBar As New MenuStrip
    ''' <summary>
    ''' Chart group indexes: group 0 holds the plotted series of both charts and the three
    ''' phase-pair legend entries, group 1 of the legend chart holds the imbalance entry.
    ''' </summary>
    Private _chGroup_Prm As Byte = 0
    Private _chGroup_Sec As Byte = 1
    ''' <summary>
    ''' Not placed in a menu by initMenu; EnableMenuBar makes it visible once a test has been run,
    ''' and its click goes to saveMenu_Click.
    ''' </summary>
    Private _saveMenu As New ToolStripMenuItem(MultiLang.Translate("Save..."), Nothing, New EventHandler(AddressOf saveMenu_Click))
    ''' <summary>
    ''' Passed to _mceRunObj.FinishTest when the form has closed.
    ''' </summary>
    Private _logTestCompleted As Boolean = True
    ''' <summary>
    ''' Starts as Minimized so the first Resize, normally with a Normal window, is not cut off by
    ''' the early return; neither transition branch matches Minimized, so that pass only records the
    ''' current state.
    ''' </summary>
    Private LastWindowState As FormWindowState = FormWindowState.Minimized

    ' Properties
#Region " Property "
    Public WithEvents ConditionCodeMenu As ToolStripMenuItem

    ''' <summary>
    ''' These write-only setters and setUiRef/setpdoRef inject the host objects this form works
    ''' through; UI in particular is used by focus, menu, save and test paths, so it must be set
    ''' before the form is shown.
    ''' </summary>
    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal value As Object)
            _testSelection = value
        End Set
    End Property
    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            AssemblyLocation = value
        End Set
    End Property
    Public Overloads Sub setUiRef(ByRef UI As Object)
        Me.UI = UI
    End Sub
    Public Overloads Sub setpdoRef(ByRef pdo As Object)
        Me.PdO = pdo
    End Sub
#End Region
#Region " Methods "
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            Report = value
        End Set
    End Property

    ''' <summary>
    ''' Marks this form as the selected one in UI.openFormData, keyed by its hash code, and makes
    ''' Mce the active selection group before the base class raises GotFocus.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        UI.openFormData.selectedForm(Me.GetHashCode) = True
        UI.activeFormSelectionGroup = Mce.name
        MyBase.OnGotFocus(e)
    End Sub
#End Region

    ' Commands
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' SaveTest returns False when the user cancels the save prompt, when a save fails or when
        ' an exception is caught; setting e.Cancel then keeps the form open and registered, and
        ' RICTest_FormClosing sees the same flag and skips powering down. Only a True result
        ' removes the form from UI.openFormData.
        If Not SaveTest() Then
            e.Cancel = True
        Else

            UI.openFormData.removeForm(Me.GetHashCode)
        End If

    End Sub

#Region " Test Properties "
    Public ReadOnly Property RICAssetSiteId() As String
        Get
            Return _assetSiteId
        End Get
    End Property
    Public ReadOnly Property RICAssetUUID() As String
        Get
            Return _assetUUID
        End Get
    End Property
    Public ReadOnly Property RICGMTDateTime() As String
        Get
            Return _GMTDateTime
        End Get
    End Property
    Public ReadOnly Property RICBelmemexAssetSectionId() As Integer
        Get
            Return _belmemexAssetSectionId
        End Get
    End Property
    Public ReadOnly Property RICBelmemexTechClassName() As String
        Get
            Return _belmemexTechClassName
        End Get
    End Property
    Public ReadOnly Property RICBelmemexTechClassId() As Integer
        Get
            ' Fixed at 1, the same tech class id that every GetOverrangeRows call in this form
            ' filters on.
            Return 1
        End Get
    End Property
    Public ReadOnly Property RICTestTypeId() As Integer
        Get
            Return _testTypeId
        End Get
    End Property
    Public ReadOnly Property RICUnitID() As Integer
        Get
            Return _unitID
        End Get
    End Property
    Public ReadOnly Property RICIsBaseline() As Boolean
        Get
            Return _isBaseline
        End Get
    End Property
    Public ReadOnly Property RICAgentName() As String
        Get
            Return _agentName
        End Get
    End Property
    Public ReadOnly Property RICDefRICIncrement() As Single
        Get
            Return _defRICIncrement
        End Get
    End Property
    Public ReadOnly Property RICTestFreq() As Integer
        Get
            Return _testFreq
        End Get
    End Property
    Public ReadOnly Property RICResisPH12() As Single
        Get
            Return _resisPH12
        End Get
    End Property
    Public ReadOnly Property RICResisPH13() As Single
        Get
            Return _resisPH13
        End Get
    End Property
    Public ReadOnly Property RICResisPH23() As Single
        Get
            Return _resisPH23
        End Get
    End Property
    Public ReadOnly Property RICDeviationFactor() As Single
        Get
            Return CSng(_deviationFactor)
        End Get
    End Property
    ''' <summary>
    ''' _avInductance receives the Double mean that LIREccenCheck returns through MeanFigure, so it
    ''' is narrowed to Single here.
    ''' </summary>
    Public ReadOnly Property RICAvInductance() As Single
        Get
            Return CSng(_avInductance)
        End Get
    End Property
    Public ReadOnly Property RICLIR() As Boolean
        Get
            Return _LIR
        End Get
    End Property
    Public ReadOnly Property RICECN() As Boolean
        Get
            Return _ECN
        End Get
    End Property
    Public ReadOnly Property GetTestLocID() As Integer
        Get
            Return _testLocItemID
        End Get
    End Property
    ''' <summary>
    ''' The six status properties report what LocalLIREccenCheck last set: 1 for the LC statuses and
    ''' 2 for the data statuses when any tested reading reached a loaded overrange plot value, and 0
    ''' for all six otherwise.
    ''' </summary>
    Public ReadOnly Property RICDeviationFactor_LCStatus() As Integer
        Get
            Return _lcStatusDevFact
        End Get
    End Property
    Public ReadOnly Property RICAvInductance_LCStatus() As Integer
        Get
            Return _lcStatusAveInd
        End Get
    End Property
    Public ReadOnly Property RICStandardDeviation_LCStatus() As Integer
        Get
            Return _lcStatusStanDev
        End Get
    End Property
    Public ReadOnly Property RICDeviationFactor_DataStatus() As Integer
        Get
            Return _dataStatusDevFact
        End Get
    End Property
    Public ReadOnly Property RICAvInductance_DataStatus() As Integer
        Get
            Return _dataStatusAveInd
        End Get
    End Property
    Public ReadOnly Property RICStandardDeviation_DataStatus() As Integer
        Get
            Return _dataStatusStanDev
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Appends seven Name/Display_Name/Value rows to the ReportInfo table of _chartDataSet. Display
    ''' names come from the first row of DataAnalysis_Header in the label set returned by
    ''' Report.getReportLabelDef, so Report must already be set through setReportRef. Each call adds
    ''' new rows, so calling it twice duplicates the header block.
    ''' </summary>
    Private Sub AddReportInfo()
        Dim reportInfoTbl As DataTable = _chartDataSet.Tables("ReportInfo")
        Dim rptRow As DataRow
        Dim labelsDS As DataSet = CType(Report.getReportLabelDef, DataSet)

        rptRow = reportInfoTbl.NewRow
        rptRow("Name") = "Title"
        rptRow("Display_Name") = labelsDS.Tables("DataAnalysis_Header").Rows(0).Item("Title")
        rptRow("Value") = Me.Text
        reportInfoTbl.Rows.Add(rptRow)

        rptRow = reportInfoTbl.NewRow
        rptRow("Name") = "TestName"
        rptRow("Display_Name") = labelsDS.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
        rptRow("Value") = UI.activeSelection.test.test_name
        reportInfoTbl.Rows.Add(rptRow)

        rptRow = reportInfoTbl.NewRow
        rptRow("Name") = "Reporter"
        rptRow("Display_Name") = labelsDS.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
        rptRow("Value") = _agentName
        reportInfoTbl.Rows.Add(rptRow)

        rptRow = reportInfoTbl.NewRow
        rptRow("Name") = "CreatedDate"
        rptRow("Display_Name") = labelsDS.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
        ' CreatedDate is the day the report is built, while TestDate below is the stored
        ' _displayDateTime text of the test itself.
        rptRow("Value") = Format(Now, "MM/dd/yyyy")
        reportInfoTbl.Rows.Add(rptRow)

        rptRow = reportInfoTbl.NewRow
        rptRow("Name") = "TestDate"
        rptRow("Display_Name") = labelsDS.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
        rptRow("Value") = _displayDateTime
        reportInfoTbl.Rows.Add(rptRow)

        rptRow = reportInfoTbl.NewRow
        rptRow("Name") = "AssetName"
        rptRow("Display_Name") = labelsDS.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
        rptRow("Value") = _assetName
        reportInfoTbl.Rows.Add(rptRow)

        rptRow = reportInfoTbl.NewRow
        rptRow("Name") = "AssetLocation"
        rptRow("Display_Name") = labelsDS.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
        rptRow("Value") = _assetLocation
        reportInfoTbl.Rows.Add(rptRow)

    End Sub
    ''' <summary>
    ''' Adds two GraphInfo rows that both describe the RIC phase-to-phase data, one as an XY plot
    ''' and one as a polar plot, with the scale caption from DataAnalysis_Report and an empty scale
    ''' value.
    ''' </summary>
    Private Sub AddGraphInfo()
        Dim graphInfoTbl As DataTable = _chartDataSet.Tables("GraphInfo")
        Dim rptRow As DataRow
        Dim labelsDS As DataSet = CType(Report.getReportLabelDef, DataSet)

        rptRow = graphInfoTbl.NewRow
        rptRow("ShowGraph") = "True"
        rptRow("Name") = "RIC"
        rptRow("Type") = "XYPlot"
        rptRow("Displayed_Data") = "PhToPh"
        rptRow("Scale_Display_Name") = labelsDS.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
        rptRow("Scale") = ""
        graphInfoTbl.Rows.Add(rptRow)
        rptRow = graphInfoTbl.NewRow
        rptRow("ShowGraph") = "True"
        rptRow("Name") = "RIC"
        rptRow("Type") = "Polar"
        rptRow("Displayed_Data") = "PhToPh"
        rptRow("Scale_Display_Name") = labelsDS.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
        rptRow("Scale") = ""
        graphInfoTbl.Rows.Add(rptRow)

    End Sub
    ''' <summary>
    ''' Builds the File and Edit menus on _menuBar and registers the strip as the form's
    ''' MainMenuStrip. The Exit and Compose handlers check _fileMenu and _viewMenu.Enabled, which
    ''' DissableMenuBar clears during a test, so their shortcuts do nothing while a test is running.
    ''' </summary>
    Private Sub initMenu()
        ' Define the File menu
        _fileMenu = CType(_menuBar.Items.Add("&" & MultiLang.Translate("File")), System.Windows.Forms.ToolStripMenuItem)

        Dim SaveDataMenu As New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Save Data"), Nothing, New EventHandler(AddressOf saveMenu_Click), Keys.Control Or Keys.S)
        Dim SaveBitmapMenu As New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf saveBitmapMenu_Click))
        Dim PrintPreviewMenu As New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf printPreviewMenu_Click))
        Dim PrintMenu As New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf printMenu_Click))
        Dim ExitMenu As New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, New EventHandler(AddressOf exitMenu_Click), Keys.Control Or Keys.X)
        _fileMenu.DropDownItems.Add(SaveBitmapMenu)
        _fileMenu.DropDownItems.Add(SaveDataMenu)
        _fileMenu.DropDownItems.Add(New ToolStripSeparator)
        _fileMenu.DropDownItems.Add(ExitMenu)
        ' Both save items start disabled and are not re-enabled by any code in this class.
        SaveBitmapMenu.Enabled = False
        SaveDataMenu.Enabled = False
        ' Define the View menu
        _viewMenu = CType(_menuBar.Items.Add(MultiLang.Translate("Edit")), System.Windows.Forms.ToolStripMenuItem)

        Dim ComposeMenu As New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf NotesMenu_Click), Keys.Control Or Keys.M)
        _viewMenu.DropDownItems.Add(ComposeMenu)
        'end adding menu items

        MyBase.Controls.Add(_menuBar)

        MainMenuStrip = _menuBar
    End Sub
    Private Sub Close_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Works only after at least one completed test and while no test is running. With a window
    ''' title like "RIC | Motor A", which splits into exactly two parts, the file title becomes
    ''' "Motor A"; any other title is used whole. The title is appended to both chart headers only
    ''' for the saved image, then the original header texts are restored, though the headers stay
    ''' visible.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _testsCompleted > 0 And Not _inTest Then
            Dim sfileTitle As String = Me.Text
            Dim sFileTitleFrags() As String = sfileTitle.Split("|"c)
            If sFileTitleFrags.Length = 2 Then
                sfileTitle = sFileTitleFrags(1).Trim
            End If
            Dim ImbalanceTitle As String = ChartImbalance.Header.Text
            Dim InductanceTitle As String = ChartInductance.Header.Text

            ChartImbalance.Header.Text += " " + sfileTitle
            ChartImbalance.Header.Visible = True
            ChartInductance.Header.Text += " " + sfileTitle
            ChartInductance.Header.Visible = True
            ' The inductance chart is saved under the title, and the imbalance chart goes to the
            ' same dialog with "_Imbalance" as its suffix.
            _charting.saveChartToFileDialog(ChartInductance, sfileTitle, ChartImbalance, "_Imbalance")
            ChartImbalance.Header.Text = ImbalanceTitle
            ChartInductance.Header.Text = InductanceTitle
        End If
    End Sub
    ''' <summary>
    ''' Both print handlers share print; only Print Preview passes True.
    ''' </summary>
    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(True)
    End Sub

    ''' <summary>
    ''' The Ctrl+X shortcut reaches this handler even while a test runs, so the Enabled check keeps
    ''' the form from closing mid-test.
    ''' </summary>
    Private Sub exitMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _fileMenu.Enabled Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Hands the asset and test identifiers to the Messaging component found through UI and calls
    ''' its methodInterface by name, a late-bound call resolved at run time. Any failure, including
    ''' a missing component, is shown through Debug.DisplayError and goes no further.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _viewMenu.Enabled Then

            Dim messagingObjRef As Object
            Dim msgParams As New methodInterfaceObjects.composeDiagnosticMsg

            Try
                messagingObjRef = UI.getComponentRef("Messaging")

                msgParams.AssetOrgSite = _assetSiteId
                msgParams.MsgTypeId = 1
                msgParams.BelmemexAssetSectionId = _belmemexAssetSectionId
                msgParams.TestTypeID = _testTypeId
                msgParams.AssetName = _assetName
                msgParams.AssetUUID = _assetUUID

                messagingObjRef.methodInterface("composeDiagnosticMsg", msgParams)

            Catch ex As Exception
                Debug.DisplayError(ex, "RICTest.NotesMenu_Click()")
            End Try

        End If
    End Sub
    '' Save menu item for users with special permissions
    Private Sub saveMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The test button is disabled before saving; SaveTest turns it back on only on Cancel or
        ' after an exception, and the result here is not used.
        SetTestButtonEnabledState(False)
        Dim success As Boolean = SaveTest()
    End Sub
    ''' <summary>
    ''' SetStdDev shows all four standard-deviation lines in both charts whatever state the menu
    ''' item is in.
    ''' </summary>
    Private Sub ShowStdDeviationMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SetStdDev()
    End Sub
    ''' <summary>
    ''' Both display-toggle handlers only repaint the three charts; the series display state itself
    ''' is set elsewhere.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ChartInductance.Refresh()
        ChartImbalance.Refresh()
        ChartLegend.Refresh()
    End Sub
    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ChartInductance.Refresh()
        ChartImbalance.Refresh()
        ChartLegend.Refresh()
    End Sub
    Private Sub ShowXYPlotMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _graphInfoXY(2) = "PhToPh" Then
            SetSeries12()
            SetSeries13()
            SetSeries23()
            SetStdDev()
        End If
        PanelIndGraph.Visible = True
        calcChartHeight()
    End Sub
    Private Sub ShowPolarMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        PanelImbGraph.Visible = True
        calcChartHeight()
    End Sub
    ''' <summary>
    ''' Flips Checked, the same as setting it to Not Checked.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked = True Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' chk12 drives the 1-2 phase line in both the XY and polar charts together with its legend
    ''' entry; an unchecked pair is hidden in the charts but excluded from the legend rather than
    ''' hidden there. The legend reference is set by InitiateChartLegend, which must run first.
    ''' SetSeries13 and SetSeries23 follow the same pattern for their boxes.
    ''' </summary>
    Private Sub SetSeries12()
        Dim LineVisible As SeriesDisplayEnum
        Dim LegendVisible As SeriesDisplayEnum
        If chk12.Checked Then
            LineVisible = SeriesDisplayEnum.Show
            LegendVisible = SeriesDisplayEnum.Show
        Else
            LineVisible = SeriesDisplayEnum.Hide
            LegendVisible = SeriesDisplayEnum.ExcludeFromLegend
        End If
        _cLineXYInd_12.Display = LineVisible
        _cLinePolarInd_12.Display = LineVisible
        _cLinelegendInd_12.Display = LegendVisible
    End Sub
    Private Sub SetSeries13()
        Dim LineVisible As SeriesDisplayEnum
        Dim LegendVisible As SeriesDisplayEnum
        If chk13.Checked Then
            LineVisible = SeriesDisplayEnum.Show
            LegendVisible = SeriesDisplayEnum.Show
        Else
            LineVisible = SeriesDisplayEnum.Hide
            LegendVisible = SeriesDisplayEnum.ExcludeFromLegend
        End If
        _cLineXYInd_13.Display = LineVisible
        _cLinePolarInd_13.Display = LineVisible
        _cLineLegendInd_13.Display = LegendVisible
    End Sub
    Private Sub SetSeries23()
        Dim LineVisible As SeriesDisplayEnum
        Dim LegendVisible As SeriesDisplayEnum
        If chk23.Checked Then
            LineVisible = SeriesDisplayEnum.Show
            LegendVisible = SeriesDisplayEnum.Show
        Else
            LineVisible = SeriesDisplayEnum.Hide
            LegendVisible = SeriesDisplayEnum.ExcludeFromLegend
        End If
        _cLineXYInd_23.Display = LineVisible
        _cLinePolarInd_23.Display = LineVisible
        _cLineLegendInd_23.Display = LegendVisible
    End Sub
    Private Sub SetStdDev()
        Dim Display As SeriesDisplayEnum
        Display = SeriesDisplayEnum.Show
        _cLineXY3StdDev.Display = Display
        _cLineXY4StdDev.Display = Display
        _cLinePolar3StdDev.Display = Display
        _cLinePolar4StdDev.Display = Display
    End Sub
    ''' <summary>
    ''' Does nothing until initMenu has put items on the menu strip, so resizes during construction
    ''' are ignored. Afterwards it splits the middle panel evenly: a height of 601 gives 300.5,
    ''' which CInt rounds to even as 300.
    ''' </summary>
    Private Sub calcChartHeight()
        If _menuBar.Items.Count = 0 Then Exit Sub
        SplitterChart.SplitPosition = CInt(PanelMiddle.Height / 2)
        SplitterChart.Enabled = True
    End Sub
    ''' <summary>
    ''' Rebuilds the legend chart from the plotted series. The legend's primary group is trimmed
    ''' back to its first three series, then those three take their line, symbol, display, label and
    ''' legend settings from the first three series of ChartInductance, and the legend's secondary
    ''' group takes the first ChartImbalance series. Both charts must already hold those series or
    ''' the indexing fails.
    ''' </summary>
    Private Sub InitiateChartLegend()
        'All chart Series as well as the label series will now be defined
        Dim serColMain As ChartDataSeriesCollection = ChartInductance.ChartGroups(_chGroup_Prm).ChartData.SeriesList
        Dim serColSec As ChartDataSeriesCollection = ChartImbalance.ChartGroups(_chGroup_Prm).ChartData.SeriesList
        Dim serLegMain As ChartDataSeriesCollection
        Dim serLegSec As ChartDataSeriesCollection
        'Before adding extra series to the Legend, remove whatever is there already
        While ChartLegend.ChartGroups(_chGroup_Prm).ChartData.SeriesList.Count > 3
            ChartLegend.ChartGroups(_chGroup_Prm).ChartData.SeriesList.RemoveAt(ChartLegend.ChartGroups(_chGroup_Prm).ChartData.SeriesList.Count - 1)
        End While
        'Next, reference the proper legend collections
        serLegMain = ChartLegend.ChartGroups(_chGroup_Prm).ChartData.SeriesList
        serLegSec = ChartLegend.ChartGroups(_chGroup_Sec).ChartData.SeriesList

        ' Runs before the copy so any marker change made to ChartInductance is carried into the
        ' legend entries.
        _charting.SetMarkerUse(ChartInductance, _grpMain, 0, 3, True)

        For i As Integer = 0 To 2
            serLegMain(i).LineStyle = serColMain(i).LineStyle
            serLegMain(i).SymbolStyle = serColMain(i).SymbolStyle
            serLegMain(i).Display = serColMain(i).Display
            serLegMain(i).Label = serColMain(i).Label
            serLegMain(i).LegendEntry = serColMain(i).LegendEntry
        Next

        serLegSec(0).LineStyle = serColSec(0).LineStyle
        serLegSec(0).SymbolStyle = serColSec(0).SymbolStyle
        serLegSec(0).Display = serColSec(0).Display
        serLegSec(0).Label = serColSec(0).Label
        serLegSec(0).LegendEntry = serColSec(0).LegendEntry

        'Lastly, make sure that the chart Legend series are easily accessible by defining references to them
        _cLinelegendInd_12 = serLegMain(0)
        ' Keeps direct references to the legend entries so that SetSeries12, SetSeries13 and
        ' SetSeries23 can hide or show them.
        _cLineLegendInd_13 = serLegMain(1)
        _cLineLegendInd_23 = serLegMain(2)
        _cLineLegendIndImbalance = serLegSec(0)
        ChartLegend.Visible = True
    End Sub

    ''' <summary>
    ''' Every activation resets all three phase-pair boxes to checked, so any unchecked choice is
    ''' lost when the user returns to the form; exceptions here are ignored.
    ''' </summary>
    Private Sub RICData_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            chk12.Checked = True
            chk13.Checked = True
            chk23.Checked = True
        Catch ex As Exception
            'no need to show unreferenced
        End Try
    End Sub
#Region " Event Handlers "
    ''' <summary>
    ''' Runs after closing has gone ahead, so FinishTest receives the test's GMT timestamp only for
    ''' a form that really closed.
    ''' </summary>
    Private Sub RICTest_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        _mceRunObj.FinishTest(_GMTDateTime, _logTestCompleted)
    End Sub
    ''' <summary>
    ''' calcChartHeight runs on every resize, but the axis work only happens when the window state
    ''' changes. Normal to Maximized takes a snapshot of the major and minor units of X, Y and Y2 on
    ''' both charts; Maximized to Normal writes them back and switches the axes to automatic units
    ''' and origin. A pass through Minimized matches neither branch, so Normal to Minimized to
    ''' Normal restores nothing.
    ''' </summary>
    Private Sub RICTest_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        calcChartHeight()
        If Me.WindowState = LastWindowState Then
            Return
        End If

        'Track when the Form went from normal to maximized
        If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
            If Not ChartImbalance Is Nothing Then
                'Store the current X, Y and Y2 axis units when the Form is maximized
                prevXMajor = ChartImbalance.ChartArea.AxisX.UnitMajor
                ' The snapshot fields are shared with the restore branch below and are read only
                ' when the window returns from Maximized to Normal.
                prevXMinor = ChartImbalance.ChartArea.AxisX.UnitMinor
                prevYMajor = ChartImbalance.ChartArea.AxisY.UnitMajor
                prevYMinor = ChartImbalance.ChartArea.AxisY.UnitMinor
                prevY2Major = ChartImbalance.ChartArea.AxisY2.UnitMajor
                prevY2Minor = ChartImbalance.ChartArea.AxisY2.UnitMinor
            End If
            If Not ChartInductance Is Nothing Then
                'Store the current X, Y and Y2 axis units when the Form is maximized
                prevXMajorChartInductance = ChartInductance.ChartArea.AxisX.UnitMajor
                prevXMinorChartInductance = ChartInductance.ChartArea.AxisX.UnitMinor
                prevYMajorChartInductance = ChartInductance.ChartArea.AxisY.UnitMajor
                prevYMinorChartInductance = ChartInductance.ChartArea.AxisY.UnitMinor
                prevY2MajorChartInductance = ChartInductance.ChartArea.AxisY2.UnitMajor
                prevY2MinorChartInductance = ChartInductance.ChartArea.AxisY2.UnitMinor
            End If
        End If

        If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
            If Not ChartImbalance Is Nothing Then
                ChartImbalance.ChartArea.AxisX.UnitMajor = prevXMajor
                ChartImbalance.ChartArea.AxisX.UnitMinor = prevXMinor
                ChartImbalance.ChartArea.AxisY.UnitMajor = prevYMajor
                ChartImbalance.ChartArea.AxisY.UnitMinor = prevYMinor
                ChartImbalance.ChartArea.AxisY2.UnitMajor = prevY2Major
                ChartImbalance.ChartArea.AxisY2.UnitMinor = prevY2Minor

                'Also try to set AutoMajor = True
                ChartImbalance.ChartArea.AxisX.AutoMajor = True
                ChartImbalance.ChartArea.AxisX.AutoMinor = True
                ChartImbalance.ChartArea.AxisX.AutoOrigin = True
                'Also try to set AutoMajor = True
                ChartImbalance.ChartArea.AxisY.AutoMajor = True
                ChartImbalance.ChartArea.AxisY.AutoMinor = True
                ChartImbalance.ChartArea.AxisY.AutoOrigin = True
                'Also try to set AutoMajor = True
                ChartImbalance.ChartArea.AxisY2.AutoMajor = True
                ChartImbalance.ChartArea.AxisY2.AutoMinor = True
                ChartImbalance.ChartArea.AxisY2.AutoOrigin = True

                Me.Update()
                Me.Refresh()
            End If
            If Not ChartInductance Is Nothing Then
                ChartInductance.ChartArea.AxisX.UnitMajor = prevXMajorChartInductance
                ChartInductance.ChartArea.AxisX.UnitMinor = prevXMinorChartInductance
                ChartInductance.ChartArea.AxisY.UnitMajor = prevYMajorChartInductance
                ChartInductance.ChartArea.AxisY.UnitMinor = prevYMinorChartInductance
                ChartInductance.ChartArea.AxisY2.UnitMajor = prevY2MajorChartInductance
                ChartInductance.ChartArea.AxisY2.UnitMinor = prevY2MinorChartInductance

                'Also try to set AutoMajor = True
                ChartInductance.ChartArea.AxisX.AutoMajor = True
                ChartInductance.ChartArea.AxisX.AutoMinor = True
                ChartInductance.ChartArea.AxisX.AutoOrigin = True
                'Also try to set AutoMajor = True
                ChartInductance.ChartArea.AxisY.AutoMajor = True
                ChartInductance.ChartArea.AxisY.AutoMinor = True
                ChartInductance.ChartArea.AxisY.AutoOrigin = True
                'Also try to set AutoMajor = True
                ChartInductance.ChartArea.AxisY2.AutoMajor = True
                ChartInductance.ChartArea.AxisY2.AutoMinor = True
                ChartInductance.ChartArea.AxisY2.AutoOrigin = True

                Me.Update()
                Me.Refresh()
            End If
        End If   'Track when the Form went from maximized to normal

        LastWindowState = Me.WindowState
    End Sub
    ''' <summary>
    ''' Also wired to the simplified-mode button by AddInitialSimplifiedControls, so both buttons
    ''' start the same RunTest.
    ''' </summary>
    Private Sub ButtonTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonTest.Click
        RunTest()
    End Sub

#End Region

    ''' <summary>
    ''' Returns True if any entry is 2, the status CheckForOverRange gives a value that crossed an
    ''' upper or lower bound; an empty array gives False.
    ''' </summary>
    Private Function isCheckOverangeByDataStatus(ByVal status() As Integer) As Boolean
        For i As Integer = 0 To status.Length - 1
            If status(i) = 2 Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Normalises the number text through MultiLang, converts it to Double and formats it with
    ''' three decimals, so 2.5 becomes 2.500 and 1.23456 becomes 1.235.
    ''' </summary>
    Private Function TurnDoubleToThreeDecimalString(ByVal number As String) As String
        Return CDbl(MultiLang.ParseNumberToInvariantCulture(number)).ToString("F3")
    End Function


#Region "Diagnostic Functions"
    ''' <summary>
    ''' Runs only on M-series units: logs the activity with the duration in milliseconds (10 seconds
    ''' gives 10000), starts the supply short through _mceRunObj, which sets ExecutionStatus, then
    ''' waits in 500 ms steps, two per second, so 10 seconds means 20 progress increments. It
    ''' returns True after the wait; on other units or after a caught exception the function ends
    ''' without a Return and yields False.
    ''' </summary>
    Public Function MagneticDischarge(ByRef ExecutionStatus As Integer, Optional ByVal MagneticDischargeTime As Integer = 10) As Boolean
        Try
            If UI.isMseries Then
                _mceRunObj.LogData("TestActivity", "<Name>MagneticDischarge</Name>" & "<Duration>" & (MagneticDischargeTime * 1000).ToString & "</Duration>")
                lblTestProgress.Text = MultiLang.TranslateFormat("Magnetic Field Discharge - {0} seconds", MagneticDischargeTime.ToString)
                lblIndvTests.Text = MultiLang.Translate("Discharge Progress")
                ProgressBar1.Visible = True
                lblIndvTests.Visible = True
                ExecutionStatus = _mceRunObj.SupplyShort(AssemblyLocation, UI.ActiveSelection.isPractice)
                ProgressBar1.Value = 0
                ProgressBar1.Maximum = MagneticDischargeTime * 2
                For i As Integer = 1 To MagneticDischargeTime * 2
                    ClsUtil.pause(500)
                    ProgressBar1.Increment(1)
                Next
                ProgressBar1.Visible = False
                lblIndvTests.Visible = False

                Return True
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Error in RICTest.MagneticDischarge()")
        End Try
    End Function
    ''' <summary>
    ''' Handles MouseUp on the grid. Clicks are ignored before the first test and while a test runs,
    ''' and the row must fall inside the angle rows 0 to _maxRow - 1; with _maxRow 19 only rows 0 to
    ''' 18 count. A valid row becomes _testRow, is highlighted, and both graphs' vertical cursors
    ''' move to it.
    ''' </summary>
    Private Sub DataGrid_Click(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DataGrid.MouseUp
        If _firstTest Or _inTest Then Exit Sub
        ' Detect if user has selected a new angle
        Dim clickedOnRow As Integer = DataGrid.ActiveSheet.ActiveCell.Row.Index
        If clickedOnRow < 0 Or clickedOnRow >= _maxRow Then Exit Sub
        _testRow = clickedOnRow
        HighLightRow()
        MoveVerticleLineForBothGraphs()
    End Sub
    ''' <summary>
    ''' The text converts to Single implicitly and only the upper bound is checked here, since
    ''' FillIncrBox offers only values from 0.5 below _RIC. A new increment is stored as its
    ''' two-decimal form, so 2.5 goes through "2.50" back to 2.5, and FillOutDataGrid then
    ''' re-dimensions the reading arrays, clearing every reading taken so far.
    ''' </summary>
    Private Sub cboValIncr_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboValIncr.SelectedIndexChanged
        Dim curIncr As Single = cboValIncr.Text
        If curIncr >= _RIC Then
            MessageBox.Show(MultiLang.TranslateFormat("Increment must be less than {0} degrees", _RIC), MultiLang.Translate("RIC Test"), MessageBoxButtons.OK)
            cboValIncr.Text = Format(_deg, "#0.00")
            Exit Sub
        End If
        If _deg <> curIncr Then
            _deg = curIncr
            _deg = Format(_deg, "#0.00")
            _defRICIncrement = Format(_deg, "#0.00")
            FillOutDataGrid()
            lblValIncr.Text = Format(_deg, "#0.00")
        End If
    End Sub
    ''' <summary>
    ''' Enter applies the typed increment with the same rules as the list selection, and it also
    ''' rejects text that is not a number and values of zero or below, restoring the last good
    ''' increment. cboValIncr_LostFocus repeats this logic, so keep the two in step.
    ''' </summary>
    Private Sub cboValIncr_ReturnIndexChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboValIncr.KeyUp
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim curIncr As Single
        Try
            curIncr = CSng(cboValIncr.Text)
        Catch ex As System.Exception
            MessageBox.Show(MultiLang.Translate("Please enter a valid number."), MultiLang.Translate("RIC Test"), MessageBoxButtons.OK)
            cboValIncr.Text = Format(_deg, "#0.00")
            Exit Sub
        End Try
        If curIncr <= 0 Or curIncr >= _RIC Then
            MessageBox.Show(MultiLang.TranslateFormat("Increment must be less than {0} degrees", _RIC), MultiLang.Translate("RIC Test"), MessageBoxButtons.OK)
            cboValIncr.Text = Format(_deg, "#0.00")
            Exit Sub
        End If
        If _deg <> curIncr Then
            _deg = curIncr
            _deg = Format(_deg, "#0.00")
            _defRICIncrement = Format(_deg, "#0.00")
            FillOutDataGrid()
            lblValIncr.Text = Format(_deg, "#0.00")
        End If
    End Sub
    ''' <summary>
    ''' 1200 is always the first choice, with 300 added for M-series units, and index 0 is selected
    ''' so _testFreq starts at 1200. A selection set from code does not raise
    ''' SelectionChangeCommitted, so the overrange limits kept by
    ''' cboxFrequency_SelectionChangeCommitted are not loaded here.
    ''' </summary>
    Private Sub FillFrequencyComboBox()
        cboxFrequency.Items.Add(1200)
        If UI.isMseries Then
            cboxFrequency.Items.Add(300)
        End If
        _testFreq = 1200
        cboxFrequency.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Builds a DataTable.Select filter on the overrange_list table of _overRangeDataSet, quoting
    ''' each number as text. A refValue of 0 leaves out the ref_value condition, so rows for every
    ''' reference value match; otherwise, for example (1, 3, 38, 1200, "U"), the filter ends with
    ''' ref_value = '1200' And boundary = 'U'. It can return an empty array.
    ''' </summary>
    Private Function GetOverrangeRows(ByVal techClassId As Integer, ByVal techTypeId As Integer, _
                                                    ByVal mlocTypeId As Integer, ByVal refValue As Integer, ByVal boundary As String) As DataRow()
        Dim filterStr As String = String.Format("belmemex_tech_class_id = '{0}' And belmemex_tech_type_id = '{1}' And belmemex_mloc_type_id = '{2}' ", _
                                                    techClassId, techTypeId, mlocTypeId)
        If refValue = 0 Then
            filterStr = String.Format("{0} And boundary = '{1}'", filterStr, boundary)
        Else
            filterStr = String.Format("{0} And ref_value = '{1}' And boundary = '{2}'", filterStr, refValue, boundary)
        End If

        Return _overRangeDataSet.Tables("overrange_list").Select(filterStr)
    End Function
    ''' <summary>
    ''' In simplified mode a second start button is created, wired to ButtonTest_Click, registered
    ''' on the UI simple panel under this form's hash code, and the normal button is hidden.
    ''' SetTestButtonEnabledState uses _simplifiedTestButton whenever simplified mode is on, so this
    ''' must run before that.
    ''' </summary>
    Private Sub AddInitialSimplifiedControls()
        Dim simplified As Boolean = UI.RunningInSimplified
        If simplified Then
            _simplifiedTestButton = New Button
            _simplifiedTestButton.Text = MultiLang.Translate("Begin Test")
            _simplifiedTestButton.Width = 120
            _simplifiedTestButton.Tag = New SimplifiedButtonTag("Begin Test", SimplifiedIconSelection.Forward, Nothing)
            AddHandler _simplifiedTestButton.Click, AddressOf ButtonTest_Click
            UI.AddButtonToSimplePanel(_simplifiedTestButton, Me.GetHashCode)

            ButtonTest.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Enabling the button also gives it focus, so Enter starts the next test; disabling leaves the
    ''' focus where it is.
    ''' </summary>
    Private Sub SetTestButtonEnabledState(ByVal isEnabled As Boolean)
        ButtonTest.Enabled = isEnabled
        If isEnabled Then
            ButtonTest.Focus()
            Me.ActiveControl = ButtonTest
        End If

        If UI.runningInSimplified Then
            _simplifiedTestButton.Enabled = isEnabled
        End If
    End Sub
    ''' <summary>
    ''' Each chart's cursor goes to the X value of its first primary series at _testRow, so both
    ''' series must have at least _testRow + 1 points; the current scale index and slider are passed
    ''' along to keep the zoom window in step.
    ''' </summary>
    Private Sub MoveVerticleLineForBothGraphs()

        MoveVerticleLine(ChartInductance, _cLineVerticle_Ind, ChartInductance.ChartGroups(_chGroup_Prm).ChartData.SeriesList.Item(0).X(_testRow), _
                         GraphSliderInductance, cboScaleInductance.SelectedIndex)
        MoveVerticleLine(ChartImbalance, _cLineVerticle_Imb, ChartImbalance.ChartGroups(_chGroup_Prm).ChartData.SeriesList.Item(0).X(_testRow), _
                         GraphSliderImbalance, cboScaleImbalance.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Sets the rotor span from the pole count, one pole pitch of 360 / poles degrees, and the
    ''' default increment to a eighteenth of it: 4 poles give _RIC 90 and an increment of 5.00.
    ''' Below 2 poles the increment becomes 0 and _RIC keeps its earlier value. The grid is then
    ''' rebuilt for that span.
    ''' </summary>
    Private Sub DiagnosticSetup()

        Dim poleNo As Integer = General.CalculatePoleNumber(_namePlateFreq, _namePlateRPM)
        If poleNo < 2 Then
            _deg = 0
        Else
            _RIC = 360 / poleNo
            _deg = _RIC / 18
        End If
        _deg = Format(_deg, "#0.00")
        _defRICIncrement = Format(_deg, "#0.00")

        FillOutDataGrid()
    End Sub
    ''' <summary>
    ''' Moves the grid's active row to the previous test row to clear its colour, then to _testRow
    ''' to colour it, which also leaves _testRow as the sheet's active row; _previousRow is updated
    ''' for the next call.
    ''' </summary>
    Private Sub HighLightRow()
        With DataGrid.ActiveSheet
            .ActiveRowIndex = _previousRow
            .ActiveRow.BackColor = Color.White
            .ActiveRowIndex = _testRow
            .ActiveRow.BackColor = Color.LightSteelBlue
            _previousRow = _testRow
        End With
    End Sub

#End Region
#Region "Creating the GUID"

    ''' <summary>
    ''' Offers increments in 0.5 steps strictly below _RIC, so a span of 90 gives 0.50 to 89.50. The
    ''' box text is then set to the current increment, which need not be one of the listed values.
    ''' </summary>
    Private Sub FillIncrBox()
        Dim i As Single = 0.5
        Do While i < _RIC
            cboValIncr.Items.Add(Format(i, "#0.00"))
            i += 0.5
        Loop
        cboValIncr.Text = Format(_deg, "#0.00")
    End Sub
    Private Sub FillOutDataGrid()
        ' This Sub Fills the left-hand data grid with the correct angle values.

        Dim RotorNumber As Single = 0
        ' The rotor angles run from 0 to _RIC in steps of _defRICIncrement.
        Dim NewRotorNumber As Single = _RIC
        Dim Increment As Single = _defRICIncrement
        Dim i, strt As Integer
        strt = DataGrid.ActiveSheet.RowCount
        ' Counts both ends: 90 / 5 + 1 gives 19 angles. Assigning to Integer rounds, so a span of
        ' 90 with increment 7 gives 13.857, rounded to 14 angles, the last labelled 91.0.
        Dim UpperLimit As Integer = (NewRotorNumber - RotorNumber) / Increment + 1
        ' The grid is grown or shrunk one row at a time to UpperLimit + 1 rows, one more than the
        ' number of angles; only the first UpperLimit rows get angle labels below.
        If strt > (UpperLimit + 1) Then
            Do Until DataGrid.ActiveSheet.RowCount <= (UpperLimit + 1)
                DataGrid.ActiveSheet.RemoveRows(strt - 1, 1)
                strt = DataGrid.ActiveSheet.RowCount
            Loop
        ElseIf strt < (UpperLimit + 1) Then
            Do Until DataGrid.ActiveSheet.RowCount >= (UpperLimit + 1)
                DataGrid.ActiveSheet.AddRows(strt, 1)
                strt = DataGrid.ActiveSheet.RowCount
            Loop
        End If
        ' ReDim without Preserve clears every tested flag and reading, so callers that need old
        ' values, like EndTest, must copy them first.
        ReDim _anglesTested(UpperLimit - 1)
        For i = 0 To UpperLimit - 1
            DataGrid.ActiveSheet.Cells(i, 0).Text = Format((i * Increment), "#0.0")
            _anglesTested(i) = False
        Next i

        ' The view scrolls back to the first cell except when the span is the full 360 degrees.
        If _RIC <> 360 Then
            DataGrid.ShowCell(0, 0, 0, 0, VerticalPosition.Top, HorizontalPosition.Left)
        End If
        ' The first dimension runs 0 to 3, one more slot than the three phases, and _maxRow
        ' becomes the angle count used by every scan of the arrays.
        ReDim _phaseTestValues(3, UpperLimit - 1)
        _maxRow = UpperLimit
    End Sub

#End Region

#Region "Supporting Diagnostic Functions"

    ''' <summary>
    ''' Checks a reading against its overrange limits and records an alert. With LCStatus 0 the
    ''' shared ClsUtil.CheckForOverRange sets DataStatus for the test frequency, or for no frequency
    ''' when useTestFrequencyAsRefValue is False, and LCStatus copies it; any other LCStatus forces
    ''' DataStatus to 2. The alert is then added unless DataStatus is 2 and LCStatus is not 1: input
    ''' LCStatus 1 gives 2 and 1 and adds the alert, while a fresh 2 result leaves both at 2 and
    ''' adds nothing.
    ''' </summary>
    Private Sub CheckValue(ByRef DataStatus As Integer, ByRef belmemex_mloc_over_id As Integer, ByVal BelmeMexMlocTypeID As Integer, ByRef RawData As Single, Optional ByRef DisplayText As String = "", _
                       Optional ByRef DisplayColor As Integer = 0, Optional ByRef LCStatus As Integer = 0, _
                       Optional ByVal table_name As String = "mevent_num_data", Optional ByVal useTestFrequencyAsRefValue As Boolean = True)

        Dim belmemexTechTypeID As Integer = GetBelmemexTechTypeId.CurrentTester
        Dim refValue As Integer = 0
        If useTestFrequencyAsRefValue Then
            refValue = _testFreq
        End If

        If LCStatus = 0 Then
            ClsUtil.CheckForOverRange(DisplayText, DisplayColor, BelmeMexMlocTypeID, RawData, _overRangeDataSet, refValue, belmemexTechTypeID, DataStatus, -1)
            LCStatus = DataStatus
        Else
            DataStatus = 2
        End If

        If DataStatus <> 2 Or LCStatus = 1 Then
            AddAlertAlarm(RawData, belmemex_mloc_over_id, DisplayText, DisplayColor, DataStatus, BelmeMexMlocTypeID, LCStatus, table_name)
        End If
    End Sub
    ''' <summary>
    ''' Classifies a reading against the first upper and then the first lower overrange row of the
    ''' mloc type. Because refValue 0 is passed, rows of any reference value match and the first one
    ''' found wins. A reading at or above the upper ovr_value, say 520 against 500, has RawData
    ''' replaced by the row's plot_value and gets its id, display text, colour and DataStatus 2; at
    ''' or below the lower value does the same. Passing both checks gives 0.
    ''' </summary>
    Private Sub CheckForOverRange(ByRef DataStatus As Integer, ByRef belmemex_mloc_over_id As Integer, ByRef DisplayVal As String, ByRef DisplayColor As Integer, ByVal BelmeMexMlocTypeID As Integer, _
                         ByRef RawData As Single, _
                         Optional ByVal belmemex_tech_type_id As Integer = 1, Optional ByVal table_name As String = "mevent_num_data")
        Dim Max As Single
        Dim Min As Single
        DataStatus = 1

        Dim filter As String = String.Format("belmemex_mloc_type_id='{0}'", BelmeMexMlocTypeID)

        'get possible upper overrange
        Dim belmemex_mloc_id As Integer = _testDataTemplateDS.Tables(table_name).Select(filter)(0)("belmemex_mloc_id")
        ' Select(filter)(0) needs a matching row in the template table, or this throws before any
        ' limit is checked.
        Dim rows() As DataRow = GetOverrangeRows(1, belmemex_tech_type_id, BelmeMexMlocTypeID, 0, "U")
        If rows.Length > 0 Then
            Max = rows(0)("ovr_value")
            If RawData >= Max Then
                RawData = rows(0)("plot_value")
                belmemex_mloc_over_id = rows(0)("belmemex_mloc_ovr_id")
                DataStatus = 2
                DisplayVal = rows(0)("display")
                DisplayColor = General.convertRGBStringToInteger(rows(0)("display_color"))
                Exit Sub
            End If
        End If

        rows = GetOverrangeRows(1, belmemex_tech_type_id, BelmeMexMlocTypeID, 0, "L")
        If rows.Length > 0 Then
            Min = rows(0)("ovr_value")
            If RawData <= Min Then
                RawData = rows(0)("plot_value")
                belmemex_mloc_over_id = rows(0)("belmemex_mloc_ovr_id")
                DataStatus = 2
                DisplayVal = rows(0)("display")
                DisplayColor = General.convertRGBStringToInteger(rows(0)("display_color"))
                Exit Sub
            End If
        End If

        DataStatus = 0
    End Sub
#End Region
#Region "Test Start"

    Private Sub LocalLIREccenCheck()
        Dim DisplayText As String
        Dim IsOverrange As Boolean
        Dim TestText As String = ""
        Dim TestText1 As String = ""
        Dim TestText2 As String = ""
        Dim deviationFactorBgColor As Integer
        Dim stanDevBgColor As Integer
        Dim avIndBgColor As Integer

        'Check for overrange 
        IsOverrange = DoesTestContainOutOfRange() ' Added 9/3/09
        ' The overrange check runs first, and LIREccenCheck always runs so the deviation factor,
        ' standard deviation and mean fields are refreshed either way.
        DisplayText = LIREccenCheck(_phaseTestValues, _deviationFactor, _standardDeviation, _avInductance)

        ' Any tested reading at or above a loaded overrange plot value marks all three results as
        ' overrange, adds alerts for them and leaves the three result labels empty.
        If IsOverrange Then
            _lcStatusStanDev = 1
            _lcStatusAveInd = 1
            _lcStatusDevFact = 1
            _dataStatusDevFact = 2
            _dataStatusStanDev = 2
            _dataStatusAveInd = 2

            AddAlertAlarm(_deviationFactor, _belmemexMlocOverIDDevFact, TestText, deviationFactorBgColor, _dataStatusDevFact, _belmemexMlocTypeIDDevFact, _lcStatusDevFact, "mevent_num_data")
            AddAlertAlarm(_standardDeviation, _belmemexMlocOverIDStanDev, TestText1, stanDevBgColor, _dataStatusStanDev, _belmemexMlocTypeIDDevFact, _lcStatusStanDev, "mevent_num_data")
            AddAlertAlarm(_avInductance, _belmemexMlocOverIDAveInd, TestText2, avIndBgColor, _dataStatusAveInd, _belmemexMlocTypeIDAveInd, _lcStatusAveInd, "mevent_num_data")
        Else
            _lcStatusStanDev = 0
            _lcStatusAveInd = 0
            _lcStatusDevFact = 0
            _dataStatusDevFact = 0
            _dataStatusStanDev = 0
            _dataStatusAveInd = 0

            'Format string into xx.x
            TestText = ResolutionFormatter.FormatValueForResolution(CSng(_deviationFactor), _belmemexMlocTypeIDDevFact, _deviationFactorDP, _testFreq, 3)
            ' Deviation factor and average go through ResolutionFormatter with their own
            ' decimal-place settings; the standard deviation is always shown with three decimals.
            TestText1 = Format(_standardDeviation, "0.000")
            TestText2 = ResolutionFormatter.FormatValueForResolution(CSng(_avInductance), _belmemexMlocTypeIDAveInd, _averageDP, _testFreq, 3)

        End If
        lblValStd.Text = TestText1 'assigned std
        lblValDevFact.Text = TestText 'assigned dev
        lblValAverage.Text = TestText2   'assigned avg


        'Let the tester know that it appears that he have Eccen or LIR
        Dim textColor As Color
        ' The highlight colour comes from the first test-text row named 'True', whose
        ' display_color holds comma-separated red, green and blue parts such as "255,200,0"; with
        ' no such row the label keeps its current colour.
        textColor = Nothing
        Dim rows() As DataRow = Nothing
        If Not _refBelmeMexTestTextDS Is Nothing Then
            If DisplayText.ToUpper = "LIR" Or DisplayText.ToUpper = "ECCEN" Then
                rows = _refBelmeMexTestTextDS.Tables(0).Select("text_name='True'")
                If rows.Length > 0 Then
                    Dim colors() As String = rows(0)("display_color").ToString.Split(","c)
                    textColor = Color.FromArgb(colors(0), colors(1), colors(2))
                Else
                    rows = Nothing
                End If
            End If
        End If
        ' LIREccenCheck returns only "", "Eccen" or "LIR", so these case-sensitive checks agree
        ' with the upper-case test above. _LIR and _ECN are set only here and are read through
        ' RICLIR and RICECN.
        If InStr(1, DisplayText, "LIR") > 0 Then
            lblTestError.Visible = True
            lblTestError.Text = MultiLang.Translate("* Possible Low Influence Rotor *")
            If Not rows Is Nothing Then
                lblTestError.BackColor = textColor
            End If
            _LIR = True
        ElseIf InStr(1, DisplayText, "Eccen") > 0 Then
            lblTestError.Visible = True
            lblTestError.Text = MultiLang.Translate("* Possible Eccentricity Or Concentric Wound Motor *")
            If Not rows Is Nothing Then
                lblTestError.BackColor = textColor
            End If
            _ECN = True
        Else
            lblTestError.Visible = False
            _LIR = False
            _ECN = False
        End If
    End Sub

    ''' <summary>
    ''' Returns "LIR", "Eccen" or "" and, through its ByRef arguments, the deviation factor,
    ''' standard deviation and mean of the tested readings. Only rows flagged in _anglesTested up to
    ''' _maxRow are used, and no verdict is given unless more than 8 rows were tested.
    ''' </summary>
    Public Function LIREccenCheck(ByVal TestValues(,) As Single, ByRef DeviationFactor As Single, ByRef StandardDeviation As Double, ByRef MeanFigure As Double) As String

        'This function will recieve as input the three phase test values created for the test in question.  These values will be analysed and a determination will be made
        'as to whether the test was too close together or too far apart (eccen) or if the test should be retaken as a different increment in order to avoid the influnce
        'of secondary effects on the motor (too much iron, too few slots etc...)

        '09-02-09: Added a parameter to return the calculated deviation factor.  This factor is used to calculate the best increment for the user for the next test.

        Dim Row As Long
        Dim PeakToPeakEccenIndex As Double
        Dim PeakToPeakIndex As Double
        Dim AvgRot As Double 'Average Rotor
        Dim Max As Double, Min As Double, AvgMax As Double, AvgMin As Double, AvgPh3 As Double
        Dim SumThreePhases As Double, SumAvgMax As Double, SumAvgMin As Double
        Dim ReturnValue As String
        Dim GCDDegree As Double
        Dim TempCount As Long
        Dim PoleDegree As Integer
        Dim StandardTest As Integer
        Dim StandardTestParity As Integer

        Dim StdDev_Index As Double
        Dim LIREccenRatio As Double
        Dim LIRStdDevIndex As Double

        ReturnValue = ""
        GCDDegree = 1
        LIREccenRatio = 20
        PeakToPeakEccenIndex = 5
        LIRStdDevIndex = 0
        StdDev_Index = 0
        ' With the values set just above, only the two zero thresholds fall back: LIRStdDevIndex
        ' becomes 20 and StdDev_Index 15, while LIREccenRatio stays 20.
        If LIREccenRatio = 0 Then LIREccenRatio = 40
        If PeakToPeakEccenIndex = 0 Then PeakToPeakEccenIndex = 5
        If LIRStdDevIndex = 0 Then LIRStdDevIndex = 20
        If StdDev_Index = 0 Then StdDev_Index = 15

        ' Takes a pole count from nameplate speed and rounds it down to even: 1750 rpm gives
        ' Int(4.11) = 4 and a 90 degree pole pitch, 1200 rpm gives 6 and 60. PoleDegree stays 0
        ' when the speed is 0 or the count rounds to 0.
        If _namePlateRPM > 0 Then
            StandardTest = Int(7200 / _namePlateRPM)
            StandardTestParity = StandardTest Mod 2
            If StandardTestParity = 1 Then
                StandardTest = StandardTest - 1
            End If

            If StandardTest > 0 Then
                PoleDegree = Int(360 / StandardTest)
            End If
        End If

        ' Both start as the phase average of row 0; the loop raises SumThreePhases to the highest
        ' row average and lowers AvgRot to the lowest.
        SumThreePhases = ((TestValues(0, 0) + TestValues(1, 0) + TestValues(2, 0)) / _
                        3)

        AvgRot = ((TestValues(0, 0) + TestValues(1, 0) + TestValues(2, 0)) / _
                        3)

        PeakToPeakIndex = 0
        AvgMax = 0
        AvgMin = 0
        AvgPh3 = 0
        TempCount = 0

        For Row = 0 To _maxRow - 1
            If _anglesTested(Row) Then
                TempCount = TempCount + 1

                ' Max and Min are the largest and smallest of the three phases on this row, and
                ' their difference is added to PeakToPeakIndex, which becomes a per-row average
                ' after the loop.
                Max = TestValues(0, Row)
                Min = TestValues(0, Row)
                If TestValues(1, Row) > Max Then Max = TestValues(1, Row)
                If TestValues(2, Row) > Max Then Max = TestValues(2, Row)
                If TestValues(1, Row) < Min Then Min = TestValues(1, Row)
                If TestValues(2, Row) < Min Then Min = TestValues(2, Row)

                If (TestValues(0, Row) + TestValues(1, Row) + TestValues(2, Row)) / _
                        3 > SumThreePhases Then SumThreePhases = (TestValues(0, Row) + TestValues(1, Row) + TestValues(2, Row)) / _
                        3

                If (TestValues(0, Row) + TestValues(1, Row) + TestValues(2, Row)) / _
                        3 < AvgRot Then AvgRot = (TestValues(0, Row) + TestValues(1, Row) + TestValues(2, Row)) / _
                        3


                PeakToPeakIndex = PeakToPeakIndex + Max - Min
                Dim sumPh1 As Double
                Dim sumPh2 As Double
                Dim sumPh3 As Double
                ' Declared without initializers inside the loop body, these keep their values from
                ' one pass to the next, so they accumulate each phase over the tested rows; giving
                ' them an initial value would reset the sums on every row.
                sumPh1 += TestValues(0, Row)
                sumPh2 += TestValues(1, Row)
                sumPh3 += TestValues(2, Row)
                Dim angle As Single = Row * _defRICIncrement
                ' The remainder drops below the previous one when the angle crosses a pole-pitch
                ' multiple: with a 90 degree pitch and 5 degree steps, 85 is followed by 0 at 90,
                ' and the running phase averages are taken at that point. GCDDegree starts at 1
                ' and angle 0 is excluded, so the first row never triggers.
                If angle Mod PoleDegree < GCDDegree And angle > 0 Then
                    AvgMax = sumPh1 / TempCount
                    AvgMin = sumPh2 / TempCount
                    AvgPh3 = sumPh3 / TempCount

                End If
                GCDDegree = angle Mod PoleDegree
            End If
        Next Row

        PeakToPeakIndex = PeakToPeakIndex / TempCount

        'Decision about Standard Deviation
        SumAvgMax = AvgMax
        ' SumAvgMax ends as the largest of the three snapshot averages; SumAvgMin starts from
        ' AvgMax and is lowered to AvgMin or AvgPh3 when either is smaller.
        SumAvgMin = AvgMax
        If SumAvgMax < AvgMin Then SumAvgMax = AvgMin
        If SumAvgMax < AvgPh3 Then SumAvgMax = AvgPh3
        If SumAvgMin > AvgMin Then SumAvgMin = AvgMin
        If SumAvgMin > AvgPh3 Then SumAvgMin = AvgPh3

        ' MeanFigure and StandardDeviation are read right after this call, so everything below
        ' depends on CalcStdDev setting them from the tested rows.
        ClsCalc.CalcStdDev(TestValues, _anglesTested, MeanFigure, StandardDeviation, 3, _maxRow)

        ' The divisor grows with the mean inductance band and stays 25 from 3500 up, including
        ' 5000 and above. A mean of 320 uses 0.5, so a standard deviation of 2 gives a deviation
        ' factor of 4.
        Dim DeviationFactorValue As Double = 25
        If MeanFigure < 10 Then
            DeviationFactorValue = 0.005
        ElseIf MeanFigure < 50 Then
            DeviationFactorValue = 0.01
        ElseIf MeanFigure < 100 Then
            DeviationFactorValue = 0.05
        ElseIf MeanFigure < 250 Then
            DeviationFactorValue = 0.1
        ElseIf MeanFigure < 500 Then
            DeviationFactorValue = 0.5
        ElseIf MeanFigure < 1000 Then
            DeviationFactorValue = 1
        ElseIf MeanFigure < 1500 Then
            DeviationFactorValue = 2.5
        ElseIf MeanFigure < 2500 Then
            DeviationFactorValue = 5
        ElseIf MeanFigure < 3500 Then
            DeviationFactorValue = 10
        ElseIf MeanFigure < 5000 Then
            DeviationFactorValue = 25
        End If
        DeviationFactor = StandardDeviation / DeviationFactorValue

        ' The checks run in order, so an LIR result overrides Eccen. With an average peak-to-peak
        ' of 10, Eccen is set when the row averages spread by more than 2 or the snapshot averages
        ' by more than 1.5; LIR is set when the overall max minus min over the divisor is under
        ' 20, for example a spread of 8 over 0.5 giving 16.
        If TempCount > 8 Then
            If LIRStdDevIndex / 100 * PeakToPeakIndex < SumThreePhases - AvgRot Then ReturnValue = "Eccen"
            If StdDev_Index / 100 * PeakToPeakIndex < SumAvgMax - SumAvgMin Then ReturnValue = "Eccen"
            If (FindMax() - FindMin()) / DeviationFactorValue < LIREccenRatio Then ReturnValue = "LIR"
        Else
            ReturnValue = ""
        End If

        LIREccenCheck = ReturnValue

    End Function

    ''' <summary>
    ''' Returns True at once after a successful save, so closing a saved form asks nothing. Before
    ''' the first test there is no prompt. Cancel re-enables the test button and returns False,
    ''' which also cancels a close; No goes on without saving, and the next close will ask again.
    ''' After the save step, a running test or powered instrument has its comm port closed, except
    ''' before the first test.
    ''' </summary>
    Private Function SaveTest() As Boolean
        Dim MCEAllowRedo As Integer

        If _isSaved Then
            Return True
        End If

        Try
            If Not _firstTest Then
                Dim answer As DialogResult
                answer = MessageBox.Show(MultiLang.Translate("Do you want to save test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If answer = Windows.Forms.DialogResult.Cancel Then
                    SetTestButtonEnabledState(True)
                    Return False
                End If
                If answer = Windows.Forms.DialogResult.Yes Then
                    ClsUtil.DisableX(Me)
                    SetTestButtonEnabledState(False)
                    DissableMenuBar()

                    ' ClsSaveMCEData receives the readings, tested flags and row count and reads
                    ' the remaining test fields from this form through the parent reference.
                    Dim saveData As New ClsSaveMCEData(References)
                    Me.Cursor = Cursors.WaitCursor

                    saveData.setParentForm = Me
                    Dim saveResult As Boolean = saveData.SaveRICTest(_phaseTestValues, _anglesTested, _maxRow, Me)
                    Me.Cursor = Cursors.Default
                    If saveResult = True Then
                        MessageBox.Show(MultiLang.Translate("Save Completed"), MultiLang.Translate("Save Completed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ClsUtil.EnableX(Me)
                        saveData.createTestMessage(UI.activeSelection.asset.asset_org_site, UI.activeSelection.asset.asset_UUID, _belmemexAssetSectionId, _testTypeId, _assetName)
                        _isSaved = True
                    Else
                        MessageBox.Show(MultiLang.Translate("Test Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ClsUtil.EnableX(Me)
                        Return False
                    End If

                End If
            End If

            If _inTest OrElse _mceOn Then
                ClsUtil.DisableX(Me)
                SetTestButtonEnabledState(False)
                DissableMenuBar()

                'End the Mce test
                If Not _firstTest Then
                    MCEAllowRedo = _mceRunObj.CloseCommport(UI.ActiveSelection.isPractice)
                    _mceOn = False
                End If

                ClsUtil.EnableX(Me)
                EnableMenuBar()
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ClsUtil.EnableX(Me)
            EnableMenuBar()
            SetTestButtonEnabledState(True)
            Debug.DisplayError(ex, "RICTest.SaveTest()")
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Shows the optional reason, then, unless the user cancelled power-on, runs a de-energized
    ''' motor check to return the motor to a known state and marks the instrument off, and finally
    ''' re-enables the close box, test button and menus.
    ''' </summary>
    Private Sub TestStartError(Optional ByVal msgCaption As String = Nothing, Optional ByVal PowerOnCancelledByUser As Boolean = False)

        If Not msgCaption Is Nothing Then
            MessageBox.Show(msgCaption, MultiLang.Translate("Test Cancelled"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        ' Return the motor to a known state (De-energized Motor Check, no message)

        If Not PowerOnCancelledByUser Then
            _mceRunObj.DeEnergizedCheck(1, AssemblyLocation, 1, 0, "De-Energized Motor Check", UI.ActiveSelection.isPractice, True)
            _mceOn = False
        End If

        ClsUtil.EnableX(Me)
        SetTestButtonEnabledState(True)

        ClsUtil.EnableX(Me)
        EnableMenuBar()
    End Sub

#End Region

#Region "Frequent Calculations"

    ''' <summary>
    ''' Starts from phase 0 of row 0 whether or not that row was tested, then takes the largest of
    ''' the three phases over the tested rows; FindMin below mirrors it. LIREccenCheck uses the pair
    ''' as the overall spread.
    ''' </summary>
    Private Function FindMax() As Single
        Dim cntr As Integer
        Dim PhaseCnt As Integer
        Dim Max As Single

        Max = _phaseTestValues(0, 0)
        For cntr = 0 To _maxRow - 1
            If _anglesTested(cntr) Then
                For PhaseCnt = 0 To 3 - 1
                    If Max < _phaseTestValues(PhaseCnt, cntr) Then Max = _phaseTestValues(PhaseCnt, cntr)
                Next
            End If
        Next

        FindMax = Max
    End Function
    Private Function FindMin() As Single
        Dim cntr As Integer
        Dim PhaseCnt As Integer
        Dim Min As Single

        Min = _phaseTestValues(0, 0)
        For cntr = 0 To _maxRow - 1
            If _anglesTested(cntr) Then
                For PhaseCnt = 0 To 3 - 1
                    If Min > _phaseTestValues(PhaseCnt, cntr) Then Min = _phaseTestValues(PhaseCnt, cntr)
                Next
            End If
        Next

        FindMin = Min
    End Function
    ''' <summary>
    ''' With a 5 degree increment the full circle is Int(360 / 5) = 72 steps. If the current row is
    ''' below that, the user may extend the test to 360 degrees; otherwise the test ends.
    ''' </summary>
    Private Sub EndTest()
        Dim max As Integer = Int(360 / _defRICIncrement)
        If _testRow < max Then
            Dim response As DialogResult
            Dim NewRIC As Integer = 360

            response = MessageBox.Show(Me, MultiLang.TranslateFormat("End of recommended test.{0}{1}Do you want to continue to {2} degrees?", ControlChars.Cr, ControlChars.Lf, NewRIC), MultiLang.Translate("Rotor Influence Check"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If response = Windows.Forms.DialogResult.Yes Then

                ' I cannot use anything in its current state
                ' so it needs to be saved locally and reloaded.
                Dim pvBackup(3, _maxRow - 1) As Single
                ' The backups copy the tested flags and all four phase slots, because
                ' FillOutDataGrid re-dimensions the arrays without keeping their contents. The
                ' increment is unchanged, so each old row keeps its angle and can be copied back
                ' by index.
                Dim atBackup(_maxRow - 1) As Boolean
                Dim rowCntr As Integer
                Dim phaseCntr As Integer
                Dim oldMaxRow As Integer = _maxRow

                For rowCntr = 0 To oldMaxRow - 1
                    atBackup(rowCntr) = _anglesTested(rowCntr)
                    For phaseCntr = 0 To 3
                        pvBackup(phaseCntr, rowCntr) = _phaseTestValues(phaseCntr, rowCntr)
                    Next
                Next

                _RIC = NewRIC
                FillOutDataGrid()

                For rowCntr = 0 To oldMaxRow - 1
                    _anglesTested(rowCntr) = atBackup(rowCntr)
                    For phaseCntr = 0 To 3
                        _phaseTestValues(phaseCntr, rowCntr) = pvBackup(phaseCntr, rowCntr)
                    Next
                Next

                ' For a 90 degree span at 5 degrees, _maxRow was 19 and _testRow 18; after the
                ' rebuild to 73 rows, 73 - 18 - 1 = 54 points are added and testing resumes at row
                ' 19.
                AddAdditionlTestPoints(_maxRow - _testRow - 1)
                _testRow = _testRow + 1
                HighLightRow()

            Else    ' No, so end the test
                If UI.ActiveSelection.isPractice Then
                    chkTestAndContinue.Checked = False
                End If
            End If  ' User chose not to start additional tests
        Else    ' End of standard test
            If UI.ActiveSelection.isPractice Then
                chkTestAndContinue.Checked = False
            End If
            MessageBox.Show(MultiLang.Translate("End of test."), MultiLang.Translate("Rotor Influence Check"), MessageBoxButtons.OK)
            ClsUtil.EnableX(Me)
        End If

    End Sub
    ''' <summary>
    ''' Disabling the two menus also blocks the Exit and Compose handlers, which check Enabled, and
    ''' UI.TestInProgress changes the window buttons while a test runs.
    ''' </summary>
    Private Sub DissableMenuBar()
        _fileMenu.Enabled = False
        _viewMenu.Enabled = False
        ' Change appearance of maximize, minimize and close
        UI.TestInProgress()
    End Sub
    Private Sub EnableMenuBar()
        _fileMenu.Enabled = True
        _viewMenu.Enabled = True
        If Not _firstTest Then
            ' The special save item appears only after a test has been run.
            _saveMenu.Visible = True
        End If
        UI.TestEnded()
    End Sub
    ''' <summary>
    ''' Phase slots map to their own limits: slot 0 against the 1-2 limit, 1 against 1-3 and 2
    ''' against 2-3, each only when that limit was loaded.
    ''' </summary>
    Private Function DoesRowContainOutOfRange(ByVal row As Integer) As Boolean
        Dim Overrange As Boolean = False

        If _overExistsInd12 Then
            If _phaseTestValues(0, row) >= _overRangePlotValueInd12 Then Overrange = True
        End If
        If _overExistsInd13 Then
            If _phaseTestValues(1, row) >= _overRangePlotValueInd13 Then Overrange = True
        End If
        If _overExistsInd23 Then
            If _phaseTestValues(2, row) >= _overRangePlotValueInd23 Then Overrange = True
        End If

        Return Overrange
    End Function
    ''' <summary>
    ''' Unlike DoesRowContainOutOfRange, every phase of every tested row is compared with each
    ''' loaded limit, so a reading at or above the lowest loaded plot value counts as overrange.
    ''' </summary>
    Private Function DoesTestContainOutOfRange() As Boolean  'Checks to see if an overrange value was recordded in a test
        Dim i As Integer
        Dim Overrange As Boolean = False
        Dim phase As Integer
        For i = 0 To _maxRow - 1
            If _anglesTested(i) Then
                For phase = 0 To 2
                    If _overExistsInd12 Then
                        If _phaseTestValues(phase, i) >= _overRangePlotValueInd12 Then Overrange = True
                    End If
                    If _overExistsInd13 Then
                        If _phaseTestValues(phase, i) >= _overRangePlotValueInd13 Then Overrange = True
                    End If
                    If _overExistsInd23 Then
                        If _phaseTestValues(phase, i) >= _overRangePlotValueInd23 Then Overrange = True
                    End If
                Next
            End If
        Next

        DoesTestContainOutOfRange = Overrange
    End Function

    ''' <summary>
    ''' Takes the plot_value of the first matching row; with no rows the flag is cleared and
    ''' overRangeVal keeps its previous value.
    ''' </summary>
    Private Sub getOverangeValFromDataRows(ByVal rows() As DataRow, ByRef overRangeVal As Single, ByRef overRangeExists As Boolean)
        If rows.Length > 0 Then
            overRangeExists = True
            overRangeVal = rows(0)("plot_value")
        Else
            overRangeExists = False
        End If

    End Sub

#End Region

#Region "Manage RIC gui controls"
    ''' <summary>
    ''' The scale index picks the zoom level, and the slider scrolls the zoomed X range; the
    ''' inductance and imbalance charts each have their own pair.
    ''' </summary>
    Private Sub cboScaleInductance_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScaleInductance.SelectedIndexChanged
        _charting.chartzoom(ChartInductance.ChartArea.AxisX, ChartInductance.ChartGroups(_chGroup_Prm), cboScaleInductance.SelectedIndex, GraphSliderInductance)
    End Sub
    Private Sub GraphSliderInductance_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphSliderInductance.ValueChanged
        _charting.SliderScroll(ChartInductance.ChartArea.AxisX, ChartInductance.ChartGroups(_chGroup_Prm), GraphSliderInductance)
    End Sub
    Private Sub GraphSliderImbalance_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphSliderImbalance.ValueChanged
        _charting.SliderScroll(ChartImbalance.ChartArea.AxisX, ChartImbalance.ChartGroups(_chGroup_Prm), GraphSliderImbalance)
    End Sub

    Private Sub cboScaleImbalance_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScaleImbalance.SelectedIndexChanged
        _charting.chartzoom(ChartImbalance.ChartArea.AxisX, ChartImbalance.ChartGroups(_chGroup_Prm), cboScaleImbalance.SelectedIndex, GraphSliderImbalance)
    End Sub

#End Region

    ''' <summary>
    ''' Setting Handled discards any key that TextBox_ComboBox_NumbersOnly rejects for this box,
    ''' with 2 decimal places allowed.
    ''' </summary>
    Private Sub cboValIncr_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboValIncr.KeyPress
        Dim decPlaces As Integer = 2
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, decPlaces)
    End Sub

    ''' <summary>
    ''' Leaving the box applies the same parse and range rules as Enter, restoring the last good
    ''' increment on bad input, and any accepted change rebuilds the grid and clears the readings.
    ''' </summary>
    Private Sub cboValIncr_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboValIncr.LostFocus
        Dim curIncr As Single
        Try
            curIncr = CSng(cboValIncr.Text)
        Catch ex As System.Exception
            MessageBox.Show(MultiLang.Translate("Please enter a valid number."), MultiLang.Translate("RIC Test"), MessageBoxButtons.OK)
            cboValIncr.Text = Format(_deg, "#0.00")
            Exit Sub
        End Try

        If curIncr <= 0 Or curIncr >= _RIC Then
            MessageBox.Show(MultiLang.TranslateFormat("Increment must be less than {0} degrees", _RIC), MultiLang.Translate("RIC Test"), MessageBoxButtons.OK)
            cboValIncr.Text = Format(_deg, "#0.00")
            Exit Sub
        End If
        If _deg <> curIncr Then
            _deg = curIncr
            _deg = Format(_deg, "#0.00")
            _defRICIncrement = Format(_deg, "#0.00")
            FillOutDataGrid()
            lblValIncr.Text = Format(_deg, "#0.00")
        End If

    End Sub

    Private Sub RICTest_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Pending window messages are processed before the focus moves to the test button, so
        ' Enter starts a test as soon as the form appears.
        System.Windows.Forms.Application.DoEvents()
        Me.ActiveControl = ButtonTest
        ButtonTest.Focus()
    End Sub

    Private Sub cboxFrequency_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxFrequency.SelectionChangeCommitted
        Dim rows() As DataRow
        _testFreq = cboxFrequency.SelectedItem

        'Get overrange when related information is changed
        rows = GetOverrangeRows(1, GetBelmemexTechTypeId.CurrentTester, 38, _testFreq, "U")
        ' The selected frequency becomes the reference value for the three upper limits stored in
        ' _overRangePlotValueInd12, _Ind13 and _Ind23; they are used by DoesRowContainOutOfRange
        ' and DoesTestContainOutOfRange and stay unloaded until the user changes the frequency.
        getOverangeValFromDataRows(rows, _overRangePlotValueInd12, _overExistsInd12)

        rows = GetOverrangeRows(1, GetBelmemexTechTypeId.CurrentTester, 119, _testFreq, "U")
        getOverangeValFromDataRows(rows, _overRangePlotValueInd13, _overExistsInd13)

        rows = GetOverrangeRows(1, GetBelmemexTechTypeId.CurrentTester, 120, _testFreq, "U")
        getOverangeValFromDataRows(rows, _overRangePlotValueInd23, _overExistsInd23)

    End Sub

    Private Sub RICTest_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Powers the instrument down when closing goes ahead; the status is not checked.
        If e.Cancel Then Exit Sub
        Dim status As Integer = _mceRunObj.MCEPowerDown(AssemblyLocation, UI.ActiveSelection.isPractice)
    End Sub

End Class ' RICTest
End Namespace
