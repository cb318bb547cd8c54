Partial Class FormPowerPhasor
    Inherits ClsFormControlUtil

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Required by the Windows Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPowerPhasor))
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType4 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType5 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType6 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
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
        Me.panelRight = New System.Windows.Forms.Panel()
        Me.PanelNamePlate = New System.Windows.Forms.Panel()
        Me.PanelChartLegend = New System.Windows.Forms.Panel()
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
        Me.PanelRotation = New System.Windows.Forms.Panel()
        Me.fraPhaseSequence = New System.Windows.Forms.GroupBox()
        Me.btnShowResults = New System.Windows.Forms.Button()
        Me.PicSelClock = New System.Windows.Forms.PictureBox()
        Me.btnShowTimeDomain = New System.Windows.Forms.Button()
        Me.picActualCounter = New System.Windows.Forms.PictureBox()
        Me.picActualClock = New System.Windows.Forms.PictureBox()
        Me.lblActualRot = New System.Windows.Forms.Label()
        Me.lblSelectedRot = New System.Windows.Forms.Label()
        Me.lblActual = New System.Windows.Forms.Label()
        Me.lblselected = New System.Windows.Forms.Label()
        Me.picselCounter = New System.Windows.Forms.PictureBox()
        Me.btnRetest = New System.Windows.Forms.Button()
        Me.panelTop = New System.Windows.Forms.Panel()
        Me.ConditionCodeControl1 = New healthLevelControl()
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.panelChart = New System.Windows.Forms.Panel()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.PanelSelectLine = New System.Windows.Forms.Panel()
        Me.cmdTogglePhase3On = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdTogglePhase2On = New System.Windows.Forms.Button()
        Me.cmdTogglePhase1On = New System.Windows.Forms.Button()
        Me.cmdToggleVVOn = New System.Windows.Forms.Button()
        Me.cmdToggleVOn = New System.Windows.Forms.Button()
        Me.cmdToggleIOn = New System.Windows.Forms.Button()
        Me.cmdTogglePhase3Off = New System.Windows.Forms.Button()
        Me.cmdTogglePhase2Off = New System.Windows.Forms.Button()
        Me.cmdTogglePhase1Off = New System.Windows.Forms.Button()
        Me.cmdToggleVVOff = New System.Windows.Forms.Button()
        Me.cmdToggleVOff = New System.Windows.Forms.Button()
        Me.cmdToggleIOff = New System.Windows.Forms.Button()
        Me.fraPhase3 = New System.Windows.Forms.GroupBox()
        Me.chkV13 = New System.Windows.Forms.CheckBox()
        Me.chkV3 = New System.Windows.Forms.CheckBox()
        Me.chkI3 = New System.Windows.Forms.CheckBox()
        Me.fraPhase2 = New System.Windows.Forms.GroupBox()
        Me.chkV23 = New System.Windows.Forms.CheckBox()
        Me.chkV2 = New System.Windows.Forms.CheckBox()
        Me.chkI2 = New System.Windows.Forms.CheckBox()
        Me.fraPhase1 = New System.Windows.Forms.GroupBox()
        Me.chkV1 = New System.Windows.Forms.CheckBox()
        Me.chkI1 = New System.Windows.Forms.CheckBox()
        Me.chkV12 = New System.Windows.Forms.CheckBox()
        Me.PanelPhasorGrid = New System.Windows.Forms.Panel()
        Me.gridPhasor = New FarPoint.Win.Spread.FpSpread()
        Me.gridPhasor_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.panelRight.SuspendLayout()
        Me.PanelChartLegend.SuspendLayout()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelRotation.SuspendLayout()
        Me.fraPhaseSequence.SuspendLayout()
        CType(Me.PicSelClock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picActualCounter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picActualClock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picselCounter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelTop.SuspendLayout()
        Me.panelChart.SuspendLayout()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBottom.SuspendLayout()
        Me.PanelSelectLine.SuspendLayout()
        Me.fraPhase3.SuspendLayout()
        Me.fraPhase2.SuspendLayout()
        Me.fraPhase1.SuspendLayout()
        Me.PanelPhasorGrid.SuspendLayout()
        CType(Me.gridPhasor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridPhasor_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panelRight
        '
        Me.panelRight.BackColor = System.Drawing.Color.White
        Me.panelRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelRight.Controls.Add(Me.PanelNamePlate)
        Me.panelRight.Controls.Add(Me.PanelChartLegend)
        resources.ApplyResources(Me.panelRight, "panelRight")
        Me.panelRight.Name = "panelRight"
        '
        'PanelNamePlate
        '
        resources.ApplyResources(Me.PanelNamePlate, "PanelNamePlate")
        Me.PanelNamePlate.Name = "PanelNamePlate"
        '
        'PanelChartLegend
        '
        Me.PanelChartLegend.Controls.Add(Me.ChartLegend)
        resources.ApplyResources(Me.PanelChartLegend, "PanelChartLegend")
        Me.PanelChartLegend.Name = "PanelChartLegend"
        '
        'ChartLegend
        '
        Me.ChartLegend.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ChartLegend, "ChartLegend")
        Me.ChartLegend.Name = "ChartLegend"
        Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
        '
        'PanelRotation
        '
        Me.PanelRotation.Controls.Add(Me.fraPhaseSequence)
        Me.PanelRotation.Controls.Add(Me.btnRetest)
        resources.ApplyResources(Me.PanelRotation, "PanelRotation")
        Me.PanelRotation.Name = "PanelRotation"
        '
        'fraPhaseSequence
        '
        Me.fraPhaseSequence.Controls.Add(Me.btnShowResults)
        Me.fraPhaseSequence.Controls.Add(Me.PicSelClock)
        Me.fraPhaseSequence.Controls.Add(Me.btnShowTimeDomain)
        Me.fraPhaseSequence.Controls.Add(Me.picActualCounter)
        Me.fraPhaseSequence.Controls.Add(Me.picActualClock)
        Me.fraPhaseSequence.Controls.Add(Me.lblActualRot)
        Me.fraPhaseSequence.Controls.Add(Me.lblSelectedRot)
        Me.fraPhaseSequence.Controls.Add(Me.lblActual)
        Me.fraPhaseSequence.Controls.Add(Me.lblselected)
        Me.fraPhaseSequence.Controls.Add(Me.picselCounter)
        resources.ApplyResources(Me.fraPhaseSequence, "fraPhaseSequence")
        Me.fraPhaseSequence.Name = "fraPhaseSequence"
        Me.fraPhaseSequence.TabStop = False
        '
        'btnShowResults
        '
        resources.ApplyResources(Me.btnShowResults, "btnShowResults")
        Me.btnShowResults.Name = "btnShowResults"
        Me.btnShowResults.UseVisualStyleBackColor = True
        '
        'PicSelClock
        '
        resources.ApplyResources(Me.PicSelClock, "PicSelClock")
        Me.PicSelClock.Name = "PicSelClock"
        Me.PicSelClock.TabStop = False
        '
        'btnShowTimeDomain
        '
        resources.ApplyResources(Me.btnShowTimeDomain, "btnShowTimeDomain")
        Me.btnShowTimeDomain.Name = "btnShowTimeDomain"
        Me.btnShowTimeDomain.UseVisualStyleBackColor = True
        '
        'picActualCounter
        '
        resources.ApplyResources(Me.picActualCounter, "picActualCounter")
        Me.picActualCounter.Name = "picActualCounter"
        Me.picActualCounter.TabStop = False
        '
        'picActualClock
        '
        resources.ApplyResources(Me.picActualClock, "picActualClock")
        Me.picActualClock.Name = "picActualClock"
        Me.picActualClock.TabStop = False
        '
        'lblActualRot
        '
        resources.ApplyResources(Me.lblActualRot, "lblActualRot")
        Me.lblActualRot.Name = "lblActualRot"
        '
        'lblSelectedRot
        '
        resources.ApplyResources(Me.lblSelectedRot, "lblSelectedRot")
        Me.lblSelectedRot.Name = "lblSelectedRot"
        '
        'lblActual
        '
        resources.ApplyResources(Me.lblActual, "lblActual")
        Me.lblActual.Name = "lblActual"
        '
        'lblselected
        '
        resources.ApplyResources(Me.lblselected, "lblselected")
        Me.lblselected.Name = "lblselected"
        '
        'picselCounter
        '
        resources.ApplyResources(Me.picselCounter, "picselCounter")
        Me.picselCounter.Name = "picselCounter"
        Me.picselCounter.TabStop = False
        '
        'btnRetest
        '
        resources.ApplyResources(Me.btnRetest, "btnRetest")
        Me.btnRetest.Name = "btnRetest"
        Me.btnRetest.UseVisualStyleBackColor = True
        '
        'panelTop
        '
        Me.panelTop.Controls.Add(Me.ConditionCodeControl1)
        Me.panelTop.Controls.Add(Me.lblValProbeSetting)
        Me.panelTop.Controls.Add(Me.lblProbeSetting)
        resources.ApplyResources(Me.panelTop, "panelTop")
        Me.panelTop.Name = "panelTop"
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
        'panelChart
        '
        Me.panelChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelChart.Controls.Add(Me.chart)
        resources.ApplyResources(Me.panelChart, "panelChart")
        Me.panelChart.Name = "panelChart"
        '
        'chart
        '
        resources.ApplyResources(Me.chart, "chart")
        Me.chart.Name = "chart"
        Me.chart.PropBag = resources.GetString("chart.PropBag")
        '
        'PanelBottom
        '
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.PanelRotation)
        Me.PanelBottom.Controls.Add(Me.PanelSelectLine)
        Me.PanelBottom.Controls.Add(Me.PanelPhasorGrid)
        Me.PanelBottom.Name = "PanelBottom"
        '
        'PanelSelectLine
        '
        Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase3On)
        Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase2On)
        Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase1On)
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleVVOn)
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleVOn)
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleIOn)
        Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase3Off)
        Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase2Off)
        Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase1Off)
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleVVOff)
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleVOff)
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleIOff)
        Me.PanelSelectLine.Controls.Add(Me.fraPhase3)
        Me.PanelSelectLine.Controls.Add(Me.fraPhase2)
        Me.PanelSelectLine.Controls.Add(Me.fraPhase1)
        resources.ApplyResources(Me.PanelSelectLine, "PanelSelectLine")
        Me.PanelSelectLine.Name = "PanelSelectLine"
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
        'cmdToggleVVOn
        '
        resources.ApplyResources(Me.cmdToggleVVOn, "cmdToggleVVOn")
        Me.cmdToggleVVOn.ImageList = Me.ImageList1
        Me.cmdToggleVVOn.Name = "cmdToggleVVOn"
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
        'cmdTogglePhase3Off
        '
        resources.ApplyResources(Me.cmdTogglePhase3Off, "cmdTogglePhase3Off")
        Me.cmdTogglePhase3Off.ImageList = Me.ImageList1
        Me.cmdTogglePhase3Off.Name = "cmdTogglePhase3Off"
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
        'cmdToggleIOff
        '
        resources.ApplyResources(Me.cmdToggleIOff, "cmdToggleIOff")
        Me.cmdToggleIOff.ImageList = Me.ImageList1
        Me.cmdToggleIOff.Name = "cmdToggleIOff"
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
        'PanelPhasorGrid
        '
        Me.PanelPhasorGrid.Controls.Add(Me.gridPhasor)
        resources.ApplyResources(Me.PanelPhasorGrid, "PanelPhasorGrid")
        Me.PanelPhasorGrid.Name = "PanelPhasorGrid"
        '
        'gridPhasor
        '
        resources.ApplyResources(Me.gridPhasor, "gridPhasor")
        Me.gridPhasor.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.gridPhasor.Name = "gridPhasor"
        Me.gridPhasor.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Sheet
        Me.gridPhasor.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.gridPhasor_Sheet1})
        Me.gridPhasor.TabStripPolicy = FarPoint.Win.Spread.TabStripPolicy.Always
        Me.gridPhasor.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'gridPhasor_Sheet1
        '
        Me.gridPhasor_Sheet1.Reset()
        Me.gridPhasor_Sheet1.SheetName = "Sheet1"
        Me.gridPhasor_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.gridPhasor_Sheet1.ColumnCount = 3
        Me.gridPhasor_Sheet1.RowCount = 10
        Me.gridPhasor_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin2", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.gridPhasor_Sheet1.Cells.Get(0, 0).BackColor = System.Drawing.Color.White
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(0, 0).CellType = TextCellType1
        Me.gridPhasor_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(0, 1).BackColor = System.Drawing.Color.White
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(0, 1).CellType = TextCellType2
        Me.gridPhasor_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridPhasor_Sheet1.Cells.Get(0, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridPhasor_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(0, 1).Locked = False
        Me.gridPhasor_Sheet1.Cells.Get(0, 1).Value = "Magnitude"
        Me.gridPhasor_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(0, 2).BackColor = System.Drawing.Color.White
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(0, 2).CellType = TextCellType3
        Me.gridPhasor_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridPhasor_Sheet1.Cells.Get(0, 2).ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridPhasor_Sheet1.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(0, 2).Locked = False
        Me.gridPhasor_Sheet1.Cells.Get(0, 2).Value = "Angle"
        Me.gridPhasor_Sheet1.Cells.Get(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(1, 0).BackColor = System.Drawing.Color.White
        TextCellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(1, 0).CellType = TextCellType4
        Me.gridPhasor_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridPhasor_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(1, 0).Value = "Current 1"
        Me.gridPhasor_Sheet1.Cells.Get(1, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(1, 1).BackColor = System.Drawing.Color.White
        TextCellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(1, 1).CellType = TextCellType5
        Me.gridPhasor_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(1, 2).BackColor = System.Drawing.Color.White
        TextCellType6.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(1, 2).CellType = TextCellType6
        Me.gridPhasor_Sheet1.Cells.Get(1, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(1, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(1, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(2, 0).BackColor = System.Drawing.Color.White
        TextCellType7.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(2, 0).CellType = TextCellType7
        Me.gridPhasor_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridPhasor_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(2, 0).Value = "Current 2"
        Me.gridPhasor_Sheet1.Cells.Get(2, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(2, 1).BackColor = System.Drawing.Color.White
        TextCellType8.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(2, 1).CellType = TextCellType8
        Me.gridPhasor_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(2, 2).BackColor = System.Drawing.Color.White
        TextCellType9.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(2, 2).CellType = TextCellType9
        Me.gridPhasor_Sheet1.Cells.Get(2, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(2, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(2, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(3, 0).BackColor = System.Drawing.Color.White
        TextCellType10.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(3, 0).CellType = TextCellType10
        Me.gridPhasor_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridPhasor_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(3, 0).Value = "Current 3"
        Me.gridPhasor_Sheet1.Cells.Get(3, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(3, 1).BackColor = System.Drawing.Color.White
        TextCellType11.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(3, 1).CellType = TextCellType11
        Me.gridPhasor_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(3, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(3, 2).BackColor = System.Drawing.Color.White
        TextCellType12.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(3, 2).CellType = TextCellType12
        Me.gridPhasor_Sheet1.Cells.Get(3, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(3, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(3, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(4, 0).BackColor = System.Drawing.Color.White
        TextCellType13.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(4, 0).CellType = TextCellType13
        Me.gridPhasor_Sheet1.Cells.Get(4, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridPhasor_Sheet1.Cells.Get(4, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(4, 0).Value = "Voltage 1"
        Me.gridPhasor_Sheet1.Cells.Get(4, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(4, 1).BackColor = System.Drawing.Color.White
        TextCellType14.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(4, 1).CellType = TextCellType14
        Me.gridPhasor_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(4, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(4, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(4, 2).BackColor = System.Drawing.Color.White
        TextCellType15.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(4, 2).CellType = TextCellType15
        Me.gridPhasor_Sheet1.Cells.Get(4, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(4, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(4, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(5, 0).BackColor = System.Drawing.Color.White
        TextCellType16.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(5, 0).CellType = TextCellType16
        Me.gridPhasor_Sheet1.Cells.Get(5, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridPhasor_Sheet1.Cells.Get(5, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(5, 0).Value = "Voltage 2"
        Me.gridPhasor_Sheet1.Cells.Get(5, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(5, 1).BackColor = System.Drawing.Color.White
        TextCellType17.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(5, 1).CellType = TextCellType17
        Me.gridPhasor_Sheet1.Cells.Get(5, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(5, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(5, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(5, 2).BackColor = System.Drawing.Color.White
        TextCellType18.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(5, 2).CellType = TextCellType18
        Me.gridPhasor_Sheet1.Cells.Get(5, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(5, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(5, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(6, 0).BackColor = System.Drawing.Color.White
        TextCellType19.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(6, 0).CellType = TextCellType19
        Me.gridPhasor_Sheet1.Cells.Get(6, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridPhasor_Sheet1.Cells.Get(6, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(6, 0).Value = "Voltage 3"
        Me.gridPhasor_Sheet1.Cells.Get(6, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(6, 1).BackColor = System.Drawing.Color.White
        TextCellType20.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(6, 1).CellType = TextCellType20
        Me.gridPhasor_Sheet1.Cells.Get(6, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(6, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(6, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(6, 2).BackColor = System.Drawing.Color.White
        TextCellType21.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(6, 2).CellType = TextCellType21
        Me.gridPhasor_Sheet1.Cells.Get(6, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(6, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(6, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(7, 0).BackColor = System.Drawing.Color.White
        TextCellType22.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(7, 0).CellType = TextCellType22
        Me.gridPhasor_Sheet1.Cells.Get(7, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridPhasor_Sheet1.Cells.Get(7, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(7, 0).Value = "Voltage 1-2"
        Me.gridPhasor_Sheet1.Cells.Get(7, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(7, 1).BackColor = System.Drawing.Color.White
        TextCellType23.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(7, 1).CellType = TextCellType23
        Me.gridPhasor_Sheet1.Cells.Get(7, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(7, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(7, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(7, 2).BackColor = System.Drawing.Color.White
        TextCellType24.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(7, 2).CellType = TextCellType24
        Me.gridPhasor_Sheet1.Cells.Get(7, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(7, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(7, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(8, 0).BackColor = System.Drawing.Color.White
        TextCellType25.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(8, 0).CellType = TextCellType25
        Me.gridPhasor_Sheet1.Cells.Get(8, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridPhasor_Sheet1.Cells.Get(8, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(8, 0).Value = "Voltage 2-3"
        Me.gridPhasor_Sheet1.Cells.Get(8, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(8, 1).BackColor = System.Drawing.Color.White
        TextCellType26.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(8, 1).CellType = TextCellType26
        Me.gridPhasor_Sheet1.Cells.Get(8, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(8, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(8, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(8, 2).BackColor = System.Drawing.Color.White
        TextCellType27.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(8, 2).CellType = TextCellType27
        Me.gridPhasor_Sheet1.Cells.Get(8, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(8, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(8, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(9, 0).BackColor = System.Drawing.Color.White
        TextCellType28.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(9, 0).CellType = TextCellType28
        Me.gridPhasor_Sheet1.Cells.Get(9, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridPhasor_Sheet1.Cells.Get(9, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(9, 0).Value = "Voltage 1-3"
        Me.gridPhasor_Sheet1.Cells.Get(9, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(9, 1).BackColor = System.Drawing.Color.White
        TextCellType29.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(9, 1).CellType = TextCellType29
        Me.gridPhasor_Sheet1.Cells.Get(9, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(9, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(9, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(9, 2).BackColor = System.Drawing.Color.White
        TextCellType30.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.Cells.Get(9, 2).CellType = TextCellType30
        Me.gridPhasor_Sheet1.Cells.Get(9, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Cells.Get(9, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.Cells.Get(9, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.gridPhasor_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridPhasor_Sheet1.ColumnFooter.Columns.Default.Width = 80.0!
        Me.gridPhasor_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridPhasor_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridPhasor_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridPhasor_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridPhasor_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridPhasor_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridPhasor_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridPhasor_Sheet1.Columns.Default.Width = 80.0!
        Me.gridPhasor_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Columns.Get(0).Width = 70.0!
        Me.gridPhasor_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Columns.Get(1).Width = 70.0!
        Me.gridPhasor_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Columns.Get(2).Width = 70.0!
        TextCellType31.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.gridPhasor_Sheet1.DefaultStyle.CellType = TextCellType31
        Me.gridPhasor_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.gridPhasor_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridPhasor_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.gridPhasor_Sheet1.DefaultStyle.Renderer = TextCellType31
        Me.gridPhasor_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(211, 220, 233)
        Me.gridPhasor_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridPhasor_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridPhasor_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.gridPhasor_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridPhasor_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(228, 236, 247)
        Me.gridPhasor_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridPhasor_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridPhasor_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.gridPhasor_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.gridPhasor_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.gridPhasor_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.gridPhasor_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridPhasor_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.gridPhasor_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.gridPhasor_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.gridPhasor_Sheet1.RowHeader.Visible = False
        Me.gridPhasor_Sheet1.Rows.Default.Height = 15.0!
        Me.gridPhasor_Sheet1.Rows.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Rows.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Rows.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Rows.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Rows.Get(4).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Rows.Get(5).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Rows.Get(6).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Rows.Get(7).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Rows.Get(8).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.Rows.Get(9).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.gridPhasor_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'FormPowerPhasor
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.panelChart)
        Me.Controls.Add(Me.panelTop)
        Me.Controls.Add(Me.panelRight)
        Me.Controls.Add(Me.PanelBottom)
        Me.Name = "FormPowerPhasor"
        Me.panelRight.ResumeLayout(False)
        Me.PanelChartLegend.ResumeLayout(False)
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelRotation.ResumeLayout(False)
        Me.fraPhaseSequence.ResumeLayout(False)
        Me.fraPhaseSequence.PerformLayout()
        CType(Me.PicSelClock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picActualCounter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picActualClock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picselCounter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelTop.ResumeLayout(False)
        Me.panelChart.ResumeLayout(False)
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelSelectLine.ResumeLayout(False)
        Me.fraPhase3.ResumeLayout(False)
        Me.fraPhase2.ResumeLayout(False)
        Me.fraPhase1.ResumeLayout(False)
        Me.PanelPhasorGrid.ResumeLayout(False)
        CType(Me.gridPhasor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridPhasor_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnRetest As Button
    Friend WithEvents btnShowResults As Button
    Friend WithEvents btnShowTimeDomain As Button
    Friend WithEvents gridPhasor As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridPhasor_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ConditionCodeControl1 As healthLevelControl
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents cmdTogglePhase3On As Button
    Friend WithEvents cmdTogglePhase2On As Button
    Friend WithEvents cmdTogglePhase1On As Button
    Friend WithEvents cmdToggleVVOn As Button
    Friend WithEvents cmdToggleVOn As Button
    Friend WithEvents cmdToggleIOn As Button
    Friend WithEvents cmdTogglePhase3Off As Button
    Friend WithEvents cmdTogglePhase2Off As Button
    Friend WithEvents cmdTogglePhase1Off As Button
    Friend WithEvents cmdToggleVVOff As Button
    Friend WithEvents cmdToggleVOff As Button
    Friend WithEvents cmdToggleIOff As Button
    Friend WithEvents fraPhase3 As GroupBox
    Friend WithEvents chkV13 As CheckBox
    Friend WithEvents chkV3 As CheckBox
    Friend WithEvents chkI3 As CheckBox
    Friend WithEvents fraPhase2 As GroupBox
    Friend WithEvents chkV23 As CheckBox
    Friend WithEvents chkV2 As CheckBox
    Friend WithEvents chkI2 As CheckBox
    Friend WithEvents fraPhase1 As GroupBox
    Friend WithEvents chkV1 As CheckBox
    Friend WithEvents chkI1 As CheckBox
    Friend WithEvents chkV12 As CheckBox
    Friend WithEvents PanelNamePlate As Panel
    Friend WithEvents panelChart As Panel
    Friend WithEvents PanelPhasorGrid As Panel
    Friend WithEvents PanelSelectLine As Panel
    Friend WithEvents fraPhaseSequence As GroupBox
    Friend WithEvents picActualCounter As PictureBox
    Friend WithEvents picActualClock As PictureBox
    Friend WithEvents lblActualRot As Label
    Friend WithEvents lblSelectedRot As Label
    Friend WithEvents lblActual As Label
    Friend WithEvents lblselected As Label
    Friend WithEvents picselCounter As PictureBox
    Friend WithEvents PanelChartLegend As Panel
    Friend WithEvents PanelRotation As Panel
    Friend WithEvents lblValProbeSetting As Label
    Friend WithEvents lblProbeSetting As Label
    Public WithEvents panelTop As Panel
    Public WithEvents panelRight As Panel
    Friend WithEvents PicSelClock As PictureBox
End Class
