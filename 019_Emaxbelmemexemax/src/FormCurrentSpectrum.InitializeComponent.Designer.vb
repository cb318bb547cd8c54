Partial Class FormCurrentSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCurrentSpectrum))
        Dim BevelBorder1 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder2 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType4 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType5 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType6 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder3 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType7 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType8 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType9 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder4 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType10 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType11 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType12 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder5 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType13 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType14 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType15 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType16 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType17 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType18 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType19 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType20 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType21 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType22 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType23 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType24 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType25 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType26 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType27 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType28 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType29 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType30 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType31 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType32 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType33 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType34 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType35 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType36 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType37 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType38 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType39 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType40 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType41 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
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
        Me.cbSwirlEffect = New System.Windows.Forms.CheckBox()
        Me.chkVerticle = New System.Windows.Forms.CheckBox()
        Me.chkI1 = New System.Windows.Forms.CheckBox()
        Me.chkI3 = New System.Windows.Forms.CheckBox()
        Me.chkI2 = New System.Windows.Forms.CheckBox()
        Me.chkAlarms = New System.Windows.Forms.CheckBox()
        Me.grpFunctions = New System.Windows.Forms.GroupBox()
        Me.btnLineFrequency = New System.Windows.Forms.Button()
        Me.btn5thHarmonic = New System.Windows.Forms.Button()
        Me.cmdSelectSpeed = New System.Windows.Forms.Button()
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
        Me.gridTestData_Sheet1 = New FarPoint.Win.Spread.SheetView()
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
        CType(Me.gridTestData_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.grpShowLines.Controls.Add(Me.cbSwirlEffect)
        Me.grpShowLines.Controls.Add(Me.chkVerticle)
        Me.grpShowLines.Controls.Add(Me.chkI1)
        Me.grpShowLines.Controls.Add(Me.chkI3)
        Me.grpShowLines.Controls.Add(Me.chkI2)
        Me.grpShowLines.Controls.Add(Me.chkAlarms)
        resources.ApplyResources(Me.grpShowLines, "grpShowLines")
        Me.grpShowLines.Name = "grpShowLines"
        Me.grpShowLines.TabStop = False
        '
        'cbSwirlEffect
        '
        resources.ApplyResources(Me.cbSwirlEffect, "cbSwirlEffect")
        Me.cbSwirlEffect.Checked = True
        Me.cbSwirlEffect.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbSwirlEffect.Name = "cbSwirlEffect"
        Me.cbSwirlEffect.UseVisualStyleBackColor = True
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
        'chkAlarms
        '
        resources.ApplyResources(Me.chkAlarms, "chkAlarms")
        Me.chkAlarms.Name = "chkAlarms"
        '
        'grpFunctions
        '
        Me.grpFunctions.Controls.Add(Me.btnLineFrequency)
        Me.grpFunctions.Controls.Add(Me.btn5thHarmonic)
        Me.grpFunctions.Controls.Add(Me.cmdSelectSpeed)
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
        'btnLineFrequency
        '
        resources.ApplyResources(Me.btnLineFrequency, "btnLineFrequency")
        Me.btnLineFrequency.Name = "btnLineFrequency"
        Me.btnLineFrequency.UseVisualStyleBackColor = True
        '
        'btn5thHarmonic
        '
        resources.ApplyResources(Me.btn5thHarmonic, "btn5thHarmonic")
        Me.btn5thHarmonic.Name = "btn5thHarmonic"
        Me.btn5thHarmonic.UseVisualStyleBackColor = True
        '
        'cmdSelectSpeed
        '
        resources.ApplyResources(Me.cmdSelectSpeed, "cmdSelectSpeed")
        Me.cmdSelectSpeed.Name = "cmdSelectSpeed"
        Me.cmdSelectSpeed.UseVisualStyleBackColor = True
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
        Me.gridSpectrum.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Cells
        Me.gridSpectrum.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.gridSpectrum_Sheet1})
        Me.gridSpectrum.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'gridSpectrum_Sheet1
        '
        Me.gridSpectrum_Sheet1.Reset()
        Me.gridSpectrum_Sheet1.SheetName = "Sheet1"
        Me.gridSpectrum_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.gridSpectrum_Sheet1.ColumnCount = 3
        Me.gridSpectrum_Sheet1.RowCount = 5
        Me.gridSpectrum_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CleanSkin2", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).Border = BevelBorder1
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).CellType = TextCellType1
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).CellType = TextCellType2
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).Value = "Peak db Level"
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).CellType = TextCellType3
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).Value = "Cursor"
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Border = BevelBorder2
        TextCellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).CellType = TextCellType4
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Value = "Frequency"
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).BackColor = System.Drawing.Color.Gainsboro
        TextCellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).CellType = TextCellType5
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        TextCellType6.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).CellType = TextCellType6
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Border = BevelBorder3
        TextCellType7.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).CellType = TextCellType7
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Value = "I1"
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).BackColor = System.Drawing.Color.Gainsboro
        TextCellType8.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).CellType = TextCellType8
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        TextCellType9.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).CellType = TextCellType9
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(3, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(3, 0).Border = BevelBorder4
        TextCellType10.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(3, 0).CellType = TextCellType10
        Me.gridSpectrum_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(3, 0).Value = "I2"
        Me.gridSpectrum_Sheet1.Cells.Get(3, 1).BackColor = System.Drawing.Color.Gainsboro
        TextCellType11.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(3, 1).CellType = TextCellType11
        Me.gridSpectrum_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(3, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(3, 1).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(3, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        TextCellType12.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(3, 2).CellType = TextCellType12
        Me.gridSpectrum_Sheet1.Cells.Get(3, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(3, 2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(4, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(4, 0).Border = BevelBorder5
        TextCellType13.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(4, 0).CellType = TextCellType13
        Me.gridSpectrum_Sheet1.Cells.Get(4, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(4, 0).Value = "I3"
        Me.gridSpectrum_Sheet1.Cells.Get(4, 1).BackColor = System.Drawing.Color.Gainsboro
        TextCellType14.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(4, 1).CellType = TextCellType14
        Me.gridSpectrum_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(4, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(4, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(4, 1).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(4, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        TextCellType15.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(4, 2).CellType = TextCellType15
        Me.gridSpectrum_Sheet1.Cells.Get(4, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(4, 2).ForeColor = System.Drawing.Color.Green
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
        Me.gridSpectrum_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Columns.Get(1).Label = "Peak dB Level"
        Me.gridSpectrum_Sheet1.Columns.Get(1).Locked = True
        Me.gridSpectrum_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Columns.Get(2).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Columns.Get(2).Label = "Cursor"
        Me.gridSpectrum_Sheet1.Columns.Get(2).Locked = True
        TextCellType16.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.DefaultStyle.CellType = TextCellType16
        Me.gridSpectrum_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.DefaultStyle.Locked = True
        Me.gridSpectrum_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.gridSpectrum_Sheet1.DefaultStyle.Renderer = TextCellType16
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
        Me.gridSpectrum_Sheet1.RowHeader.Cells.Get(1, 0).Value = "Frequency"
        Me.gridSpectrum_Sheet1.RowHeader.Cells.Get(2, 0).Value = "I1"
        Me.gridSpectrum_Sheet1.RowHeader.Cells.Get(3, 0).Value = "I2"
        Me.gridSpectrum_Sheet1.RowHeader.Cells.Get(4, 0).Value = "I3"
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
        Me.gridSpectrum_Sheet1.Rows.Get(3).Height = 16.0!
        Me.gridSpectrum_Sheet1.Rows.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Rows.Get(3).Label = "I2"
        Me.gridSpectrum_Sheet1.Rows.Get(4).Height = 16.0!
        Me.gridSpectrum_Sheet1.Rows.Get(4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Rows.Get(4).Label = "I3"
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
        Me.gridTestData.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Cells
        Me.gridTestData.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.gridTestData_Sheet1})
        Me.gridTestData.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'gridTestData_Sheet1
        '
        Me.gridTestData_Sheet1.Reset()
        Me.gridTestData_Sheet1.SheetName = "Sheet1"
        Me.gridTestData_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.gridTestData_Sheet1.ColumnCount = 2
        Me.gridTestData_Sheet1.RowCount = 12
        Me.gridTestData_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin3", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.None, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        TextCellType17.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(0, 0).CellType = TextCellType17
        Me.gridTestData_Sheet1.Cells.Get(0, 0).ColumnSpan = 2
        Me.gridTestData_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridTestData_Sheet1.Cells.Get(0, 0).Value = "Test Data"
        TextCellType18.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(0, 1).CellType = TextCellType18
        Me.gridTestData_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridTestData_Sheet1.Cells.Get(0, 1).Value = "Test Data"
        TextCellType19.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(1, 0).CellType = TextCellType19
        Me.gridTestData_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridTestData_Sheet1.Cells.Get(1, 0).Value = "RMS:"
        TextCellType20.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(1, 1).CellType = TextCellType20
        Me.gridTestData_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType21.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(2, 0).CellType = TextCellType21
        Me.gridTestData_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.gridTestData_Sheet1.Cells.Get(2, 0).Value = "I1"
        TextCellType22.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(2, 1).CellType = TextCellType22
        Me.gridTestData_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType23.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(3, 0).CellType = TextCellType23
        Me.gridTestData_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.gridTestData_Sheet1.Cells.Get(3, 0).Value = "I2"
        TextCellType24.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(3, 1).CellType = TextCellType24
        Me.gridTestData_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType25.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(4, 0).CellType = TextCellType25
        Me.gridTestData_Sheet1.Cells.Get(4, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(4, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.gridTestData_Sheet1.Cells.Get(4, 0).Value = "I3"
        TextCellType26.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(4, 1).CellType = TextCellType26
        Me.gridTestData_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Cells.Get(4, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType27.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(5, 0).CellType = TextCellType27
        Me.gridTestData_Sheet1.Cells.Get(5, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(5, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridTestData_Sheet1.Cells.Get(5, 0).Value = "%FLA:"
        TextCellType28.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(5, 1).CellType = TextCellType28
        Me.gridTestData_Sheet1.Cells.Get(5, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Cells.Get(5, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType29.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(6, 0).CellType = TextCellType29
        Me.gridTestData_Sheet1.Cells.Get(6, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(6, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.gridTestData_Sheet1.Cells.Get(6, 0).Value = "I1"
        TextCellType30.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(6, 1).CellType = TextCellType30
        Me.gridTestData_Sheet1.Cells.Get(6, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Cells.Get(6, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType31.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(7, 0).CellType = TextCellType31
        Me.gridTestData_Sheet1.Cells.Get(7, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(7, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.gridTestData_Sheet1.Cells.Get(7, 0).Value = "I2"
        TextCellType32.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(7, 1).CellType = TextCellType32
        Me.gridTestData_Sheet1.Cells.Get(7, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Cells.Get(7, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType33.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(8, 0).CellType = TextCellType33
        Me.gridTestData_Sheet1.Cells.Get(8, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(8, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.gridTestData_Sheet1.Cells.Get(8, 0).Value = "I3"
        TextCellType34.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(8, 1).CellType = TextCellType34
        Me.gridTestData_Sheet1.Cells.Get(8, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Cells.Get(8, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType35.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(9, 0).CellType = TextCellType35
        Me.gridTestData_Sheet1.Cells.Get(9, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(9, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType36.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(9, 1).CellType = TextCellType36
        Me.gridTestData_Sheet1.Cells.Get(9, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Cells.Get(9, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType37.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(10, 0).CellType = TextCellType37
        Me.gridTestData_Sheet1.Cells.Get(10, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(10, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridTestData_Sheet1.Cells.Get(10, 0).Value = "Speed(RPM)"
        TextCellType38.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(10, 1).CellType = TextCellType38
        Me.gridTestData_Sheet1.Cells.Get(10, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Cells.Get(10, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        TextCellType39.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(11, 0).CellType = TextCellType39
        Me.gridTestData_Sheet1.Cells.Get(11, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Cells.Get(11, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridTestData_Sheet1.Cells.Get(11, 0).Value = "Slip (%)"
        TextCellType40.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.Cells.Get(11, 1).CellType = TextCellType40
        Me.gridTestData_Sheet1.Cells.Get(11, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Cells.Get(11, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridTestData_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridTestData_Sheet1.ColumnFooter.Columns.Default.Width = 80.0!
        Me.gridTestData_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridTestData_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridTestData_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridTestData_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridTestData_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridTestData_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridTestData_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridTestData_Sheet1.Columns.Default.Width = 80.0!
        Me.gridTestData_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridTestData_Sheet1.Columns.Get(0).Width = 75.0!
        Me.gridTestData_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridTestData_Sheet1.Columns.Get(1).Width = 70.0!
        TextCellType41.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridTestData_Sheet1.DefaultStyle.CellType = TextCellType41
        Me.gridTestData_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridTestData_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridTestData_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.gridTestData_Sheet1.DefaultStyle.Renderer = TextCellType41
        Me.gridTestData_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.gridTestData_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridTestData_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridTestData_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.gridTestData_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridTestData_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.gridTestData_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridTestData_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridTestData_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.gridTestData_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridTestData_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.gridTestData_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.gridTestData_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridTestData_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridTestData_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridTestData_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridTestData_Sheet1.RowHeader.Visible = False
        Me.gridTestData_Sheet1.Rows.Default.Height = 15.0!
        Me.gridTestData_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelChartLegend
        '
        Me.PanelChartLegend.Controls.Add(Me.ChartLegend)
        resources.ApplyResources(Me.PanelChartLegend, "PanelChartLegend")
        Me.PanelChartLegend.Name = "PanelChartLegend"
        '
        'FormCurrentSpectrum
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChart)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelRight)
        Me.KeyPreview = True
        Me.Name = "FormCurrentSpectrum"
        Me.PanelTop.ResumeLayout(False)
        Me.PanelChart.ResumeLayout(False)
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChartTools.ResumeLayout(False)
        Me.PanelMiddle.ResumeLayout(False)
        Me.grpShowLines.ResumeLayout(False)
        Me.grpShowLines.PerformLayout()
        Me.grpFunctions.ResumeLayout(False)
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelGridSpectrum.ResumeLayout(False)
        CType(Me.gridSpectrum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridSpectrum_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelRight.ResumeLayout(False)
        Me.PanelTestData.ResumeLayout(False)
        CType(Me.gridTestData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridTestData_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChartLegend.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
