Imports C1.Win.C1Chart
Namespace belmemex.mce
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class StepVoltageTestForm
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents tmrTestTime As System.Windows.Forms.Timer
        Friend WithEvents DataGrid As FarPoint.Win.Spread.FpSpread
        Friend WithEvents DataGrid_Sheet1 As FarPoint.Win.Spread.SheetView
        Friend WithEvents ChartVoltage As C1.Win.C1Chart.C1Chart
        Friend WithEvents ButtonTest As System.Windows.Forms.Button
        Friend WithEvents cboValFinal As System.Windows.Forms.ComboBox
        Friend WithEvents cboValStart As System.Windows.Forms.ComboBox
        Friend WithEvents lblEUFinal As System.Windows.Forms.Label
        Friend WithEvents lblEUStart As System.Windows.Forms.Label
        Friend WithEvents lblValFinal As System.Windows.Forms.Label
        Friend WithEvents lblFinal As System.Windows.Forms.Label
        Friend WithEvents lblValStart As System.Windows.Forms.Label
        Friend WithEvents lblStart As System.Windows.Forms.Label
        Friend WithEvents cboValIncr As System.Windows.Forms.ComboBox
        Friend WithEvents lblEUIncr As System.Windows.Forms.Label
        Friend WithEvents lblValIncr As System.Windows.Forms.Label
        Friend WithEvents lblIncr As System.Windows.Forms.Label
        Friend WithEvents lblEUTime As System.Windows.Forms.Label
        Friend WithEvents lblValTime As System.Windows.Forms.Label
        Friend WithEvents lblTime As System.Windows.Forms.Label
        Friend WithEvents lblTestProgress As System.Windows.Forms.Label
        Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
        Friend WithEvents PanelTop As System.Windows.Forms.Panel
        Friend WithEvents PanelTestingControls As System.Windows.Forms.Panel
        Friend WithEvents PanelDataGrid As System.Windows.Forms.Panel
        Friend WithEvents chartLegend As C1.Win.C1Chart.C1Chart
        Friend WithEvents PanelMiddle As System.Windows.Forms.Panel
        Friend WithEvents SplitChart As System.Windows.Forms.Splitter
        Friend WithEvents lblValMotSect As System.Windows.Forms.Label
        Friend WithEvents lblMotSect As System.Windows.Forms.Label
        Friend WithEvents Chart As C1.Win.C1Chart.C1Chart
        Friend WithEvents PITestButton As Button
        Friend WithEvents tmrPITest As Timer
        Friend WithEvents stopTestButton As System.Windows.Forms.Button
        Friend WithEvents SplitContainer1 As SplitContainer
        Friend WithEvents PanelLeft As Panel
        Friend WithEvents chkSyncCont As CheckBox
        Friend WithEvents PanelChartVoltage As Panel
        Friend WithEvents ChartTime As C1.Win.C1Chart.C1Chart
        Friend WithEvents PanelVoltageChartControls As Panel
        Friend WithEvents GraphSliderCV As HScrollBar
        Friend WithEvents cboScaleCV As ComboBox
        Friend WithEvents PanelTimeChartControls As Panel
        Friend WithEvents GraphSliderCT As HScrollBar
        Friend WithEvents cboScaleCT As ComboBox


        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StepVoltageTestForm))
            Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
            Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
            Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
            Me.PanelTop = New System.Windows.Forms.Panel()
            Me.chkSyncCont = New System.Windows.Forms.CheckBox()
            Me.chartLegend = New C1.Win.C1Chart.C1Chart()
            Me.lblValMotSect = New System.Windows.Forms.Label()
            Me.lblMotSect = New System.Windows.Forms.Label()
            Me.tmrTestTime = New System.Windows.Forms.Timer()
            Me.PanelTestingControls = New System.Windows.Forms.Panel()
            Me.stopTestButton = New System.Windows.Forms.Button()
            Me.PITestButton = New System.Windows.Forms.Button()
            Me.lblTestProgress = New System.Windows.Forms.Label()
            Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
            Me.lblValFinal = New System.Windows.Forms.Label()
            Me.lblFinal = New System.Windows.Forms.Label()
            Me.lblValStart = New System.Windows.Forms.Label()
            Me.lblStart = New System.Windows.Forms.Label()
            Me.cboValIncr = New System.Windows.Forms.ComboBox()
            Me.lblEUIncr = New System.Windows.Forms.Label()
            Me.lblValIncr = New System.Windows.Forms.Label()
            Me.lblIncr = New System.Windows.Forms.Label()
            Me.lblEUTime = New System.Windows.Forms.Label()
            Me.lblValTime = New System.Windows.Forms.Label()
            Me.cboValStart = New System.Windows.Forms.ComboBox()
            Me.lblTime = New System.Windows.Forms.Label()
            Me.cboValFinal = New System.Windows.Forms.ComboBox()
            Me.ButtonTest = New System.Windows.Forms.Button()
            Me.lblEUFinal = New System.Windows.Forms.Label()
            Me.lblEUStart = New System.Windows.Forms.Label()
            Me.PanelDataGrid = New System.Windows.Forms.Panel()
            Me.Chart = New C1.Win.C1Chart.C1Chart()
            Me.DataGrid = New FarPoint.Win.Spread.FpSpread()
            Me.DataGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
            Me.ChartVoltage = New C1.Win.C1Chart.C1Chart()
            Me.PanelMiddle = New System.Windows.Forms.Panel()
            Me.PanelChartVoltage = New System.Windows.Forms.Panel()
            Me.ChartTime = New C1.Win.C1Chart.C1Chart()
            Me.PanelVoltageChartControls = New System.Windows.Forms.Panel()
            Me.GraphSliderCV = New System.Windows.Forms.HScrollBar()
            Me.cboScaleCV = New System.Windows.Forms.ComboBox()
            Me.PanelTimeChartControls = New System.Windows.Forms.Panel()
            Me.GraphSliderCT = New System.Windows.Forms.HScrollBar()
            Me.cboScaleCT = New System.Windows.Forms.ComboBox()
            Me.SplitChart = New System.Windows.Forms.Splitter()
            Me.tmrPITest = New System.Windows.Forms.Timer()
            Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
            Me.PanelLeft = New System.Windows.Forms.Panel()
            Me.PanelTop.SuspendLayout()
            CType(Me.chartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.PanelTestingControls.SuspendLayout()
            Me.PanelDataGrid.SuspendLayout()
            CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ChartVoltage, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.PanelMiddle.SuspendLayout()
            Me.PanelChartVoltage.SuspendLayout()
            CType(Me.ChartTime, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.PanelVoltageChartControls.SuspendLayout()
            Me.PanelTimeChartControls.SuspendLayout()
            CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SplitContainer1.Panel1.SuspendLayout()
            Me.SplitContainer1.Panel2.SuspendLayout()
            Me.SplitContainer1.SuspendLayout()
            Me.PanelLeft.SuspendLayout()
            Me.SuspendLayout()
            '
            'PanelTop
            '
            Me.PanelTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.PanelTop.Controls.Add(Me.chkSyncCont)
            Me.PanelTop.Controls.Add(Me.chartLegend)
            Me.PanelTop.Controls.Add(Me.lblValMotSect)
            Me.PanelTop.Controls.Add(Me.lblMotSect)
            resources.ApplyResources(Me.PanelTop, "PanelTop")
            Me.PanelTop.Name = "PanelTop"
            '
            'chkSyncCont
            '
            resources.ApplyResources(Me.chkSyncCont, "chkSyncCont")
            Me.chkSyncCont.Name = "chkSyncCont"
            Me.chkSyncCont.UseVisualStyleBackColor = True
            '
            'chartLegend
            '
            resources.ApplyResources(Me.chartLegend, "chartLegend")
            Me.chartLegend.BackColor = System.Drawing.Color.White
            Me.chartLegend.Name = "chartLegend"
            Me.chartLegend.PropBag = resources.GetString("chartLegend.PropBag")
            '
            'lblValMotSect
            '
            Me.lblValMotSect.BackColor = System.Drawing.SystemColors.Control
            Me.lblValMotSect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            resources.ApplyResources(Me.lblValMotSect, "lblValMotSect")
            Me.lblValMotSect.Name = "lblValMotSect"
            '
            'lblMotSect
            '
            resources.ApplyResources(Me.lblMotSect, "lblMotSect")
            Me.lblMotSect.Name = "lblMotSect"
            '
            'tmrTestTime
            '
            Me.tmrTestTime.Interval = 2500
            '
            'PanelTestingControls
            '
            Me.PanelTestingControls.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.PanelTestingControls.Controls.Add(Me.stopTestButton)
            Me.PanelTestingControls.Controls.Add(Me.PITestButton)
            Me.PanelTestingControls.Controls.Add(Me.lblTestProgress)
            Me.PanelTestingControls.Controls.Add(Me.ProgressBar1)
            Me.PanelTestingControls.Controls.Add(Me.lblValFinal)
            Me.PanelTestingControls.Controls.Add(Me.lblFinal)
            Me.PanelTestingControls.Controls.Add(Me.lblValStart)
            Me.PanelTestingControls.Controls.Add(Me.lblStart)
            Me.PanelTestingControls.Controls.Add(Me.cboValIncr)
            Me.PanelTestingControls.Controls.Add(Me.lblEUIncr)
            Me.PanelTestingControls.Controls.Add(Me.lblValIncr)
            Me.PanelTestingControls.Controls.Add(Me.lblIncr)
            Me.PanelTestingControls.Controls.Add(Me.lblEUTime)
            Me.PanelTestingControls.Controls.Add(Me.lblValTime)
            Me.PanelTestingControls.Controls.Add(Me.cboValStart)
            Me.PanelTestingControls.Controls.Add(Me.lblTime)
            Me.PanelTestingControls.Controls.Add(Me.cboValFinal)
            Me.PanelTestingControls.Controls.Add(Me.ButtonTest)
            Me.PanelTestingControls.Controls.Add(Me.lblEUFinal)
            Me.PanelTestingControls.Controls.Add(Me.lblEUStart)
            resources.ApplyResources(Me.PanelTestingControls, "PanelTestingControls")
            Me.PanelTestingControls.Name = "PanelTestingControls"
            '
            'stopTestButton
            '
            resources.ApplyResources(Me.stopTestButton, "stopTestButton")
            Me.stopTestButton.Name = "stopTestButton"
            Me.stopTestButton.UseVisualStyleBackColor = True
            '
            'PITestButton
            '
            resources.ApplyResources(Me.PITestButton, "PITestButton")
            Me.PITestButton.Name = "PITestButton"
            Me.PITestButton.UseVisualStyleBackColor = True
            '
            'lblTestProgress
            '
            resources.ApplyResources(Me.lblTestProgress, "lblTestProgress")
            Me.lblTestProgress.Name = "lblTestProgress"
            '
            'ProgressBar1
            '
            resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
            Me.ProgressBar1.Maximum = 600
            Me.ProgressBar1.Name = "ProgressBar1"
            Me.ProgressBar1.Step = 5
            '
            'lblValFinal
            '
            resources.ApplyResources(Me.lblValFinal, "lblValFinal")
            Me.lblValFinal.BackColor = System.Drawing.SystemColors.Control
            Me.lblValFinal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.lblValFinal.Name = "lblValFinal"
            '
            'lblFinal
            '
            resources.ApplyResources(Me.lblFinal, "lblFinal")
            Me.lblFinal.BackColor = System.Drawing.SystemColors.Control
            Me.lblFinal.Name = "lblFinal"
            '
            'lblValStart
            '
            resources.ApplyResources(Me.lblValStart, "lblValStart")
            Me.lblValStart.BackColor = System.Drawing.SystemColors.Control
            Me.lblValStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.lblValStart.Name = "lblValStart"
            '
            'lblStart
            '
            resources.ApplyResources(Me.lblStart, "lblStart")
            Me.lblStart.BackColor = System.Drawing.SystemColors.Control
            Me.lblStart.Name = "lblStart"
            '
            'cboValIncr
            '
            resources.ApplyResources(Me.cboValIncr, "cboValIncr")
            Me.cboValIncr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboValIncr.Items.AddRange(New Object() {resources.GetString("cboValIncr.Items"), resources.GetString("cboValIncr.Items1"), resources.GetString("cboValIncr.Items2")})
            Me.cboValIncr.Name = "cboValIncr"
            '
            'lblEUIncr
            '
            resources.ApplyResources(Me.lblEUIncr, "lblEUIncr")
            Me.lblEUIncr.Name = "lblEUIncr"
            '
            'lblValIncr
            '
            resources.ApplyResources(Me.lblValIncr, "lblValIncr")
            Me.lblValIncr.BackColor = System.Drawing.SystemColors.Control
            Me.lblValIncr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.lblValIncr.Name = "lblValIncr"
            '
            'lblIncr
            '
            resources.ApplyResources(Me.lblIncr, "lblIncr")
            Me.lblIncr.BackColor = System.Drawing.SystemColors.Control
            Me.lblIncr.Name = "lblIncr"
            '
            'lblEUTime
            '
            resources.ApplyResources(Me.lblEUTime, "lblEUTime")
            Me.lblEUTime.Name = "lblEUTime"
            '
            'lblValTime
            '
            resources.ApplyResources(Me.lblValTime, "lblValTime")
            Me.lblValTime.BackColor = System.Drawing.SystemColors.Control
            Me.lblValTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.lblValTime.Name = "lblValTime"
            '
            'cboValStart
            '
            resources.ApplyResources(Me.cboValStart, "cboValStart")
            Me.cboValStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboValStart.Items.AddRange(New Object() {resources.GetString("cboValStart.Items"), resources.GetString("cboValStart.Items1"), resources.GetString("cboValStart.Items2"), resources.GetString("cboValStart.Items3")})
            Me.cboValStart.Name = "cboValStart"
            '
            'lblTime
            '
            resources.ApplyResources(Me.lblTime, "lblTime")
            Me.lblTime.BackColor = System.Drawing.SystemColors.Control
            Me.lblTime.Name = "lblTime"
            '
            'cboValFinal
            '
            resources.ApplyResources(Me.cboValFinal, "cboValFinal")
            Me.cboValFinal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboValFinal.Items.AddRange(New Object() {resources.GetString("cboValFinal.Items"), resources.GetString("cboValFinal.Items1"), resources.GetString("cboValFinal.Items2"), resources.GetString("cboValFinal.Items3")})
            Me.cboValFinal.Name = "cboValFinal"
            '
            'ButtonTest
            '
            resources.ApplyResources(Me.ButtonTest, "ButtonTest")
            Me.ButtonTest.Name = "ButtonTest"
            '
            'lblEUFinal
            '
            resources.ApplyResources(Me.lblEUFinal, "lblEUFinal")
            Me.lblEUFinal.Name = "lblEUFinal"
            '
            'lblEUStart
            '
            resources.ApplyResources(Me.lblEUStart, "lblEUStart")
            Me.lblEUStart.Name = "lblEUStart"
            '
            'PanelDataGrid
            '
            resources.ApplyResources(Me.PanelDataGrid, "PanelDataGrid")
            Me.PanelDataGrid.Controls.Add(Me.Chart)
            Me.PanelDataGrid.Controls.Add(Me.DataGrid)
            Me.PanelDataGrid.Name = "PanelDataGrid"
            '
            'Chart
            '
            resources.ApplyResources(Me.Chart, "Chart")
            Me.Chart.Name = "Chart"
            Me.Chart.PropBag = resources.GetString("Chart.PropBag")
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
            '
            '
            Me.DataGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
            Me.DataGrid_Sheet1.ColumnCount = 3
            Me.DataGrid_Sheet1.RowCount = 25
            Me.DataGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin2", System.Drawing.SystemColors.Control, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Gray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
            Me.DataGrid_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
            Me.DataGrid_Sheet1.Cells.Get(0, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(0, 0).Value = "Seconds"
            Me.DataGrid_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
            Me.DataGrid_Sheet1.Cells.Get(0, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(0, 1).Value = "Voltage"
            Me.DataGrid_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
            Me.DataGrid_Sheet1.Cells.Get(0, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(0, 2).Value = "Current"
            Me.DataGrid_Sheet1.Cells.Get(1, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(1, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(1, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(2, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(2, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(2, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(3, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(3, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(3, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(4, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(4, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(4, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(5, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(5, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(5, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(6, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(6, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(6, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(7, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(7, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(7, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(8, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(8, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(8, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(9, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(9, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(9, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(10, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(10, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(10, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(11, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(11, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(11, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(12, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(12, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(12, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(13, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(13, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(13, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(14, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(14, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(14, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(15, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(15, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(15, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(16, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(16, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(16, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(17, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(17, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(17, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(18, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(18, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(18, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(19, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(19, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(19, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(20, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(20, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(20, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(21, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(21, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(21, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(22, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(22, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(22, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(23, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(23, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(23, 2).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(24, 0).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(24, 1).Locked = True
            Me.DataGrid_Sheet1.Cells.Get(24, 2).Locked = True
            Me.DataGrid_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
            Me.DataGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
            Me.DataGrid_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
            Me.DataGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
            Me.DataGrid_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
            Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
            Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
            Me.DataGrid_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
            TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
            Me.DataGrid_Sheet1.Columns.Get(0).CellType = TextCellType1
            Me.DataGrid_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
            Me.DataGrid_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            Me.DataGrid_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            Me.DataGrid_Sheet1.Columns.Get(0).Width = 61.0!
            TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
            Me.DataGrid_Sheet1.Columns.Get(1).CellType = TextCellType2
            Me.DataGrid_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
            Me.DataGrid_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            Me.DataGrid_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            Me.DataGrid_Sheet1.Columns.Get(1).Width = 83.0!
            TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
            Me.DataGrid_Sheet1.Columns.Get(2).CellType = TextCellType3
            Me.DataGrid_Sheet1.Columns.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            Me.DataGrid_Sheet1.Columns.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            Me.DataGrid_Sheet1.Columns.Get(2).Width = 83.0!
            Me.DataGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
            Me.DataGrid_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
            Me.DataGrid_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
            Me.DataGrid_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
            Me.DataGrid_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
            Me.DataGrid_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
            Me.DataGrid_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
            Me.DataGrid_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
            Me.DataGrid_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
            Me.DataGrid_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
            Me.DataGrid_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
            Me.DataGrid_Sheet1.RowHeader.Columns.Default.Resizable = False
            Me.DataGrid_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
            Me.DataGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
            Me.DataGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
            Me.DataGrid_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
            Me.DataGrid_Sheet1.RowHeader.Visible = False
            Me.DataGrid_Sheet1.Rows.Default.Height = 16.0!
            Me.DataGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
            '
            'ChartVoltage
            '
            Me.ChartVoltage.BackColor = System.Drawing.Color.White
            resources.ApplyResources(Me.ChartVoltage, "ChartVoltage")
            Me.ChartVoltage.Name = "ChartVoltage"
            Me.ChartVoltage.PropBag = resources.GetString("ChartVoltage.PropBag")
            '
            'PanelMiddle
            '
            Me.PanelMiddle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.PanelMiddle.Controls.Add(Me.PanelChartVoltage)
            Me.PanelMiddle.Controls.Add(Me.SplitChart)
            resources.ApplyResources(Me.PanelMiddle, "PanelMiddle")
            Me.PanelMiddle.Name = "PanelMiddle"
            '
            'PanelChartVoltage
            '
            Me.PanelChartVoltage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PanelChartVoltage.Controls.Add(Me.ChartTime)
            Me.PanelChartVoltage.Controls.Add(Me.PanelVoltageChartControls)
            Me.PanelChartVoltage.Controls.Add(Me.PanelTimeChartControls)
            Me.PanelChartVoltage.Controls.Add(Me.ChartVoltage)
            resources.ApplyResources(Me.PanelChartVoltage, "PanelChartVoltage")
            Me.PanelChartVoltage.Name = "PanelChartVoltage"
            '
            'ChartTime
            '
            resources.ApplyResources(Me.ChartTime, "ChartTime")
            Me.ChartTime.BackColor = System.Drawing.Color.White
            Me.ChartTime.Name = "ChartTime"
            Me.ChartTime.PropBag = resources.GetString("ChartTime.PropBag")
            '
            'PanelVoltageChartControls
            '
            Me.PanelVoltageChartControls.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.PanelVoltageChartControls.Controls.Add(Me.GraphSliderCV)
            Me.PanelVoltageChartControls.Controls.Add(Me.cboScaleCV)
            resources.ApplyResources(Me.PanelVoltageChartControls, "PanelVoltageChartControls")
            Me.PanelVoltageChartControls.Name = "PanelVoltageChartControls"
            '
            'GraphSliderCV
            '
            resources.ApplyResources(Me.GraphSliderCV, "GraphSliderCV")
            Me.GraphSliderCV.Name = "GraphSliderCV"
            '
            'cboScaleCV
            '
            resources.ApplyResources(Me.cboScaleCV, "cboScaleCV")
            Me.cboScaleCV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboScaleCV.Name = "cboScaleCV"
            '
            'PanelTimeChartControls
            '
            Me.PanelTimeChartControls.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.PanelTimeChartControls.Controls.Add(Me.GraphSliderCT)
            Me.PanelTimeChartControls.Controls.Add(Me.cboScaleCT)
            resources.ApplyResources(Me.PanelTimeChartControls, "PanelTimeChartControls")
            Me.PanelTimeChartControls.Name = "PanelTimeChartControls"
            '
            'GraphSliderCT
            '
            resources.ApplyResources(Me.GraphSliderCT, "GraphSliderCT")
            Me.GraphSliderCT.Name = "GraphSliderCT"
            '
            'cboScaleCT
            '
            Me.cboScaleCT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            resources.ApplyResources(Me.cboScaleCT, "cboScaleCT")
            Me.cboScaleCT.Name = "cboScaleCT"
            '
            'SplitChart
            '
            Me.SplitChart.Cursor = System.Windows.Forms.Cursors.HSplit
            resources.ApplyResources(Me.SplitChart, "SplitChart")
            Me.SplitChart.Name = "SplitChart"
            Me.SplitChart.TabStop = False
            '
            'tmrPITest
            '
            Me.tmrPITest.Interval = 5000
            '
            'SplitContainer1
            '
            resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
            Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
            Me.SplitContainer1.Name = "SplitContainer1"
            '
            'SplitContainer1.Panel1
            '
            Me.SplitContainer1.Panel1.Controls.Add(Me.PanelDataGrid)
            '
            'SplitContainer1.Panel2
            '
            Me.SplitContainer1.Panel2.Controls.Add(Me.PanelTestingControls)
            '
            'PanelLeft
            '
            Me.PanelLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.PanelLeft.Controls.Add(Me.SplitContainer1)
            resources.ApplyResources(Me.PanelLeft, "PanelLeft")
            Me.PanelLeft.Name = "PanelLeft"
            '
            'StepVoltageTestForm
            '
            Me.AcceptButton = Me.PITestButton
            resources.ApplyResources(Me, "$this")
            Me.Controls.Add(Me.PanelMiddle)
            Me.Controls.Add(Me.PanelLeft)
            Me.Controls.Add(Me.PanelTop)
            Me.Name = "StepVoltageTestForm"
            Me.PanelTop.ResumeLayout(False)
            Me.PanelTop.PerformLayout()
            CType(Me.chartLegend, System.ComponentModel.ISupportInitialize).EndInit()
            Me.PanelTestingControls.ResumeLayout(False)
            Me.PanelTestingControls.PerformLayout()
            Me.PanelDataGrid.ResumeLayout(False)
            CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ChartVoltage, System.ComponentModel.ISupportInitialize).EndInit()
            Me.PanelMiddle.ResumeLayout(False)
            Me.PanelChartVoltage.ResumeLayout(False)
            CType(Me.ChartTime, System.ComponentModel.ISupportInitialize).EndInit()
            Me.PanelVoltageChartControls.ResumeLayout(False)
            Me.PanelTimeChartControls.ResumeLayout(False)
            Me.SplitContainer1.Panel1.ResumeLayout(False)
            Me.SplitContainer1.Panel2.ResumeLayout(False)
            CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.SplitContainer1.ResumeLayout(False)
            Me.PanelLeft.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
