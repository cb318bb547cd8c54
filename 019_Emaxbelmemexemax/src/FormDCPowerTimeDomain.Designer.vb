<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDCPowerTimeDomain
    Inherits ClsFormControlUtil

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents PanelTop As System.Windows.Forms.Panel
    Public WithEvents PanelRight As System.Windows.Forms.Panel
    Public WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents ConditionCodeControl1 As healthLevelControl
    Friend WithEvents PanelChart As System.Windows.Forms.Panel
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelSelectLine As System.Windows.Forms.Panel
    Friend WithEvents cmdTogglePhase2On As System.Windows.Forms.Button
    Friend WithEvents cmdTogglePhase1On As System.Windows.Forms.Button
    Friend WithEvents cmdToggleVOn As System.Windows.Forms.Button
    Friend WithEvents cmdToggleIOn As System.Windows.Forms.Button
    Friend WithEvents cmdTogglePhase2Off As System.Windows.Forms.Button
    Friend WithEvents cmdTogglePhase1Off As System.Windows.Forms.Button
    Friend WithEvents cmdToggleVOff As System.Windows.Forms.Button
    Friend WithEvents cmdToggleIOff As System.Windows.Forms.Button
    Friend WithEvents fraPhase2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkI2 As System.Windows.Forms.CheckBox
    Friend WithEvents fraPhase1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkV1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkI1 As System.Windows.Forms.CheckBox
    Friend WithEvents gridRMSData As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridRMSData_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label
    Friend WithEvents PanelChartTools As System.Windows.Forms.Panel
    Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents PanelChartlegend As System.Windows.Forms.Panel
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDCPowerTimeDomain))
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelTop = New System.Windows.Forms.Panel
        Me.ConditionCodeControl1 = New healthLevelControl
        Me.lblValProbeSetting = New System.Windows.Forms.Label
        Me.lblProbeSetting = New System.Windows.Forms.Label
        Me.PanelRight = New System.Windows.Forms.Panel
        Me.PanelNamePlate = New System.Windows.Forms.Panel
        Me.PanelChartlegend = New System.Windows.Forms.Panel
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.PanelSelectLine = New System.Windows.Forms.Panel
        Me.cmdTogglePhase2On = New System.Windows.Forms.Button
        Me.cmdTogglePhase1On = New System.Windows.Forms.Button
        Me.cmdToggleVOn = New System.Windows.Forms.Button
        Me.cmdToggleIOn = New System.Windows.Forms.Button
        Me.cmdTogglePhase2Off = New System.Windows.Forms.Button
        Me.cmdTogglePhase1Off = New System.Windows.Forms.Button
        Me.cmdToggleVOff = New System.Windows.Forms.Button
        Me.cmdToggleIOff = New System.Windows.Forms.Button
        Me.fraPhase2 = New System.Windows.Forms.GroupBox
        Me.chkI2 = New System.Windows.Forms.CheckBox
        Me.fraPhase1 = New System.Windows.Forms.GroupBox
        Me.chkV1 = New System.Windows.Forms.CheckBox
        Me.chkI1 = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.gridRMSData = New FarPoint.Win.Spread.FpSpread
        Me.gridRMSData_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.PanelChart = New System.Windows.Forms.Panel
        Me.chart = New C1.Win.C1Chart.C1Chart
        Me.PanelChartTools = New System.Windows.Forms.Panel
        Me.ScrollHChart = New System.Windows.Forms.HScrollBar
        Me.cboScale = New System.Windows.Forms.ComboBox
        Me.PanelTop.SuspendLayout()
        Me.PanelRight.SuspendLayout()
        Me.PanelChartlegend.SuspendLayout()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBottom.SuspendLayout()
        Me.PanelSelectLine.SuspendLayout()
        Me.fraPhase2.SuspendLayout()
        Me.fraPhase1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.gridRMSData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridRMSData_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChart.SuspendLayout()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChartTools.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "icon-checkmark.png")
        Me.ImageList1.Images.SetKeyName(1, "icon-x.png")
        '
        'PanelTop
        '
        Me.PanelTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelTop.Controls.Add(Me.ConditionCodeControl1)
        Me.PanelTop.Controls.Add(Me.lblValProbeSetting)
        Me.PanelTop.Controls.Add(Me.lblProbeSetting)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(553, 50)
        Me.PanelTop.TabIndex = 88
        '
        'ConditionCodeControl1
        '
        Me.ConditionCodeControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConditionCodeControl1.AssetDS = Nothing
        Me.ConditionCodeControl1.Location = New System.Drawing.Point(378, 0)
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.References = Nothing
        Me.ConditionCodeControl1.SelectedAsset = Nothing
        Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
        Me.ConditionCodeControl1.HealthName = Nothing
        Me.ConditionCodeControl1.HealthLevelID = 0
        Me.ConditionCodeControl1.Size = New System.Drawing.Size(168, 35)
        Me.ConditionCodeControl1.TabIndex = 147
        '
        'lblValProbeSetting
        '
        Me.lblValProbeSetting.BackColor = System.Drawing.SystemColors.Control
        Me.lblValProbeSetting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblValProbeSetting.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValProbeSetting.Location = New System.Drawing.Point(11, 24)
        Me.lblValProbeSetting.Name = "lblValProbeSetting"
        Me.lblValProbeSetting.Size = New System.Drawing.Size(150, 16)
        Me.lblValProbeSetting.TabIndex = 146
        Me.lblValProbeSetting.Text = "0-30 (LemFlex)"
        Me.lblValProbeSetting.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProbeSetting
        '
        Me.lblProbeSetting.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProbeSetting.Location = New System.Drawing.Point(12, 6)
        Me.lblProbeSetting.Name = "lblProbeSetting"
        Me.lblProbeSetting.Size = New System.Drawing.Size(88, 16)
        Me.lblProbeSetting.TabIndex = 145
        Me.lblProbeSetting.Text = "Probe Setting"
        Me.lblProbeSetting.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelRight
        '
        Me.PanelRight.AutoScroll = True
        Me.PanelRight.BackColor = System.Drawing.Color.White
        Me.PanelRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelRight.Controls.Add(Me.PanelNamePlate)
        Me.PanelRight.Controls.Add(Me.PanelChartlegend)
        Me.PanelRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelRight.Location = New System.Drawing.Point(553, 0)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelRight.Size = New System.Drawing.Size(250, 491)
        Me.PanelRight.TabIndex = 90
        '
        'PanelNamePlate
        '
        Me.PanelNamePlate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNamePlate.Location = New System.Drawing.Point(5, 133)
        Me.PanelNamePlate.Name = "PanelNamePlate"
        Me.PanelNamePlate.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelNamePlate.Size = New System.Drawing.Size(238, 351)
        Me.PanelNamePlate.TabIndex = 34
        '
        'PanelChartlegend
        '
        Me.PanelChartlegend.BackColor = System.Drawing.Color.White
        Me.PanelChartlegend.Controls.Add(Me.ChartLegend)
        Me.PanelChartlegend.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelChartlegend.Location = New System.Drawing.Point(5, 5)
        Me.PanelChartlegend.Name = "PanelChartlegend"
        Me.PanelChartlegend.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelChartlegend.Size = New System.Drawing.Size(238, 128)
        Me.PanelChartlegend.TabIndex = 35
        '
        'ChartLegend
        '
        Me.ChartLegend.BackColor = System.Drawing.Color.White
        Me.ChartLegend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChartLegend.Location = New System.Drawing.Point(5, 5)
        Me.ChartLegend.Name = "ChartLegend"
        Me.ChartLegend.Padding = New System.Windows.Forms.Padding(5)
        Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
        Me.ChartLegend.Size = New System.Drawing.Size(228, 118)
        Me.ChartLegend.TabIndex = 119
        '
        'PanelBottom
        '
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.PanelSelectLine)
        Me.PanelBottom.Controls.Add(Me.Panel1)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 347)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.PanelBottom.Size = New System.Drawing.Size(553, 144)
        Me.PanelBottom.TabIndex = 91
        '
        'PanelSelectLine
        '
        Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase2On)
        Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase1On)
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleVOn)
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleIOn)
        Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase2Off)
        Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase1Off)
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleVOff)
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleIOff)
        Me.PanelSelectLine.Controls.Add(Me.fraPhase2)
        Me.PanelSelectLine.Controls.Add(Me.fraPhase1)
        Me.PanelSelectLine.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelSelectLine.Location = New System.Drawing.Point(327, 0)
        Me.PanelSelectLine.Name = "PanelSelectLine"
        Me.PanelSelectLine.Size = New System.Drawing.Size(294, 142)
        Me.PanelSelectLine.TabIndex = 44
        '
        'cmdTogglePhase2On
        '
        Me.cmdTogglePhase2On.ImageKey = "icon-checkmark.png"
        Me.cmdTogglePhase2On.ImageList = Me.ImageList1
        Me.cmdTogglePhase2On.Location = New System.Drawing.Point(113, 98)
        Me.cmdTogglePhase2On.Name = "cmdTogglePhase2On"
        Me.cmdTogglePhase2On.Size = New System.Drawing.Size(30, 30)
        Me.cmdTogglePhase2On.TabIndex = 59
        '
        'cmdTogglePhase1On
        '
        Me.cmdTogglePhase1On.ImageKey = "icon-checkmark.png"
        Me.cmdTogglePhase1On.ImageList = Me.ImageList1
        Me.cmdTogglePhase1On.Location = New System.Drawing.Point(41, 98)
        Me.cmdTogglePhase1On.Name = "cmdTogglePhase1On"
        Me.cmdTogglePhase1On.Size = New System.Drawing.Size(30, 30)
        Me.cmdTogglePhase1On.TabIndex = 58
        '
        'cmdToggleVOn
        '
        Me.cmdToggleVOn.ImageKey = "icon-checkmark.png"
        Me.cmdToggleVOn.ImageList = Me.ImageList1
        Me.cmdToggleVOn.Location = New System.Drawing.Point(185, 53)
        Me.cmdToggleVOn.Name = "cmdToggleVOn"
        Me.cmdToggleVOn.Size = New System.Drawing.Size(30, 30)
        Me.cmdToggleVOn.TabIndex = 56
        '
        'cmdToggleIOn
        '
        Me.cmdToggleIOn.ImageKey = "icon-checkmark.png"
        Me.cmdToggleIOn.ImageList = Me.ImageList1
        Me.cmdToggleIOn.Location = New System.Drawing.Point(185, 21)
        Me.cmdToggleIOn.Name = "cmdToggleIOn"
        Me.cmdToggleIOn.Size = New System.Drawing.Size(30, 30)
        Me.cmdToggleIOn.TabIndex = 55
        '
        'cmdTogglePhase2Off
        '
        Me.cmdTogglePhase2Off.ImageKey = "icon-x.png"
        Me.cmdTogglePhase2Off.ImageList = Me.ImageList1
        Me.cmdTogglePhase2Off.Location = New System.Drawing.Point(81, 98)
        Me.cmdTogglePhase2Off.Name = "cmdTogglePhase2Off"
        Me.cmdTogglePhase2Off.Size = New System.Drawing.Size(30, 30)
        Me.cmdTogglePhase2Off.TabIndex = 53
        '
        'cmdTogglePhase1Off
        '
        Me.cmdTogglePhase1Off.ImageKey = "icon-x.png"
        Me.cmdTogglePhase1Off.ImageList = Me.ImageList1
        Me.cmdTogglePhase1Off.Location = New System.Drawing.Point(9, 98)
        Me.cmdTogglePhase1Off.Name = "cmdTogglePhase1Off"
        Me.cmdTogglePhase1Off.Size = New System.Drawing.Size(30, 30)
        Me.cmdTogglePhase1Off.TabIndex = 52
        '
        'cmdToggleVOff
        '
        Me.cmdToggleVOff.ImageKey = "icon-x.png"
        Me.cmdToggleVOff.ImageList = Me.ImageList1
        Me.cmdToggleVOff.Location = New System.Drawing.Point(153, 53)
        Me.cmdToggleVOff.Name = "cmdToggleVOff"
        Me.cmdToggleVOff.Size = New System.Drawing.Size(30, 30)
        Me.cmdToggleVOff.TabIndex = 50
        '
        'cmdToggleIOff
        '
        Me.cmdToggleIOff.ImageKey = "icon-x.png"
        Me.cmdToggleIOff.ImageList = Me.ImageList1
        Me.cmdToggleIOff.Location = New System.Drawing.Point(153, 21)
        Me.cmdToggleIOff.Name = "cmdToggleIOff"
        Me.cmdToggleIOff.Size = New System.Drawing.Size(30, 30)
        Me.cmdToggleIOff.TabIndex = 49
        '
        'fraPhase2
        '
        Me.fraPhase2.Controls.Add(Me.chkI2)
        Me.fraPhase2.Location = New System.Drawing.Point(81, 5)
        Me.fraPhase2.Name = "fraPhase2"
        Me.fraPhase2.Size = New System.Drawing.Size(62, 87)
        Me.fraPhase2.TabIndex = 47
        Me.fraPhase2.TabStop = False
        Me.fraPhase2.Text = "Phase 2"
        '
        'chkI2
        '
        Me.chkI2.Location = New System.Drawing.Point(8, 24)
        Me.chkI2.Name = "chkI2"
        Me.chkI2.Size = New System.Drawing.Size(40, 16)
        Me.chkI2.TabIndex = 3
        Me.chkI2.Text = "I 2"
        '
        'fraPhase1
        '
        Me.fraPhase1.Controls.Add(Me.chkV1)
        Me.fraPhase1.Controls.Add(Me.chkI1)
        Me.fraPhase1.Location = New System.Drawing.Point(9, 5)
        Me.fraPhase1.Name = "fraPhase1"
        Me.fraPhase1.Size = New System.Drawing.Size(62, 87)
        Me.fraPhase1.TabIndex = 46
        Me.fraPhase1.TabStop = False
        Me.fraPhase1.Text = "Phase 1"
        '
        'chkV1
        '
        Me.chkV1.Location = New System.Drawing.Point(9, 56)
        Me.chkV1.Name = "chkV1"
        Me.chkV1.Size = New System.Drawing.Size(40, 16)
        Me.chkV1.TabIndex = 1
        Me.chkV1.Text = "V 1"
        '
        'chkI1
        '
        Me.chkI1.Location = New System.Drawing.Point(8, 24)
        Me.chkI1.Name = "chkI1"
        Me.chkI1.Size = New System.Drawing.Size(40, 16)
        Me.chkI1.TabIndex = 0
        Me.chkI1.Text = "I 1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.gridRMSData)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(5, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Panel1.Size = New System.Drawing.Size(322, 142)
        Me.Panel1.TabIndex = 43
        '
        'gridRMSData
        '
        Me.gridRMSData.AccessibleDescription = ""
        Me.gridRMSData.CellNoteIndicatorVisible = False
        Me.gridRMSData.Dock = System.Windows.Forms.DockStyle.Top
        Me.gridRMSData.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.gridRMSData.Location = New System.Drawing.Point(0, 5)
        Me.gridRMSData.Name = "gridRMSData"
        Me.gridRMSData.RetainSelectionBlock = False
        Me.gridRMSData.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.None
        Me.gridRMSData.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.gridRMSData_Sheet1})
        Me.gridRMSData.Size = New System.Drawing.Size(322, 131)
        Me.gridRMSData.TabIndex = 0
        Me.gridRMSData.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'gridRMSData_Sheet1
        '
        Me.gridRMSData_Sheet1.Reset()
        Me.gridRMSData_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.gridRMSData_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.gridRMSData_Sheet1.ColumnCount = 3
        Me.gridRMSData_Sheet1.RowCount = 5
        Me.gridRMSData_Sheet1.Cells.Get(0, 1).Value = "RMS"
        Me.gridRMSData_Sheet1.Cells.Get(0, 2).Value = "Avg."
        Me.gridRMSData_Sheet1.Cells.Get(1, 0).Value = "Current 1"
        Me.gridRMSData_Sheet1.Cells.Get(2, 0).Value = "Current 2"
        Me.gridRMSData_Sheet1.Cells.Get(3, 0).Value = "Voltage 1"
        Me.gridRMSData_Sheet1.Cells.Get(3, 2).BackColor = System.Drawing.Color.White
        TextCellType1.WordWrap = True
        Me.gridRMSData_Sheet1.Cells.Get(4, 0).CellType = TextCellType1
        Me.gridRMSData_Sheet1.Cells.Get(4, 0).Value = "Differential Current (%)"
        Me.gridRMSData_Sheet1.Cells.Get(4, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMSData_Sheet1.Cells.Get(4, 2).BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.gridRMSData_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridRMSData_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridRMSData_Sheet1.ColumnHeader.Visible = False
        Me.gridRMSData_Sheet1.Columns.Get(0).BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.gridRMSData_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridRMSData_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMSData_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMSData_Sheet1.Columns.Get(0).Width = 117.0!
        Me.gridRMSData_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMSData_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMSData_Sheet1.Columns.Get(1).Width = 100.0!
        Me.gridRMSData_Sheet1.Columns.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMSData_Sheet1.Columns.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMSData_Sheet1.Columns.Get(2).Width = 100.0!
        Me.gridRMSData_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.gridRMSData_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridRMSData_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridRMSData_Sheet1.RowHeader.Visible = False
        Me.gridRMSData_Sheet1.Rows.Get(0).BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.gridRMSData_Sheet1.Rows.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridRMSData_Sheet1.Rows.Get(0).ForeColor = System.Drawing.Color.Black
        Me.gridRMSData_Sheet1.Rows.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMSData_Sheet1.Rows.Get(4).Height = 44.0!
        '
        'PanelChart
        '
        Me.PanelChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChart.Controls.Add(Me.chart)
        Me.PanelChart.Controls.Add(Me.PanelChartTools)
        Me.PanelChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChart.Location = New System.Drawing.Point(0, 50)
        Me.PanelChart.Name = "PanelChart"
        Me.PanelChart.Padding = New System.Windows.Forms.Padding(2, 0, 2, 2)
        Me.PanelChart.Size = New System.Drawing.Size(553, 297)
        Me.PanelChart.TabIndex = 92
        '
        'chart
        '
        Me.chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chart.Location = New System.Drawing.Point(2, 0)
        Me.chart.Name = "chart"
        Me.chart.PropBag = resources.GetString("chart.PropBag")
        Me.chart.Size = New System.Drawing.Size(547, 273)
        Me.chart.TabIndex = 0
        '
        'PanelChartTools
        '
        Me.PanelChartTools.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChartTools.Controls.Add(Me.ScrollHChart)
        Me.PanelChartTools.Controls.Add(Me.cboScale)
        Me.PanelChartTools.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelChartTools.Location = New System.Drawing.Point(2, 273)
        Me.PanelChartTools.Name = "PanelChartTools"
        Me.PanelChartTools.Size = New System.Drawing.Size(547, 20)
        Me.PanelChartTools.TabIndex = 100
        '
        'ScrollHChart
        '
        Me.ScrollHChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScrollHChart.Location = New System.Drawing.Point(0, 0)
        Me.ScrollHChart.Name = "ScrollHChart"
        Me.ScrollHChart.Size = New System.Drawing.Size(449, 18)
        Me.ScrollHChart.TabIndex = 97
        '
        'cboScale
        '
        Me.cboScale.Dock = System.Windows.Forms.DockStyle.Right
        Me.cboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScale.Location = New System.Drawing.Point(449, 0)
        Me.cboScale.Name = "cboScale"
        Me.cboScale.Size = New System.Drawing.Size(96, 21)
        Me.cboScale.TabIndex = 94
        '
        'FormDCPowerTimeDomain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(803, 491)
        Me.Controls.Add(Me.PanelChart)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelRight)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormDCPowerTimeDomain"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Power Time Domain"
        Me.PanelTop.ResumeLayout(False)
        Me.PanelRight.ResumeLayout(False)
        Me.PanelChartlegend.ResumeLayout(False)
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelSelectLine.ResumeLayout(False)
        Me.fraPhase2.ResumeLayout(False)
        Me.fraPhase1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.gridRMSData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridRMSData_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChart.ResumeLayout(False)
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChartTools.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
