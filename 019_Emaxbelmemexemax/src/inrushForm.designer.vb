Partial Class InRushForm
    Inherits ClsFormControlUtil

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form Designer: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InRushForm))
        Dim BevelBorder1 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Lowered)
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder2 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Lowered)
        Dim TextCellType4 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType5 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType6 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder3 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Lowered)
        Dim TextCellType7 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType8 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType9 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType10 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.PanelChart = New System.Windows.Forms.Panel()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.PanelChartTools = New System.Windows.Forms.Panel()
        Me.ScrollHChart = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
        Me.grpFunctions = New System.Windows.Forms.GroupBox()
        Me.chkVerticle = New System.Windows.Forms.CheckBox()
        Me.cmdAddTables = New System.Windows.Forms.Button()
        Me.cmdClearLabels = New System.Windows.Forms.Button()
        Me.cmdAddLabels = New System.Windows.Forms.Button()
        Me.cmdAddBoth = New System.Windows.Forms.Button()
        Me.cmdClearBoth = New System.Windows.Forms.Button()
        Me.cmdClearTables = New System.Windows.Forms.Button()
        Me.cboTolerance = New System.Windows.Forms.ComboBox()
        Me.lblTolerance = New System.Windows.Forms.Label()
        Me.cmdFindPeak = New System.Windows.Forms.Button()
        Me.cmdRight = New System.Windows.Forms.Button()
        Me.cmdLeft = New System.Windows.Forms.Button()
        Me.cmdEnd = New System.Windows.Forms.Button()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.gridDuration = New FarPoint.Win.Spread.FpSpread()
        Me.gridDuration_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.gridSpectrum = New FarPoint.Win.Spread.FpSpread()
        Me.gridSpectrum_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.PanelChart.SuspendLayout()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChartTools.SuspendLayout()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFunctions.SuspendLayout()
        CType(Me.gridDuration, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridDuration_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridSpectrum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridSpectrum_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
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
        'ChartLegend
        '
        Me.ChartLegend.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ChartLegend, "ChartLegend")
        Me.ChartLegend.Name = "ChartLegend"
        Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
        '
        'grpFunctions
        '
        Me.grpFunctions.Controls.Add(Me.chkVerticle)
        Me.grpFunctions.Controls.Add(Me.cmdAddTables)
        Me.grpFunctions.Controls.Add(Me.cmdClearLabels)
        Me.grpFunctions.Controls.Add(Me.cmdAddLabels)
        Me.grpFunctions.Controls.Add(Me.cmdAddBoth)
        Me.grpFunctions.Controls.Add(Me.cmdClearBoth)
        Me.grpFunctions.Controls.Add(Me.cmdClearTables)
        Me.grpFunctions.Controls.Add(Me.cboTolerance)
        Me.grpFunctions.Controls.Add(Me.lblTolerance)
        Me.grpFunctions.Controls.Add(Me.cmdFindPeak)
        Me.grpFunctions.Controls.Add(Me.cmdRight)
        Me.grpFunctions.Controls.Add(Me.cmdLeft)
        resources.ApplyResources(Me.grpFunctions, "grpFunctions")
        Me.grpFunctions.Name = "grpFunctions"
        Me.grpFunctions.TabStop = False
        '
        'chkVerticle
        '
        resources.ApplyResources(Me.chkVerticle, "chkVerticle")
        Me.chkVerticle.Name = "chkVerticle"
        '
        'cmdAddTables
        '
        resources.ApplyResources(Me.cmdAddTables, "cmdAddTables")
        Me.cmdAddTables.Name = "cmdAddTables"
        '
        'cmdClearLabels
        '
        resources.ApplyResources(Me.cmdClearLabels, "cmdClearLabels")
        Me.cmdClearLabels.Name = "cmdClearLabels"
        '
        'cmdAddLabels
        '
        resources.ApplyResources(Me.cmdAddLabels, "cmdAddLabels")
        Me.cmdAddLabels.Name = "cmdAddLabels"
        '
        'cmdAddBoth
        '
        resources.ApplyResources(Me.cmdAddBoth, "cmdAddBoth")
        Me.cmdAddBoth.Name = "cmdAddBoth"
        '
        'cmdClearBoth
        '
        resources.ApplyResources(Me.cmdClearBoth, "cmdClearBoth")
        Me.cmdClearBoth.Name = "cmdClearBoth"
        '
        'cmdClearTables
        '
        resources.ApplyResources(Me.cmdClearTables, "cmdClearTables")
        Me.cmdClearTables.Name = "cmdClearTables"
        '
        'cboTolerance
        '
        resources.ApplyResources(Me.cboTolerance, "cboTolerance")
        Me.cboTolerance.Name = "cboTolerance"
        '
        'lblTolerance
        '
        resources.ApplyResources(Me.lblTolerance, "lblTolerance")
        Me.lblTolerance.Name = "lblTolerance"
        '
        'cmdFindPeak
        '
        resources.ApplyResources(Me.cmdFindPeak, "cmdFindPeak")
        Me.cmdFindPeak.Name = "cmdFindPeak"
        '
        'cmdRight
        '
        Me.cmdRight.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.cmdRight, "cmdRight")
        Me.cmdRight.Name = "cmdRight"
        Me.cmdRight.UseVisualStyleBackColor = False
        '
        'cmdLeft
        '
        Me.cmdLeft.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.cmdLeft, "cmdLeft")
        Me.cmdLeft.Name = "cmdLeft"
        Me.cmdLeft.UseVisualStyleBackColor = False
        '
        'cmdEnd
        '
        resources.ApplyResources(Me.cmdEnd, "cmdEnd")
        Me.cmdEnd.Name = "cmdEnd"
        '
        'cmdStart
        '
        resources.ApplyResources(Me.cmdStart, "cmdStart")
        Me.cmdStart.Name = "cmdStart"
        '
        'gridDuration
        '
        resources.ApplyResources(Me.gridDuration, "gridDuration")
        Me.gridDuration.BackColor = System.Drawing.Color.White
        Me.gridDuration.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.gridDuration.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.gridDuration.Name = "gridDuration"
        Me.gridDuration.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Sheet
        Me.gridDuration.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.gridDuration_Sheet1})
        Me.gridDuration.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'gridDuration_Sheet1
        '
        Me.gridDuration_Sheet1.Reset()
        Me.gridDuration_Sheet1.SheetName = "Sheet1"
        '
        'Formulas and custom names must be loaded with R1C1 reference style
        '
        Me.gridDuration_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.gridDuration_Sheet1.ColumnCount = 2
        Me.gridDuration_Sheet1.RowCount = 4
        Me.gridDuration_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin1", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, True, False, True, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        Me.gridDuration_Sheet1.ColumnHeader.Visible = False
        Me.gridDuration_Sheet1.Models = CType(resources.GetObject("gridDuration_Sheet1.Models"), FarPoint.Win.Spread.SheetView.DocumentModels)
        Me.gridDuration_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.gridDuration_Sheet1.RestrictColumns = True
        Me.gridDuration_Sheet1.RowHeader.Visible = False
        '
        'gridSpectrum
        '
        resources.ApplyResources(Me.gridSpectrum, "gridSpectrum")
        Me.gridSpectrum.BackColor = System.Drawing.Color.White
        Me.gridSpectrum.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.gridSpectrum.Name = "gridSpectrum"
        Me.gridSpectrum.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Sheet
        Me.gridSpectrum.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.gridSpectrum_Sheet1})
        Me.gridSpectrum.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'gridSpectrum_Sheet1
        '
        Me.gridSpectrum_Sheet1.Reset()
        Me.gridSpectrum_Sheet1.SheetName = "Sheet1"
        '
        'Formulas and custom names must be loaded with R1C1 reference style
        '
        Me.gridSpectrum_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.gridSpectrum_Sheet1.ColumnCount = 3
        Me.gridSpectrum_Sheet1.RowCount = 3
        Me.gridSpectrum_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CleanSkin2", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).Border = BevelBorder1
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Editing
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).CellType = TextCellType3
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Editing
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).CellType = TextCellType2
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).Value = "Peak"
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Editing
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).CellType = TextCellType1
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).Value = "Cursor"
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Border = BevelBorder2
        TextCellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Editing
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).CellType = TextCellType4
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Value = "Time"
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).BackColor = System.Drawing.Color.Gainsboro
        TextCellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Editing
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).CellType = TextCellType5
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        TextCellType6.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Editing
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).CellType = TextCellType6
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Border = BevelBorder3
        TextCellType7.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Editing
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).CellType = TextCellType7
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Value = "Amp"
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).BackColor = System.Drawing.Color.Gainsboro
        TextCellType8.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Editing
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).CellType = TextCellType8
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        TextCellType9.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Editing
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).CellType = TextCellType9
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.ColumnFooter.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.ColumnFooter.Columns.Default.Width = 90.0!
        Me.gridSpectrum_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Peak"
        Me.gridSpectrum_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "Cursor"
        Me.gridSpectrum_Sheet1.ColumnHeader.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridSpectrum_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.Columns.Default.Width = 90.0!
        Me.gridSpectrum_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Columns.Get(0).Locked = True
        Me.gridSpectrum_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Columns.Get(1).Label = "Peak"
        Me.gridSpectrum_Sheet1.Columns.Get(1).Locked = True
        Me.gridSpectrum_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Columns.Get(2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Columns.Get(2).Label = "Cursor"
        Me.gridSpectrum_Sheet1.Columns.Get(2).Locked = True
        TextCellType10.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Editing
        Me.gridSpectrum_Sheet1.DefaultStyle.CellType = TextCellType10
        Me.gridSpectrum_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.DefaultStyle.Locked = True
        Me.gridSpectrum_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.gridSpectrum_Sheet1.DefaultStyle.Renderer = TextCellType10
        Me.gridSpectrum_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridSpectrum_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.gridSpectrum_Sheet1.RestrictColumns = True
        Me.gridSpectrum_Sheet1.RowHeader.Cells.Get(1, 0).Value = "Time"
        Me.gridSpectrum_Sheet1.RowHeader.Cells.Get(2, 0).Value = "Amp"
        Me.gridSpectrum_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.RowHeader.Columns.Get(0).Width = 69.0!
        Me.gridSpectrum_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridSpectrum_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.RowHeader.Visible = False
        Me.gridSpectrum_Sheet1.Rows.Default.Height = 104.0!
        Me.gridSpectrum_Sheet1.Rows.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Rows.Get(0).Height = 16.0!
        Me.gridSpectrum_Sheet1.Rows.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Rows.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Rows.Get(1).Height = 16.0!
        Me.gridSpectrum_Sheet1.Rows.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Rows.Get(1).Label = "Time"
        Me.gridSpectrum_Sheet1.Rows.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Rows.Get(2).Height = 16.0!
        Me.gridSpectrum_Sheet1.Rows.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Rows.Get(2).Label = "Amp"
        Me.gridSpectrum_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelBottom
        '
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.lblValProbeSetting)
        Me.PanelBottom.Controls.Add(Me.ChartLegend)
        Me.PanelBottom.Controls.Add(Me.lblProbeSetting)
        Me.PanelBottom.Controls.Add(Me.cmdEnd)
        Me.PanelBottom.Controls.Add(Me.grpFunctions)
        Me.PanelBottom.Controls.Add(Me.cmdStart)
        Me.PanelBottom.Controls.Add(Me.gridSpectrum)
        Me.PanelBottom.Controls.Add(Me.gridDuration)
        Me.PanelBottom.Name = "PanelBottom"
        '
        'InRushForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChart)
        Me.Controls.Add(Me.PanelBottom)
        Me.KeyPreview = True
        Me.Name = "InRushForm"
        Me.PanelChart.ResumeLayout(False)
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChartTools.ResumeLayout(False)
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFunctions.ResumeLayout(False)
        CType(Me.gridDuration, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridDuration_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridSpectrum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridSpectrum_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents PanelBottom As System.Windows.Forms.Panel
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Friend WithEvents gridSpectrum As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridSpectrum_Sheet1 As FarPoint.Win.Spread.SheetView
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

    Private components As System.ComponentModel.IContainer
    Friend WithEvents grpFunctions As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAddTables As System.Windows.Forms.Button
    Friend WithEvents cmdClearLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearTables As System.Windows.Forms.Button
    Friend WithEvents cmdFindPeak As System.Windows.Forms.Button
    Friend WithEvents cboTolerance As System.Windows.Forms.ComboBox
    Friend WithEvents lblTolerance As System.Windows.Forms.Label
    Friend WithEvents cmdRight As System.Windows.Forms.Button
    Friend WithEvents cmdLeft As System.Windows.Forms.Button
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
    Friend WithEvents PanelChartTools As System.Windows.Forms.Panel
    Friend WithEvents PanelChart As System.Windows.Forms.Panel
    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents cmdEnd As System.Windows.Forms.Button
    Friend WithEvents chkVerticle As System.Windows.Forms.CheckBox
    Friend WithEvents gridDuration As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridDuration_Sheet1 As FarPoint.Win.Spread.SheetView
End Class
