Partial Class FormVCFFT
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    Private menuBar As New System.Windows.Forms.MenuStrip()
    Private LastWindowState As System.Windows.Forms.FormWindowState = System.Windows.Forms.FormWindowState.Minimized

    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs
        InitializeComponent()
        ' A click on the chart puts the cursor there, a drag moves it (ClsFormControlUtil).
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
        AddHandler chart.MouseMove, AddressOf chart_MouseMove
        _powerGraphs = New PowerGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents PanelNP As System.Windows.Forms.Panel
    Friend WithEvents PanelChart As System.Windows.Forms.Panel
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents PanelScroll As System.Windows.Forms.Panel
    Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents grpFunctions As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAddTables As System.Windows.Forms.Button
    Friend WithEvents cmdClearLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearTables As System.Windows.Forms.Button
    Friend WithEvents lblTolerance As System.Windows.Forms.Label
    Friend WithEvents cmdFindPeak As System.Windows.Forms.Button
    Friend WithEvents cmdRight As System.Windows.Forms.Button
    Friend WithEvents cmdLeft As System.Windows.Forms.Button
    Friend WithEvents cmdTogglePhase3On As System.Windows.Forms.Button
    Friend WithEvents cmdTogglePhase2On As System.Windows.Forms.Button
    Friend WithEvents cmdTogglePhase1On As System.Windows.Forms.Button
    Friend WithEvents cmdToggleVVOn As System.Windows.Forms.Button
    Friend WithEvents cmdToggleVOn As System.Windows.Forms.Button
    Friend WithEvents cmdToggleIOn As System.Windows.Forms.Button
    Friend WithEvents cmdTogglePhase3Off As System.Windows.Forms.Button
    Friend WithEvents cmdTogglePhase2Off As System.Windows.Forms.Button
    Friend WithEvents cmdTogglePhase1Off As System.Windows.Forms.Button
    Friend WithEvents cmdToggleVVOff As System.Windows.Forms.Button
    Friend WithEvents cmdToggleVOff As System.Windows.Forms.Button
    Friend WithEvents cmdToggleIOff As System.Windows.Forms.Button
    Friend WithEvents fraPhase3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkV13 As System.Windows.Forms.CheckBox
    Friend WithEvents chkV3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkI3 As System.Windows.Forms.CheckBox
    Friend WithEvents fraPhase2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkV23 As System.Windows.Forms.CheckBox
    Friend WithEvents chkV2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkI2 As System.Windows.Forms.CheckBox
    Friend WithEvents fraPhase1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkV1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkI1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkV12 As System.Windows.Forms.CheckBox
    Friend WithEvents optDB As System.Windows.Forms.RadioButton
    Friend WithEvents optLinear As System.Windows.Forms.RadioButton
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents cboTol As System.Windows.Forms.ComboBox
    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents PanelChartlegend As System.Windows.Forms.Panel
    Friend WithEvents chkVerticle As System.Windows.Forms.CheckBox
End Class
