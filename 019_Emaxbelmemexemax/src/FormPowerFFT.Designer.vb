Partial Class FormPowerFFT

    'Form overrides dispose to clean up the component list.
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

    Public WithEvents PanelTop As System.Windows.Forms.Panel
    Public WithEvents PanelRight As System.Windows.Forms.Panel
    Public WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelChartlegend As System.Windows.Forms.Panel
    Friend WithEvents PanelNP As System.Windows.Forms.Panel
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents PanelGridCursor As System.Windows.Forms.Panel
    Friend WithEvents PanelChart As System.Windows.Forms.Panel
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents PanelScroll As System.Windows.Forms.Panel
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem
    Friend WithEvents GridCursor As FarPoint.Win.Spread.FpSpread
    Friend WithEvents GridCursor_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents PanelMiddle As System.Windows.Forms.Panel
    Friend WithEvents grpFunctions As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAddTables As System.Windows.Forms.Button
    Friend WithEvents cmdClearLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearTables As System.Windows.Forms.Button
    Friend WithEvents lblTolerance As System.Windows.Forms.Label
    Friend WithEvents cmdFindPeak As System.Windows.Forms.Button
    Friend WithEvents cmdRight As System.Windows.Forms.Button
    Friend WithEvents cmdLeft As System.Windows.Forms.Button
    Friend WithEvents fraPhase1 As System.Windows.Forms.GroupBox
    Friend WithEvents ConditionCodeControl1 As healthLevelControl
    Friend WithEvents optDB As System.Windows.Forms.RadioButton
    Friend WithEvents optLinear As System.Windows.Forms.RadioButton
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents cboTol As System.Windows.Forms.ComboBox
    Friend WithEvents chk2 As System.Windows.Forms.CheckBox
    Friend WithEvents chk1 As System.Windows.Forms.CheckBox
    Friend WithEvents chk3 As System.Windows.Forms.CheckBox
    Friend WithEvents cmdToggleOn As System.Windows.Forms.Button
    Friend WithEvents cmdToggleOff As System.Windows.Forms.Button
    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label
    Friend WithEvents PanelSelectLine As System.Windows.Forms.Panel
    Friend WithEvents chkVerticle As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPowerFFT))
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
        Dim TextCellType11 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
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
        Me.PanelGridCursor = New System.Windows.Forms.Panel()
        Me.GridCursor = New FarPoint.Win.Spread.FpSpread()
        Me.GridCursor_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelMiddle = New System.Windows.Forms.Panel()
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
        Me.grpOptions = New System.Windows.Forms.GroupBox()
        Me.optDB = New System.Windows.Forms.RadioButton()
        Me.optLinear = New System.Windows.Forms.RadioButton()
        Me.PanelSelectLine = New System.Windows.Forms.Panel()
        Me.cmdToggleOff = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.fraPhase1 = New System.Windows.Forms.GroupBox()
        Me.chk2 = New System.Windows.Forms.CheckBox()
        Me.chk1 = New System.Windows.Forms.CheckBox()
        Me.chk3 = New System.Windows.Forms.CheckBox()
        Me.cmdToggleOn = New System.Windows.Forms.Button()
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
        Me.PanelGridCursor.SuspendLayout()
        CType(Me.GridCursor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridCursor_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelMiddle.SuspendLayout()
        Me.grpFunctions.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.PanelSelectLine.SuspendLayout()
        Me.fraPhase1.SuspendLayout()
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
        Me.PanelBottom.Controls.Add(Me.PanelGridCursor)
        Me.PanelBottom.Controls.Add(Me.PanelMiddle)
        Me.PanelBottom.Controls.Add(Me.PanelSelectLine)
        Me.PanelBottom.Name = "PanelBottom"
        '
        'PanelGridCursor
        '
        Me.PanelGridCursor.Controls.Add(Me.GridCursor)
        resources.ApplyResources(Me.PanelGridCursor, "PanelGridCursor")
        Me.PanelGridCursor.Name = "PanelGridCursor"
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
        '
        'GridCursor_Sheet1
        '
        Me.GridCursor_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.GridCursor_Sheet1.ColumnCount = 2
        Me.GridCursor_Sheet1.RowCount = 5
        Me.GridCursor_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin2", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer)), FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.GridCursor_Sheet1.Cells.Get(0, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(0, 0).Border = EmptyBorder1
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.GridCursor_Sheet1.Cells.Get(0, 0).CellType = TextCellType1
        Me.GridCursor_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.GridCursor_Sheet1.Cells.Get(0, 1).CellType = TextCellType2
        Me.GridCursor_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(0, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(0, 1).Value = "Cursor"
        Me.GridCursor_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(1, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(1, 0).Border = EmptyBorder2
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.GridCursor_Sheet1.Cells.Get(1, 0).CellType = TextCellType3
        Me.GridCursor_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(1, 0).Value = "Frequency"
        Me.GridCursor_Sheet1.Cells.Get(1, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.GridCursor_Sheet1.Cells.Get(1, 1).CellType = TextCellType4
        Me.GridCursor_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(1, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(2, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(2, 0).Border = EmptyBorder3
        TextCellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.GridCursor_Sheet1.Cells.Get(2, 0).CellType = TextCellType5
        Me.GridCursor_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(2, 0).Value = "Phase 1"
        Me.GridCursor_Sheet1.Cells.Get(2, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType6.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.GridCursor_Sheet1.Cells.Get(2, 1).CellType = TextCellType6
        Me.GridCursor_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(2, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(3, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(3, 0).Border = EmptyBorder4
        TextCellType7.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.GridCursor_Sheet1.Cells.Get(3, 0).CellType = TextCellType7
        Me.GridCursor_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(3, 0).Value = "Phase 2"
        Me.GridCursor_Sheet1.Cells.Get(3, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType8.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.GridCursor_Sheet1.Cells.Get(3, 1).CellType = TextCellType8
        Me.GridCursor_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(3, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(3, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(4, 0).BackColor = System.Drawing.SystemColors.Menu
        Me.GridCursor_Sheet1.Cells.Get(4, 0).Border = EmptyBorder5
        TextCellType9.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.GridCursor_Sheet1.Cells.Get(4, 0).CellType = TextCellType9
        Me.GridCursor_Sheet1.Cells.Get(4, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(4, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(4, 0).Value = "Phase 3"
        Me.GridCursor_Sheet1.Cells.Get(4, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType10.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.GridCursor_Sheet1.Cells.Get(4, 1).CellType = TextCellType10
        Me.GridCursor_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(4, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(4, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(4, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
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
        TextCellType11.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.GridCursor_Sheet1.DefaultStyle.CellType = TextCellType11
        Me.GridCursor_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.DefaultStyle.Locked = True
        Me.GridCursor_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.GridCursor_Sheet1.DefaultStyle.Renderer = TextCellType11
        Me.GridCursor_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.GridCursor_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GridCursor_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.GridCursor_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.GridCursor_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.GridCursor_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GridCursor_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.GridCursor_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.GridCursor_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.[ReadOnly]
        Me.GridCursor_Sheet1.RestrictColumns = True
        Me.GridCursor_Sheet1.RowHeader.Cells.Get(1, 0).Value = "Frequency"
        Me.GridCursor_Sheet1.RowHeader.Cells.Get(2, 0).Value = "1"
        Me.GridCursor_Sheet1.RowHeader.Cells.Get(3, 0).Value = "2"
        Me.GridCursor_Sheet1.RowHeader.Cells.Get(4, 0).Value = "3"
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
        Me.GridCursor_Sheet1.Rows.Get(2).Label = "1"
        Me.GridCursor_Sheet1.Rows.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(3).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(3).Label = "2"
        Me.GridCursor_Sheet1.Rows.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(4).Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Rows.Get(4).Label = "3"
        Me.GridCursor_Sheet1.Rows.Get(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelMiddle
        '
        Me.PanelMiddle.Controls.Add(Me.grpFunctions)
        Me.PanelMiddle.Controls.Add(Me.grpOptions)
        resources.ApplyResources(Me.PanelMiddle, "PanelMiddle")
        Me.PanelMiddle.Name = "PanelMiddle"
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
        'PanelSelectLine
        '
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleOff)
        Me.PanelSelectLine.Controls.Add(Me.fraPhase1)
        Me.PanelSelectLine.Controls.Add(Me.cmdToggleOn)
        resources.ApplyResources(Me.PanelSelectLine, "PanelSelectLine")
        Me.PanelSelectLine.Name = "PanelSelectLine"
        '
        'cmdToggleOff
        '
        resources.ApplyResources(Me.cmdToggleOff, "cmdToggleOff")
        Me.cmdToggleOff.ImageList = Me.ImageList1
        Me.cmdToggleOff.Name = "cmdToggleOff"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "icon-x.png")
        Me.ImageList1.Images.SetKeyName(1, "icon-checkmark.png")
        '
        'fraPhase1
        '
        Me.fraPhase1.Controls.Add(Me.chk2)
        Me.fraPhase1.Controls.Add(Me.chk1)
        Me.fraPhase1.Controls.Add(Me.chk3)
        resources.ApplyResources(Me.fraPhase1, "fraPhase1")
        Me.fraPhase1.Name = "fraPhase1"
        Me.fraPhase1.TabStop = False
        '
        'chk2
        '
        resources.ApplyResources(Me.chk2, "chk2")
        Me.chk2.Name = "chk2"
        '
        'chk1
        '
        resources.ApplyResources(Me.chk1, "chk1")
        Me.chk1.Name = "chk1"
        '
        'chk3
        '
        resources.ApplyResources(Me.chk3, "chk3")
        Me.chk3.Name = "chk3"
        '
        'cmdToggleOn
        '
        resources.ApplyResources(Me.cmdToggleOn, "cmdToggleOn")
        Me.cmdToggleOn.ImageList = Me.ImageList1
        Me.cmdToggleOn.Name = "cmdToggleOn"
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
        'FormPowerFFT
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChart)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelRight)
        Me.KeyPreview = True
        Me.Name = "FormPowerFFT"
        Me.PanelRight.ResumeLayout(False)
        Me.PanelChartlegend.ResumeLayout(False)
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTop.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelGridCursor.ResumeLayout(False)
        CType(Me.GridCursor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridCursor_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelMiddle.ResumeLayout(False)
        Me.grpFunctions.ResumeLayout(False)
        Me.grpOptions.ResumeLayout(False)
        Me.PanelSelectLine.ResumeLayout(False)
        Me.fraPhase1.ResumeLayout(False)
        Me.PanelChart.ResumeLayout(False)
        Me.PanelScroll.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
