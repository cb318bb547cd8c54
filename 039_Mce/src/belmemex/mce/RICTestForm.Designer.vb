Namespace belmemex.mce
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RICTestForm

  Protected Overrides Sub Dispose(disposing As Boolean)
    If disposing Then
      If Not components Is Nothing Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

  Friend WithEvents lblIndvTests As System.Windows.Forms.Label
  Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
  Friend WithEvents cboxFrequency As System.Windows.Forms.ComboBox
  Private WithEvents imageList1 As System.Windows.Forms.ImageList
  Friend WithEvents chk23 As System.Windows.Forms.CheckBox
  Friend WithEvents chk13 As System.Windows.Forms.CheckBox
  Friend WithEvents chk12 As System.Windows.Forms.CheckBox
  Friend WithEvents lblValDevFact As System.Windows.Forms.Label
  Friend WithEvents lblValStd As System.Windows.Forms.Label
  Friend WithEvents lblValAverage As System.Windows.Forms.Label
  Friend WithEvents lblValRes23 As System.Windows.Forms.Label
  Friend WithEvents lblValRes13 As System.Windows.Forms.Label
  Friend WithEvents lblValRes12 As System.Windows.Forms.Label
  Friend WithEvents lblValFreq As System.Windows.Forms.Label
  Friend WithEvents lblValIncr As System.Windows.Forms.Label
  Friend WithEvents lblValMotSect As System.Windows.Forms.Label
  Friend WithEvents lblEURes23 As System.Windows.Forms.Label
  Friend WithEvents lblRes23 As System.Windows.Forms.Label
  Friend WithEvents lblEURes13 As System.Windows.Forms.Label
  Friend WithEvents lblRes13 As System.Windows.Forms.Label
  Friend WithEvents lblEURes12 As System.Windows.Forms.Label
  Friend WithEvents lblAverage As System.Windows.Forms.Label
  Friend WithEvents lblRes12 As System.Windows.Forms.Label
  Friend WithEvents lblEUFreq As System.Windows.Forms.Label
  Friend WithEvents lblFreq As System.Windows.Forms.Label
  Friend WithEvents lblDevFact As System.Windows.Forms.Label
  Friend WithEvents lblSTD As System.Windows.Forms.Label
  Friend WithEvents lblIncr As System.Windows.Forms.Label
  Friend WithEvents lblMotSect As System.Windows.Forms.Label
  Friend WithEvents PanelTop As System.Windows.Forms.Panel
  Friend WithEvents PanelLeft As System.Windows.Forms.Panel
  Friend WithEvents ButtonTest As System.Windows.Forms.Button
  Friend WithEvents PanelTestControls As System.Windows.Forms.Panel
  Friend WithEvents lblTestProgress As System.Windows.Forms.Label
  Friend WithEvents PanelDataGrid As System.Windows.Forms.Panel
  Friend WithEvents DataGrid As FarPoint.Win.Spread.FpSpread
  Friend WithEvents DataGrid_Sheet1 As FarPoint.Win.Spread.SheetView
  Friend WithEvents PanelMiddle As System.Windows.Forms.Panel
  Friend WithEvents cboValIncr As System.Windows.Forms.ComboBox
  Friend WithEvents chkImbal As System.Windows.Forms.CheckBox
  Friend WithEvents ChartInductance As C1.Win.C1Chart.C1Chart
  Friend WithEvents ChartImbalance As C1.Win.C1Chart.C1Chart
  Friend WithEvents GraphSliderInductance As System.Windows.Forms.HScrollBar
  Friend WithEvents cboScaleInductance As System.Windows.Forms.ComboBox
  Friend WithEvents GraphSliderImbalance As System.Windows.Forms.HScrollBar
  Friend WithEvents cboScaleImbalance As System.Windows.Forms.ComboBox
  Friend WithEvents lblTestError As System.Windows.Forms.Label
  Friend WithEvents chkTestAndContinue As System.Windows.Forms.CheckBox
  Friend WithEvents PanelIndChartTools As System.Windows.Forms.Panel
  Friend WithEvents PanelImbChartTools As System.Windows.Forms.Panel
  Friend WithEvents PanelIndGraph As System.Windows.Forms.Panel
  Friend WithEvents PanelImbGraph As System.Windows.Forms.Panel
  Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart

  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RICTestForm))
    Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
    Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
    Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
    Dim TextCellType4 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
    Dim TextCellType5 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
    Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
    Me.PanelTop = New System.Windows.Forms.Panel()
    Me.cboxFrequency = New System.Windows.Forms.ComboBox()
    Me.lblIndvTests = New System.Windows.Forms.Label()
    Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
    Me.chkImbal = New System.Windows.Forms.CheckBox()
    Me.cboValIncr = New System.Windows.Forms.ComboBox()
    Me.chk23 = New System.Windows.Forms.CheckBox()
    Me.chk13 = New System.Windows.Forms.CheckBox()
    Me.chk12 = New System.Windows.Forms.CheckBox()
    Me.lblValDevFact = New System.Windows.Forms.Label()
    Me.lblValStd = New System.Windows.Forms.Label()
    Me.lblValAverage = New System.Windows.Forms.Label()
    Me.lblValRes23 = New System.Windows.Forms.Label()
    Me.lblValRes13 = New System.Windows.Forms.Label()
    Me.lblValRes12 = New System.Windows.Forms.Label()
    Me.lblValFreq = New System.Windows.Forms.Label()
    Me.lblValIncr = New System.Windows.Forms.Label()
    Me.lblValMotSect = New System.Windows.Forms.Label()
    Me.lblEURes23 = New System.Windows.Forms.Label()
    Me.lblRes23 = New System.Windows.Forms.Label()
    Me.lblEURes13 = New System.Windows.Forms.Label()
    Me.lblRes13 = New System.Windows.Forms.Label()
    Me.lblEURes12 = New System.Windows.Forms.Label()
    Me.lblAverage = New System.Windows.Forms.Label()
    Me.lblRes12 = New System.Windows.Forms.Label()
    Me.lblEUFreq = New System.Windows.Forms.Label()
    Me.lblFreq = New System.Windows.Forms.Label()
    Me.lblDevFact = New System.Windows.Forms.Label()
    Me.lblSTD = New System.Windows.Forms.Label()
    Me.lblIncr = New System.Windows.Forms.Label()
    Me.lblMotSect = New System.Windows.Forms.Label()
    Me.PanelLeft = New System.Windows.Forms.Panel()
    Me.PanelDataGrid = New System.Windows.Forms.Panel()
    Me.DataGrid = New FarPoint.Win.Spread.FpSpread()
    Me.DataGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
    Me.PanelTestControls = New System.Windows.Forms.Panel()
    Me.chkTestAndContinue = New System.Windows.Forms.CheckBox()
    Me.lblTestError = New System.Windows.Forms.Label()
    Me.lblTestProgress = New System.Windows.Forms.Label()
    Me.ButtonTest = New System.Windows.Forms.Button()
    Me.components = New System.ComponentModel.Container()
    Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.PanelMiddle = New System.Windows.Forms.Panel()
    Me.PanelIndGraph = New System.Windows.Forms.Panel()
    Me.ChartInductance = New C1.Win.C1Chart.C1Chart()
    Me.PanelIndChartTools = New System.Windows.Forms.Panel()
    Me.GraphSliderInductance = New System.Windows.Forms.HScrollBar()
    Me.cboScaleInductance = New System.Windows.Forms.ComboBox()
    Me.PanelImbGraph = New System.Windows.Forms.Panel()
    Me.ChartImbalance = New C1.Win.C1Chart.C1Chart()
    Me.PanelImbChartTools = New System.Windows.Forms.Panel()
    Me.GraphSliderImbalance = New System.Windows.Forms.HScrollBar()
    Me.cboScaleImbalance = New System.Windows.Forms.ComboBox()
    CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.PanelTop.SuspendLayout()
    Me.PanelLeft.SuspendLayout()
    Me.PanelDataGrid.SuspendLayout()
    CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.PanelTestControls.SuspendLayout()
    Me.PanelMiddle.SuspendLayout()
    Me.PanelIndGraph.SuspendLayout()
    CType(Me.ChartInductance, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.PanelIndChartTools.SuspendLayout()
    Me.PanelImbGraph.SuspendLayout()
    CType(Me.ChartImbalance, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.PanelImbChartTools.SuspendLayout()
    Me.SuspendLayout()
    '
    'ChartLegend
    '
    resources.ApplyResources(Me.ChartLegend, "ChartLegend")
    Me.ChartLegend.BackColor = System.Drawing.Color.White
    Me.ChartLegend.Name = "ChartLegend"
    Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
    '
    'PanelTop
    '
    Me.PanelTop.Controls.Add(Me.ChartLegend)
    Me.PanelTop.Controls.Add(Me.cboxFrequency)
    Me.PanelTop.Controls.Add(Me.lblIndvTests)
    Me.PanelTop.Controls.Add(Me.ProgressBar1)
    Me.PanelTop.Controls.Add(Me.chkImbal)
    Me.PanelTop.Controls.Add(Me.cboValIncr)
    Me.PanelTop.Controls.Add(Me.chk23)
    Me.PanelTop.Controls.Add(Me.chk13)
    Me.PanelTop.Controls.Add(Me.chk12)
    Me.PanelTop.Controls.Add(Me.lblValDevFact)
    Me.PanelTop.Controls.Add(Me.lblValStd)
    Me.PanelTop.Controls.Add(Me.lblValAverage)
    Me.PanelTop.Controls.Add(Me.lblValRes23)
    Me.PanelTop.Controls.Add(Me.lblValRes13)
    Me.PanelTop.Controls.Add(Me.lblValRes12)
    Me.PanelTop.Controls.Add(Me.lblValFreq)
    Me.PanelTop.Controls.Add(Me.lblValIncr)
    Me.PanelTop.Controls.Add(Me.lblValMotSect)
    Me.PanelTop.Controls.Add(Me.lblEURes23)
    Me.PanelTop.Controls.Add(Me.lblRes23)
    Me.PanelTop.Controls.Add(Me.lblEURes13)
    Me.PanelTop.Controls.Add(Me.lblRes13)
    Me.PanelTop.Controls.Add(Me.lblEURes12)
    Me.PanelTop.Controls.Add(Me.lblAverage)
    Me.PanelTop.Controls.Add(Me.lblRes12)
    Me.PanelTop.Controls.Add(Me.lblEUFreq)
    Me.PanelTop.Controls.Add(Me.lblFreq)
    Me.PanelTop.Controls.Add(Me.lblDevFact)
    Me.PanelTop.Controls.Add(Me.lblSTD)
    Me.PanelTop.Controls.Add(Me.lblIncr)
    Me.PanelTop.Controls.Add(Me.lblMotSect)
    resources.ApplyResources(Me.PanelTop, "PanelTop")
    Me.PanelTop.Name = "PanelTop"
    '
    'cboxFrequency
    '
    Me.cboxFrequency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboxFrequency.FormattingEnabled = True
    resources.ApplyResources(Me.cboxFrequency, "cboxFrequency")
    Me.cboxFrequency.Name = "cboxFrequency"
    '
    'lblIndvTests
    '
    resources.ApplyResources(Me.lblIndvTests, "lblIndvTests")
    Me.lblIndvTests.Name = "lblIndvTests"
    '
    'ProgressBar1
    '
    resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
    Me.ProgressBar1.Name = "ProgressBar1"
    '
    'chkImbal
    '
    resources.ApplyResources(Me.chkImbal, "chkImbal")
    Me.chkImbal.Name = "chkImbal"
    '
    'cboValIncr
    '
    resources.ApplyResources(Me.cboValIncr, "cboValIncr")
    Me.cboValIncr.Name = "cboValIncr"
    '
    'chk23
    '
    resources.ApplyResources(Me.chk23, "chk23")
    Me.chk23.Name = "chk23"
    '
    'chk13
    '
    resources.ApplyResources(Me.chk13, "chk13")
    Me.chk13.Name = "chk13"
    '
    'chk12
    '
    resources.ApplyResources(Me.chk12, "chk12")
    Me.chk12.Name = "chk12"
    '
    'lblValDevFact
    '
    Me.lblValDevFact.BackColor = System.Drawing.SystemColors.Control
    Me.lblValDevFact.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    resources.ApplyResources(Me.lblValDevFact, "lblValDevFact")
    Me.lblValDevFact.Name = "lblValDevFact"
    '
    'lblValStd
    '
    Me.lblValStd.BackColor = System.Drawing.SystemColors.Control
    Me.lblValStd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    resources.ApplyResources(Me.lblValStd, "lblValStd")
    Me.lblValStd.Name = "lblValStd"
    '
    'lblValAverage
    '
    Me.lblValAverage.BackColor = System.Drawing.SystemColors.Control
    Me.lblValAverage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    resources.ApplyResources(Me.lblValAverage, "lblValAverage")
    Me.lblValAverage.Name = "lblValAverage"
    '
    'lblValRes23
    '
    Me.lblValRes23.BackColor = System.Drawing.SystemColors.Control
    Me.lblValRes23.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    resources.ApplyResources(Me.lblValRes23, "lblValRes23")
    Me.lblValRes23.Name = "lblValRes23"
    '
    'lblValRes13
    '
    Me.lblValRes13.BackColor = System.Drawing.SystemColors.Control
    Me.lblValRes13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    resources.ApplyResources(Me.lblValRes13, "lblValRes13")
    Me.lblValRes13.Name = "lblValRes13"
    '
    'lblValRes12
    '
    Me.lblValRes12.BackColor = System.Drawing.SystemColors.Control
    Me.lblValRes12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    resources.ApplyResources(Me.lblValRes12, "lblValRes12")
    Me.lblValRes12.Name = "lblValRes12"
    '
    'lblValFreq
    '
    Me.lblValFreq.BackColor = System.Drawing.SystemColors.Control
    Me.lblValFreq.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    resources.ApplyResources(Me.lblValFreq, "lblValFreq")
    Me.lblValFreq.Name = "lblValFreq"
    '
    'lblValIncr
    '
    Me.lblValIncr.BackColor = System.Drawing.SystemColors.Control
    Me.lblValIncr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    resources.ApplyResources(Me.lblValIncr, "lblValIncr")
    Me.lblValIncr.Name = "lblValIncr"
    '
    'lblValMotSect
    '
    Me.lblValMotSect.BackColor = System.Drawing.SystemColors.Control
    Me.lblValMotSect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    resources.ApplyResources(Me.lblValMotSect, "lblValMotSect")
    Me.lblValMotSect.Name = "lblValMotSect"
    '
    'lblEURes23
    '
    resources.ApplyResources(Me.lblEURes23, "lblEURes23")
    Me.lblEURes23.Name = "lblEURes23"
    '
    'lblRes23
    '
    resources.ApplyResources(Me.lblRes23, "lblRes23")
    Me.lblRes23.Name = "lblRes23"
    '
    'lblEURes13
    '
    resources.ApplyResources(Me.lblEURes13, "lblEURes13")
    Me.lblEURes13.Name = "lblEURes13"
    '
    'lblRes13
    '
    resources.ApplyResources(Me.lblRes13, "lblRes13")
    Me.lblRes13.Name = "lblRes13"
    '
    'lblEURes12
    '
    resources.ApplyResources(Me.lblEURes12, "lblEURes12")
    Me.lblEURes12.Name = "lblEURes12"
    '
    'lblAverage
    '
    resources.ApplyResources(Me.lblAverage, "lblAverage")
    Me.lblAverage.Name = "lblAverage"
    '
    'lblRes12
    '
    resources.ApplyResources(Me.lblRes12, "lblRes12")
    Me.lblRes12.Name = "lblRes12"
    '
    'lblEUFreq
    '
    resources.ApplyResources(Me.lblEUFreq, "lblEUFreq")
    Me.lblEUFreq.Name = "lblEUFreq"
    '
    'lblFreq
    '
    resources.ApplyResources(Me.lblFreq, "lblFreq")
    Me.lblFreq.Name = "lblFreq"
    '
    'lblDevFact
    '
    resources.ApplyResources(Me.lblDevFact, "lblDevFact")
    Me.lblDevFact.Name = "lblDevFact"
    '
    'lblSTD
    '
    resources.ApplyResources(Me.lblSTD, "lblSTD")
    Me.lblSTD.Name = "lblSTD"
    '
    'lblIncr
    '
    resources.ApplyResources(Me.lblIncr, "lblIncr")
    Me.lblIncr.Name = "lblIncr"
    '
    'lblMotSect
    '
    resources.ApplyResources(Me.lblMotSect, "lblMotSect")
    Me.lblMotSect.BackColor = System.Drawing.SystemColors.Control
    Me.lblMotSect.Name = "lblMotSect"
    '
    'PanelLeft
    '
    Me.PanelLeft.Controls.Add(Me.PanelDataGrid)
    Me.PanelLeft.Controls.Add(Me.PanelTestControls)
    resources.ApplyResources(Me.PanelLeft, "PanelLeft")
    Me.PanelLeft.Name = "PanelLeft"
    '
    'PanelDataGrid
    '
    Me.PanelDataGrid.Controls.Add(Me.DataGrid)
    resources.ApplyResources(Me.PanelDataGrid, "PanelDataGrid")
    Me.PanelDataGrid.Name = "PanelDataGrid"
    '
    'DataGrid
    '
    resources.ApplyResources(Me.DataGrid, "DataGrid")
    Me.DataGrid.BackColor = System.Drawing.SystemColors.Control
    Me.DataGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
    Me.DataGrid.Name = "DataGrid"
    Me.DataGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.DataGrid_Sheet1})
    '
    'DataGrid_Sheet1
    '
    Me.DataGrid_Sheet1.Reset()
    Me.DataGrid_Sheet1.SheetName = "Sheet1"
    '
    'Formulas and custom names must be loaded with R1C1 reference style
    '
    Me.DataGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
    Me.DataGrid_Sheet1.ColumnCount = 5
    Me.DataGrid_Sheet1.RowCount = 25
    Me.DataGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin2", System.Drawing.SystemColors.Control, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Gray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, True, False, True, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
    Me.DataGrid_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.DataGrid_Sheet1.Cells.Get(0, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.DataGrid_Sheet1.Cells.Get(0, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.DataGrid_Sheet1.Cells.Get(0, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(0, 3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.DataGrid_Sheet1.Cells.Get(0, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(0, 4).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.DataGrid_Sheet1.Cells.Get(0, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(1, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(1, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(1, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(1, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(1, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(2, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(2, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(2, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(2, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(2, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(3, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(3, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(3, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(3, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(3, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(4, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(4, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(4, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(4, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(4, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(5, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(5, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(5, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(5, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(5, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(6, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(6, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(6, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(6, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(6, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(7, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(7, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(7, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(7, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(7, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(8, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(8, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(8, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(8, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(8, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(9, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(9, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(9, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(9, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(9, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(10, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(10, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(10, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(10, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(10, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(11, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(11, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(11, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(11, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(11, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(12, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(12, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(12, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(12, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(12, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(13, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(13, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(13, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(13, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(13, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(14, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(14, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(14, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(14, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(14, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(15, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(15, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(15, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(15, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(15, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(16, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(16, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(16, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(16, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(16, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(17, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(17, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(17, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(17, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(17, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(18, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(18, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(18, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(18, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(18, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(19, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(19, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(19, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(19, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(19, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(20, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(20, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(20, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(20, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(20, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(21, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(21, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(21, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(21, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(21, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(22, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(22, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(22, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(22, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(22, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(23, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(23, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(23, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(23, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(23, 4).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(24, 0).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(24, 1).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(24, 2).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(24, 3).Locked = True
    Me.DataGrid_Sheet1.Cells.Get(24, 4).Locked = True
    CType(Me.DataGrid_Sheet1.ColumnFooter.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Off
    Me.DataGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
    CType(Me.DataGrid_Sheet1.ColumnFooter.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Off
    Me.DataGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
    Me.DataGrid_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "Degrees"
    Me.DataGrid_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Ind. 1-2"
    Me.DataGrid_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "Ind. 2-3"
    Me.DataGrid_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "Ind. 3-1"
    Me.DataGrid_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "% Imbal."
    CType(Me.DataGrid_Sheet1.ColumnHeader.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Off
    Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
    Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
    CType(Me.DataGrid_Sheet1.ColumnHeader.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Off
    TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AsInputMode
    Me.DataGrid_Sheet1.Columns.Get(0).CellType = TextCellType1
    Me.DataGrid_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.DataGrid_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
    Me.DataGrid_Sheet1.Columns.Get(0).Label = "Degrees"
    Me.DataGrid_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
    Me.DataGrid_Sheet1.Columns.Get(0).Width = 61.0!
    TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AsInputMode
    Me.DataGrid_Sheet1.Columns.Get(1).CellType = TextCellType2
    Me.DataGrid_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.DataGrid_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
    Me.DataGrid_Sheet1.Columns.Get(1).Label = "Ind. 1-2"
    Me.DataGrid_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
    Me.DataGrid_Sheet1.Columns.Get(1).Width = 63.0!
    TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AsInputMode
    Me.DataGrid_Sheet1.Columns.Get(2).CellType = TextCellType3
    Me.DataGrid_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.DataGrid_Sheet1.Columns.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
    Me.DataGrid_Sheet1.Columns.Get(2).Label = "Ind. 2-3"
    Me.DataGrid_Sheet1.Columns.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
    Me.DataGrid_Sheet1.Columns.Get(2).Width = 63.0!
    TextCellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AsInputMode
    Me.DataGrid_Sheet1.Columns.Get(3).CellType = TextCellType4
    Me.DataGrid_Sheet1.Columns.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.DataGrid_Sheet1.Columns.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
    Me.DataGrid_Sheet1.Columns.Get(3).Label = "Ind. 3-1"
    Me.DataGrid_Sheet1.Columns.Get(3).Width = 63.0!
    TextCellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AsInputMode
    Me.DataGrid_Sheet1.Columns.Get(4).CellType = TextCellType5
    Me.DataGrid_Sheet1.Columns.Get(4).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.DataGrid_Sheet1.Columns.Get(4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
    Me.DataGrid_Sheet1.Columns.Get(4).Label = "% Imbal."
    Me.DataGrid_Sheet1.Columns.Get(4).Width = 63.0!
    Me.DataGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
    Me.DataGrid_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
    Me.DataGrid_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
    Me.DataGrid_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
    Me.DataGrid_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
    CType(Me.DataGrid_Sheet1.RowHeader.Columns.Default, FarPoint.Win.Spread.Column).Resizable = False
    CType(Me.DataGrid_Sheet1.RowHeader.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Off
    Me.DataGrid_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
    Me.DataGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
    CType(Me.DataGrid_Sheet1.RowHeader.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Off
    Me.DataGrid_Sheet1.RowHeader.Visible = False
    CType(Me.DataGrid_Sheet1.Rows.Default, FarPoint.Win.Spread.Row).Height = 16.0!
    Me.DataGrid_Sheet1.SheetCornerStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
    Me.DataGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
    '
    'PanelTestControls
    '
    Me.PanelTestControls.Controls.Add(Me.chkTestAndContinue)
    Me.PanelTestControls.Controls.Add(Me.lblTestError)
    Me.PanelTestControls.Controls.Add(Me.lblTestProgress)
    Me.PanelTestControls.Controls.Add(Me.ButtonTest)
    resources.ApplyResources(Me.PanelTestControls, "PanelTestControls")
    Me.PanelTestControls.Name = "PanelTestControls"
    '
    'chkTestAndContinue
    '
    resources.ApplyResources(Me.chkTestAndContinue, "chkTestAndContinue")
    Me.chkTestAndContinue.Name = "chkTestAndContinue"
    '
    'lblTestError
    '
    Me.lblTestError.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    resources.ApplyResources(Me.lblTestError, "lblTestError")
    Me.lblTestError.Name = "lblTestError"
    '
    'lblTestProgress
    '
    Me.lblTestProgress.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    resources.ApplyResources(Me.lblTestProgress, "lblTestProgress")
    Me.lblTestProgress.Name = "lblTestProgress"
    '
    'ButtonTest
    '
    resources.ApplyResources(Me.ButtonTest, "ButtonTest")
    Me.ButtonTest.ImageList = Me.imageList1
    Me.ButtonTest.Name = "ButtonTest"
    '
    'imageList1
    '
    Me.imageList1.ImageStream = CType(resources.GetObject("imageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
    Me.imageList1.Images.SetKeyName(0, "save_64.png")
    Me.imageList1.Images.SetKeyName(1, "testselection_64.png")
    '
    'PanelMiddle
    '
    Me.PanelMiddle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PanelMiddle.Controls.Add(Me.PanelIndGraph)
    Me.PanelMiddle.Controls.Add(Me.PanelImbGraph)
    resources.ApplyResources(Me.PanelMiddle, "PanelMiddle")
    Me.PanelMiddle.Name = "PanelMiddle"
    '
    'PanelIndGraph
    '
    resources.ApplyResources(Me.PanelIndGraph, "PanelIndGraph")
    Me.PanelIndGraph.BackColor = System.Drawing.SystemColors.ButtonHighlight
    Me.PanelIndGraph.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.PanelIndGraph.Controls.Add(Me.ChartInductance)
    Me.PanelIndGraph.Controls.Add(Me.PanelIndChartTools)
    Me.PanelIndGraph.Name = "PanelIndGraph"
    '
    'ChartInductance
    '
    Me.ChartInductance.AccessibleRole = System.Windows.Forms.AccessibleRole.StaticText
    resources.ApplyResources(Me.ChartInductance, "ChartInductance")
    Me.ChartInductance.BackColor = System.Drawing.SystemColors.ButtonHighlight
    Me.ChartInductance.Name = "ChartInductance"
    Me.ChartInductance.PropBag = resources.GetString("ChartInductance.PropBag")
    '
    'PanelIndChartTools
    '
    Me.PanelIndChartTools.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PanelIndChartTools.Controls.Add(Me.GraphSliderInductance)
    Me.PanelIndChartTools.Controls.Add(Me.cboScaleInductance)
    resources.ApplyResources(Me.PanelIndChartTools, "PanelIndChartTools")
    Me.PanelIndChartTools.Name = "PanelIndChartTools"
    '
    'GraphSliderInductance
    '
    resources.ApplyResources(Me.GraphSliderInductance, "GraphSliderInductance")
    Me.GraphSliderInductance.Name = "GraphSliderInductance"
    '
    'cboScaleInductance
    '
    resources.ApplyResources(Me.cboScaleInductance, "cboScaleInductance")
    Me.cboScaleInductance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboScaleInductance.Name = "cboScaleInductance"
    '
    'PanelImbGraph
    '
    Me.PanelImbGraph.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.PanelImbGraph.Controls.Add(Me.ChartImbalance)
    Me.PanelImbGraph.Controls.Add(Me.PanelImbChartTools)
    resources.ApplyResources(Me.PanelImbGraph, "PanelImbGraph")
    Me.PanelImbGraph.Name = "PanelImbGraph"
    '
    'ChartImbalance
    '
    Me.ChartImbalance.AccessibleRole = System.Windows.Forms.AccessibleRole.StaticText
    resources.ApplyResources(Me.ChartImbalance, "ChartImbalance")
    Me.ChartImbalance.Name = "ChartImbalance"
    Me.ChartImbalance.PropBag = resources.GetString("ChartImbalance.PropBag")
    '
    'PanelImbChartTools
    '
    Me.PanelImbChartTools.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PanelImbChartTools.Controls.Add(Me.GraphSliderImbalance)
    Me.PanelImbChartTools.Controls.Add(Me.cboScaleImbalance)
    resources.ApplyResources(Me.PanelImbChartTools, "PanelImbChartTools")
    Me.PanelImbChartTools.Name = "PanelImbChartTools"
    '
    'GraphSliderImbalance
    '
    resources.ApplyResources(Me.GraphSliderImbalance, "GraphSliderImbalance")
    Me.GraphSliderImbalance.Name = "GraphSliderImbalance"
    '
    'cboScaleImbalance
    '
    resources.ApplyResources(Me.cboScaleImbalance, "cboScaleImbalance")
    Me.cboScaleImbalance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboScaleImbalance.Name = "cboScaleImbalance"
    '
    'RICTestForm
    '
    resources.ApplyResources(Me, "$this")
    Me.Controls.Add(Me.PanelMiddle)
    Me.Controls.Add(Me.PanelLeft)
    Me.Controls.Add(Me.PanelTop)
    Me.Name = "RICTestForm"
    CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
    Me.PanelTop.ResumeLayout(False)
    Me.PanelTop.PerformLayout()
    Me.PanelLeft.ResumeLayout(False)
    Me.PanelDataGrid.ResumeLayout(False)
    CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.PanelTestControls.ResumeLayout(False)
    Me.PanelMiddle.ResumeLayout(False)
    Me.PanelIndGraph.ResumeLayout(False)
    CType(Me.ChartInductance, System.ComponentModel.ISupportInitialize).EndInit()
    Me.PanelIndChartTools.ResumeLayout(False)
    Me.PanelImbGraph.ResumeLayout(False)
    CType(Me.ChartImbalance, System.ComponentModel.ISupportInitialize).EndInit()
    Me.PanelImbChartTools.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
End Namespace
