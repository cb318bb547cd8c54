Partial Class EccentricityTimeDomainForm
    Inherits ClsFormControlUtil

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cboScale As ComboBox
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents gridRMS As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridRMS_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents grpShowLines As System.Windows.Forms.GroupBox
    Friend WithEvents chkI3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkI2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkI1 As System.Windows.Forms.CheckBox
    Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents PanelChart As System.Windows.Forms.Panel
    Friend WithEvents PanelChartTools As System.Windows.Forms.Panel
    Friend WithEvents PanelGridRMS As System.Windows.Forms.Panel
    Friend WithEvents lblValProbeSetting As Label
    Friend WithEvents lblProbeSetting As Label
    Public WithEvents PanelBottom As Panel

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EccentricityTimeDomainForm))
        Dim GeneralCellType1 As FarPoint.Win.Spread.CellType.GeneralCellType = New FarPoint.Win.Spread.CellType.GeneralCellType()
        Dim GeneralCellType2 As FarPoint.Win.Spread.CellType.GeneralCellType = New FarPoint.Win.Spread.CellType.GeneralCellType()
        Dim GeneralCellType3 As FarPoint.Win.Spread.CellType.GeneralCellType = New FarPoint.Win.Spread.CellType.GeneralCellType()
        Dim GeneralCellType4 As FarPoint.Win.Spread.CellType.GeneralCellType = New FarPoint.Win.Spread.CellType.GeneralCellType()
        Dim GeneralCellType5 As FarPoint.Win.Spread.CellType.GeneralCellType = New FarPoint.Win.Spread.CellType.GeneralCellType()
        Dim GeneralCellType6 As FarPoint.Win.Spread.CellType.GeneralCellType = New FarPoint.Win.Spread.CellType.GeneralCellType()
        Dim GeneralCellType7 As FarPoint.Win.Spread.CellType.GeneralCellType = New FarPoint.Win.Spread.CellType.GeneralCellType()
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.grpShowLines = New System.Windows.Forms.GroupBox()
        Me.chkI3 = New System.Windows.Forms.CheckBox()
        Me.chkI2 = New System.Windows.Forms.CheckBox()
        Me.chkI1 = New System.Windows.Forms.CheckBox()
        Me.PanelGridRMS = New System.Windows.Forms.Panel()
        Me.gridRMS = New FarPoint.Win.Spread.FpSpread()
        Me.gridRMS_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelChart = New System.Windows.Forms.Panel()
        Me.PanelChartTools = New System.Windows.Forms.Panel()
        Me.ScrollHChart = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBottom.SuspendLayout()
        Me.grpShowLines.SuspendLayout()
        Me.PanelGridRMS.SuspendLayout()
        CType(Me.gridRMS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridRMS_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChart.SuspendLayout()
        Me.PanelChartTools.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChartLegend
        '
        Me.ChartLegend.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ChartLegend, "ChartLegend")
        Me.ChartLegend.Name = "ChartLegend"
        Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
        '
        'chart
        '
        Me.chart.AllowDrop = True
        resources.ApplyResources(Me.chart, "chart")
        Me.chart.Name = "chart"
        Me.chart.PropBag = resources.GetString("chart.PropBag")
        '
        'lblValProbeSetting
        '
        Me.lblValProbeSetting.BackColor = System.Drawing.SystemColors.Control
        Me.lblValProbeSetting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValProbeSetting, "lblValProbeSetting")
        Me.lblValProbeSetting.Name = "lblValProbeSetting"
        '
        'lblProbeSetting
        '
        resources.ApplyResources(Me.lblProbeSetting, "lblProbeSetting")
        Me.lblProbeSetting.Name = "lblProbeSetting"
        '
        'PanelBottom
        '
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.lblProbeSetting)
        Me.PanelBottom.Controls.Add(Me.lblValProbeSetting)
        Me.PanelBottom.Controls.Add(Me.ChartLegend)
        Me.PanelBottom.Controls.Add(Me.grpShowLines)
        Me.PanelBottom.Controls.Add(Me.PanelGridRMS)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'grpShowLines
        '
        Me.grpShowLines.Controls.Add(Me.chkI3)
        Me.grpShowLines.Controls.Add(Me.chkI2)
        Me.grpShowLines.Controls.Add(Me.chkI1)
        resources.ApplyResources(Me.grpShowLines, "grpShowLines")
        Me.grpShowLines.Name = "grpShowLines"
        Me.grpShowLines.TabStop = False
        '
        'chkI3
        '
        resources.ApplyResources(Me.chkI3, "chkI3")
        Me.chkI3.Name = "chkI3"
        '
        'chkI2
        '
        resources.ApplyResources(Me.chkI2, "chkI2")
        Me.chkI2.Name = "chkI2"
        '
        'chkI1
        '
        resources.ApplyResources(Me.chkI1, "chkI1")
        Me.chkI1.Name = "chkI1"
        '
        'PanelGridRMS
        '
        Me.PanelGridRMS.Controls.Add(Me.gridRMS)
        resources.ApplyResources(Me.PanelGridRMS, "PanelGridRMS")
        Me.PanelGridRMS.Name = "PanelGridRMS"
        '
        'gridRMS
        '
        resources.ApplyResources(Me.gridRMS, "gridRMS")
        Me.gridRMS.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.gridRMS.Name = "gridRMS"
        Me.gridRMS.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Sheet
        Me.gridRMS.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.gridRMS_Sheet1})
        Me.gridRMS.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'gridRMS_Sheet1
        '
        Me.gridRMS_Sheet1.Reset()
        Me.gridRMS_Sheet1.SheetName = "Sheet1"
        ' Formulas and custom names must be loaded with R1C1 reference style
        Me.gridRMS_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.gridRMS_Sheet1.ColumnCount = 2
        Me.gridRMS_Sheet1.RowCount = 6
        Me.gridRMS_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CleanSkin2", System.Drawing.SystemColors.ControlLight, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.gridRMS_Sheet1.Cells.Get(0, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridRMS_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridRMS_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(0, 1).BackColor = System.Drawing.SystemColors.Menu
        GeneralCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ReadOnly
        Me.gridRMS_Sheet1.Cells.Get(0, 1).CellType = GeneralCellType1
        Me.gridRMS_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridRMS_Sheet1.Cells.Get(0, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridRMS_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(0, 1).Locked = False
        Me.gridRMS_Sheet1.Cells.Get(0, 1).Value = "Total RMS"
        Me.gridRMS_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(1, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridRMS_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridRMS_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(1, 0).Value = "I1"
        Me.gridRMS_Sheet1.Cells.Get(1, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(1, 1).BackColor = System.Drawing.SystemColors.Menu
        GeneralCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ReadOnly
        Me.gridRMS_Sheet1.Cells.Get(1, 1).CellType = GeneralCellType2
        Me.gridRMS_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.gridRMS_Sheet1.Cells.Get(1, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridRMS_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(1, 1).Locked = False
        Me.gridRMS_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(2, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridRMS_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridRMS_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(2, 0).Value = "I2"
        Me.gridRMS_Sheet1.Cells.Get(2, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(2, 1).BackColor = System.Drawing.SystemColors.Menu
        GeneralCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ReadOnly
        Me.gridRMS_Sheet1.Cells.Get(2, 1).CellType = GeneralCellType3
        Me.gridRMS_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.gridRMS_Sheet1.Cells.Get(2, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridRMS_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(2, 1).Locked = False
        Me.gridRMS_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(3, 0).BackColor = System.Drawing.SystemColors.Menu
        GeneralCellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ReadOnly
        Me.gridRMS_Sheet1.Cells.Get(3, 0).CellType = GeneralCellType4
        Me.gridRMS_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridRMS_Sheet1.Cells.Get(3, 0).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridRMS_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(3, 0).Locked = False
        Me.gridRMS_Sheet1.Cells.Get(3, 0).Value = "I3"
        Me.gridRMS_Sheet1.Cells.Get(3, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(3, 1).BackColor = System.Drawing.SystemColors.Menu
        GeneralCellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ReadOnly
        Me.gridRMS_Sheet1.Cells.Get(3, 1).CellType = GeneralCellType5
        Me.gridRMS_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.gridRMS_Sheet1.Cells.Get(3, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridRMS_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(3, 1).Locked = False
        Me.gridRMS_Sheet1.Cells.Get(3, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(4, 0).BackColor = System.Drawing.SystemColors.Menu
        GeneralCellType6.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ReadOnly
        Me.gridRMS_Sheet1.Cells.Get(4, 0).CellType = GeneralCellType6
        Me.gridRMS_Sheet1.Cells.Get(4, 0).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridRMS_Sheet1.Cells.Get(4, 0).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridRMS_Sheet1.Cells.Get(4, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(4, 0).Locked = False
        Me.gridRMS_Sheet1.Cells.Get(4, 0).Value = "Average"
        Me.gridRMS_Sheet1.Cells.Get(4, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(4, 1).BackColor = System.Drawing.SystemColors.Menu
        Me.gridRMS_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.gridRMS_Sheet1.Cells.Get(4, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(4, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(5, 0).BackColor = System.Drawing.SystemColors.Menu
        GeneralCellType7.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ReadOnly
        Me.gridRMS_Sheet1.Cells.Get(5, 0).CellType = GeneralCellType7
        Me.gridRMS_Sheet1.Cells.Get(5, 0).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridRMS_Sheet1.Cells.Get(5, 0).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridRMS_Sheet1.Cells.Get(5, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(5, 0).Locked = False
        Me.gridRMS_Sheet1.Cells.Get(5, 0).Value = "Imbalance (%)"
        Me.gridRMS_Sheet1.Cells.Get(5, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(5, 1).BackColor = System.Drawing.SystemColors.Menu
        Me.gridRMS_Sheet1.Cells.Get(5, 1).Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.gridRMS_Sheet1.Cells.Get(5, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Cells.Get(5, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.ColumnFooter.Columns.Default.Resizable = False
        Me.gridRMS_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.gridRMS_Sheet1.ColumnFooter.Columns.Default.Width = 90.0!
        Me.gridRMS_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridRMS_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.gridRMS_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridRMS_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Total RMS"
        Me.gridRMS_Sheet1.ColumnHeader.Columns.Default.Resizable = False
        Me.gridRMS_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.gridRMS_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridRMS_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridRMS_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.gridRMS_Sheet1.Columns.Default.Resizable = False
        Me.gridRMS_Sheet1.Columns.Default.Width = 90.0!
        Me.gridRMS_Sheet1.Columns.Get(0).Locked = True
        Me.gridRMS_Sheet1.Columns.Get(0).Width = 100.0!
        Me.gridRMS_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridRMS_Sheet1.Columns.Get(1).Label = "Total RMS"
        Me.gridRMS_Sheet1.Columns.Get(1).Locked = True
        Me.gridRMS_Sheet1.Columns.Get(1).Width = 100.0!
        Me.gridRMS_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridRMS_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.DefaultStyle.Locked = True
        Me.gridRMS_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridRMS_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.gridRMS_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.gridRMS_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridRMS_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridRMS_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.gridRMS_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridRMS_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.gridRMS_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridRMS_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridRMS_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.gridRMS_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridRMS_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.gridRMS_Sheet1.RestrictColumns = True
        Me.gridRMS_Sheet1.RowHeader.Cells.Get(1, 0).Value = "I1"
        Me.gridRMS_Sheet1.RowHeader.Cells.Get(2, 0).Value = "I2"
        Me.gridRMS_Sheet1.RowHeader.Cells.Get(3, 0).Value = "I3"
        Me.gridRMS_Sheet1.RowHeader.Cells.Get(4, 0).Value = "Average"
        Me.gridRMS_Sheet1.RowHeader.Cells.Get(5, 0).Value = "Imbalance (%)"
        Me.gridRMS_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.gridRMS_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.gridRMS_Sheet1.RowHeader.Columns.Get(0).Width = 93.0!
        Me.gridRMS_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridRMS_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridRMS_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.gridRMS_Sheet1.RowHeader.Visible = False
        Me.gridRMS_Sheet1.Rows.Get(0).Height = 16.0!
        Me.gridRMS_Sheet1.Rows.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Rows.Get(1).Height = 16.0!
        Me.gridRMS_Sheet1.Rows.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Rows.Get(1).Label = "I1"
        Me.gridRMS_Sheet1.Rows.Get(2).Height = 16.0!
        Me.gridRMS_Sheet1.Rows.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Rows.Get(2).Label = "I2"
        Me.gridRMS_Sheet1.Rows.Get(3).Height = 16.0!
        Me.gridRMS_Sheet1.Rows.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridRMS_Sheet1.Rows.Get(3).Label = "I3"
        Me.gridRMS_Sheet1.Rows.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.Rows.Get(4).Height = 16.0!
        Me.gridRMS_Sheet1.Rows.Get(4).Label = "Average"
        Me.gridRMS_Sheet1.Rows.Get(5).Height = 16.0!
        Me.gridRMS_Sheet1.Rows.Get(5).Label = "Imbalance (%)"
        Me.gridRMS_Sheet1.Rows.Get(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridRMS_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelChart
        '
        Me.PanelChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChart.Controls.Add(Me.chart)
        Me.PanelChart.Controls.Add(Me.PanelChartTools)
        resources.ApplyResources(Me.PanelChart, "PanelChart")
        Me.PanelChart.Name = "PanelChart"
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
        'EccentricityTimeDomainForm
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChart)
        Me.Controls.Add(Me.PanelBottom)
        Me.Name = "EccentricityTimeDomainForm"
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBottom.ResumeLayout(False)
        Me.grpShowLines.ResumeLayout(False)
        Me.PanelGridRMS.ResumeLayout(False)
        CType(Me.gridRMS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridRMS_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChart.ResumeLayout(False)
        Me.PanelChartTools.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
