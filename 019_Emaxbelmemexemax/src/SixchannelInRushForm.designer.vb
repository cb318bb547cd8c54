Partial Class SixChannelInRushForm
    Inherits ClsFormControlUtil
    Implements ZenroLin.Simplified.IFormStackable, ISaveTestData

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SixChannelInRushForm))
        Dim BevelBorder1 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Lowered)
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim ComplexBorder1 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.MediumDashDotDot))
        Dim TextCellType4 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim ComplexBorder2 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.MediumDashDotDot))
        Dim ComplexBorder3 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.MediumDashDotDot))
        Dim TextCellType5 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim ComplexBorder4 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.MediumDashDotDot))
        Dim TextCellType6 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim ComplexBorder5 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.MediumDashDotDot))
        Dim TextCellType7 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType8 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType9 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType10 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim ComplexBorder6 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.MediumDashDotDot))
        Dim ComplexBorder7 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.MediumDashDotDot))
        Dim ComplexBorder8 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.MediumDashDotDot))
        Dim TextCellType11 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim ComplexBorder9 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.MediumDashDotDot))
        Dim TextCellType12 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder2 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Lowered)
        Dim TextCellType13 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType14 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType15 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType16 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType17 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType18 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType19 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Me.cbVoltage2to3 = New System.Windows.Forms.CheckBox()
        Me.cbVoltage3to1 = New System.Windows.Forms.CheckBox()
        Me.cbVoltage1to2 = New System.Windows.Forms.CheckBox()
        Me.btnTogglePhase3Off = New System.Windows.Forms.Button()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnTogglePhase2Off = New System.Windows.Forms.Button()
        Me.scrollBarRMS = New System.Windows.Forms.HScrollBar()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.cmdEnd = New System.Windows.Forms.Button()
        Me.btnTogglePhase1Off = New System.Windows.Forms.Button()
        Me.cboScaleRMS = New System.Windows.Forms.ComboBox()
        Me.btnTogglePhaseToPhaseOff = New System.Windows.Forms.Button()
        Me.chartRMS = New C1.Win.C1Chart.C1Chart()
        Me.btnToggleVoltageOff = New System.Windows.Forms.Button()
        Me.btnToggleCurrentOff = New System.Windows.Forms.Button()
        Me.grpFunctions = New System.Windows.Forms.GroupBox()
        Me.comboBoxSelectedChannel = New System.Windows.Forms.ComboBox()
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
        Me.btnTogglePhase3On = New System.Windows.Forms.Button()
        Me.btnTogglePhase2On = New System.Windows.Forms.Button()
        Me.gridSpectrum = New FarPoint.Win.Spread.FpSpread()
        Me.gridSpectrum_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.btnTogglePhase1On = New System.Windows.Forms.Button()
        Me.gridDuration = New FarPoint.Win.Spread.FpSpread()
        Me.gridDuration_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.btnTogglePhaseToPhaseOn = New System.Windows.Forms.Button()
        Me.fraPhase1 = New System.Windows.Forms.GroupBox()
        Me.cbVoltage1 = New System.Windows.Forms.CheckBox()
        Me.cbCurrent1 = New System.Windows.Forms.CheckBox()
        Me.btnToggleVoltageOn = New System.Windows.Forms.Button()
        Me.fraPhase2 = New System.Windows.Forms.GroupBox()
        Me.cbVoltage2 = New System.Windows.Forms.CheckBox()
        Me.cbCurrent2 = New System.Windows.Forms.CheckBox()
        Me.btnToggleCurrentOn = New System.Windows.Forms.Button()
        Me.fraPhase3 = New System.Windows.Forms.GroupBox()
        Me.cbVoltage3 = New System.Windows.Forms.CheckBox()
        Me.cbCurrent3 = New System.Windows.Forms.CheckBox()
        Me.btnRawTogglePhase3Off = New System.Windows.Forms.Button()
        Me.btnRawTogglePhase2Off = New System.Windows.Forms.Button()
        Me.btnRawTogglePhase1Off = New System.Windows.Forms.Button()
        Me.btnRawTogglePhaseToPhaseOff = New System.Windows.Forms.Button()
        Me.btnRawToggleVoltageOff = New System.Windows.Forms.Button()
        Me.btnRawToggleCurrentOff = New System.Windows.Forms.Button()
        Me.btnRawTogglePhase3On = New System.Windows.Forms.Button()
        Me.btnRawTogglePhase2On = New System.Windows.Forms.Button()
        Me.btnRawTogglePhase1On = New System.Windows.Forms.Button()
        Me.btnRawTogglePhaseToPhaseOn = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbRawVoltage1 = New System.Windows.Forms.CheckBox()
        Me.cbRawCurrent1 = New System.Windows.Forms.CheckBox()
        Me.cbRawVoltage1to2 = New System.Windows.Forms.CheckBox()
        Me.btnRawToggleVoltageOn = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cbRawVoltage2to3 = New System.Windows.Forms.CheckBox()
        Me.cbRawVoltage2 = New System.Windows.Forms.CheckBox()
        Me.cbRawCurrent2 = New System.Windows.Forms.CheckBox()
        Me.btnRawToggleCurrentOn = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.cbRawVoltage3to1 = New System.Windows.Forms.CheckBox()
        Me.cbRawVoltage3 = New System.Windows.Forms.CheckBox()
        Me.cbRawCurrent3 = New System.Windows.Forms.CheckBox()
        Me.spreadTimeDomain = New FarPoint.Win.Spread.FpSpread()
        Me.spreadTimeDomain_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboxRawVoltage3 = New System.Windows.Forms.CheckBox()
        Me.cboxRawCurrent3 = New System.Windows.Forms.CheckBox()
        Me.cboxRawVoltage2 = New System.Windows.Forms.CheckBox()
        Me.cboxRawCurrent2 = New System.Windows.Forms.CheckBox()
        Me.cboxRawVoltage1 = New System.Windows.Forms.CheckBox()
        Me.cboxRawCurrent1 = New System.Windows.Forms.CheckBox()
        Me.gboxSaveRange = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboSaveLength = New System.Windows.Forms.ComboBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.scrollBarRaw = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.chartLegendRMS = New C1.Win.C1Chart.C1Chart()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.topPNL = New System.Windows.Forms.Panel()
        Me.bottomPNL = New System.Windows.Forms.Panel()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.topTdPNL = New System.Windows.Forms.Panel()
        Me.bottomTdPNL = New System.Windows.Forms.Panel()
        CType(Me.chartRMS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFunctions.SuspendLayout()
        CType(Me.gridSpectrum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridSpectrum_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridDuration, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridDuration_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraPhase1.SuspendLayout()
        Me.fraPhase2.SuspendLayout()
        Me.fraPhase3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.spreadTimeDomain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spreadTimeDomain_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.gboxSaveRange.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chartLegendRMS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.topPNL.SuspendLayout()
        Me.bottomPNL.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.topTdPNL.SuspendLayout()
        Me.bottomTdPNL.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbVoltage2to3
        '
        resources.ApplyResources(Me.cbVoltage2to3, "cbVoltage2to3")
        Me.cbVoltage2to3.Name = "cbVoltage2to3"
        Me.cbVoltage2to3.Tag = "data-V2to3"
        '
        'cbVoltage3to1
        '
        resources.ApplyResources(Me.cbVoltage3to1, "cbVoltage3to1")
        Me.cbVoltage3to1.Name = "cbVoltage3to1"
        Me.cbVoltage3to1.Tag = "data-V3to1"
        '
        'cbVoltage1to2
        '
        resources.ApplyResources(Me.cbVoltage1to2, "cbVoltage1to2")
        Me.cbVoltage1to2.Name = "cbVoltage1to2"
        Me.cbVoltage1to2.Tag = "data-V1to2"
        '
        'btnTogglePhase3Off
        '
        resources.ApplyResources(Me.btnTogglePhase3Off, "btnTogglePhase3Off")
        Me.btnTogglePhase3Off.ImageList = Me.ImageList2
        Me.btnTogglePhase3Off.Name = "btnTogglePhase3Off"
        Me.btnTogglePhase3Off.Tag = "2"
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "icon-x")
        Me.ImageList2.Images.SetKeyName(1, "icon-checkmark")
        '
        'btnTogglePhase2Off
        '
        resources.ApplyResources(Me.btnTogglePhase2Off, "btnTogglePhase2Off")
        Me.btnTogglePhase2Off.ImageList = Me.ImageList2
        Me.btnTogglePhase2Off.Name = "btnTogglePhase2Off"
        Me.btnTogglePhase2Off.Tag = "1"
        '
        'scrollBarRMS
        '
        resources.ApplyResources(Me.scrollBarRMS, "scrollBarRMS")
        Me.scrollBarRMS.Name = "scrollBarRMS"
        '
        'cmdStart
        '
        resources.ApplyResources(Me.cmdStart, "cmdStart")
        Me.cmdStart.Name = "cmdStart"
        '
        'cmdEnd
        '
        resources.ApplyResources(Me.cmdEnd, "cmdEnd")
        Me.cmdEnd.Name = "cmdEnd"
        '
        'btnTogglePhase1Off
        '
        resources.ApplyResources(Me.btnTogglePhase1Off, "btnTogglePhase1Off")
        Me.btnTogglePhase1Off.ImageList = Me.ImageList2
        Me.btnTogglePhase1Off.Name = "btnTogglePhase1Off"
        Me.btnTogglePhase1Off.Tag = "0"
        '
        'cboScaleRMS
        '
        resources.ApplyResources(Me.cboScaleRMS, "cboScaleRMS")
        Me.cboScaleRMS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScaleRMS.Name = "cboScaleRMS"
        '
        'btnTogglePhaseToPhaseOff
        '
        resources.ApplyResources(Me.btnTogglePhaseToPhaseOff, "btnTogglePhaseToPhaseOff")
        Me.btnTogglePhaseToPhaseOff.ImageList = Me.ImageList2
        Me.btnTogglePhaseToPhaseOff.Name = "btnTogglePhaseToPhaseOff"
        Me.btnTogglePhaseToPhaseOff.Tag = "2"
        '
        'chartRMS
        '
        resources.ApplyResources(Me.chartRMS, "chartRMS")
        Me.chartRMS.BackColor = System.Drawing.Color.Transparent
        Me.chartRMS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.chartRMS.Name = "chartRMS"
        Me.chartRMS.PropBag = resources.GetString("chartRMS.PropBag")
        '
        'btnToggleVoltageOff
        '
        resources.ApplyResources(Me.btnToggleVoltageOff, "btnToggleVoltageOff")
        Me.btnToggleVoltageOff.ImageList = Me.ImageList2
        Me.btnToggleVoltageOff.Name = "btnToggleVoltageOff"
        Me.btnToggleVoltageOff.Tag = "1"
        '
        'btnToggleCurrentOff
        '
        resources.ApplyResources(Me.btnToggleCurrentOff, "btnToggleCurrentOff")
        Me.btnToggleCurrentOff.ImageList = Me.ImageList2
        Me.btnToggleCurrentOff.Name = "btnToggleCurrentOff"
        Me.btnToggleCurrentOff.Tag = "0"
        '
        'grpFunctions
        '
        resources.ApplyResources(Me.grpFunctions, "grpFunctions")
        Me.grpFunctions.Controls.Add(Me.comboBoxSelectedChannel)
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
        Me.grpFunctions.Name = "grpFunctions"
        Me.grpFunctions.TabStop = False
        '
        'comboBoxSelectedChannel
        '
        Me.comboBoxSelectedChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxSelectedChannel.FormattingEnabled = True
        resources.ApplyResources(Me.comboBoxSelectedChannel, "comboBoxSelectedChannel")
        Me.comboBoxSelectedChannel.Name = "comboBoxSelectedChannel"
        '
        'chkVerticle
        '
        Me.chkVerticle.Checked = True
        Me.chkVerticle.CheckState = System.Windows.Forms.CheckState.Checked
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
        Me.cboTolerance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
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
        'btnTogglePhase3On
        '
        resources.ApplyResources(Me.btnTogglePhase3On, "btnTogglePhase3On")
        Me.btnTogglePhase3On.ImageList = Me.ImageList2
        Me.btnTogglePhase3On.Name = "btnTogglePhase3On"
        Me.btnTogglePhase3On.Tag = "2"
        '
        'btnTogglePhase2On
        '
        resources.ApplyResources(Me.btnTogglePhase2On, "btnTogglePhase2On")
        Me.btnTogglePhase2On.ImageList = Me.ImageList2
        Me.btnTogglePhase2On.Name = "btnTogglePhase2On"
        Me.btnTogglePhase2On.Tag = "1"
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
        Me.gridSpectrum_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        Me.gridSpectrum_Sheet1.ColumnCount = 4
        Me.gridSpectrum_Sheet1.RowCount = 8
        Me.gridSpectrum_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CleanSkin2", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).Border = BevelBorder1
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).CellType = TextCellType1
        Me.gridSpectrum_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).ColumnSpan = 2
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridSpectrum_Sheet1.Cells.Get(0, 1).Value = "Peak"
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).CellType = TextCellType2
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).Value = "Peak"
        Me.gridSpectrum_Sheet1.Cells.Get(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(0, 3).CellType = TextCellType3
        Me.gridSpectrum_Sheet1.Cells.Get(0, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(0, 3).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(0, 3).Value = "Cursor"
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Border = ComplexBorder1
        TextCellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).CellType = TextCellType4
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 0).Value = "Time"
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).Border = ComplexBorder2
        Me.gridSpectrum_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).BackColor = System.Drawing.Color.Transparent
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).Border = ComplexBorder3
        TextCellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).CellType = TextCellType5
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(1, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.gridSpectrum_Sheet1.Cells.Get(1, 3).Border = ComplexBorder4
        TextCellType6.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(1, 3).CellType = TextCellType6
        Me.gridSpectrum_Sheet1.Cells.Get(1, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(1, 3).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Border = ComplexBorder5
        TextCellType7.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).CellType = TextCellType7
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).RowSpan = 3
        Me.gridSpectrum_Sheet1.Cells.Get(2, 0).Value = "Amps"
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).ForeColor = System.Drawing.Color.Black
        Me.gridSpectrum_Sheet1.Cells.Get(2, 1).Value = "I1"
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).BackColor = System.Drawing.Color.Transparent
        TextCellType8.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).CellType = TextCellType8
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).Locked = False
        Me.gridSpectrum_Sheet1.Cells.Get(2, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        TextCellType9.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.Cells.Get(2, 3).CellType = TextCellType9
        Me.gridSpectrum_Sheet1.Cells.Get(2, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(2, 3).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridSpectrum_Sheet1.Cells.Get(3, 1).ForeColor = System.Drawing.Color.Blue
        Me.gridSpectrum_Sheet1.Cells.Get(3, 1).Value = "I2"
        Me.gridSpectrum_Sheet1.Cells.Get(3, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(3, 2).ForeColor = System.Drawing.Color.Black
        Me.gridSpectrum_Sheet1.Cells.Get(3, 3).CellType = TextCellType10
        Me.gridSpectrum_Sheet1.Cells.Get(3, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(3, 3).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(4, 0).Border = ComplexBorder6
        Me.gridSpectrum_Sheet1.Cells.Get(4, 1).Border = ComplexBorder7
        Me.gridSpectrum_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridSpectrum_Sheet1.Cells.Get(4, 1).ForeColor = System.Drawing.Color.DarkRed
        Me.gridSpectrum_Sheet1.Cells.Get(4, 1).Value = "I3"
        Me.gridSpectrum_Sheet1.Cells.Get(4, 2).Border = ComplexBorder8
        Me.gridSpectrum_Sheet1.Cells.Get(4, 2).CellType = TextCellType11
        Me.gridSpectrum_Sheet1.Cells.Get(4, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(4, 2).ForeColor = System.Drawing.Color.Black
        Me.gridSpectrum_Sheet1.Cells.Get(4, 3).Border = ComplexBorder9
        Me.gridSpectrum_Sheet1.Cells.Get(4, 3).CellType = TextCellType12
        Me.gridSpectrum_Sheet1.Cells.Get(4, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(4, 3).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(5, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.gridSpectrum_Sheet1.Cells.Get(5, 0).Border = BevelBorder2
        Me.gridSpectrum_Sheet1.Cells.Get(5, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridSpectrum_Sheet1.Cells.Get(5, 0).RowSpan = 3
        Me.gridSpectrum_Sheet1.Cells.Get(5, 0).Value = "Volts"
        Me.gridSpectrum_Sheet1.Cells.Get(5, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridSpectrum_Sheet1.Cells.Get(5, 1).ForeColor = System.Drawing.Color.DimGray
        Me.gridSpectrum_Sheet1.Cells.Get(5, 1).Value = "V1"
        Me.gridSpectrum_Sheet1.Cells.Get(5, 2).CellType = TextCellType13
        Me.gridSpectrum_Sheet1.Cells.Get(5, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(5, 2).ForeColor = System.Drawing.Color.Black
        Me.gridSpectrum_Sheet1.Cells.Get(5, 3).CellType = TextCellType14
        Me.gridSpectrum_Sheet1.Cells.Get(5, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(5, 3).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(6, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridSpectrum_Sheet1.Cells.Get(6, 1).ForeColor = System.Drawing.Color.RoyalBlue
        Me.gridSpectrum_Sheet1.Cells.Get(6, 1).Value = "V2"
        Me.gridSpectrum_Sheet1.Cells.Get(6, 2).CellType = TextCellType15
        Me.gridSpectrum_Sheet1.Cells.Get(6, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(6, 2).ForeColor = System.Drawing.Color.Black
        Me.gridSpectrum_Sheet1.Cells.Get(6, 3).CellType = TextCellType16
        Me.gridSpectrum_Sheet1.Cells.Get(6, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(6, 3).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Cells.Get(7, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridSpectrum_Sheet1.Cells.Get(7, 1).ForeColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.Cells.Get(7, 1).Value = "V3"
        Me.gridSpectrum_Sheet1.Cells.Get(7, 2).CellType = TextCellType17
        Me.gridSpectrum_Sheet1.Cells.Get(7, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Cells.Get(7, 2).ForeColor = System.Drawing.Color.Black
        Me.gridSpectrum_Sheet1.Cells.Get(7, 3).CellType = TextCellType18
        Me.gridSpectrum_Sheet1.Cells.Get(7, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridSpectrum_Sheet1.Cells.Get(7, 3).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.ColumnFooter.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridSpectrum_Sheet1.ColumnFooter.Columns.Default.Width = 90.0!
        Me.gridSpectrum_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridSpectrum_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "Peak"
        Me.gridSpectrum_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "Cursor"
        Me.gridSpectrum_Sheet1.ColumnHeader.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridSpectrum_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridSpectrum_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridSpectrum_Sheet1.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.Columns.Default.Width = 90.0!
        Me.gridSpectrum_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Columns.Get(0).Locked = True
        Me.gridSpectrum_Sheet1.Columns.Get(1).Width = 35.0!
        Me.gridSpectrum_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Columns.Get(2).Label = "Peak"
        Me.gridSpectrum_Sheet1.Columns.Get(2).Locked = True
        Me.gridSpectrum_Sheet1.Columns.Get(2).Width = 80.0!
        Me.gridSpectrum_Sheet1.Columns.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.Columns.Get(3).ForeColor = System.Drawing.Color.Green
        Me.gridSpectrum_Sheet1.Columns.Get(3).Label = "Cursor"
        Me.gridSpectrum_Sheet1.Columns.Get(3).Locked = True
        TextCellType19.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridSpectrum_Sheet1.DefaultStyle.CellType = TextCellType19
        Me.gridSpectrum_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridSpectrum_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridSpectrum_Sheet1.DefaultStyle.Locked = True
        Me.gridSpectrum_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.gridSpectrum_Sheet1.DefaultStyle.Renderer = TextCellType19
        Me.gridSpectrum_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(211, 220, 233)
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.gridSpectrum_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(228, 236, 247)
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.gridSpectrum_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridSpectrum_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.gridSpectrum_Sheet1.RestrictColumns = True
        Me.gridSpectrum_Sheet1.RowHeader.Cells.Get(1, 0).Value = "Time"
        Me.gridSpectrum_Sheet1.RowHeader.Cells.Get(2, 0).Value = "Amp"
        Me.gridSpectrum_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.gridSpectrum_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridSpectrum_Sheet1.RowHeader.Columns.Get(0).Width = 69.0!
        Me.gridSpectrum_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridSpectrum_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridSpectrum_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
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
        Me.gridSpectrum_Sheet1.Rows.Get(3).Height = 17.0!
        Me.gridSpectrum_Sheet1.Rows.Get(4).Height = 15.0!
        Me.gridSpectrum_Sheet1.Rows.Get(5).Height = 17.0!
        Me.gridSpectrum_Sheet1.Rows.Get(6).Height = 12.0!
        Me.gridSpectrum_Sheet1.Rows.Get(7).Height = 15.0!
        Me.gridSpectrum_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'btnTogglePhase1On
        '
        resources.ApplyResources(Me.btnTogglePhase1On, "btnTogglePhase1On")
        Me.btnTogglePhase1On.ImageList = Me.ImageList2
        Me.btnTogglePhase1On.Name = "btnTogglePhase1On"
        Me.btnTogglePhase1On.Tag = "0"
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
        Me.gridDuration_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        Me.gridDuration_Sheet1.ColumnCount = 2
        Me.gridDuration_Sheet1.RowCount = 4
        Me.gridDuration_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin1", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, True, False, True, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        Me.gridDuration_Sheet1.ColumnHeader.Visible = False
        Me.gridDuration_Sheet1.Models = CType(resources.GetObject("gridDuration_Sheet1.Models"), FarPoint.Win.Spread.SheetView.DocumentModels)
        Me.gridDuration_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.gridDuration_Sheet1.RestrictColumns = True
        Me.gridDuration_Sheet1.RowHeader.Visible = False
        '
        'btnTogglePhaseToPhaseOn
        '
        resources.ApplyResources(Me.btnTogglePhaseToPhaseOn, "btnTogglePhaseToPhaseOn")
        Me.btnTogglePhaseToPhaseOn.ImageList = Me.ImageList2
        Me.btnTogglePhaseToPhaseOn.Name = "btnTogglePhaseToPhaseOn"
        Me.btnTogglePhaseToPhaseOn.Tag = "2"
        '
        'fraPhase1
        '
        resources.ApplyResources(Me.fraPhase1, "fraPhase1")
        Me.fraPhase1.Controls.Add(Me.cbVoltage1)
        Me.fraPhase1.Controls.Add(Me.cbCurrent1)
        Me.fraPhase1.Name = "fraPhase1"
        Me.fraPhase1.TabStop = False
        '
        'cbVoltage1
        '
        resources.ApplyResources(Me.cbVoltage1, "cbVoltage1")
        Me.cbVoltage1.Name = "cbVoltage1"
        Me.cbVoltage1.Tag = "data-V1"
        '
        'cbCurrent1
        '
        resources.ApplyResources(Me.cbCurrent1, "cbCurrent1")
        Me.cbCurrent1.Name = "cbCurrent1"
        Me.cbCurrent1.Tag = "data-I1"
        '
        'btnToggleVoltageOn
        '
        resources.ApplyResources(Me.btnToggleVoltageOn, "btnToggleVoltageOn")
        Me.btnToggleVoltageOn.ImageList = Me.ImageList2
        Me.btnToggleVoltageOn.Name = "btnToggleVoltageOn"
        Me.btnToggleVoltageOn.Tag = "1"
        '
        'fraPhase2
        '
        resources.ApplyResources(Me.fraPhase2, "fraPhase2")
        Me.fraPhase2.Controls.Add(Me.cbVoltage2)
        Me.fraPhase2.Controls.Add(Me.cbCurrent2)
        Me.fraPhase2.Name = "fraPhase2"
        Me.fraPhase2.TabStop = False
        '
        'cbVoltage2
        '
        resources.ApplyResources(Me.cbVoltage2, "cbVoltage2")
        Me.cbVoltage2.Name = "cbVoltage2"
        Me.cbVoltage2.Tag = "data-V2"
        '
        'cbCurrent2
        '
        resources.ApplyResources(Me.cbCurrent2, "cbCurrent2")
        Me.cbCurrent2.Name = "cbCurrent2"
        Me.cbCurrent2.Tag = "data-I2"
        '
        'btnToggleCurrentOn
        '
        resources.ApplyResources(Me.btnToggleCurrentOn, "btnToggleCurrentOn")
        Me.btnToggleCurrentOn.ImageList = Me.ImageList2
        Me.btnToggleCurrentOn.Name = "btnToggleCurrentOn"
        Me.btnToggleCurrentOn.Tag = "0"
        '
        'fraPhase3
        '
        resources.ApplyResources(Me.fraPhase3, "fraPhase3")
        Me.fraPhase3.Controls.Add(Me.cbVoltage3)
        Me.fraPhase3.Controls.Add(Me.cbCurrent3)
        Me.fraPhase3.Name = "fraPhase3"
        Me.fraPhase3.TabStop = False
        '
        'cbVoltage3
        '
        resources.ApplyResources(Me.cbVoltage3, "cbVoltage3")
        Me.cbVoltage3.Name = "cbVoltage3"
        Me.cbVoltage3.Tag = "data-V3"
        '
        'cbCurrent3
        '
        resources.ApplyResources(Me.cbCurrent3, "cbCurrent3")
        Me.cbCurrent3.Name = "cbCurrent3"
        Me.cbCurrent3.Tag = "data-I3"
        '
        'btnRawTogglePhase3Off
        '
        resources.ApplyResources(Me.btnRawTogglePhase3Off, "btnRawTogglePhase3Off")
        Me.btnRawTogglePhase3Off.ImageList = Me.ImageList2
        Me.btnRawTogglePhase3Off.Name = "btnRawTogglePhase3Off"
        Me.btnRawTogglePhase3Off.Tag = "2"
        '
        'btnRawTogglePhase2Off
        '
        resources.ApplyResources(Me.btnRawTogglePhase2Off, "btnRawTogglePhase2Off")
        Me.btnRawTogglePhase2Off.ImageList = Me.ImageList2
        Me.btnRawTogglePhase2Off.Name = "btnRawTogglePhase2Off"
        Me.btnRawTogglePhase2Off.Tag = "1"
        '
        'btnRawTogglePhase1Off
        '
        resources.ApplyResources(Me.btnRawTogglePhase1Off, "btnRawTogglePhase1Off")
        Me.btnRawTogglePhase1Off.ImageList = Me.ImageList2
        Me.btnRawTogglePhase1Off.Name = "btnRawTogglePhase1Off"
        Me.btnRawTogglePhase1Off.Tag = "0"
        '
        'btnRawTogglePhaseToPhaseOff
        '
        resources.ApplyResources(Me.btnRawTogglePhaseToPhaseOff, "btnRawTogglePhaseToPhaseOff")
        Me.btnRawTogglePhaseToPhaseOff.ImageList = Me.ImageList2
        Me.btnRawTogglePhaseToPhaseOff.Name = "btnRawTogglePhaseToPhaseOff"
        Me.btnRawTogglePhaseToPhaseOff.Tag = "2"
        '
        'btnRawToggleVoltageOff
        '
        resources.ApplyResources(Me.btnRawToggleVoltageOff, "btnRawToggleVoltageOff")
        Me.btnRawToggleVoltageOff.ImageList = Me.ImageList2
        Me.btnRawToggleVoltageOff.Name = "btnRawToggleVoltageOff"
        Me.btnRawToggleVoltageOff.Tag = "1"
        '
        'btnRawToggleCurrentOff
        '
        resources.ApplyResources(Me.btnRawToggleCurrentOff, "btnRawToggleCurrentOff")
        Me.btnRawToggleCurrentOff.ImageList = Me.ImageList2
        Me.btnRawToggleCurrentOff.Name = "btnRawToggleCurrentOff"
        Me.btnRawToggleCurrentOff.Tag = "0"
        '
        'btnRawTogglePhase3On
        '
        resources.ApplyResources(Me.btnRawTogglePhase3On, "btnRawTogglePhase3On")
        Me.btnRawTogglePhase3On.ImageList = Me.ImageList2
        Me.btnRawTogglePhase3On.Name = "btnRawTogglePhase3On"
        Me.btnRawTogglePhase3On.Tag = "2"
        '
        'btnRawTogglePhase2On
        '
        resources.ApplyResources(Me.btnRawTogglePhase2On, "btnRawTogglePhase2On")
        Me.btnRawTogglePhase2On.ImageList = Me.ImageList2
        Me.btnRawTogglePhase2On.Name = "btnRawTogglePhase2On"
        Me.btnRawTogglePhase2On.Tag = "1"
        '
        'btnRawTogglePhase1On
        '
        resources.ApplyResources(Me.btnRawTogglePhase1On, "btnRawTogglePhase1On")
        Me.btnRawTogglePhase1On.ImageList = Me.ImageList2
        Me.btnRawTogglePhase1On.Name = "btnRawTogglePhase1On"
        Me.btnRawTogglePhase1On.Tag = "0"
        '
        'btnRawTogglePhaseToPhaseOn
        '
        resources.ApplyResources(Me.btnRawTogglePhaseToPhaseOn, "btnRawTogglePhaseToPhaseOn")
        Me.btnRawTogglePhaseToPhaseOn.ImageList = Me.ImageList2
        Me.btnRawTogglePhaseToPhaseOn.Name = "btnRawTogglePhaseToPhaseOn"
        Me.btnRawTogglePhaseToPhaseOn.Tag = "2"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.cbRawVoltage1)
        Me.GroupBox2.Controls.Add(Me.cbRawCurrent1)
        Me.GroupBox2.Controls.Add(Me.cbRawVoltage1to2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'cbRawVoltage1
        '
        resources.ApplyResources(Me.cbRawVoltage1, "cbRawVoltage1")
        Me.cbRawVoltage1.Checked = True
        Me.cbRawVoltage1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRawVoltage1.Name = "cbRawVoltage1"
        Me.cbRawVoltage1.Tag = "data-V1"
        '
        'cbRawCurrent1
        '
        resources.ApplyResources(Me.cbRawCurrent1, "cbRawCurrent1")
        Me.cbRawCurrent1.Checked = True
        Me.cbRawCurrent1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRawCurrent1.Name = "cbRawCurrent1"
        Me.cbRawCurrent1.Tag = "data-I1"
        '
        'cbRawVoltage1to2
        '
        resources.ApplyResources(Me.cbRawVoltage1to2, "cbRawVoltage1to2")
        Me.cbRawVoltage1to2.Checked = True
        Me.cbRawVoltage1to2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRawVoltage1to2.Name = "cbRawVoltage1to2"
        Me.cbRawVoltage1to2.Tag = "data-V1-2"
        '
        'btnRawToggleVoltageOn
        '
        resources.ApplyResources(Me.btnRawToggleVoltageOn, "btnRawToggleVoltageOn")
        Me.btnRawToggleVoltageOn.ImageList = Me.ImageList2
        Me.btnRawToggleVoltageOn.Name = "btnRawToggleVoltageOn"
        Me.btnRawToggleVoltageOn.Tag = "1"
        '
        'GroupBox5
        '
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Controls.Add(Me.cbRawVoltage2to3)
        Me.GroupBox5.Controls.Add(Me.cbRawVoltage2)
        Me.GroupBox5.Controls.Add(Me.cbRawCurrent2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'cbRawVoltage2to3
        '
        resources.ApplyResources(Me.cbRawVoltage2to3, "cbRawVoltage2to3")
        Me.cbRawVoltage2to3.Checked = True
        Me.cbRawVoltage2to3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRawVoltage2to3.Name = "cbRawVoltage2to3"
        Me.cbRawVoltage2to3.Tag = "data-V2-3"
        '
        'cbRawVoltage2
        '
        resources.ApplyResources(Me.cbRawVoltage2, "cbRawVoltage2")
        Me.cbRawVoltage2.Checked = True
        Me.cbRawVoltage2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRawVoltage2.Name = "cbRawVoltage2"
        Me.cbRawVoltage2.Tag = "data-V2"
        '
        'cbRawCurrent2
        '
        resources.ApplyResources(Me.cbRawCurrent2, "cbRawCurrent2")
        Me.cbRawCurrent2.Checked = True
        Me.cbRawCurrent2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRawCurrent2.Name = "cbRawCurrent2"
        Me.cbRawCurrent2.Tag = "data-I2"
        '
        'btnRawToggleCurrentOn
        '
        resources.ApplyResources(Me.btnRawToggleCurrentOn, "btnRawToggleCurrentOn")
        Me.btnRawToggleCurrentOn.ImageList = Me.ImageList2
        Me.btnRawToggleCurrentOn.Name = "btnRawToggleCurrentOn"
        Me.btnRawToggleCurrentOn.Tag = "0"
        '
        'GroupBox6
        '
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Controls.Add(Me.cbRawVoltage3to1)
        Me.GroupBox6.Controls.Add(Me.cbRawVoltage3)
        Me.GroupBox6.Controls.Add(Me.cbRawCurrent3)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'cbRawVoltage3to1
        '
        resources.ApplyResources(Me.cbRawVoltage3to1, "cbRawVoltage3to1")
        Me.cbRawVoltage3to1.Checked = True
        Me.cbRawVoltage3to1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRawVoltage3to1.Name = "cbRawVoltage3to1"
        Me.cbRawVoltage3to1.Tag = "data-V3-1"
        '
        'cbRawVoltage3
        '
        resources.ApplyResources(Me.cbRawVoltage3, "cbRawVoltage3")
        Me.cbRawVoltage3.Checked = True
        Me.cbRawVoltage3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRawVoltage3.Name = "cbRawVoltage3"
        Me.cbRawVoltage3.Tag = "data-V3"
        '
        'cbRawCurrent3
        '
        resources.ApplyResources(Me.cbRawCurrent3, "cbRawCurrent3")
        Me.cbRawCurrent3.Checked = True
        Me.cbRawCurrent3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRawCurrent3.Name = "cbRawCurrent3"
        Me.cbRawCurrent3.Tag = "data-I3"
        '
        'spreadTimeDomain
        '
        resources.ApplyResources(Me.spreadTimeDomain, "spreadTimeDomain")
        Me.spreadTimeDomain.BackColor = System.Drawing.Color.White
        Me.spreadTimeDomain.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.spreadTimeDomain.Name = "spreadTimeDomain"
        Me.spreadTimeDomain.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Sheet
        Me.spreadTimeDomain.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spreadTimeDomain_Sheet1})
        Me.spreadTimeDomain.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'spreadTimeDomain_Sheet1
        '
        Me.spreadTimeDomain_Sheet1.Reset()
        Me.spreadTimeDomain_Sheet1.SheetName = "Sheet1"
        Me.spreadTimeDomain_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        Me.spreadTimeDomain_Sheet1.ColumnCount = 3
        Me.spreadTimeDomain_Sheet1.RowCount = 10
        Me.spreadTimeDomain_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CleanSkin2", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        Me.spreadTimeDomain_Sheet1.Models = CType(resources.GetObject("spreadTimeDomain_Sheet1.Models"), FarPoint.Win.Spread.SheetView.DocumentModels)
        Me.spreadTimeDomain_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.spreadTimeDomain_Sheet1.RestrictColumns = True
        Me.spreadTimeDomain_Sheet1.RowHeader.Visible = False
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.cboxRawVoltage3)
        Me.GroupBox1.Controls.Add(Me.cboxRawCurrent3)
        Me.GroupBox1.Controls.Add(Me.cboxRawVoltage2)
        Me.GroupBox1.Controls.Add(Me.cboxRawCurrent2)
        Me.GroupBox1.Controls.Add(Me.cboxRawVoltage1)
        Me.GroupBox1.Controls.Add(Me.cboxRawCurrent1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'cboxRawVoltage3
        '
        resources.ApplyResources(Me.cboxRawVoltage3, "cboxRawVoltage3")
        Me.cboxRawVoltage3.Checked = True
        Me.cboxRawVoltage3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cboxRawVoltage3.Name = "cboxRawVoltage3"
        Me.cboxRawVoltage3.Tag = "data-V3"
        Me.cboxRawVoltage3.UseVisualStyleBackColor = True
        '
        'cboxRawCurrent3
        '
        resources.ApplyResources(Me.cboxRawCurrent3, "cboxRawCurrent3")
        Me.cboxRawCurrent3.Checked = True
        Me.cboxRawCurrent3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cboxRawCurrent3.Name = "cboxRawCurrent3"
        Me.cboxRawCurrent3.Tag = "data-I3"
        Me.cboxRawCurrent3.UseVisualStyleBackColor = True
        '
        'cboxRawVoltage2
        '
        resources.ApplyResources(Me.cboxRawVoltage2, "cboxRawVoltage2")
        Me.cboxRawVoltage2.Checked = True
        Me.cboxRawVoltage2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cboxRawVoltage2.Name = "cboxRawVoltage2"
        Me.cboxRawVoltage2.Tag = "data-V2"
        Me.cboxRawVoltage2.UseVisualStyleBackColor = True
        '
        'cboxRawCurrent2
        '
        resources.ApplyResources(Me.cboxRawCurrent2, "cboxRawCurrent2")
        Me.cboxRawCurrent2.Checked = True
        Me.cboxRawCurrent2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cboxRawCurrent2.Name = "cboxRawCurrent2"
        Me.cboxRawCurrent2.Tag = "data-I2"
        Me.cboxRawCurrent2.UseVisualStyleBackColor = True
        '
        'cboxRawVoltage1
        '
        resources.ApplyResources(Me.cboxRawVoltage1, "cboxRawVoltage1")
        Me.cboxRawVoltage1.Checked = True
        Me.cboxRawVoltage1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cboxRawVoltage1.Name = "cboxRawVoltage1"
        Me.cboxRawVoltage1.Tag = "data-V1"
        Me.cboxRawVoltage1.UseVisualStyleBackColor = True
        '
        'cboxRawCurrent1
        '
        resources.ApplyResources(Me.cboxRawCurrent1, "cboxRawCurrent1")
        Me.cboxRawCurrent1.Checked = True
        Me.cboxRawCurrent1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cboxRawCurrent1.Name = "cboxRawCurrent1"
        Me.cboxRawCurrent1.Tag = "data-I1"
        Me.cboxRawCurrent1.UseVisualStyleBackColor = True
        '
        'gboxSaveRange
        '
        resources.ApplyResources(Me.gboxSaveRange, "gboxSaveRange")
        Me.gboxSaveRange.Controls.Add(Me.Label10)
        Me.gboxSaveRange.Controls.Add(Me.cboSaveLength)
        Me.gboxSaveRange.Controls.Add(Me.Button2)
        Me.gboxSaveRange.Name = "gboxSaveRange"
        Me.gboxSaveRange.TabStop = False
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'cboSaveLength
        '
        resources.ApplyResources(Me.cboSaveLength, "cboSaveLength")
        Me.cboSaveLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSaveLength.FormattingEnabled = True
        Me.cboSaveLength.Name = "cboSaveLength"
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.lblTime)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'lblTime
        '
        resources.ApplyResources(Me.lblTime, "lblTime")
        Me.lblTime.Name = "lblTime"
        '
        'scrollBarRaw
        '
        resources.ApplyResources(Me.scrollBarRaw, "scrollBarRaw")
        Me.scrollBarRaw.Name = "scrollBarRaw"
        '
        'cboScale
        '
        resources.ApplyResources(Me.cboScale, "cboScale")
        Me.cboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScale.Name = "cboScale"
        '
        'chart
        '
        resources.ApplyResources(Me.chart, "chart")
        Me.chart.BackColor = System.Drawing.Color.Transparent
        Me.chart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.chart.Name = "chart"
        Me.chart.PropBag = resources.GetString("chart.PropBag")
        '
        'ChartLegend
        '
        resources.ApplyResources(Me.ChartLegend, "ChartLegend")
        Me.ChartLegend.BackColor = System.Drawing.Color.White
        Me.ChartLegend.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ChartLegend.Name = "ChartLegend"
        Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
        '
        'lblValProbeSetting
        '
        resources.ApplyResources(Me.lblValProbeSetting, "lblValProbeSetting")
        Me.lblValProbeSetting.BackColor = System.Drawing.SystemColors.Control
        Me.lblValProbeSetting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblValProbeSetting.Name = "lblValProbeSetting"
        '
        'lblProbeSetting
        '
        resources.ApplyResources(Me.lblProbeSetting, "lblProbeSetting")
        Me.lblProbeSetting.Name = "lblProbeSetting"
        '
        'chartLegendRMS
        '
        resources.ApplyResources(Me.chartLegendRMS, "chartLegendRMS")
        Me.chartLegendRMS.BackColor = System.Drawing.Color.White
        Me.chartLegendRMS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.chartLegendRMS.Name = "chartLegendRMS"
        Me.chartLegendRMS.PropBag = resources.GetString("chartLegendRMS.PropBag")
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.topPNL)
        Me.TabPage1.Controls.Add(Me.bottomPNL)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Tag = "0"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'topPNL
        '
        Me.topPNL.BackColor = System.Drawing.Color.White
        Me.topPNL.Controls.Add(Me.cboScaleRMS)
        Me.topPNL.Controls.Add(Me.chartRMS)
        Me.topPNL.Controls.Add(Me.scrollBarRMS)
        resources.ApplyResources(Me.topPNL, "topPNL")
        Me.topPNL.Name = "topPNL"
        '
        'bottomPNL
        '
        Me.bottomPNL.BackColor = System.Drawing.Color.White
        Me.bottomPNL.Controls.Add(Me.grpFunctions)
        Me.bottomPNL.Controls.Add(Me.fraPhase1)
        Me.bottomPNL.Controls.Add(Me.gridSpectrum)
        Me.bottomPNL.Controls.Add(Me.gridDuration)
        Me.bottomPNL.Controls.Add(Me.btnToggleCurrentOn)
        Me.bottomPNL.Controls.Add(Me.btnToggleVoltageOn)
        Me.bottomPNL.Controls.Add(Me.cmdStart)
        Me.bottomPNL.Controls.Add(Me.cbVoltage2to3)
        Me.bottomPNL.Controls.Add(Me.cmdEnd)
        Me.bottomPNL.Controls.Add(Me.btnTogglePhaseToPhaseOn)
        Me.bottomPNL.Controls.Add(Me.fraPhase2)
        Me.bottomPNL.Controls.Add(Me.fraPhase3)
        Me.bottomPNL.Controls.Add(Me.cbVoltage3to1)
        Me.bottomPNL.Controls.Add(Me.btnTogglePhase1Off)
        Me.bottomPNL.Controls.Add(Me.btnTogglePhase3On)
        Me.bottomPNL.Controls.Add(Me.btnToggleCurrentOff)
        Me.bottomPNL.Controls.Add(Me.cbVoltage1to2)
        Me.bottomPNL.Controls.Add(Me.btnToggleVoltageOff)
        Me.bottomPNL.Controls.Add(Me.btnTogglePhase2On)
        Me.bottomPNL.Controls.Add(Me.btnTogglePhase2Off)
        Me.bottomPNL.Controls.Add(Me.btnTogglePhaseToPhaseOff)
        Me.bottomPNL.Controls.Add(Me.btnTogglePhase3Off)
        Me.bottomPNL.Controls.Add(Me.btnTogglePhase1On)
        resources.ApplyResources(Me.bottomPNL, "bottomPNL")
        Me.bottomPNL.Name = "bottomPNL"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.bottomTdPNL)
        Me.TabPage2.Controls.Add(Me.topTdPNL)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Tag = "1"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'topTdPNL
        '
        Me.topTdPNL.BackColor = System.Drawing.Color.White
        Me.topTdPNL.Controls.Add(Me.chart)
        Me.topTdPNL.Controls.Add(Me.scrollBarRaw)
        Me.topTdPNL.Controls.Add(Me.cboScale)
        resources.ApplyResources(Me.topTdPNL, "topTdPNL")
        Me.topTdPNL.Name = "topTdPNL"
        '
        'bottomTdPNL
        '
        Me.bottomTdPNL.BackColor = System.Drawing.Color.White
        Me.bottomTdPNL.Controls.Add(Me.GroupBox3)
        Me.bottomTdPNL.Controls.Add(Me.btnRawTogglePhase3Off)
        Me.bottomTdPNL.Controls.Add(Me.btnRawTogglePhase2On)
        Me.bottomTdPNL.Controls.Add(Me.GroupBox6)
        Me.bottomTdPNL.Controls.Add(Me.btnRawTogglePhase1On)
        Me.bottomTdPNL.Controls.Add(Me.btnRawToggleCurrentOn)
        Me.bottomTdPNL.Controls.Add(Me.btnRawTogglePhase3On)
        Me.bottomTdPNL.Controls.Add(Me.btnRawTogglePhase2Off)
        Me.bottomTdPNL.Controls.Add(Me.btnRawTogglePhaseToPhaseOn)
        Me.bottomTdPNL.Controls.Add(Me.spreadTimeDomain)
        Me.bottomTdPNL.Controls.Add(Me.btnRawToggleCurrentOff)
        Me.bottomTdPNL.Controls.Add(Me.GroupBox5)
        Me.bottomTdPNL.Controls.Add(Me.GroupBox2)
        Me.bottomTdPNL.Controls.Add(Me.btnRawTogglePhase1Off)
        Me.bottomTdPNL.Controls.Add(Me.btnRawToggleVoltageOff)
        Me.bottomTdPNL.Controls.Add(Me.GroupBox1)
        Me.bottomTdPNL.Controls.Add(Me.gboxSaveRange)
        Me.bottomTdPNL.Controls.Add(Me.btnRawToggleVoltageOn)
        Me.bottomTdPNL.Controls.Add(Me.btnRawTogglePhaseToPhaseOff)
        resources.ApplyResources(Me.bottomTdPNL, "bottomTdPNL")
        Me.bottomTdPNL.Name = "bottomTdPNL"
        '
        'SixChannelInRushForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.chartLegendRMS)
        Me.Controls.Add(Me.lblValProbeSetting)
        Me.Controls.Add(Me.lblProbeSetting)
        Me.Controls.Add(Me.ChartLegend)
        Me.Name = "SixChannelInRushForm"
        CType(Me.chartRMS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFunctions.ResumeLayout(False)
        CType(Me.gridSpectrum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridSpectrum_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridDuration, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridDuration_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraPhase1.ResumeLayout(False)
        Me.fraPhase1.PerformLayout()
        Me.fraPhase2.ResumeLayout(False)
        Me.fraPhase2.PerformLayout()
        Me.fraPhase3.ResumeLayout(False)
        Me.fraPhase3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.spreadTimeDomain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spreadTimeDomain_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gboxSaveRange.ResumeLayout(False)
        Me.gboxSaveRange.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chartLegendRMS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.topPNL.ResumeLayout(False)
        Me.bottomPNL.ResumeLayout(False)
        Me.bottomPNL.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.topTdPNL.ResumeLayout(False)
        Me.bottomTdPNL.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cbVoltage2to3 As System.Windows.Forms.CheckBox
    Friend WithEvents cbVoltage3to1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbVoltage1to2 As System.Windows.Forms.CheckBox
    Friend WithEvents btnTogglePhase3Off As System.Windows.Forms.Button
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents btnTogglePhase2Off As System.Windows.Forms.Button
    Friend WithEvents scrollBarRMS As System.Windows.Forms.HScrollBar
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents cmdEnd As System.Windows.Forms.Button
    Friend WithEvents btnTogglePhase1Off As System.Windows.Forms.Button
    Friend WithEvents cboScaleRMS As System.Windows.Forms.ComboBox
    Friend WithEvents btnTogglePhaseToPhaseOff As System.Windows.Forms.Button
    Friend WithEvents chartRMS As C1.Win.C1Chart.C1Chart
    Friend WithEvents btnToggleVoltageOff As System.Windows.Forms.Button
    Friend WithEvents btnToggleCurrentOff As System.Windows.Forms.Button
    Friend WithEvents grpFunctions As System.Windows.Forms.GroupBox
    Friend WithEvents comboBoxSelectedChannel As System.Windows.Forms.ComboBox
    Friend WithEvents chkVerticle As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAddTables As System.Windows.Forms.Button
    Friend WithEvents cmdClearLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearTables As System.Windows.Forms.Button
    Friend WithEvents cboTolerance As System.Windows.Forms.ComboBox
    Friend WithEvents lblTolerance As System.Windows.Forms.Label
    Friend WithEvents cmdFindPeak As System.Windows.Forms.Button
    Friend WithEvents cmdRight As System.Windows.Forms.Button
    Friend WithEvents cmdLeft As System.Windows.Forms.Button
    Friend WithEvents btnTogglePhase3On As System.Windows.Forms.Button
    Friend WithEvents btnTogglePhase2On As System.Windows.Forms.Button
    Friend WithEvents gridSpectrum As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridSpectrum_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnTogglePhase1On As System.Windows.Forms.Button
    Friend WithEvents gridDuration As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridDuration_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnTogglePhaseToPhaseOn As System.Windows.Forms.Button
    Friend WithEvents fraPhase1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbVoltage1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbCurrent1 As System.Windows.Forms.CheckBox
    Friend WithEvents btnToggleVoltageOn As System.Windows.Forms.Button
    Friend WithEvents fraPhase2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbVoltage2 As System.Windows.Forms.CheckBox
    Friend WithEvents cbCurrent2 As System.Windows.Forms.CheckBox
    Friend WithEvents btnToggleCurrentOn As System.Windows.Forms.Button
    Friend WithEvents fraPhase3 As System.Windows.Forms.GroupBox
    Friend WithEvents cbVoltage3 As System.Windows.Forms.CheckBox
    Friend WithEvents cbCurrent3 As System.Windows.Forms.CheckBox
    Friend WithEvents btnRawTogglePhase3Off As System.Windows.Forms.Button
    Friend WithEvents btnRawTogglePhase2Off As System.Windows.Forms.Button
    Friend WithEvents btnRawTogglePhase1Off As System.Windows.Forms.Button
    Friend WithEvents btnRawTogglePhaseToPhaseOff As System.Windows.Forms.Button
    Friend WithEvents btnRawToggleVoltageOff As System.Windows.Forms.Button
    Friend WithEvents btnRawToggleCurrentOff As System.Windows.Forms.Button
    Friend WithEvents btnRawTogglePhase3On As System.Windows.Forms.Button
    Friend WithEvents btnRawTogglePhase2On As System.Windows.Forms.Button
    Friend WithEvents btnRawTogglePhase1On As System.Windows.Forms.Button
    Friend WithEvents btnRawTogglePhaseToPhaseOn As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbRawVoltage1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbRawCurrent1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbRawVoltage1to2 As System.Windows.Forms.CheckBox
    Friend WithEvents btnRawToggleVoltageOn As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cbRawVoltage2to3 As System.Windows.Forms.CheckBox
    Friend WithEvents cbRawVoltage2 As System.Windows.Forms.CheckBox
    Friend WithEvents cbRawCurrent2 As System.Windows.Forms.CheckBox
    Friend WithEvents btnRawToggleCurrentOn As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents cbRawVoltage3to1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbRawVoltage3 As System.Windows.Forms.CheckBox
    Friend WithEvents cbRawCurrent3 As System.Windows.Forms.CheckBox
    Friend WithEvents spreadTimeDomain As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spreadTimeDomain_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboxRawVoltage3 As System.Windows.Forms.CheckBox
    Friend WithEvents cboxRawCurrent3 As System.Windows.Forms.CheckBox
    Friend WithEvents cboxRawVoltage2 As System.Windows.Forms.CheckBox
    Friend WithEvents cboxRawCurrent2 As System.Windows.Forms.CheckBox
    Friend WithEvents cboxRawVoltage1 As System.Windows.Forms.CheckBox
    Friend WithEvents cboxRawCurrent1 As System.Windows.Forms.CheckBox
    Friend WithEvents gboxSaveRange As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboSaveLength As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents scrollBarRaw As System.Windows.Forms.HScrollBar
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents lblValProbeSetting As Label
    Friend WithEvents lblProbeSetting As Label
    Friend WithEvents chartLegendRMS As C1.Win.C1Chart.C1Chart
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents topPNL As Panel
    Friend WithEvents bottomPNL As Panel
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents topTdPNL As Panel
    Friend WithEvents bottomTdPNL As Panel
End Class
