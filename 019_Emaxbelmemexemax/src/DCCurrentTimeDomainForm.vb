' Displays a DC current time-domain chart for a rotor-evaluation test held in ActiveTestData,
' along with a legend, a one-cell RMS grid and a zoom and scroll slider. The constructor only
' wires up references. FormInitialize must then run once to compute the time domain, draw the
' chart, cache the first series of the primary chart group and of the legend, fill the zoom combo
' and register chart information. DisplayChanged later redraws from the same test data, re-caches
' the series references and re-applies checkbox visibility. The scroll and zoom handlers do
' nothing until isFormInitialize is True, and the context menu switches between the full view and
' a graph-only view by hiding the bottom panel.
Imports belmemexControls
Imports System.Windows.Forms.ContextMenuStrip
Imports System.Windows.Forms.Form
Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports BelmemexVb.BelmemexTypes
Imports belmemex.util

Public Class DCCurrentTimeDomainForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData, ZenroLin.Simplified.IFormStackable
    Private rotEval As calculations.RotEval
    ''' <summary>
    ''' Set only near the end of FormInitialize, after the combo and slider are set up, so that
    ''' set-up does not trigger the scroll and zoom handlers.
    ''' </summary>
    Public isFormInitialize As Boolean
    Private _refs As ReferenceObjects
    Private _dcGraphs As DCGraphs
    ''' <summary>
    ''' Report is only stored through setReportRef; _chartingRef is the late-bound "Charting"
    ''' component that receives every slider, zoom and chart-info call.
    ''' </summary>
    Private Report, _chartingRef As Object
#Region "Chart Series Data Graph"
    Friend assemblyLocation As String

    ''' <summary>
    ''' Cached from the primary chart group and the legend; replaced on every redraw, so series
    ''' visibility must be re-applied after each one.
    ''' </summary>
    Private cLineChart_I1 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_I1 As C1.Win.C1Chart.ChartDataSeries

#End Region
#Region "Property Set/Get"
    Private ReadOnly Property UI As Object
        Get
            Return _refs.UI
        End Get
    End Property
    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property
    Public Sub setpdoRef(ByRef pdo As Object)
    End Sub
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            Report = value
        End Set
    End Property
    Public Property ActiveTestData As ZenroLin.belmemex.emax.ActiveTestData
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

#End Region
#Region " User Defined Methods "
    ''' <summary>
    ''' Stores the references and test data, then fetches the Charting component; nothing is
    ''' calculated or drawn until FormInitialize runs.
    ''' </summary>
    Sub New(ByRef testData As ZenroLin.belmemex.emax.ActiveTestData, ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs
        atd = testData

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _dcGraphs = New DCGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")

    End Sub
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Child forms are released only when the shared CloseAll flag is set.
        If atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' Records this form's hash code and group name as the UI's current selection.
        UI.openFormData.selectedForm = Me.GetHashCode()
        UI.activeFormSelectionGroup = Emax.name
    End Sub
    Public Sub CorrectDisplayUpdated()
        ' Re-runs the rotor-evaluation display update through DisplayUpdater, then marks the test
        ' data unsaved because the shown results may have changed.
        DisplayUpdater.UpdateRotEval(atd, isFormInitialize, 2)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub
    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A checked menu item means that form is already open, so the click closes it; otherwise
        ' the name is resolved to a call name and a new form is created, shown and the UI
        ' refreshed.
        If sender.checked Then
            Dim ds As Object = FormControlSharedMethods.GetFormObjectFromFormList(sender.Text, atd)
            If Not ds Is Nothing Then ds.Close()
        Else
            Dim call_name As String = FormControlSharedMethods.GetNameFromXML(sender.text, atd)
            Dim f As Object = FormInitializer.InitForm(atd, call_name)
            If Not f Is Nothing Then
                f.show()
                UI.refresh()
            End If
        End If
    End Sub
    Public Overrides Sub MenuShowAll()
        ' Returns early when already in this mode, so the height is never grown twice. Adding or
        ' removing the panel height keeps the chart area the same size: a 400-high form with a
        ' 120-high panel becomes 520, and graph-only takes it back to 400.
        If ctxtMenuShowAll.Checked Then Return
        PanelBottom.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Width = Width
        Height = Height + PanelBottom.Height
    End Sub
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked Then Return
        PanelBottom.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Width = Width
        Height = Height - PanelBottom.Height

    End Sub
    Public Sub showForm() Implements Simplified.IFormStackable.show
        MyBase.Show()
    End Sub
    Public Function FormInitialize() As Boolean
        Try

            'INITIALIZE SPREADSHEET
            Spreads.defaultGridSetup(gridRMS, FarPoint.Win.Spread.OperationMode.ReadOnly)
            ' Re-fetches the Charting reference from the UI, replacing the one taken in the
            ' constructor.
            _chartingRef = UI.getComponentRef("Charting")

            'EVALUATE TIME DOMAIN
            rotEval = New calculations.RotEval(ReferenceObjects.CreateReferenceObject(UI), atd)
            Const DATA_COUNT As Short = 2
            ' If the time-domain calculation fails, returns False before anything is drawn and
            ' before isFormInitialize is set.
            If Not rotEval.CalcTimeDomain(DATA_COUNT) Then Return False 'this populates the Rot array

            _dcGraphs.CurrentTimeDomain(chart, ChartLegend, atd)

            ' The results must be copied into TD before InitGridSpectrum reads RMS1 from there.
            GetResultsArrayData()
            InitGridSpectrum()

            'Current - Initialize Series Data
            Dim seriesCollection = chart.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
            cLineChart_I1 = seriesCollection(0)
            Dim seriesCollection_legend = Me.ChartLegend.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = seriesCollection_legend(0)

            ' Index 0 is "Full" and indexes 1 to 8 hold factors 2 to 256; Str pads positive
            ' numbers with a leading space. Index 7 is the factor 128. Because isFormInitialize is
            ' still False, the change handler skips the zoom, so SetSlider applies it directly.
            cboScale.Items.Add("Full")
            For j As Integer = 1 To 8
                cboScale.Items.Add("X " & Str(2 ^ j))
            Next
            cboScale.SelectedIndex = 7
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            ' Fires chkI1_CheckChanged when the state changes, which depends on the series fields
            ' assigned just above.
            chkI1.Checked = True
            Me.lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.RotEval.ProbeSetting))

            'CHART INFORMATION 
            atd.RotEval.TD.dsChartXML = New DataSet("CurrentTimeDomain")
            ' The chart-info dataset is created once here; DisplayChanged only edits it
            ' afterwards.
            _chartingRef.CreateChartDataSet(atd.RotEval.TD.dsChartXML)
            AddChartInfo()

            isFormInitialize = True
            MultiLang.TranslateSpreadSheet(gridRMS)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            FormId = atd.RotEval.TD.FormID(atd.com.m_TestTypeId)
            ' The form opens in graph-only mode, shrinking by the bottom panel's height.
            MenuShowGraphOnly()
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Redraws from the current test data without recalculating the time domain, using the dataset
    ''' and series set up by FormInitialize.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            GetResultsArrayData()
            InitGridSpectrum()

            _dcGraphs.CurrentTimeDomain(chart, ChartLegend, atd)

            'Current- Initialize Series Data
            Dim seriesCollection = chart.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
            cLineChart_I1 = seriesCollection(0)
            Dim seriesCollection_legend = Me.ChartLegend.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = seriesCollection_legend(0)

            setLinesToShow()
            ' isFormInitialize is already True here, so a change of index also fires
            ' CboScale_SelectedIndexChanged, which zooms and stores ScaleIndex; SetSlider runs
            ' either way.
            cboScale.SelectedIndex = 7
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
            Me.lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.RotEval.ProbeSetting))
            _chartingRef.EditChartInfo(atd.RotEval.TD.dsChartXML, "", lblValProbeSetting.Text, "", True)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
#Region " Chart Information "

    Private Sub setLinesToShow()


        ' ChgSeriesStatus applies the checkbox's current state to the newly cached series; the
        ' second call gives the same result as the first.
        Dim arrLineCheckBoxes() As CheckBox = {chkI1}
        Dim i As Int16
        For i = 0 To CShort(arrLineCheckBoxes.GetUpperBound(0))
            ChgSeriesStatus(arrLineCheckBoxes(i))
            ChgSeriesStatus(arrLineCheckBoxes(i))
        Next

    End Sub

    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.RotEval.TD.dsChartXML, "", lblValProbeSetting.Text, "", True)
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub UpdateGraphInfo()
        'To update values in the dsChartXML to reflect changes in screen
        Try
            Dim table As DataTable = atd.RotEval.TD.dsChartXML.Tables("GraphInfo")

            ' "Full" at index 0 is stored as an empty string, and any other index stores the combo
            ' text. Exceptions, such as a missing GraphInfo table or row, are ignored.
            If Me.cboScale.SelectedIndex = 0 Then
                table.Rows(0)("Scale") = ""
            Else
                table.Rows(0)("Scale") = Me.cboScale.SelectedItem
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region
    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If Not isFormInitialize Then Exit Sub
        _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), ScrollHChart)
    End Sub
    Private Sub CboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged

        If Not isFormInitialize Then Exit Sub
        _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
        ' Keeps the chosen zoom index in TD alongside the chart data.
        atd.RotEval.TD.ScaleIndex = sender.SelectedIndex

    End Sub
    Private Sub chkI1_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI1.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        Dim showL = c.Checked
        ' A series is hidden unless its box is checked, and its legend entry follows the same
        ' flag; boxes with names other than chkI1 change nothing.
        Dim ss As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hidden
        If showL Then ss = C1.Win.C1Chart.SeriesDisplayEnum.Show
        Select Case c.Name
            Case "chkI1"
                cLineChart_I1.Display = ss
                cLinelegend_I1.LegendEntry = showL
        End Select
    End Sub
    Private Sub GetResultsArrayData()
        'get array data from atdCom.vType

        atd.RotEval.TD.CurrentTotRMS1_TimeDomain = atd.com.vType.CurrentTotRMS1_32
        atd.RotEval.TD.CurrentTotRMSAvg_TimeDomain = atd.com.vType.CurrentTotRMSavg_44
        atd.RotEval.TD.CurrentTotRMSImbal_TimeDomain = atd.com.vType.CurrentTotRMSImbal_106

    End Sub
    Private Sub InitGridSpectrum()
        Dim mySheet As FarPoint.Win.Spread.SheetView
        mySheet = gridRMS.ActiveSheet
        ' "#.00" gives two decimals with no forced leading zero: 3.456 becomes "3.46" and 0.5
        ' becomes ".50".
        mySheet.Cells(1, 1).Text = Format(atd.RotEval.TD.CurrentTotRMS1_TimeDomain, "#.00")

    End Sub
    Public Sub AddContextMenus()
        Try
            Me.ctxtMenuShowGraphOnly.Text = "Show Graph Only"
            Me.ctxtMenuShowGraphOnly.Checked = False
            Me.ctxtMenuShowAll.Text = "Show All"
            Me.ctxtMenuShowAll.Checked = True
            ' The menu starts with Show All checked, which matches a visible bottom panel, and
            ' replaces the form's ContextMenu.
            Me.showGraphMenu = New ContextMenu
            Me.showGraphMenu.MenuItems.Add(Me.ctxtMenuShowGraphOnly)
            Me.showGraphMenu.MenuItems.Add(Me.ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu

        Catch ex As Exception
            Throw ex

        End Try
    End Sub
    Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub
    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub
    Private Sub chart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub
    Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub
    Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove
        ' A drag starts only with the left button, and then only if Ctrl is held anywhere or the
        ' pointer is over the plot area; Or evaluates both sides. The form ID is passed twice,
        ' followed by the current zoom index.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return
        If (Control.ModifierKeys = Keys.Control) Or
            chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.PlotArea Then
            FormControlSharedMethods.PerformChartDoDragDrop(atd,
                                                                chart,
                                                                atd.RotEval.TD.FormID(atd.com.m_TestTypeId),
                                                                atd.RotEval.TD.FormID(atd.com.m_TestTypeId),
                                                                cboScale.SelectedIndex, Me)
        End If

    End Sub
#End Region

    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        ' Wraps the test data for saving and returns True after SaveTest.
        Dim saveData As New SaveRotorEvaluationData(atd)
        SaveTest(saveData)
        Return True
    End Function


    Public Sub CloseFormStackable() Implements Simplified.IFormStackable.CloseFormStackable
        Close()
    End Sub

    Public Shadows Sub Show()
        MyBase.Show()
    End Sub
End Class
