Partial Class DCPowerTimeDomainForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ' Note: the following procedure is required by the 
    ' Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Friend WithEvents PanelChart As System.Windows.Forms.Panel
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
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
    Friend WithEvents PanelChartTools As System.Windows.Forms.Panel
    Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Public WithEvents PanelBottom As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DCPowerTimeDomainForm))
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.PanelSelectLine = New System.Windows.Forms.Panel()
        Me.cmdTogglePhase2On = New System.Windows.Forms.Button()
        Me.cmdTogglePhase1On = New System.Windows.Forms.Button()
        Me.cmdToggleVOn = New System.Windows.Forms.Button()
        Me.cmdToggleIOn = New System.Windows.Forms.Button()
        Me.cmdTogglePhase2Off = New System.Windows.Forms.Button()
        Me.cmdTogglePhase1Off = New System.Windows.Forms.Button()
        Me.cmdToggleVOff = New System.Windows.Forms.Button()
        Me.cmdToggleIOff = New System.Windows.Forms.Button()
        Me.fraPhase2 = New System.Windows.Forms.GroupBox()
        Me.chkI2 = New System.Windows.Forms.CheckBox()
        Me.fraPhase1 = New System.Windows.Forms.GroupBox()
        Me.chkV1 = New System.Windows.Forms.CheckBox()
        Me.chkI1 = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.gridRMSData = New FarPoint.Win.Spread.FpSpread()
        Me.gridRMSData_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelChart = New System.Windows.Forms.Panel()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.PanelChartTools = New System.Windows.Forms.Panel()
        Me.ScrollHChart = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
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
        'lblValProbeSetting
        '
        Me.lblValProbeSetting.BackColor = System.Drawing.SystemColors.Control
        Me.lblValProbeSetting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValProbeSetting, "lblValProbeSetting")
        Me.lblValProbeSetting.Name = "lblValProbeSetting"
        '
        'ChartLegend
        '
        Me.ChartLegend.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ChartLegend, "ChartLegend")
        Me.ChartLegend.Name = "ChartLegend"
        '
        '
        '
        Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
        '
        'PanelBottom
        '
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.PanelSelectLine)
        Me.PanelBottom.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'PanelSelectLine
        '
        resources.ApplyResources(Me.PanelSelectLine, "PanelSelectLine")
        Me.PanelSelectLine.Controls.Add(Me.lblValProbeSetting)
        Me.PanelSelectLine.Controls.Add(Me.ChartLegend)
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
        Me.PanelSelectLine.Name = "PanelSelectLine"
        '
        'cmdTogglePhase2On
        '
        resources.ApplyResources(Me.cmdTogglePhase2On, "cmdTogglePhase2On")
        Me.cmdTogglePhase2On.ImageList = Me.ImageList1
        Me.cmdTogglePhase2On.Name = "cmdTogglePhase2On"
        '
        'cmdTogglePhase1On
        '
        resources.ApplyResources(Me.cmdTogglePhase1On, "cmdTogglePhase1On")
        Me.cmdTogglePhase1On.ImageList = Me.ImageList1
        Me.cmdTogglePhase1On.Name = "cmdTogglePhase1On"
        '
        'cmdToggleVOn
        '
        resources.ApplyResources(Me.cmdToggleVOn, "cmdToggleVOn")
        Me.cmdToggleVOn.ImageList = Me.ImageList1
        Me.cmdToggleVOn.Name = "cmdToggleVOn"
        '
        'cmdToggleIOn
        '
        resources.ApplyResources(Me.cmdToggleIOn, "cmdToggleIOn")
        Me.cmdToggleIOn.ImageList = Me.ImageList1
        Me.cmdToggleIOn.Name = "cmdToggleIOn"
        '
        'cmdTogglePhase2Off
        '
        resources.ApplyResources(Me.cmdTogglePhase2Off, "cmdTogglePhase2Off")
        Me.cmdTogglePhase2Off.ImageList = Me.ImageList1
        Me.cmdTogglePhase2Off.Name = "cmdTogglePhase2Off"
        '
        'cmdTogglePhase1Off
        '
        resources.ApplyResources(Me.cmdTogglePhase1Off, "cmdTogglePhase1Off")
        Me.cmdTogglePhase1Off.ImageList = Me.ImageList1
        Me.cmdTogglePhase1Off.Name = "cmdTogglePhase1Off"
        '
        'cmdToggleVOff
        '
        resources.ApplyResources(Me.cmdToggleVOff, "cmdToggleVOff")
        Me.cmdToggleVOff.ImageList = Me.ImageList1
        Me.cmdToggleVOff.Name = "cmdToggleVOff"
        '
        'cmdToggleIOff
        '
        resources.ApplyResources(Me.cmdToggleIOff, "cmdToggleIOff")
        Me.cmdToggleIOff.ImageList = Me.ImageList1
        Me.cmdToggleIOff.Name = "cmdToggleIOff"
        '
        'fraPhase2
        '
        Me.fraPhase2.Controls.Add(Me.chkI2)
        resources.ApplyResources(Me.fraPhase2, "fraPhase2")
        Me.fraPhase2.Name = "fraPhase2"
        Me.fraPhase2.TabStop = False
        '
        'chkI2
        '
        resources.ApplyResources(Me.chkI2, "chkI2")
        Me.chkI2.Name = "chkI2"
        '
        'fraPhase1
        '
        Me.fraPhase1.Controls.Add(Me.chkV1)
        Me.fraPhase1.Controls.Add(Me.chkI1)
        resources.ApplyResources(Me.fraPhase1, "fraPhase1")
        Me.fraPhase1.Name = "fraPhase1"
        Me.fraPhase1.TabStop = False
        '
        'chkV1
        '
        resources.ApplyResources(Me.chkV1, "chkV1")
        Me.chkV1.Name = "chkV1"
        '
        'chkI1
        '
        resources.ApplyResources(Me.chkI1, "chkI1")
        Me.chkI1.Name = "chkI1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.gridRMSData)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'gridRMSData
        '
        resources.ApplyResources(Me.gridRMSData, "gridRMSData")
        Me.gridRMSData.CellNoteIndicatorVisible = False
        Me.gridRMSData.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.gridRMSData.Name = "gridRMSData"
        Me.gridRMSData.RetainSelectionBlock = False
        Me.gridRMSData.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.None
        Me.gridRMSData.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.gridRMSData_Sheet1})
        Me.gridRMSData.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'gridRMSData_Sheet1
        '
        Me.gridRMSData_Sheet1.Reset()
        Me.gridRMSData_Sheet1.SheetName = "Sheet1"
        '
        'Formulas and custom names must be loaded with R1C1 reference style
        '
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
        resources.ApplyResources(Me.PanelChart, "PanelChart")
        Me.PanelChart.Name = "PanelChart"
        '
        'chart
        '
        resources.ApplyResources(Me.chart, "chart")
        Me.chart.Name = "chart"
        '
        '
        '
        Me.chart.PropBag = resources.GetString("chart.PropBag")
        '
        'PanelChartTools
        '
        Me.PanelChartTools.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChartTools.Controls.Add(Me.ScrollHChart)
        Me.PanelChartTools.Controls.Add(Me.cboScale)
        resources.ApplyResources(Me.PanelChartTools, "PanelChartTools")
        Me.PanelChartTools.Name = "PanelChartTools"
        '
        'ScrollHChart
        '
        resources.ApplyResources(Me.ScrollHChart, "ScrollHChart")
        Me.ScrollHChart.Name = "ScrollHChart"
        '
        'cboScale
        '
        resources.ApplyResources(Me.cboScale, "cboScale")
        Me.cboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScale.Name = "cboScale"
        '
        'DCPowerTimeDomainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChart)
        Me.Controls.Add(Me.PanelBottom)
        Me.Name = "DCPowerTimeDomainForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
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
