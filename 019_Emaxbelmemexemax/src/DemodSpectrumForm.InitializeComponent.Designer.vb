Partial Class DemodSpectrumForm
    Inherits ClsFormControlUtil
    Implements ZenroLin.Simplified.IFormStackable, ISaveTestData


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DemodSpectrumForm))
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
        Dim TextCellType32 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType33 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder1 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType34 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType35 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType36 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder2 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType37 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType38 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType39 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder3 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType40 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType41 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType42 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder4 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType43 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType44 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType45 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder5 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType46 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType47 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType48 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder6 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType49 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType50 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType51 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim BevelBorder7 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim TextCellType52 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType53 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType54 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType55 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.GridCursor = New FarPoint.Win.Spread.FpSpread()
        Me.GridCursor_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.GridAlarms = New FarPoint.Win.Spread.FpSpread()
        Me.GridAlarms_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelMiddle = New System.Windows.Forms.Panel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cboRange = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkVertical = New System.Windows.Forms.CheckBox()
        Me.chkHorizontal = New System.Windows.Forms.CheckBox()
        Me.cboTol = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdSnaper = New System.Windows.Forms.Button()
        Me.cboYmove = New System.Windows.Forms.ComboBox()
        Me.cmdRight = New System.Windows.Forms.Button()
        Me.cmdDown = New System.Windows.Forms.Button()
        Me.cmdLeft = New System.Windows.Forms.Button()
        Me.cmdUp = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grpSelection = New System.Windows.Forms.GroupBox()
        Me.cmdPrevAlarm = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdNextAlarm = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblAmplitude = New System.Windows.Forms.Label()
        Me.optDB = New System.Windows.Forms.RadioButton()
        Me.optLinear = New System.Windows.Forms.RadioButton()
        Me.grpSpeed = New System.Windows.Forms.GroupBox()
        Me.lblSpeed = New System.Windows.Forms.Label()
        Me.rdoSwitchToHz = New System.Windows.Forms.RadioButton()
        Me.rdoSwitchToRPM = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdDeleteBand = New System.Windows.Forms.Button()
        Me.cmdEditBand = New System.Windows.Forms.Button()
        Me.cmdAddband = New System.Windows.Forms.Button()
        Me.PanelChart = New System.Windows.Forms.Panel()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.PanelSelectGraph = New System.Windows.Forms.Panel()
        Me.ScrollHChart = New System.Windows.Forms.HScrollBar()
        Me.CboScale = New System.Windows.Forms.ComboBox()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.PanelBottom.SuspendLayout()
        CType(Me.GridCursor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridCursor_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridAlarms, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridAlarms_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelMiddle.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpSelection.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpSpeed.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.PanelChart.SuspendLayout()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelSelectGraph.SuspendLayout()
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
        'PanelBottom
        '
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.lblProbeSetting)
        Me.PanelBottom.Controls.Add(Me.lblValProbeSetting)
        Me.PanelBottom.Controls.Add(Me.GridCursor)
        Me.PanelBottom.Controls.Add(Me.GridAlarms)
        Me.PanelBottom.Controls.Add(Me.PanelMiddle)
        Me.PanelBottom.Name = "PanelBottom"
        '
        'GridCursor
        '
        resources.ApplyResources(Me.GridCursor, "GridCursor")
        Me.GridCursor.BackColor = System.Drawing.Color.White
        Me.GridCursor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GridCursor.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.GridCursor.Name = "GridCursor"
        Me.GridCursor.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Sheet
        Me.GridCursor.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.GridCursor_Sheet1})
        Me.GridCursor.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'GridCursor_Sheet1
        '
        Me.GridCursor_Sheet1.Reset()
        Me.GridCursor_Sheet1.SheetName = "Sheet1"
        Me.GridCursor_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.GridCursor_Sheet1.ColumnCount = 2
        Me.GridCursor_Sheet1.RowCount = 16
        Me.GridCursor_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin3", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.None, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(0, 0).CellType = TextCellType1
        Me.GridCursor_Sheet1.Cells.Get(0, 0).ColumnSpan = 2
        Me.GridCursor_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(0, 0).Value = "Test Data"
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(0, 1).CellType = TextCellType2
        Me.GridCursor_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(0, 1).Value = "Test Data"
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(1, 0).CellType = TextCellType3
        Me.GridCursor_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.GridCursor_Sheet1.Cells.Get(1, 0).Value = "Num Poles"
        TextCellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(1, 1).CellType = TextCellType4
        Me.GridCursor_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(2, 0).CellType = TextCellType5
        Me.GridCursor_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.GridCursor_Sheet1.Cells.Get(2, 0).Value = "%FLA"
        TextCellType6.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(2, 1).CellType = TextCellType6
        Me.GridCursor_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType7.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(3, 0).CellType = TextCellType7
        Me.GridCursor_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.GridCursor_Sheet1.Cells.Get(3, 0).Value = "%Load Var"
        TextCellType8.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(3, 1).CellType = TextCellType8
        Me.GridCursor_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(3, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType9.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(4, 0).CellType = TextCellType9
        Me.GridCursor_Sheet1.Cells.Get(4, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(4, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.GridCursor_Sheet1.Cells.Get(4, 0).Value = "% Max Var"
        TextCellType10.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(4, 1).CellType = TextCellType10
        Me.GridCursor_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(4, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(4, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType11.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(5, 0).CellType = TextCellType11
        Me.GridCursor_Sheet1.Cells.Get(5, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(5, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        TextCellType12.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(5, 1).CellType = TextCellType12
        Me.GridCursor_Sheet1.Cells.Get(5, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(5, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(5, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType13.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(6, 0).CellType = TextCellType13
        Me.GridCursor_Sheet1.Cells.Get(6, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(6, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.GridCursor_Sheet1.Cells.Get(6, 0).Value = "Speed"
        TextCellType14.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(6, 1).CellType = TextCellType14
        Me.GridCursor_Sheet1.Cells.Get(6, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(6, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(6, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType15.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(7, 0).CellType = TextCellType15
        Me.GridCursor_Sheet1.Cells.Get(7, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(7, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        TextCellType16.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(7, 1).CellType = TextCellType16
        Me.GridCursor_Sheet1.Cells.Get(7, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(7, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(7, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType17.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(8, 0).CellType = TextCellType17
        Me.GridCursor_Sheet1.Cells.Get(8, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(8, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.GridCursor_Sheet1.Cells.Get(8, 0).Value = "H Cursor Amp"
        TextCellType18.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(8, 1).CellType = TextCellType18
        Me.GridCursor_Sheet1.Cells.Get(8, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(8, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(8, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType19.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(9, 0).CellType = TextCellType19
        Me.GridCursor_Sheet1.Cells.Get(9, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(9, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.GridCursor_Sheet1.Cells.Get(9, 0).Value = "V Cursor Hz"
        TextCellType20.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(9, 1).CellType = TextCellType20
        Me.GridCursor_Sheet1.Cells.Get(9, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(9, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(9, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(10, 0).BackColor = System.Drawing.SystemColors.Window
        TextCellType21.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(10, 0).CellType = TextCellType21
        Me.GridCursor_Sheet1.Cells.Get(10, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(10, 0).ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridCursor_Sheet1.Cells.Get(10, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.GridCursor_Sheet1.Cells.Get(10, 0).Locked = False
        Me.GridCursor_Sheet1.Cells.Get(10, 0).Value = "V Cursor RPM"
        Me.GridCursor_Sheet1.Cells.Get(10, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(10, 1).BackColor = System.Drawing.SystemColors.Window
        TextCellType22.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(10, 1).CellType = TextCellType22
        Me.GridCursor_Sheet1.Cells.Get(10, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(10, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridCursor_Sheet1.Cells.Get(10, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(10, 1).Locked = False
        Me.GridCursor_Sheet1.Cells.Get(10, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType23.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(11, 0).CellType = TextCellType23
        Me.GridCursor_Sheet1.Cells.Get(11, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(11, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.GridCursor_Sheet1.Cells.Get(11, 0).Value = "V Cursor Amp"
        TextCellType24.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(11, 1).CellType = TextCellType24
        Me.GridCursor_Sheet1.Cells.Get(11, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(11, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(11, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType25.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(12, 0).CellType = TextCellType25
        Me.GridCursor_Sheet1.Cells.Get(12, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(12, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.GridCursor_Sheet1.Cells.Get(12, 0).Value = "V Cursor Speeds:"
        TextCellType26.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(12, 1).CellType = TextCellType26
        Me.GridCursor_Sheet1.Cells.Get(12, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Cells.Get(12, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(12, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType27.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(13, 0).CellType = TextCellType27
        Me.GridCursor_Sheet1.Cells.Get(13, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(13, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.GridCursor_Sheet1.Cells.Get(13, 0).Value = "Pole Pass"
        TextCellType28.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(13, 1).CellType = TextCellType28
        Me.GridCursor_Sheet1.Cells.Get(13, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(13, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(13, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(13, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType29.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(14, 0).CellType = TextCellType29
        Me.GridCursor_Sheet1.Cells.Get(14, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(14, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.GridCursor_Sheet1.Cells.Get(14, 0).Value = "Mechanical"
        TextCellType30.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(14, 1).CellType = TextCellType30
        Me.GridCursor_Sheet1.Cells.Get(14, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(14, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(14, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(14, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType31.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(15, 0).CellType = TextCellType31
        Me.GridCursor_Sheet1.Cells.Get(15, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(15, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.GridCursor_Sheet1.Cells.Get(15, 0).Value = "Reflected"
        Me.GridCursor_Sheet1.Cells.Get(15, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType32.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.Cells.Get(15, 1).CellType = TextCellType32
        Me.GridCursor_Sheet1.Cells.Get(15, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Cells.Get(15, 1).ForeColor = System.Drawing.Color.Green
        Me.GridCursor_Sheet1.Cells.Get(15, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.Cells.Get(15, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridCursor_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.ColumnFooter.Columns.Default.Width = 80.0!
        Me.GridCursor_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.GridCursor_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.Columns.Default.Width = 80.0!
        Me.GridCursor_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridCursor_Sheet1.Columns.Get(0).Width = 100.0!
        Me.GridCursor_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridCursor_Sheet1.Columns.Get(1).Width = 70.0!
        TextCellType33.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridCursor_Sheet1.DefaultStyle.CellType = TextCellType33
        Me.GridCursor_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridCursor_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.GridCursor_Sheet1.DefaultStyle.Renderer = TextCellType33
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
        Me.GridCursor_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.GridCursor_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.GridCursor_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridCursor_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.GridCursor_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridCursor_Sheet1.RowHeader.Visible = False
        Me.GridCursor_Sheet1.Rows.Default.Height = 15.0!
        Me.GridCursor_Sheet1.Rows.Get(5).Height = 4.0!
        Me.GridCursor_Sheet1.Rows.Get(7).Height = 4.0!
        Me.GridCursor_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'GridAlarms
        '
        resources.ApplyResources(Me.GridAlarms, "GridAlarms")
        Me.GridAlarms.AllowUserZoom = False
        Me.GridAlarms.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.CurrentRow
        Me.GridAlarms.CellNoteIndicatorVisible = False
        Me.GridAlarms.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.GridAlarms.MoveActiveOnFocus = False
        Me.GridAlarms.Name = "GridAlarms"
        Me.GridAlarms.RetainSelectionBlock = False
        Me.GridAlarms.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Columns
        Me.GridAlarms.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.GridAlarms_Sheet1})
        Me.GridAlarms.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'GridAlarms_Sheet1
        '
        Me.GridAlarms_Sheet1.Reset()
        Me.GridAlarms_Sheet1.SheetName = "Sheet1"
        Me.GridAlarms_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.GridAlarms_Sheet1.ColumnCount = 3
        Me.GridAlarms_Sheet1.RowCount = 7
        Me.GridAlarms_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("DemodCursor", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.GridAlarms_Sheet1.Cells.Get(0, 0).BackColor = System.Drawing.SystemColors.Control
        Me.GridAlarms_Sheet1.Cells.Get(0, 0).Border = BevelBorder1
        TextCellType34.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(0, 0).CellType = TextCellType34
        Me.GridAlarms_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridAlarms_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(0, 0).Value = "Name"
        Me.GridAlarms_Sheet1.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType35.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(0, 1).CellType = TextCellType35
        Me.GridAlarms_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType36.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(0, 2).CellType = TextCellType36
        Me.GridAlarms_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(1, 0).BackColor = System.Drawing.SystemColors.Control
        Me.GridAlarms_Sheet1.Cells.Get(1, 0).Border = BevelBorder2
        TextCellType37.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(1, 0).CellType = TextCellType37
        Me.GridAlarms_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridAlarms_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(1, 0).Value = "Center"
        Me.GridAlarms_Sheet1.Cells.Get(1, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType38.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(1, 1).CellType = TextCellType38
        Me.GridAlarms_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType39.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(1, 2).CellType = TextCellType39
        Me.GridAlarms_Sheet1.Cells.Get(1, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(1, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(1, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(2, 0).BackColor = System.Drawing.SystemColors.Control
        Me.GridAlarms_Sheet1.Cells.Get(2, 0).Border = BevelBorder3
        TextCellType40.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(2, 0).CellType = TextCellType40
        Me.GridAlarms_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridAlarms_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(2, 0).Value = "+ / -"
        Me.GridAlarms_Sheet1.Cells.Get(2, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType41.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(2, 1).CellType = TextCellType41
        Me.GridAlarms_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType42.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(2, 2).CellType = TextCellType42
        Me.GridAlarms_Sheet1.Cells.Get(2, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(2, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(2, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(3, 0).BackColor = System.Drawing.SystemColors.Control
        Me.GridAlarms_Sheet1.Cells.Get(3, 0).Border = BevelBorder4
        TextCellType43.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(3, 0).CellType = TextCellType43
        Me.GridAlarms_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridAlarms_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(3, 0).Value = "Alarm Level"
        Me.GridAlarms_Sheet1.Cells.Get(3, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType44.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(3, 1).CellType = TextCellType44
        Me.GridAlarms_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(3, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType45.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(3, 2).CellType = TextCellType45
        Me.GridAlarms_Sheet1.Cells.Get(3, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(3, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(3, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(4, 0).BackColor = System.Drawing.SystemColors.Control
        Me.GridAlarms_Sheet1.Cells.Get(4, 0).Border = BevelBorder5
        TextCellType46.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(4, 0).CellType = TextCellType46
        Me.GridAlarms_Sheet1.Cells.Get(4, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridAlarms_Sheet1.Cells.Get(4, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(4, 0).Value = "Alert Level"
        Me.GridAlarms_Sheet1.Cells.Get(4, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType47.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(4, 1).CellType = TextCellType47
        Me.GridAlarms_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(4, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(4, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType48.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(4, 2).CellType = TextCellType48
        Me.GridAlarms_Sheet1.Cells.Get(4, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(4, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(4, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(5, 0).BackColor = System.Drawing.SystemColors.Control
        Me.GridAlarms_Sheet1.Cells.Get(5, 0).Border = BevelBorder6
        TextCellType49.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(5, 0).CellType = TextCellType49
        Me.GridAlarms_Sheet1.Cells.Get(5, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridAlarms_Sheet1.Cells.Get(5, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(5, 0).Value = "Peak Level"
        Me.GridAlarms_Sheet1.Cells.Get(5, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType50.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(5, 1).CellType = TextCellType50
        Me.GridAlarms_Sheet1.Cells.Get(5, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(5, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(5, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType51.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(5, 2).CellType = TextCellType51
        Me.GridAlarms_Sheet1.Cells.Get(5, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(5, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(5, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(6, 0).BackColor = System.Drawing.SystemColors.Control
        Me.GridAlarms_Sheet1.Cells.Get(6, 0).Border = BevelBorder7
        TextCellType52.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(6, 0).CellType = TextCellType52
        Me.GridAlarms_Sheet1.Cells.Get(6, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridAlarms_Sheet1.Cells.Get(6, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(6, 0).Value = "Peak Freq"
        Me.GridAlarms_Sheet1.Cells.Get(6, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType53.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(6, 1).CellType = TextCellType53
        Me.GridAlarms_Sheet1.Cells.Get(6, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(6, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(6, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType54.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.Cells.Get(6, 2).CellType = TextCellType54
        Me.GridAlarms_Sheet1.Cells.Get(6, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Cells.Get(6, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Cells.Get(6, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridAlarms_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridAlarms_Sheet1.ColumnFooter.Columns.Default.Width = 80.0!
        Me.GridAlarms_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridAlarms_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridAlarms_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridAlarms_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridAlarms_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridAlarms_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.GridAlarms_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridAlarms_Sheet1.Columns.Default.Width = 80.0!
        Me.GridAlarms_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Columns.Get(0).Width = 100.0!
        Me.GridAlarms_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        TextCellType55.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.GridAlarms_Sheet1.DefaultStyle.CellType = TextCellType55
        Me.GridAlarms_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridAlarms_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.GridAlarms_Sheet1.DefaultStyle.Renderer = TextCellType55
        Me.GridAlarms_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridAlarms_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.GridAlarms_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GridAlarms_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridAlarms_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.GridAlarms_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.GridAlarms_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.GridAlarms_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GridAlarms_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridAlarms_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.GridAlarms_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.GridAlarms_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.GridAlarms_Sheet1.RowHeader.Cells.Get(0, 0).Value = "Name"
        Me.GridAlarms_Sheet1.RowHeader.Cells.Get(1, 0).Value = "Center"
        Me.GridAlarms_Sheet1.RowHeader.Cells.Get(2, 0).Value = "+ / -"
        Me.GridAlarms_Sheet1.RowHeader.Cells.Get(3, 0).Value = "Alarm Level"
        Me.GridAlarms_Sheet1.RowHeader.Cells.Get(4, 0).Value = "Alert Level"
        Me.GridAlarms_Sheet1.RowHeader.Cells.Get(5, 0).Value = "Peak Level"
        Me.GridAlarms_Sheet1.RowHeader.Cells.Get(6, 0).Value = "Peak Freq"
        Me.GridAlarms_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.GridAlarms_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridAlarms_Sheet1.RowHeader.Columns.Get(0).Width = 74.0!
        Me.GridAlarms_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridAlarms_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.GridAlarms_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.GridAlarms_Sheet1.RowHeader.Visible = False
        Me.GridAlarms_Sheet1.Rows.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Rows.Get(0).Height = 16.0!
        Me.GridAlarms_Sheet1.Rows.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Rows.Get(0).Label = "Name"
        Me.GridAlarms_Sheet1.Rows.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Rows.Get(1).Height = 16.0!
        Me.GridAlarms_Sheet1.Rows.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Rows.Get(1).Label = "Center"
        Me.GridAlarms_Sheet1.Rows.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Rows.Get(2).Height = 16.0!
        Me.GridAlarms_Sheet1.Rows.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Rows.Get(2).Label = "+ / -"
        Me.GridAlarms_Sheet1.Rows.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Rows.Get(3).Height = 16.0!
        Me.GridAlarms_Sheet1.Rows.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Rows.Get(3).Label = "Alarm Level"
        Me.GridAlarms_Sheet1.Rows.Get(4).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Rows.Get(4).Height = 16.0!
        Me.GridAlarms_Sheet1.Rows.Get(4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Rows.Get(4).Label = "Alert Level"
        Me.GridAlarms_Sheet1.Rows.Get(5).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Rows.Get(5).Height = 16.0!
        Me.GridAlarms_Sheet1.Rows.Get(5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Rows.Get(5).Label = "Peak Level"
        Me.GridAlarms_Sheet1.Rows.Get(6).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridAlarms_Sheet1.Rows.Get(6).Height = 16.0!
        Me.GridAlarms_Sheet1.Rows.Get(6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridAlarms_Sheet1.Rows.Get(6).Label = "Peak Freq"
        Me.GridAlarms_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelMiddle
        '
        Me.PanelMiddle.Controls.Add(Me.GroupBox4)
        Me.PanelMiddle.Controls.Add(Me.GroupBox2)
        Me.PanelMiddle.Controls.Add(Me.grpSelection)
        Me.PanelMiddle.Controls.Add(Me.GroupBox1)
        Me.PanelMiddle.Controls.Add(Me.grpSpeed)
        Me.PanelMiddle.Controls.Add(Me.GroupBox3)
        resources.ApplyResources(Me.PanelMiddle, "PanelMiddle")
        Me.PanelMiddle.Name = "PanelMiddle"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cboRange)
        Me.GroupBox4.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'cboRange
        '
        Me.cboRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboRange, "cboRange")
        Me.cboRange.Name = "cboRange"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.chkVertical)
        Me.GroupBox2.Controls.Add(Me.chkHorizontal)
        Me.GroupBox2.Controls.Add(Me.cboTol)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.cmdSnaper)
        Me.GroupBox2.Controls.Add(Me.cboYmove)
        Me.GroupBox2.Controls.Add(Me.cmdRight)
        Me.GroupBox2.Controls.Add(Me.cmdDown)
        Me.GroupBox2.Controls.Add(Me.cmdLeft)
        Me.GroupBox2.Controls.Add(Me.cmdUp)
        Me.GroupBox2.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'chkVertical
        '
        resources.ApplyResources(Me.chkVertical, "chkVertical")
        Me.chkVertical.Name = "chkVertical"
        '
        'chkHorizontal
        '
        resources.ApplyResources(Me.chkHorizontal, "chkHorizontal")
        Me.chkHorizontal.Name = "chkHorizontal"
        '
        'cboTol
        '
        Me.cboTol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboTol, "cboTol")
        Me.cboTol.Name = "cboTol"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'cmdSnaper
        '
        resources.ApplyResources(Me.cmdSnaper, "cmdSnaper")
        Me.cmdSnaper.Name = "cmdSnaper"
        '
        'cboYmove
        '
        Me.cboYmove.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboYmove, "cboYmove")
        Me.cboYmove.Name = "cboYmove"
        '
        'cmdRight
        '
        Me.cmdRight.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.cmdRight, "cmdRight")
        Me.cmdRight.Name = "cmdRight"
        Me.cmdRight.UseVisualStyleBackColor = False
        '
        'cmdDown
        '
        Me.cmdDown.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.cmdDown, "cmdDown")
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.UseVisualStyleBackColor = False
        '
        'cmdLeft
        '
        Me.cmdLeft.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.cmdLeft, "cmdLeft")
        Me.cmdLeft.Name = "cmdLeft"
        Me.cmdLeft.UseVisualStyleBackColor = False
        '
        'cmdUp
        '
        Me.cmdUp.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.cmdUp, "cmdUp")
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.UseVisualStyleBackColor = False
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'grpSelection
        '
        Me.grpSelection.Controls.Add(Me.cmdPrevAlarm)
        Me.grpSelection.Controls.Add(Me.cmdClear)
        Me.grpSelection.Controls.Add(Me.cmdNextAlarm)
        Me.grpSelection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.grpSelection, "grpSelection")
        Me.grpSelection.Name = "grpSelection"
        Me.grpSelection.TabStop = False
        '
        'cmdPrevAlarm
        '
        Me.cmdPrevAlarm.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.cmdPrevAlarm, "cmdPrevAlarm")
        Me.cmdPrevAlarm.Name = "cmdPrevAlarm"
        Me.cmdPrevAlarm.UseVisualStyleBackColor = False
        '
        'cmdClear
        '
        resources.ApplyResources(Me.cmdClear, "cmdClear")
        Me.cmdClear.Name = "cmdClear"
        '
        'cmdNextAlarm
        '
        Me.cmdNextAlarm.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.cmdNextAlarm, "cmdNextAlarm")
        Me.cmdNextAlarm.Name = "cmdNextAlarm"
        Me.cmdNextAlarm.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblAmplitude)
        Me.GroupBox1.Controls.Add(Me.optDB)
        Me.GroupBox1.Controls.Add(Me.optLinear)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblAmplitude
        '
        resources.ApplyResources(Me.lblAmplitude, "lblAmplitude")
        Me.lblAmplitude.Name = "lblAmplitude"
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
        'grpSpeed
        '
        Me.grpSpeed.Controls.Add(Me.lblSpeed)
        Me.grpSpeed.Controls.Add(Me.rdoSwitchToHz)
        Me.grpSpeed.Controls.Add(Me.rdoSwitchToRPM)
        resources.ApplyResources(Me.grpSpeed, "grpSpeed")
        Me.grpSpeed.Name = "grpSpeed"
        Me.grpSpeed.TabStop = False
        '
        'lblSpeed
        '
        resources.ApplyResources(Me.lblSpeed, "lblSpeed")
        Me.lblSpeed.Name = "lblSpeed"
        '
        'rdoSwitchToHz
        '
        resources.ApplyResources(Me.rdoSwitchToHz, "rdoSwitchToHz")
        Me.rdoSwitchToHz.Name = "rdoSwitchToHz"
        '
        'rdoSwitchToRPM
        '
        resources.ApplyResources(Me.rdoSwitchToRPM, "rdoSwitchToRPM")
        Me.rdoSwitchToRPM.Name = "rdoSwitchToRPM"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdDeleteBand)
        Me.GroupBox3.Controls.Add(Me.cmdEditBand)
        Me.GroupBox3.Controls.Add(Me.cmdAddband)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'cmdDeleteBand
        '
        resources.ApplyResources(Me.cmdDeleteBand, "cmdDeleteBand")
        Me.cmdDeleteBand.Name = "cmdDeleteBand"
        '
        'cmdEditBand
        '
        resources.ApplyResources(Me.cmdEditBand, "cmdEditBand")
        Me.cmdEditBand.Name = "cmdEditBand"
        '
        'cmdAddband
        '
        resources.ApplyResources(Me.cmdAddband, "cmdAddband")
        Me.cmdAddband.Name = "cmdAddband"
        '
        'PanelChart
        '
        Me.PanelChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChart.Controls.Add(Me.chart)
        Me.PanelChart.Controls.Add(Me.PanelSelectGraph)
        Me.PanelChart.Controls.Add(Me.Splitter1)
        resources.ApplyResources(Me.PanelChart, "PanelChart")
        Me.PanelChart.Name = "PanelChart"
        '
        'chart
        '
        resources.ApplyResources(Me.chart, "chart")
        Me.chart.Name = "chart"
        Me.chart.PropBag = resources.GetString("chart.PropBag")
        '
        'PanelSelectGraph
        '
        Me.PanelSelectGraph.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSelectGraph.Controls.Add(Me.ScrollHChart)
        Me.PanelSelectGraph.Controls.Add(Me.CboScale)
        resources.ApplyResources(Me.PanelSelectGraph, "PanelSelectGraph")
        Me.PanelSelectGraph.Name = "PanelSelectGraph"
        '
        'ScrollHChart
        '
        resources.ApplyResources(Me.ScrollHChart, "ScrollHChart")
        Me.ScrollHChart.Name = "ScrollHChart"
        '
        'CboScale
        '
        resources.ApplyResources(Me.CboScale, "CboScale")
        Me.CboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboScale.Name = "CboScale"
        '
        'Splitter1
        '
        resources.ApplyResources(Me.Splitter1, "Splitter1")
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.TabStop = False
        '
        'DemodSpectrumForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChart)
        Me.Controls.Add(Me.PanelBottom)
        Me.KeyPreview = True
        Me.Name = "DemodSpectrumForm"
        Me.PanelBottom.ResumeLayout(False)
        CType(Me.GridCursor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridCursor_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridAlarms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridAlarms_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelMiddle.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.grpSelection.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.grpSpeed.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.PanelChart.ResumeLayout(False)
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelSelectGraph.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
