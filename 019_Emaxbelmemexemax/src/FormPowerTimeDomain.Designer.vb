Partial Public Class FormPowerTimeDomain
	Inherits ClsFormControlUtil

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPowerTimeDomain))
		Dim CellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType4 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType5 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType6 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType7 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType8 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType9 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType10 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType11 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType12 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType13 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType14 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType15 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType16 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType17 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType18 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType19 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType20 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Dim CellType21 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.PanelTop = New System.Windows.Forms.Panel()
		Me.ConditionCodeControl1 = New healthLevelControl()
		Me.lblValProbeSetting = New System.Windows.Forms.Label()
		Me.lblProbeSetting = New System.Windows.Forms.Label()
		Me.PanelRight = New System.Windows.Forms.Panel()
		Me.PanelNamePlate = New System.Windows.Forms.Panel()
		Me.PanelChartlegend = New System.Windows.Forms.Panel()
		Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
		Me.PanelBottom = New System.Windows.Forms.Panel()
		Me.PanelSelectLine = New System.Windows.Forms.Panel()
		Me.cmdTogglePhase3On = New System.Windows.Forms.Button()
		Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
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
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.gridRMSData = New FarPoint.Win.Spread.FpSpread()
		Me.gridRMSData_Sheet1 = New FarPoint.Win.Spread.SheetView()
		Me.PanelChart = New System.Windows.Forms.Panel()
		Me.chart = New C1.Win.C1Chart.C1Chart()
		Me.PanelChartTools = New System.Windows.Forms.Panel()
		Me.ScrollHChart = New System.Windows.Forms.HScrollBar()
		Me.cboScale = New System.Windows.Forms.ComboBox()
		Me.PanelTop.SuspendLayout()
		Me.PanelRight.SuspendLayout()
		Me.PanelChartlegend.SuspendLayout()
		CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.PanelBottom.SuspendLayout()
		Me.PanelSelectLine.SuspendLayout()
		Me.fraPhase3.SuspendLayout()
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
		Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
		resources.ApplyResources(Me.ImageList1, "ImageList1")
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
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
		Me.ConditionCodeControl1.AssetDS = Nothing
		Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
		Me.ConditionCodeControl1.HealthLevelID = 0
		Me.ConditionCodeControl1.HealthName = Nothing
		resources.ApplyResources(Me.ConditionCodeControl1, "ConditionCodeControl1")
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
		'PanelRight
		'
		resources.ApplyResources(Me.PanelRight, "PanelRight")
		Me.PanelRight.BackColor = System.Drawing.Color.White
		Me.PanelRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PanelRight.Controls.Add(Me.PanelNamePlate)
		Me.PanelRight.Controls.Add(Me.PanelChartlegend)
		Me.PanelRight.Name = "PanelRight"
		'
		'PanelNamePlate
		'
		resources.ApplyResources(Me.PanelNamePlate, "PanelNamePlate")
		Me.PanelNamePlate.Name = "PanelNamePlate"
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
		Me.cmdTogglePhase3On.ImageList = Me.ImageList2
		Me.cmdTogglePhase3On.Name = "cmdTogglePhase3On"
		Me.cmdTogglePhase3On.Tag = "2"
		'
		'ImageList2
		'
		Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageList2.Images.SetKeyName(0, "icon-x.png")
		Me.ImageList2.Images.SetKeyName(1, "icon-checkmark.png")
		'
		'cmdTogglePhase2On
		'
		resources.ApplyResources(Me.cmdTogglePhase2On, "cmdTogglePhase2On")
		Me.cmdTogglePhase2On.ImageList = Me.ImageList2
		Me.cmdTogglePhase2On.Name = "cmdTogglePhase2On"
		Me.cmdTogglePhase2On.Tag = "1"
		'
		'cmdTogglePhase1On
		'
		resources.ApplyResources(Me.cmdTogglePhase1On, "cmdTogglePhase1On")
		Me.cmdTogglePhase1On.ImageList = Me.ImageList2
		Me.cmdTogglePhase1On.Name = "cmdTogglePhase1On"
		Me.cmdTogglePhase1On.Tag = "0"
		'
		'cmdToggleVVOn
		'
		resources.ApplyResources(Me.cmdToggleVVOn, "cmdToggleVVOn")
		Me.cmdToggleVVOn.ImageList = Me.ImageList2
		Me.cmdToggleVVOn.Name = "cmdToggleVVOn"
		Me.cmdToggleVVOn.Tag = "2"
		'
		'cmdToggleVOn
		'
		resources.ApplyResources(Me.cmdToggleVOn, "cmdToggleVOn")
		Me.cmdToggleVOn.ImageList = Me.ImageList2
		Me.cmdToggleVOn.Name = "cmdToggleVOn"
		Me.cmdToggleVOn.Tag = "1"
		'
		'cmdToggleIOn
		'
		resources.ApplyResources(Me.cmdToggleIOn, "cmdToggleIOn")
		Me.cmdToggleIOn.ImageList = Me.ImageList2
		Me.cmdToggleIOn.Name = "cmdToggleIOn"
		Me.cmdToggleIOn.Tag = "0"
		'
		'cmdTogglePhase3Off
		'
		resources.ApplyResources(Me.cmdTogglePhase3Off, "cmdTogglePhase3Off")
		Me.cmdTogglePhase3Off.ImageList = Me.ImageList2
		Me.cmdTogglePhase3Off.Name = "cmdTogglePhase3Off"
		Me.cmdTogglePhase3Off.Tag = "2"
		'
		'cmdTogglePhase2Off
		'
		resources.ApplyResources(Me.cmdTogglePhase2Off, "cmdTogglePhase2Off")
		Me.cmdTogglePhase2Off.ImageList = Me.ImageList2
		Me.cmdTogglePhase2Off.Name = "cmdTogglePhase2Off"
		Me.cmdTogglePhase2Off.Tag = "1"
		'
		'cmdTogglePhase1Off
		'
		resources.ApplyResources(Me.cmdTogglePhase1Off, "cmdTogglePhase1Off")
		Me.cmdTogglePhase1Off.ImageList = Me.ImageList2
		Me.cmdTogglePhase1Off.Name = "cmdTogglePhase1Off"
		Me.cmdTogglePhase1Off.Tag = "0"
		'
		'cmdToggleVVOff
		'
		resources.ApplyResources(Me.cmdToggleVVOff, "cmdToggleVVOff")
		Me.cmdToggleVVOff.ImageList = Me.ImageList2
		Me.cmdToggleVVOff.Name = "cmdToggleVVOff"
		Me.cmdToggleVVOff.Tag = "2"
		'
		'cmdToggleVOff
		'
		resources.ApplyResources(Me.cmdToggleVOff, "cmdToggleVOff")
		Me.cmdToggleVOff.ImageList = Me.ImageList2
		Me.cmdToggleVOff.Name = "cmdToggleVOff"
		Me.cmdToggleVOff.Tag = "1"
		'
		'cmdToggleIOff
		'
		resources.ApplyResources(Me.cmdToggleIOff, "cmdToggleIOff")
		Me.cmdToggleIOff.ImageList = Me.ImageList2
		Me.cmdToggleIOff.Name = "cmdToggleIOff"
		Me.cmdToggleIOff.Tag = "0"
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
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.gridRMSData)
		resources.ApplyResources(Me.Panel1, "Panel1")
		Me.Panel1.Name = "Panel1"
		'
		'gridRMSData
		'
		resources.ApplyResources(Me.gridRMSData, "gridRMSData")
		Me.gridRMSData.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
		Me.gridRMSData.Name = "gridRMSData"
		Me.gridRMSData.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Sheet
		Me.gridRMSData.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.gridRMSData_Sheet1})
		Me.gridRMSData.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
		'
		'gridRMSData_Sheet1
		'
		Me.gridRMSData_Sheet1.Reset()
		Me.gridRMSData_Sheet1.SheetName = "Sheet1"
		Me.gridRMSData_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
		Me.gridRMSData_Sheet1.ColumnCount = 2
		Me.gridRMSData_Sheet1.RowCount = 10
		Me.gridRMSData_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin3", System.Drawing.SystemColors.Control, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
		CellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(0, 0).CellType = CellType1
		Me.gridRMSData_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.gridRMSData_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(0, 1).CellType = CellType2
		Me.gridRMSData_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.gridRMSData_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(0, 1).Value = "RMS"
		Me.gridRMSData_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(1, 0).CellType = CellType3
		Me.gridRMSData_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.gridRMSData_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(1, 0).Value = "Current 1"
		Me.gridRMSData_Sheet1.Cells.Get(1, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(1, 1).CellType = CellType4
		Me.gridRMSData_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(2, 0).CellType = CellType5
		Me.gridRMSData_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.gridRMSData_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(2, 0).Value = "Current 2"
		Me.gridRMSData_Sheet1.Cells.Get(2, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType6.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(2, 1).CellType = CellType6
		Me.gridRMSData_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType7.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(3, 0).CellType = CellType7
		Me.gridRMSData_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.gridRMSData_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(3, 0).Value = "Current 3"
		Me.gridRMSData_Sheet1.Cells.Get(3, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType8.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(3, 1).CellType = CellType8
		Me.gridRMSData_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(3, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType9.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(4, 0).CellType = CellType9
		Me.gridRMSData_Sheet1.Cells.Get(4, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.gridRMSData_Sheet1.Cells.Get(4, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(4, 0).Value = "Voltage 1"
		Me.gridRMSData_Sheet1.Cells.Get(4, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType10.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(4, 1).CellType = CellType10
		Me.gridRMSData_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Cells.Get(4, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(4, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType11.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(5, 0).CellType = CellType11
		Me.gridRMSData_Sheet1.Cells.Get(5, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.gridRMSData_Sheet1.Cells.Get(5, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(5, 0).Value = "Voltage 2"
		Me.gridRMSData_Sheet1.Cells.Get(5, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType12.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(5, 1).CellType = CellType12
		Me.gridRMSData_Sheet1.Cells.Get(5, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Cells.Get(5, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(5, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType13.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(6, 0).CellType = CellType13
		Me.gridRMSData_Sheet1.Cells.Get(6, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.gridRMSData_Sheet1.Cells.Get(6, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(6, 0).Value = "Voltage 3"
		Me.gridRMSData_Sheet1.Cells.Get(6, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType14.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(6, 1).CellType = CellType14
		Me.gridRMSData_Sheet1.Cells.Get(6, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Cells.Get(6, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(6, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType15.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(7, 0).CellType = CellType15
		Me.gridRMSData_Sheet1.Cells.Get(7, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.gridRMSData_Sheet1.Cells.Get(7, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(7, 0).Value = "Voltage 1-2"
		Me.gridRMSData_Sheet1.Cells.Get(7, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType16.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(7, 1).CellType = CellType16
		Me.gridRMSData_Sheet1.Cells.Get(7, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Cells.Get(7, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(7, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType17.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(8, 0).CellType = CellType17
		Me.gridRMSData_Sheet1.Cells.Get(8, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.gridRMSData_Sheet1.Cells.Get(8, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(8, 0).Value = "Voltage 2-3"
		Me.gridRMSData_Sheet1.Cells.Get(8, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType18.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(8, 1).CellType = CellType18
		Me.gridRMSData_Sheet1.Cells.Get(8, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Cells.Get(8, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(8, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType19.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(9, 0).CellType = CellType19
		Me.gridRMSData_Sheet1.Cells.Get(9, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.gridRMSData_Sheet1.Cells.Get(9, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(9, 0).Value = "Voltage 1-3"
		Me.gridRMSData_Sheet1.Cells.Get(9, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		CellType20.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.Cells.Get(9, 1).CellType = CellType20
		Me.gridRMSData_Sheet1.Cells.Get(9, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Cells.Get(9, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Cells.Get(9, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		Me.gridRMSData_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
		Me.gridRMSData_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.gridRMSData_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
		Me.gridRMSData_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.gridRMSData_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
		Me.gridRMSData_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.gridRMSData_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
		Me.gridRMSData_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
		Me.gridRMSData_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
		Me.gridRMSData_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		Me.gridRMSData_Sheet1.Columns.Get(0).Width = 79.0!
		Me.gridRMSData_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
		Me.gridRMSData_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
		Me.gridRMSData_Sheet1.Columns.Get(1).Width = 100.0!
		CellType21.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.ArrowsExitEditor
		Me.gridRMSData_Sheet1.DefaultStyle.CellType = CellType21
		Me.gridRMSData_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.gridRMSData_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
		Me.gridRMSData_Sheet1.DefaultStyle.Renderer = CellType21
		Me.gridRMSData_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
		Me.gridRMSData_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.gridRMSData_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.gridRMSData_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
		Me.gridRMSData_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.[On]
		Me.gridRMSData_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
		Me.gridRMSData_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.gridRMSData_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.gridRMSData_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
		Me.gridRMSData_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.[On]
		Me.gridRMSData_Sheet1.RowHeader.Columns.Default.Resizable = False
		Me.gridRMSData_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
		Me.gridRMSData_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.gridRMSData_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
		Me.gridRMSData_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
		Me.gridRMSData_Sheet1.RowHeader.Visible = False
		Me.gridRMSData_Sheet1.Rows.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Rows.Get(0).Height = 15.0!
		Me.gridRMSData_Sheet1.Rows.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Rows.Get(1).Height = 15.0!
		Me.gridRMSData_Sheet1.Rows.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Rows.Get(2).Height = 15.0!
		Me.gridRMSData_Sheet1.Rows.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Rows.Get(3).Height = 15.0!
		Me.gridRMSData_Sheet1.Rows.Get(4).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Rows.Get(4).Height = 15.0!
		Me.gridRMSData_Sheet1.Rows.Get(5).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Rows.Get(5).Height = 15.0!
		Me.gridRMSData_Sheet1.Rows.Get(6).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Rows.Get(6).Height = 15.0!
		Me.gridRMSData_Sheet1.Rows.Get(7).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Rows.Get(7).Height = 15.0!
		Me.gridRMSData_Sheet1.Rows.Get(8).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Rows.Get(8).Height = 15.0!
		Me.gridRMSData_Sheet1.Rows.Get(9).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.gridRMSData_Sheet1.Rows.Get(9).Height = 15.0!
		Me.gridRMSData_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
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
		'$this
		'
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.PanelChart)
		Me.Controls.Add(Me.PanelBottom)
		Me.Controls.Add(Me.PanelTop)
		Me.Controls.Add(Me.PanelRight)
		Me.Name = "FormPowerTimeDomain"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.PanelTop.ResumeLayout(False)
		Me.PanelRight.ResumeLayout(False)
		Me.PanelChartlegend.ResumeLayout(False)
		CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
		Me.PanelBottom.ResumeLayout(False)
		Me.PanelSelectLine.ResumeLayout(False)
		Me.fraPhase3.ResumeLayout(False)
		Me.fraPhase3.PerformLayout()
		Me.fraPhase2.ResumeLayout(False)
		Me.fraPhase2.PerformLayout()
		Me.fraPhase1.ResumeLayout(False)
		Me.fraPhase1.PerformLayout()
		Me.Panel1.ResumeLayout(False)
		CType(Me.gridRMSData, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.gridRMSData_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.PanelChart.ResumeLayout(False)
		CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
		Me.PanelChartTools.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents ImageList2 As ImageList
	Friend WithEvents ConditionCodeControl1 As healthLevelControl
	Friend WithEvents gridRMSData As FarPoint.Win.Spread.FpSpread
	Friend WithEvents gridRMSData_Sheet1 As FarPoint.Win.Spread.SheetView
	Public WithEvents PanelTop As Panel
	Public WithEvents PanelRight As Panel
	Public WithEvents PanelBottom As Panel
	Friend WithEvents PanelChart As System.Windows.Forms.Panel
	Friend WithEvents chart As C1.Win.C1Chart.C1Chart
	Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents PanelSelectLine As System.Windows.Forms.Panel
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
	Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
	Friend WithEvents lblProbeSetting As System.Windows.Forms.Label
	Friend WithEvents PanelChartTools As System.Windows.Forms.Panel
	Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
	Friend WithEvents cboScale As System.Windows.Forms.ComboBox
	Friend WithEvents PanelChartlegend As System.Windows.Forms.Panel
	Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart

End Class
