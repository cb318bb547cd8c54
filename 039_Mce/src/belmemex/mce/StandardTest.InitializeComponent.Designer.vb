Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win

Namespace belmemex.mce
Partial Class StandardTest
    Inherits Global.belmemex.util.BelmemexForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StandardTest))
        Dim TextCellType1 As TextCellType = New TextCellType()
        Dim TextCellType2 As TextCellType = New TextCellType()
        Dim TextCellType3 As TextCellType = New TextCellType()
        Dim RoundedLineBorder1 As RoundedLineBorder = New RoundedLineBorder(System.Drawing.SystemColors.WindowFrame)
        Dim ButtonCellType1 As ButtonCellType = New ButtonCellType()
        Me.gbVoltage = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboxVoltage = New System.Windows.Forms.ComboBox()
        Me.gbTemp = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tboxTemp = New System.Windows.Forms.TextBox()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.lblTotalTest = New System.Windows.Forms.Label()
        Me.lblIndvTests = New System.Windows.Forms.Label()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.lblTestProgress = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ButtonTest = New System.Windows.Forms.Button()
        Me.BtnExit = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.ButtonStop = New System.Windows.Forms.Button()
        Me.DataGrid = New FarPoint.Win.Spread.FpSpread()
        Me.DataGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Chart = New C1.Win.C1Chart.C1Chart()
        Me.TestText = New System.Windows.Forms.ListBox()
        Me.PanelNamePlate = New System.Windows.Forms.Panel()
        Me.tmrTestTime = New System.Windows.Forms.Timer(Me.components)
        Me.tmrAutoButton = New System.Windows.Forms.Timer(Me.components)
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.RTGTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ConditionCodeControl1 = New Global.belmemex.util.healthLevelControl()
        Me.gbVoltage.SuspendLayout()
        Me.gbTemp.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbVoltage
        '
        Me.gbVoltage.Controls.Add(Me.Label6)
        Me.gbVoltage.Controls.Add(Me.cboxVoltage)
        resources.ApplyResources(Me.gbVoltage, "gbVoltage")
        Me.gbVoltage.Name = "gbVoltage"
        Me.gbVoltage.TabStop = False
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'cboxVoltage
        '
        resources.ApplyResources(Me.cboxVoltage, "cboxVoltage")
        Me.cboxVoltage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxVoltage.FormattingEnabled = True
        Me.cboxVoltage.Name = "cboxVoltage"
        '
        'gbTemp
        '
        Me.gbTemp.Controls.Add(Me.Label5)
        Me.gbTemp.Controls.Add(Me.tboxTemp)
        resources.ApplyResources(Me.gbTemp, "gbTemp")
        Me.gbTemp.Name = "gbTemp"
        Me.gbTemp.TabStop = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'tboxTemp
        '
        resources.ApplyResources(Me.tboxTemp, "tboxTemp")
        Me.tboxTemp.Name = "tboxTemp"
        '
        'LabelStatus
        '
        resources.ApplyResources(Me.LabelStatus, "LabelStatus")
        Me.LabelStatus.BackColor = System.Drawing.SystemColors.Control
        Me.LabelStatus.Name = "LabelStatus"
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.LabelStatus)
        Me.PanelBottom.Controls.Add(Me.lblTotalTest)
        Me.PanelBottom.Controls.Add(Me.lblIndvTests)
        Me.PanelBottom.Controls.Add(Me.ProgressBar2)
        Me.PanelBottom.Controls.Add(Me.lblTestProgress)
        Me.PanelBottom.Controls.Add(Me.ProgressBar1)
        Me.PanelBottom.Controls.Add(Me.ButtonTest)
        Me.PanelBottom.Controls.Add(Me.BtnExit)
        Me.PanelBottom.Controls.Add(Me.btnSave)
        Me.PanelBottom.Controls.Add(Me.ButtonStop)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'lblTotalTest
        '
        resources.ApplyResources(Me.lblTotalTest, "lblTotalTest")
        Me.lblTotalTest.Name = "lblTotalTest"
        '
        'lblIndvTests
        '
        resources.ApplyResources(Me.lblIndvTests, "lblIndvTests")
        Me.lblIndvTests.Name = "lblIndvTests"
        '
        'ProgressBar2
        '
        resources.ApplyResources(Me.ProgressBar2, "ProgressBar2")
        Me.ProgressBar2.Name = "ProgressBar2"
        '
        'lblTestProgress
        '
        resources.ApplyResources(Me.lblTestProgress, "lblTestProgress")
        Me.lblTestProgress.Name = "lblTestProgress"
        '
        'ProgressBar1
        '
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        '
        'ButtonTest
        '
        resources.ApplyResources(Me.ButtonTest, "ButtonTest")
        Me.ButtonTest.Name = "ButtonTest"
        '
        'BtnExit
        '
        resources.ApplyResources(Me.BtnExit, "BtnExit")
        Me.BtnExit.Name = "BtnExit"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        '
        'ButtonStop
        '
        resources.ApplyResources(Me.ButtonStop, "ButtonStop")
        Me.ButtonStop.Name = "ButtonStop"
        '
        'DataGrid
        '
        resources.ApplyResources(Me.DataGrid, "DataGrid")
        Me.DataGrid.BackColor = System.Drawing.Color.White
        Me.DataGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.DataGrid.Name = "DataGrid"
        Me.DataGrid.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Rows
        Me.DataGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.DataGrid_Sheet1})
        Me.DataGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'DataGrid_Sheet1
        '
        Me.DataGrid_Sheet1.Reset()
        Me.DataGrid_Sheet1.SheetName = "Sheet1"
        ' Formulas and custom names must be loaded with R1C1 reference style
        Me.DataGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.DataGrid_Sheet1.ColumnCount = 4
        Me.DataGrid_Sheet1.RowCount = 22
        Me.DataGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkinStandardTest", System.Drawing.SystemColors.Control, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Gray, FarPoint.Win.Spread.GridLines.Horizontal, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.DataGrid_Sheet1.Cells.Get(0, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(0, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(0, 2).Locked = True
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
        Me.DataGrid_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.DataGrid_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Reverse
        Me.DataGrid_Sheet1.Columns.Get(0).CellType = TextCellType1
        Me.DataGrid_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.DataGrid_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(0).Width = 170.0!
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Reverse
        Me.DataGrid_Sheet1.Columns.Get(1).CellType = TextCellType2
        Me.DataGrid_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(1).Width = 173.0!
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Reverse
        Me.DataGrid_Sheet1.Columns.Get(2).CellType = TextCellType3
        Me.DataGrid_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Columns.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.DataGrid_Sheet1.Columns.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(2).Width = 106.0!
        Me.DataGrid_Sheet1.Columns.Get(3).Border = RoundedLineBorder1
        ButtonCellType1.ButtonColor2 = System.Drawing.SystemColors.ButtonFace
        ButtonCellType1.Picture = CType(resources.GetObject("ButtonCellType1.Picture"), System.Drawing.Image)
        ButtonCellType1.TextAlign = FarPoint.Win.ButtonTextAlign.TextTopPictBottom
        Me.DataGrid_Sheet1.Columns.Get(3).CellType = ButtonCellType1
        Me.DataGrid_Sheet1.Columns.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Columns.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(3).Width = 28.0!
        Me.DataGrid_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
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
        Me.DataGrid_Sheet1.Rows.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(4).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(5).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(6).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(7).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(8).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(9).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(10).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(11).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(12).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(13).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(14).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(15).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(16).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(17).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(18).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(19).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(20).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Rows.Get(21).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
        Me.DataGrid_Sheet1.SelectionStyle = FarPoint.Win.Spread.SelectionStyles.SelectionColors
        Me.DataGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.DataGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'Chart
        '
        resources.ApplyResources(Me.Chart, "Chart")
        Me.Chart.Name = "Chart"
        Me.Chart.PropBag = resources.GetString("Chart.PropBag")
        '
        'TestText
        '
        resources.ApplyResources(Me.TestText, "TestText")
        Me.TestText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TestText.Name = "TestText"
        Me.TestText.TabStop = False
        '
        'PanelNamePlate
        '
        resources.ApplyResources(Me.PanelNamePlate, "PanelNamePlate")
        Me.PanelNamePlate.BackColor = System.Drawing.Color.White
        Me.PanelNamePlate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelNamePlate.Name = "PanelNamePlate"
        '
        'tmrTestTime
        '
        Me.tmrTestTime.Interval = 5000
        '
        'tmrAutoButton
        '
        Me.tmrAutoButton.Interval = 250
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBox1, "ComboBox1")
        Me.ComboBox1.Name = "ComboBox1"
        '
        'RTGTimer
        '
        Me.RTGTimer.Interval = 5000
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
        'StandardTest
        '
        Me.AcceptButton = Me.ButtonTest
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ConditionCodeControl1)
        Me.Controls.Add(Me.gbVoltage)
        Me.Controls.Add(Me.TestText)
        Me.Controls.Add(Me.gbTemp)
        Me.Controls.Add(Me.Chart)
        Me.Controls.Add(Me.DataGrid)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelNamePlate)
        Me.Name = "StandardTest"
        Me.gbVoltage.ResumeLayout(False)
        Me.gbVoltage.PerformLayout()
        Me.gbTemp.ResumeLayout(False)
        Me.gbTemp.PerformLayout()
        Me.PanelBottom.ResumeLayout(False)
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
