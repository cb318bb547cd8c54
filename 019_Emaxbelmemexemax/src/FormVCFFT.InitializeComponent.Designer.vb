Partial Class FormVCFFT
    Inherits ClsFormControlUtil

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVCFFT))
        Dim EmptyBorder1 As FarPoint.Win.EmptyBorder = New FarPoint.Win.EmptyBorder()
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim EmptyBorder2 As FarPoint.Win.EmptyBorder = New FarPoint.Win.EmptyBorder()
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType4 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim EmptyBorder3 As FarPoint.Win.EmptyBorder = New FarPoint.Win.EmptyBorder()
        Dim TextCellType5 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType6 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim EmptyBorder4 As FarPoint.Win.EmptyBorder = New FarPoint.Win.EmptyBorder()
        Dim TextCellType7 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType8 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim EmptyBorder5 As FarPoint.Win.EmptyBorder = New FarPoint.Win.EmptyBorder()
        Dim TextCellType9 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType10 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim EmptyBorder6 As FarPoint.Win.EmptyBorder = New FarPoint.Win.EmptyBorder()
        Dim TextCellType11 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType12 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim EmptyBorder7 As FarPoint.Win.EmptyBorder = New FarPoint.Win.EmptyBorder()
        Dim TextCellType13 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType14 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim EmptyBorder8 As FarPoint.Win.EmptyBorder = New FarPoint.Win.EmptyBorder()
        Dim TextCellType15 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType16 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim EmptyBorder9 As FarPoint.Win.EmptyBorder = New FarPoint.Win.EmptyBorder()
        Dim TextCellType17 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType18 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim EmptyBorder10 As FarPoint.Win.EmptyBorder = New FarPoint.Win.EmptyBorder()
        Dim TextCellType19 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType20 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim EmptyBorder11 As FarPoint.Win.EmptyBorder = New FarPoint.Win.EmptyBorder()
        Dim TextCellType21 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType22 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType23 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Me.PanelRight = New System.Windows.Forms.Panel()
        Me.PanelNP = New System.Windows.Forms.Panel()
        Me.PanelChartlegend = New System.Windows.Forms.Panel()
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.ConditionCodeControl1 = New healthLevelControl()
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.fraPhase1 = New System.Windows.Forms.GroupBox()
        Me.chkV1 = New System.Windows.Forms.CheckBox()
        Me.chkI1 = New System.Windows.Forms.CheckBox()
        Me.chkV12 = New System.Windows.Forms.CheckBox()
        Me.cmdTogglePhase3On = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdToggleVVOff = New System.Windows.Forms.Button()
        Me.cmdToggleVOff = New System.Windows.Forms.Button()
        Me.cmdTogglePhase2On = New System.Windows.Forms.Button()
        Me.cmdTogglePhase1Off = New System.Windows.Forms.Button()
        Me.cmdToggleIOff = New System.Windows.Forms.Button()
        Me.cmdTogglePhase1On = New System.Windows.Forms.Button()
        Me.cmdTogglePhase2Off = New System.Windows.Forms.Button()
        Me.fraPhase3 = New System.Windows.Forms.GroupBox()
        Me.chkV13 = New System.Windows.Forms.CheckBox()
        Me.chkV3 = New System.Windows.Forms.CheckBox()
        Me.chkI3 = New System.Windows.Forms.CheckBox()
        Me.cmdToggleVVOn = New System.Windows.Forms.Button()
        Me.cmdTogglePhase3Off = New System.Windows.Forms.Button()
        Me.cmdToggleVOn = New System.Windows.Forms.Button()
        Me.fraPhase2 = New System.Windows.Forms.GroupBox()
        Me.chkV23 = New System.Windows.Forms.CheckBox()
        Me.chkV2 = New System.Windows.Forms.CheckBox()
        Me.chkI2 = New System.Windows.Forms.CheckBox()
        Me.cmdToggleIOn = New System.Windows.Forms.Button()
        Me.grpOptions = New System.Windows.Forms.GroupBox()
        Me.optDB = New System.Windows.Forms.RadioButton()
        Me.optLinear = New System.Windows.Forms.RadioButton()
        Me.grpFunctions = New System.Windows.Forms.GroupBox()
        Me.chkVerticle = New System.Windows.Forms.CheckBox()
        Me.cmdAddTables = New System.Windows.Forms.Button()
        Me.cmdClearLabels = New System.Windows.Forms.Button()
        Me.cmdAddLabels = New System.Windows.Forms.Button()
        Me.cmdAddBoth = New System.Windows.Forms.Button()
        Me.cmdClearBoth = New System.Windows.Forms.Button()
        Me.cmdClearTables = New System.Windows.Forms.Button()
        Me.cboTol = New System.Windows.Forms.ComboBox()
        Me.lblTolerance = New System.Windows.Forms.Label()
        Me.cmdFindPeak = New System.Windows.Forms.Button()
        Me.cmdRight = New System.Windows.Forms.Button()
        Me.cmdLeft = New System.Windows.Forms.Button()
        Me.GridCursor = New FarPoint.Win.Spread.FpSpread()
        Me.GridCursor_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelChart = New System.Windows.Forms.Panel()
        Me.PanelScroll = New System.Windows.Forms.Panel()
        Me.ScrollHChart = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
        Me.PanelRight.SuspendLayout()
        Me.PanelChartlegend.SuspendLayout()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTop.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.fraPhase1.SuspendLayout()
        Me.fraPhase3.SuspendLayout()
        Me.fraPhase2.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.grpFunctions.SuspendLayout()
        CType(Me.GridCursor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridCursor_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChart.SuspendLayout()
        Me.PanelScroll.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelRight
        '
        resources.ApplyResources(Me.PanelRight, "PanelRight")
        Me.PanelRight.BackColor = System.Drawing.Color.White
        Me.PanelRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelRight.Controls.Add(Me.PanelNP)
        Me.PanelRight.Controls.Add(Me.PanelChartlegend)
        Me.PanelRight.Name = "PanelRight"
        '
        'PanelNP
        '
        resources.ApplyResources(Me.PanelNP, "PanelNP")
        Me.PanelNP.Name = "PanelNP"
        '
        'PanelChartlegend
        '
        Me.PanelChartlegend.BackColor = System.Drawing.Color.White
        Me.PanelChartlegend.Controls.Add(Me.ChartLegend)
        resources.ApplyResources(Me.PanelChartlegend, "PanelChartlegend")
        Me.PanelChartlegend.Name = "PanelChartlegend"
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
        resources.ApplyResources(Me.chart, "chart")
        Me.chart.Name = "chart"
        Me.chart.PropBag = resources.GetString("chart.PropBag")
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
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.References = Nothing
        Me.ConditionCodeControl1.SelectedAsset = Nothing
        Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
        Me.ConditionCodeControl1.HealthName = Nothing
        Me.ConditionCodeControl1.HealthLevelID = 0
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
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.GroupBox1)
        Me.PanelBottom.Controls.Add(Me.grpOptions)
        Me.PanelBottom.Controls.Add(Me.grpFunctions)
        Me.PanelBottom.Controls.Add(Me.GridCursor)
        Me.PanelBottom.Name = "PanelBottom"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.fraPhase1)
        Me.GroupBox1.Controls.Add(Me.cmdTogglePhase3On)
        Me.GroupBox1.Controls.Add(Me.cmdToggleVVOff)
        Me.GroupBox1.Controls.Add(Me.cmdToggleVOff)
        Me.GroupBox1.Controls.Add(Me.cmdTogglePhase2On)
        Me.GroupBox1.Controls.Add(Me.cmdTogglePhase1Off)
        Me.GroupBox1.Controls.Add(Me.cmdToggleIOff)
        Me.GroupBox1.Controls.Add(Me.cmdTogglePhase1On)
        Me.GroupBox1.Controls.Add(Me.cmdTogglePhase2Off)
        Me.GroupBox1.Controls.Add(Me.fraPhase3)
        Me.GroupBox1.Controls.Add(Me.cmdToggleVVOn)
        Me.GroupBox1.Controls.Add(Me.cmdTogglePhase3Off)
        Me.GroupBox1.Controls.Add(Me.cmdToggleVOn)
        Me.GroupBox1.Controls.Add(Me.fraPhase2)
        Me.GroupBox1.Controls.Add(Me.cmdToggleIOn)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'fraPhase1
        '
        Me.fraPhase1.Controls.Add(Me.chkV1)
        Me.fraPhase1.Controls.Add(Me.chkI1)
        Me.fraPhase1.Controls.Add(Me.chkV12)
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
        'chkV12
        '
        resources.ApplyResources(Me.chkV12, "chkV12")
        Me.chkV12.Name = "chkV12"
        '
        'cmdTogglePhase3On
        '
        resources.ApplyResources(Me.cmdTogglePhase3On, "cmdTogglePhase3On")
        Me.cmdTogglePhase3On.ImageList = Me.ImageList1
        Me.cmdTogglePhase3On.Name = "cmdTogglePhase3On"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "icon-x.png")
        Me.ImageList1.Images.SetKeyName(1, "icon-checkmark.png")
        '
        'cmdToggleVVOff
        '
        resources.ApplyResources(Me.cmdToggleVVOff, "cmdToggleVVOff")
        Me.cmdToggleVVOff.ImageList = Me.ImageList1
        Me.cmdToggleVVOff.Name = "cmdToggleVVOff"
        '
        'cmdToggleVOff
        '
        resources.ApplyResources(Me.cmdToggleVOff, "cmdToggleVOff")
        Me.cmdToggleVOff.ImageList = Me.ImageList1
        Me.cmdToggleVOff.Name = "cmdToggleVOff"
        '
        'cmdTogglePhase2On
        '
        resources.ApplyResources(Me.cmdTogglePhase2On, "cmdTogglePhase2On")
        Me.cmdTogglePhase2On.ImageList = Me.ImageList1
        Me.cmdTogglePhase2On.Name = "cmdTogglePhase2On"
        '
        'cmdTogglePhase1Off
        '
        resources.ApplyResources(Me.cmdTogglePhase1Off, "cmdTogglePhase1Off")
        Me.cmdTogglePhase1Off.ImageList = Me.ImageList1
        Me.cmdTogglePhase1Off.Name = "cmdTogglePhase1Off"
        '
        'cmdToggleIOff
        '
        resources.ApplyResources(Me.cmdToggleIOff, "cmdToggleIOff")
        Me.cmdToggleIOff.ImageList = Me.ImageList1
        Me.cmdToggleIOff.Name = "cmdToggleIOff"
        '
        'cmdTogglePhase1On
        '
        resources.ApplyResources(Me.cmdTogglePhase1On, "cmdTogglePhase1On")
        Me.cmdTogglePhase1On.ImageList = Me.ImageList1
        Me.cmdTogglePhase1On.Name = "cmdTogglePhase1On"
        '
        'cmdTogglePhase2Off
        '
        resources.ApplyResources(Me.cmdTogglePhase2Off, "cmdTogglePhase2Off")
        Me.cmdTogglePhase2Off.ImageList = Me.ImageList1
        Me.cmdTogglePhase2Off.Name = "cmdTogglePhase2Off"
        '
        'fraPhase3
        '
        Me.fraPhase3.Controls.Add(Me.chkV13)
        Me.fraPhase3.Controls.Add(Me.chkV3)
        Me.fraPhase3.Controls.Add(Me.chkI3)
        resources.ApplyResources(Me.fraPhase3, "fraPhase3")
        Me.fraPhase3.Name = "fraPhase3"
        Me.fraPhase3.TabStop = False
        '
        'chkV13
        '
        resources.ApplyResources(Me.chkV13, "chkV13")
        Me.chkV13.Name = "chkV13"
        '
        'chkV3
        '
        resources.ApplyResources(Me.chkV3, "chkV3")
        Me.chkV3.Name = "chkV3"
        '
        'chkI3
        '
        resources.ApplyResources(Me.chkI3, "chkI3")
        Me.chkI3.Name = "chkI3"
        '
        'cmdToggleVVOn
        '
        resources.ApplyResources(Me.cmdToggleVVOn, "cmdToggleVVOn")
        Me.cmdToggleVVOn.ImageList = Me.ImageList1
        Me.cmdToggleVVOn.Name = "cmdToggleVVOn"
        '
        'cmdTogglePhase3Off
        '
        resources.ApplyResources(Me.cmdTogglePhase3Off, "cmdTogglePhase3Off")
        Me.cmdTogglePhase3Off.ImageList = Me.ImageList1
        Me.cmdTogglePhase3Off.Name = "cmdTogglePhase3Off"
        '
        'cmdToggleVOn
        '
        resources.ApplyResources(Me.cmdToggleVOn, "cmdToggleVOn")
        Me.cmdToggleVOn.ImageList = Me.ImageList1
        Me.cmdToggleVOn.Name = "cmdToggleVOn"
        '
        'fraPhase2
        '
        Me.fraPhase2.Controls.Add(Me.chkV23)
        Me.fraPhase2.Controls.Add(Me.chkV2)
        Me.fraPhase2.Controls.Add(Me.chkI2)
        resources.ApplyResources(Me.fraPhase2, "fraPhase2")
        Me.fraPhase2.Name = "fraPhase2"
        Me.fraPhase2.TabStop = False
        '
        'chkV23
        '
        resources.ApplyResources(Me.chkV23, "chkV23")
        Me.chkV23.Name = "chkV23"
        '
        'chkV2
        '
        resources.ApplyResources(Me.chkV2, "chkV2")
        Me.chkV2.Name = "chkV2"
        '
        'chkI2
        '
        resources.ApplyResources(Me.chkI2, "chkI2")
        Me.chkI2.Name = "chkI2"
        '
        'cmdToggleIOn
        '
        resources.ApplyResources(Me.cmdToggleIOn, "cmdToggleIOn")
        Me.cmdToggleIOn.ImageList = Me.ImageList1
        Me.cmdToggleIOn.Name = "cmdToggleIOn"
        '
        'grpOptions
        '
        Me.grpOptions.Controls.Add(Me.optDB)
        Me.grpOptions.Controls.Add(Me.optLinear)
        resources.ApplyResources(Me.grpOptions, "grpOptions")
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.TabStop = False
        '
        'optDB
        '
        resources.ApplyResources(Me.optDB, "optDB")
        Me.optDB.Name = "optDB"
        '
        'optLinear
        '
        resources.ApplyResources(Me.optLinear, "optLinear")
        Me.optLinear.Name = "optLinear"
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
        Me.grpFunctions.Controls.Add(Me.cboTol)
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
        'cboTol
        '
        resources.ApplyResources(Me.cboTol, "cboTol")
        Me.cboTol.Name = "cboTol"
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
        'GridCursor
        '
        resources.ApplyResources(Me.GridCursor, "GridCursor")
        Me.GridCursor.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.GridCursor.ClipboardOptions = FarPoint.Win.Spread.ClipboardOptions.NoHeaders
        Me.GridCursor.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.GridCursor.Name = "GridCursor"
        Me.GridCursor.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Sheet
        Me.GridCursor.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.GridCursor_Sheet1})
        Me.GridCursor.TabStripPolicy = FarPoint.Win.Spread.TabStripPolicy.Always
        Me.GridCursor.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'GridCursor_Sheet1
        '
        Me.GridCursor_Sheet1.Reset()
        Me.GridCursor_Sheet1.SheetName = "Sheet1"
        Me.GridCursor_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.GridCursor_Sheet1.ColumnCount = 2
        Me.GridCursor_Sheet1.RowCount = 11
        Me.GridCursor_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin2", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer)), FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.GridCursor_Sheet1.Cells.Get(0, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(0, 0).Border = EmptyBorder1
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(0, 0).CellType = TextCellType1
        Me.GridCursor_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(0, 1).CellType = TextCellType2
        Me.GridCursor_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(0, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(0, 1).Value = "Cursor"
        Me.GridCursor_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(1, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(1, 0).Border = EmptyBorder2
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(1, 0).CellType = TextCellType3
        Me.GridCursor_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(1, 0).Value = "Frequency"
        Me.GridCursor_Sheet1.Cells.Get(1, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(1, 1).CellType = TextCellType4
        Me.GridCursor_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(1, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(2, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(2, 0).Border = EmptyBorder3
        TextCellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(2, 0).CellType = TextCellType5
        Me.GridCursor_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(2, 0).Value = "Current 1"
        Me.GridCursor_Sheet1.Cells.Get(2, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType6.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(2, 1).CellType = TextCellType6
        Me.GridCursor_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(2, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(3, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(3, 0).Border = EmptyBorder4
        TextCellType7.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(3, 0).CellType = TextCellType7
        Me.GridCursor_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(3, 0).Value = "Current 2"
        Me.GridCursor_Sheet1.Cells.Get(3, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType8.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(3, 1).CellType = TextCellType8
        Me.GridCursor_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(3, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(3, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(4, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(4, 0).Border = EmptyBorder5
        TextCellType9.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(4, 0).CellType = TextCellType9
        Me.GridCursor_Sheet1.Cells.Get(4, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(4, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(4, 0).Value = "Current 3"
        Me.GridCursor_Sheet1.Cells.Get(4, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType10.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(4, 1).CellType = TextCellType10
        Me.GridCursor_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(4, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(4, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(4, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(5, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(5, 0).Border = EmptyBorder6
        TextCellType11.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(5, 0).CellType = TextCellType11
        Me.GridCursor_Sheet1.Cells.Get(5, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(5, 0).ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridCursor_Sheet1.Cells.Get(5, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(5, 0).Locked = False
        Me.GridCursor_Sheet1.Cells.Get(5, 0).Value = "Voltage 1"
        Me.GridCursor_Sheet1.Cells.Get(5, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType12.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(5, 1).CellType = TextCellType12
        Me.GridCursor_Sheet1.Cells.Get(5, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(5, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(6, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(6, 0).Border = EmptyBorder7
        TextCellType13.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(6, 0).CellType = TextCellType13
        Me.GridCursor_Sheet1.Cells.Get(6, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(6, 0).ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridCursor_Sheet1.Cells.Get(6, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(6, 0).Locked = False
        Me.GridCursor_Sheet1.Cells.Get(6, 0).Value = "Voltage 2"
        Me.GridCursor_Sheet1.Cells.Get(6, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType14.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(6, 1).CellType = TextCellType14
        Me.GridCursor_Sheet1.Cells.Get(6, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(6, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(7, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(7, 0).Border = EmptyBorder8
        TextCellType15.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(7, 0).CellType = TextCellType15
        Me.GridCursor_Sheet1.Cells.Get(7, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(7, 0).ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridCursor_Sheet1.Cells.Get(7, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(7, 0).Locked = False
        Me.GridCursor_Sheet1.Cells.Get(7, 0).Value = "Voltage 3"
        Me.GridCursor_Sheet1.Cells.Get(7, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType16.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(7, 1).CellType = TextCellType16
        Me.GridCursor_Sheet1.Cells.Get(7, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(7, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(8, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(8, 0).Border = EmptyBorder9
        TextCellType17.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(8, 0).CellType = TextCellType17
        Me.GridCursor_Sheet1.Cells.Get(8, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(8, 0).ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridCursor_Sheet1.Cells.Get(8, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(8, 0).Locked = False
        Me.GridCursor_Sheet1.Cells.Get(8, 0).Value = "Voltage 1-2"
        Me.GridCursor_Sheet1.Cells.Get(8, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType18.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(8, 1).CellType = TextCellType18
        Me.GridCursor_Sheet1.Cells.Get(8, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(8, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(9, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(9, 0).Border = EmptyBorder10
        TextCellType19.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(9, 0).CellType = TextCellType19
        Me.GridCursor_Sheet1.Cells.Get(9, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(9, 0).ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridCursor_Sheet1.Cells.Get(9, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(9, 0).Locked = False
        Me.GridCursor_Sheet1.Cells.Get(9, 0).Value = "Voltage 2-3"
        Me.GridCursor_Sheet1.Cells.Get(9, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType20.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(9, 1).CellType = TextCellType20
        Me.GridCursor_Sheet1.Cells.Get(9, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(9, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(10, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(10, 0).Border = EmptyBorder11
        TextCellType21.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(10, 0).CellType = TextCellType21
        Me.GridCursor_Sheet1.Cells.Get(10, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(10, 0).ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridCursor_Sheet1.Cells.Get(10, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(10, 0).Locked = False
        Me.GridCursor_Sheet1.Cells.Get(10, 0).Value = "Voltage 1-3"
        Me.GridCursor_Sheet1.Cells.Get(10, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType22.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.Cells.Get(10, 1).CellType = TextCellType22
        Me.GridCursor_Sheet1.Cells.Get(10, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(10, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.ColumnFooter.Columns.Default.Resizable = False
        Me.GridCursor_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.ColumnFooter.Columns.Default.Width = 70.0!
        Me.GridCursor_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Cursor"
        Me.GridCursor_Sheet1.ColumnHeader.Columns.Default.Resizable = False
        Me.GridCursor_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.GridCursor_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.Columns.Default.Resizable = False
        Me.GridCursor_Sheet1.Columns.Default.Width = 70.0!
        Me.GridCursor_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Columns.Get(0).Locked = True
        Me.GridCursor_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Columns.Get(1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Columns.Get(1).Label = "Cursor"
        Me.GridCursor_Sheet1.Columns.Get(1).Locked = True
        Me.GridCursor_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType23.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Enhanced
        Me.GridCursor_Sheet1.DefaultStyle.CellType = TextCellType23
        Me.GridCursor_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.DefaultStyle.Locked = True
        Me.GridCursor_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.GridCursor_Sheet1.DefaultStyle.Renderer = TextCellType23
        Me.GridCursor_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.GridCursor_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GridCursor_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.GridCursor_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.GridCursor_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.GridCursor_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GridCursor_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.GridCursor_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.GridCursor_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.GridCursor_Sheet1.RestrictColumns = True
        Me.GridCursor_Sheet1.RowHeader.Cells.Get(1, 0).Value = "Frequency"
        Me.GridCursor_Sheet1.RowHeader.Cells.Get(2, 0).Value = "I1"
        Me.GridCursor_Sheet1.RowHeader.Cells.Get(3, 0).Value = "I2"
        Me.GridCursor_Sheet1.RowHeader.Cells.Get(4, 0).Value = "I3"
        Me.GridCursor_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.GridCursor_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.RowHeader.Columns.Get(0).Width = 69.0!
        Me.GridCursor_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.GridCursor_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.RowHeader.Visible = False
        Me.GridCursor_Sheet1.Rows.Default.Height = 14.0!
        Me.GridCursor_Sheet1.Rows.Get(0).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(1).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(1).Label = "Frequency"
        Me.GridCursor_Sheet1.Rows.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(2).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(2).Label = "I1"
        Me.GridCursor_Sheet1.Rows.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(3).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(3).Label = "I2"
        Me.GridCursor_Sheet1.Rows.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(4).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(4).Label = "I3"
        Me.GridCursor_Sheet1.Rows.Get(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(5).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(6).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(7).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(8).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(9).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(10).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelChart
        '
        resources.ApplyResources(Me.PanelChart, "PanelChart")
        Me.PanelChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChart.Controls.Add(Me.chart)
        Me.PanelChart.Controls.Add(Me.PanelScroll)
        Me.PanelChart.Name = "PanelChart"
        '
        'PanelScroll
        '
        Me.PanelScroll.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelScroll.Controls.Add(Me.ScrollHChart)
        Me.PanelScroll.Controls.Add(Me.cboScale)
        resources.ApplyResources(Me.PanelScroll, "PanelScroll")
        Me.PanelScroll.Name = "PanelScroll"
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
        'FormVCFFT
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChart)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelRight)
        Me.Controls.Add(Me.PanelBottom)
        Me.KeyPreview = True
        Me.Name = "FormVCFFT"
        Me.PanelRight.ResumeLayout(False)
        Me.PanelChartlegend.ResumeLayout(False)
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.PanelBottom.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.fraPhase1.ResumeLayout(False)
        Me.fraPhase3.ResumeLayout(False)
        Me.fraPhase2.ResumeLayout(False)
        Me.grpOptions.ResumeLayout(False)
        Me.grpOptions.PerformLayout()
        Me.grpFunctions.ResumeLayout(False)
        Me.grpFunctions.PerformLayout()
        CType(Me.GridCursor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridCursor_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChart.ResumeLayout(False)
        Me.PanelScroll.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
