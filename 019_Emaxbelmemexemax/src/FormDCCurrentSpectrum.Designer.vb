Partial Class FormDCCurrentSpectrum
    Inherits ClsFormControlUtil

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Public WithEvents PanelTop As System.Windows.Forms.Panel
    Public WithEvents PanelRight As System.Windows.Forms.Panel
    Public WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelMiddle As System.Windows.Forms.Panel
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
	Friend WithEvents grpShowLines As System.Windows.Forms.GroupBox
	Friend WithEvents chkI1 As System.Windows.Forms.CheckBox
	Friend WithEvents chkAlarms As System.Windows.Forms.CheckBox
	Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
	Friend WithEvents cboScale As System.Windows.Forms.ComboBox
	Friend WithEvents chart As C1.Win.C1Chart.C1Chart
	Friend WithEvents gridSpectrum As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridSpectrum_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
	Friend WithEvents PanelChart As System.Windows.Forms.Panel
	Friend WithEvents PanelChartTools As System.Windows.Forms.Panel
	Friend WithEvents PanelChartLegend As System.Windows.Forms.Panel
	Friend WithEvents gridTestData As FarPoint.Win.Spread.FpSpread
	Friend WithEvents SheetView1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents PanelTestData As System.Windows.Forms.Panel
    Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
    Friend WithEvents PanelGridSpectrum As System.Windows.Forms.Panel
    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label
    Friend WithEvents ConditionCodeControl1 As healthLevelControl
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkVerticle As System.Windows.Forms.CheckBox

    <Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDCCurrentSpectrum))
        Dim BevelBorder1 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Lowered)
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder2 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Lowered)
        Dim TextCellType4 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType5 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType6 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder3 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Lowered)
        Dim TextCellType7 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType8 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType9 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType10 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType11 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType12 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType13 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType14 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType15 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType16 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType17 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.ConditionCodeControl1 = New healthLevelControl()
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.PanelChart = New System.Windows.Forms.Panel()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.PanelChartTools = New System.Windows.Forms.Panel()
        Me.ScrollHChart = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
        Me.PanelMiddle = New System.Windows.Forms.Panel()
        Me.grpShowLines = New System.Windows.Forms.GroupBox()
        Me.chkVerticle = New System.Windows.Forms.CheckBox()
        Me.chkI1 = New System.Windows.Forms.CheckBox()
        Me.chkAlarms = New System.Windows.Forms.CheckBox()
        Me.grpFunctions = New System.Windows.Forms.GroupBox()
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
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.PanelGridSpectrum = New System.Windows.Forms.Panel()
        Me.gridSpectrum = New FarPoint.Win.Spread.FpSpread()
        Me.gridSpectrum_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelRight = New System.Windows.Forms.Panel()
        Me.PanelNamePlate = New System.Windows.Forms.Panel()
        Me.PanelTestData = New System.Windows.Forms.Panel()
        Me.gridTestData = New FarPoint.Win.Spread.FpSpread()
        Me.SheetView1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelChartLegend = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelTop.SuspendLayout()
        Me.PanelChart.SuspendLayout()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChartTools.SuspendLayout()
        Me.PanelMiddle.SuspendLayout()
        Me.grpShowLines.SuspendLayout()
        Me.grpFunctions.SuspendLayout()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBottom.SuspendLayout()
        Me.PanelGridSpectrum.SuspendLayout()
        CType(Me.gridSpectrum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridSpectrum_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelRight.SuspendLayout()
        Me.PanelTestData.SuspendLayout()
        CType(Me.gridTestData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SheetView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChartLegend.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.ConditionCodeControl1)
        Me.PanelTop.Controls.Add(Me.lblValProbeSetting)
        Me.PanelTop.Controls.Add(Me.lblProbeSetting)
        resources.ApplyResources(Me.PanelTop, "PanelTop")
        Me.PanelTop.Name = "PanelTop"
        '
        'ConditionCodeControl1
        '
        resources.ApplyResources(Me.ConditionCodeControl1, "ConditionCodeControl1")
        Me.ConditionCodeControl1.AssetDS = Nothing
        Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
        Me.ConditionCodeControl1.HealthLevelID = 0
        Me.ConditionCodeControl1.HealthName = Nothing
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.References = Nothing
        Me.ConditionCodeControl1.SelectedAsset = Nothing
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
        'ContextMenu2
        '
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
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
        'PanelMiddle
        '
        resources.ApplyResources(Me.PanelMiddle, "PanelMiddle")
        Me.PanelMiddle.Controls.Add(Me.grpShowLines)
        Me.PanelMiddle.Controls.Add(Me.grpFunctions)
        Me.PanelMiddle.Name = "PanelMiddle"
        '
        'grpShowLines
        '
        Me.grpShowLines.Controls.Add(Me.chkVerticle)
        Me.grpShowLines.Controls.Add(Me.chkI1)
        Me.grpShowLines.Controls.Add(Me.chkAlarms)
        resources.ApplyResources(Me.grpShowLines, "grpShowLines")
        Me.grpShowLines.Name = "grpShowLines"
        Me.grpShowLines.TabStop = False
        '
        'chkVerticle
        '
        resources.ApplyResources(Me.chkVerticle, "chkVerticle")
        Me.chkVerticle.Name = "chkVerticle"
        '
        'chkI1
        '
        resources.ApplyResources(Me.chkI1, "chkI1")
        Me.chkI1.Name = "chkI1"
        '
        'chkAlarms
        '
        resources.ApplyResources(Me.chkAlarms, "chkAlarms")
        Me.chkAlarms.Name = "chkAlarms"
        '
        'grpFunctions
        '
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
        'ChartLegend
        '
        Me.ChartLegend.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ChartLegend, "ChartLegend")
        Me.ChartLegend.Name = "ChartLegend"
        Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
        '
        'PanelBottom
        '
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.PanelMiddle)
        Me.PanelBottom.Controls.Add(Me.PanelGridSpectrum)
        Me.PanelBottom.Name = "PanelBottom"
        '
        'PanelGridSpectrum
        '
        Me.PanelGridSpectrum.Controls.Add(Me.gridSpectrum)
        resources.ApplyResources(Me.PanelGridSpectrum, "PanelGridSpectrum")
        Me.PanelGridSpectrum.Name = "PanelGridSpectrum"
        '
        'gridSpectrum
        '
        resources.ApplyResources(Me.gridSpectrum, "gridSpectrum")
        Me.gridSpectrum.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.gridSpectrum.Name = "gridSpectrum"
        Me.gridSpectrum.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Sheet
        Me.gridSpectrum.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.gridSpectrum_Sheet1})
        Me.gridSpectrum.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'gridSpectrum_Sheet1
        '
        Me.gridSpectrum_Sheet1.Reset()
        Me.gridSpectrum_Sheet1.SheetName = "Sheet1"
        Me.gridSpectrum_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        Me.gridSpectrum_Sheet1.ColumnCount = 3
        Me.gridSpectrum_Sheet1.RowCount = 3
        Me.gridSpectrum_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CleanSkin2", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).Border = BevelBorder1
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).CellType = TextCellType1
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).CellType = TextCellType2
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).Value = "Peak db Level"
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Top
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).CellType = TextCellType3
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).Value = "Cursor"
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Border = BevelBorder2
        TextCellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).CellType = TextCellType4
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Value = "Frequency"
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).BackColor = System.Drawing.Color.Gainsboro
        TextCellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).CellType = TextCellType5
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Top
        TextCellType6.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).CellType = TextCellType6
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Border = BevelBorder3
        TextCellType7.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).CellType = TextCellType7
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Value = "I1"
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).BackColor = System.Drawing.Color.Gainsboro
        TextCellType8.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).CellType = TextCellType8
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Top
        TextCellType9.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).CellType = TextCellType9
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.ColumnFooter.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.ColumnFooter.Columns.Default.Width = 90.0!
        Me.gridSpectrum_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Peak dB Level"
        Me.gridSpectrum_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "Cursor"
        Me.gridSpectrum_Sheet1.ColumnHeader.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridSpectrum_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.Columns.Default.Width = 90.0!
        Me.gridSpectrum_Sheet1.Columns.Get(0).Locked = True
        Me.gridSpectrum_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Columns.Get(1).Label = "Peak dB Level"
        Me.gridSpectrum_Sheet1.Columns.Get(1).Locked = True
        Me.gridSpectrum_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Columns.Get(2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Columns.Get(2).Label = "Cursor"
        Me.gridSpectrum_Sheet1.Columns.Get(2).Locked = True
        TextCellType10.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.gridSpectrum_Sheet1.DefaultStyle.CellType = TextCellType10
        Me.gridSpectrum_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.DefaultStyle.Locked = True
        Me.gridSpectrum_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.gridSpectrum_Sheet1.DefaultStyle.Renderer = TextCellType10
        Me.gridSpectrum_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.gridSpectrum_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.gridSpectrum_Sheet1.RestrictColumns = True
        Me.gridSpectrum_Sheet1.RowHeader.Cells.Get(1, 0).Value = "Frequency"
        Me.gridSpectrum_Sheet1.RowHeader.Cells.Get(2, 0).Value = "I1"
        Me.gridSpectrum_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.RowHeader.Columns.Get(0).Width = 69.0!
        Me.gridSpectrum_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridSpectrum_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.RowHeader.Visible = False
        Me.gridSpectrum_Sheet1.Rows.Get(0).Height = 16.0!
        Me.gridSpectrum_Sheet1.Rows.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Rows.Get(1).Height = 16.0!
        Me.gridSpectrum_Sheet1.Rows.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Rows.Get(1).Label = "Frequency"
        Me.gridSpectrum_Sheet1.Rows.Get(2).Height = 16.0!
        Me.gridSpectrum_Sheet1.Rows.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Rows.Get(2).Label = "I1"
        Me.gridSpectrum_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelRight
        '
        resources.ApplyResources(Me.PanelRight, "PanelRight")
        Me.PanelRight.BackColor = System.Drawing.Color.White
        Me.PanelRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelRight.Controls.Add(Me.PanelNamePlate)
        Me.PanelRight.Controls.Add(Me.PanelTestData)
        Me.PanelRight.Controls.Add(Me.PanelChartLegend)
        Me.PanelRight.Name = "PanelRight"
        '
        'PanelNamePlate
        '
        resources.ApplyResources(Me.PanelNamePlate, "PanelNamePlate")
        Me.PanelNamePlate.Name = "PanelNamePlate"
        '
        'PanelTestData
        '
        Me.PanelTestData.Controls.Add(Me.gridTestData)
        resources.ApplyResources(Me.PanelTestData, "PanelTestData")
        Me.PanelTestData.Name = "PanelTestData"
        '
        'gridTestData
        '
        resources.ApplyResources(Me.gridTestData, "gridTestData")
        Me.gridTestData.BackColor = System.Drawing.Color.White
        Me.gridTestData.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridTestData.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.gridTestData.Name = "gridTestData"
        Me.gridTestData.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Sheet
        Me.gridTestData.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.SheetView1})
        Me.gridTestData.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'SheetView1
        '
        Me.SheetView1.Reset()
        Me.SheetView1.SheetName = "Sheet1"
        Me.SheetView1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        Me.SheetView1.ColumnCount = 2
        Me.SheetView1.RowCount = 3
        Me.SheetView1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin3", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.None, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        TextCellType11.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.SheetView1.Cells.Get(0, 0).CellType = TextCellType11
        Me.SheetView1.Cells.Get(0, 0).ColumnSpan = 2
        Me.SheetView1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SheetView1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.SheetView1.Cells.Get(0, 0).Value = "Test Data"
        TextCellType12.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.SheetView1.Cells.Get(0, 1).CellType = TextCellType12
        Me.SheetView1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SheetView1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.SheetView1.Cells.Get(0, 1).Value = "Test Data"
        TextCellType13.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.SheetView1.Cells.Get(1, 0).CellType = TextCellType13
        Me.SheetView1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SheetView1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.SheetView1.Cells.Get(1, 0).Value = "RMS:"
        TextCellType14.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.SheetView1.Cells.Get(1, 1).CellType = TextCellType14
        Me.SheetView1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SheetView1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType15.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.SheetView1.Cells.Get(2, 0).CellType = TextCellType15
        Me.SheetView1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SheetView1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.SheetView1.Cells.Get(2, 0).Value = "I1"
        TextCellType16.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.SheetView1.Cells.Get(2, 1).CellType = TextCellType16
        Me.SheetView1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SheetView1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.SheetView1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SheetView1.ColumnFooter.Columns.Default.Width = 80.0!
        Me.SheetView1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SheetView1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SheetView1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SheetView1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SheetView1.Columns.Default.Width = 80.0!
        Me.SheetView1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SheetView1.Columns.Get(0).Width = 75.0!
        Me.SheetView1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SheetView1.Columns.Get(1).Width = 70.0!
        TextCellType17.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Never
        Me.SheetView1.DefaultStyle.CellType = TextCellType17
        Me.SheetView1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.SheetView1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.DefaultStyle.Parent = "DataAreaDefault"
        Me.SheetView1.DefaultStyle.Renderer = TextCellType17
        Me.SheetView1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.SheetView1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SheetView1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.SheetView1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.SheetView1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.SheetView1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SheetView1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.SheetView1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.SheetView1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.SheetView1.RowHeader.Columns.Default.Resizable = False
        Me.SheetView1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SheetView1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SheetView1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SheetView1.RowHeader.Visible = False
        Me.SheetView1.Rows.Default.Height = 15.0!
        Me.SheetView1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelChartLegend
        '
        Me.PanelChartLegend.Controls.Add(Me.ChartLegend)
        resources.ApplyResources(Me.PanelChartLegend, "PanelChartLegend")
        Me.PanelChartLegend.Name = "PanelChartLegend"
        '
        'FormDCCurrentSpectrum
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChart)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelRight)
        Me.KeyPreview = True
        Me.Name = "FormDCCurrentSpectrum"
        Me.PanelTop.ResumeLayout(False)
        Me.PanelChart.ResumeLayout(False)
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChartTools.ResumeLayout(False)
        Me.PanelMiddle.ResumeLayout(False)
        Me.grpShowLines.ResumeLayout(False)
        Me.grpFunctions.ResumeLayout(False)
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelGridSpectrum.ResumeLayout(False)
        CType(Me.gridSpectrum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridSpectrum_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelRight.ResumeLayout(False)
        Me.PanelTestData.ResumeLayout(False)
        CType(Me.gridTestData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SheetView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChartLegend.ResumeLayout(False)
        Me.ResumeLayout(False)

	End Sub
End Class
