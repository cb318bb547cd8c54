Imports belmemex.util

Namespace belmemex.mce
Partial Class FormComboTest
    Inherits BelmemexForm

    ''' <summary>
    ''' Release unmanaged objects before closing the form.
    ''' </summary>
    ''' <param name="disposing">Closing or still using.</param>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormComboTest))
        Dim EmptyCellType1 As FarPoint.Win.Spread.CellType.EmptyCellType = New FarPoint.Win.Spread.CellType.EmptyCellType
        Dim EmptyCellType2 As FarPoint.Win.Spread.CellType.EmptyCellType = New FarPoint.Win.Spread.CellType.EmptyCellType
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Dim RoundedLineBorder1 As FarPoint.Win.RoundedLineBorder = New FarPoint.Win.RoundedLineBorder(System.Drawing.SystemColors.WindowFrame)
        Dim ButtonCellType1 As FarPoint.Win.Spread.CellType.ButtonCellType = New FarPoint.Win.Spread.CellType.ButtonCellType
        Me.DataGridTestOne = New FarPoint.Win.Spread.FpSpread
        Me.resultsListBoxTestOne = New System.Windows.Forms.ListBox
        Me.lblProgress = New System.Windows.Forms.Label
        Me.lblTotalTest = New System.Windows.Forms.Label
        Me.lblSubTest = New System.Windows.Forms.Label
        Me.totalProgressBar = New System.Windows.Forms.ProgressBar
        Me.subtestProgressBar = New System.Windows.Forms.ProgressBar
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnRunTest = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.PanelNameplate = New System.Windows.Forms.Panel
        Me.btnStop = New System.Windows.Forms.Button
        Me.testProgressPanel = New System.Windows.Forms.Panel
        Me.btnReRunSelectedTest = New System.Windows.Forms.Button
        Me.stateLabel = New System.Windows.Forms.Label
        Me.DataGrid = New FarPoint.Win.Spread.FpSpread
        Me.DataGrid_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.cboxVoltage = New System.Windows.Forms.ComboBox
        Me.tboxTemp = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.gbTemp = New System.Windows.Forms.GroupBox
        Me.gbVoltage = New System.Windows.Forms.GroupBox
        Me.statusLabel = New System.Windows.Forms.Label
        CType(Me.DataGridTestOne, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.testProgressPanel.SuspendLayout()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbTemp.SuspendLayout()
        Me.gbVoltage.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridTestOne
        '
        resources.ApplyResources(Me.DataGridTestOne, "DataGridTestOne")
        Me.DataGridTestOne.BackColor = System.Drawing.Color.White
        Me.DataGridTestOne.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridTestOne.ColumnSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.DataGridTestOne.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.DataGridTestOne.Name = "DataGridTestOne"
        Me.DataGridTestOne.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'resultsListBoxTestOne
        '
        resources.ApplyResources(Me.resultsListBoxTestOne, "resultsListBoxTestOne")
        Me.resultsListBoxTestOne.FormattingEnabled = True
        Me.resultsListBoxTestOne.Name = "resultsListBoxTestOne"
        '
        'lblProgress
        '
        resources.ApplyResources(Me.lblProgress, "lblProgress")
        Me.lblProgress.Name = "lblProgress"
        '
        'lblTotalTest
        '
        resources.ApplyResources(Me.lblTotalTest, "lblTotalTest")
        Me.lblTotalTest.Name = "lblTotalTest"
        '
        'lblSubTest
        '
        resources.ApplyResources(Me.lblSubTest, "lblSubTest")
        Me.lblSubTest.Name = "lblSubTest"
        '
        'totalProgressBar
        '
        resources.ApplyResources(Me.totalProgressBar, "totalProgressBar")
        Me.totalProgressBar.Name = "totalProgressBar"
        '
        'subtestProgressBar
        '
        resources.ApplyResources(Me.subtestProgressBar, "subtestProgressBar")
        Me.subtestProgressBar.Name = "subtestProgressBar"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnRunTest
        '
        resources.ApplyResources(Me.btnRunTest, "btnRunTest")
        Me.btnRunTest.Name = "btnRunTest"
        Me.btnRunTest.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'PanelNameplate
        '
        resources.ApplyResources(Me.PanelNameplate, "PanelNameplate")
        Me.PanelNameplate.Name = "PanelNameplate"
        '
        'btnStop
        '
        resources.ApplyResources(Me.btnStop, "btnStop")
        Me.btnStop.Name = "btnStop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'testProgressPanel
        '
        resources.ApplyResources(Me.testProgressPanel, "testProgressPanel")
        Me.testProgressPanel.Controls.Add(Me.lblTotalTest)
        Me.testProgressPanel.Controls.Add(Me.lblProgress)
        Me.testProgressPanel.Controls.Add(Me.subtestProgressBar)
        Me.testProgressPanel.Controls.Add(Me.btnReRunSelectedTest)
        Me.testProgressPanel.Controls.Add(Me.totalProgressBar)
        Me.testProgressPanel.Controls.Add(Me.lblSubTest)
        Me.testProgressPanel.Name = "testProgressPanel"
        '
        'btnReRunSelectedTest
        '
        resources.ApplyResources(Me.btnReRunSelectedTest, "btnReRunSelectedTest")
        Me.btnReRunSelectedTest.Name = "btnReRunSelectedTest"
        Me.btnReRunSelectedTest.UseVisualStyleBackColor = True
        '
        'stateLabel
        '
        resources.ApplyResources(Me.stateLabel, "stateLabel")
        Me.stateLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.stateLabel.Name = "stateLabel"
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
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.DataGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.DataGrid_Sheet1.ColumnCount = 4
        Me.DataGrid_Sheet1.RowCount = 22
        Me.DataGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkinStandardTest", System.Drawing.SystemColors.Control, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Gray, FarPoint.Win.Spread.GridLines.Horizontal, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.DataGrid_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Cells.Get(0, 0).Value = "Armature Test"
        Me.DataGrid_Sheet1.Cells.Get(0, 3).CellType = EmptyCellType1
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
        Me.DataGrid_Sheet1.Cells.Get(11, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Cells.Get(11, 0).Value = "Field Test"
        Me.DataGrid_Sheet1.Cells.Get(11, 3).CellType = EmptyCellType2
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
        Me.DataGrid_Sheet1.Cells.Get(21, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(21, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(21, 2).Locked = True
        Me.DataGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AsInput
        Me.DataGrid_Sheet1.Columns.Get(0).CellType = TextCellType1
        Me.DataGrid_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DataGrid_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.DataGrid_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(0).Width = 170.0!
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AsInput
        Me.DataGrid_Sheet1.Columns.Get(1).CellType = TextCellType2
        Me.DataGrid_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DataGrid_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(1).Width = 173.0!
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AsInput
        Me.DataGrid_Sheet1.Columns.Get(2).CellType = TextCellType3
        Me.DataGrid_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DataGrid_Sheet1.Columns.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.DataGrid_Sheet1.Columns.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(2).Width = 106.0!
        Me.DataGrid_Sheet1.Columns.Get(3).Border = RoundedLineBorder1
        ButtonCellType1.ButtonColor2 = System.Drawing.SystemColors.ButtonFace
        ButtonCellType1.Picture = CType(resources.GetObject("ButtonCellType1.Picture"), System.Drawing.Image)
        ButtonCellType1.TextAlign = FarPoint.Win.ButtonTextAlign.Left
        Me.DataGrid_Sheet1.Columns.Get(3).CellType = ButtonCellType1
        Me.DataGrid_Sheet1.Columns.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DataGrid_Sheet1.Columns.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(3).Width = 28.0!
        Me.DataGrid_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DataGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.DataGrid_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.DataGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.DataGrid_Sheet1.RowHeader.Visible = False
        Me.DataGrid_Sheet1.Rows.Get(0).BackColor = System.Drawing.Color.NavajoWhite
        Me.DataGrid_Sheet1.Rows.Get(0).Height = 24.0!
        Me.DataGrid_Sheet1.Rows.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(4).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(5).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(6).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(7).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(8).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(9).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(10).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(11).BackColor = System.Drawing.Color.NavajoWhite
        Me.DataGrid_Sheet1.Rows.Get(11).Height = 25.0!
        Me.DataGrid_Sheet1.Rows.Get(12).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(13).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(14).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(15).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(16).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(17).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(18).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(19).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(20).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.Rows.Get(21).Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.DataGrid_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
        Me.DataGrid_Sheet1.SelectionStyle = FarPoint.Win.Spread.SelectionStyles.SelectionColors
        Me.DataGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.DataGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'cboxVoltage
        '
        Me.cboxVoltage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboxVoltage, "cboxVoltage")
        Me.cboxVoltage.FormattingEnabled = True
        Me.cboxVoltage.Name = "cboxVoltage"
        '
        'tboxTemp
        '
        resources.ApplyResources(Me.tboxTemp, "tboxTemp")
        Me.tboxTemp.Name = "tboxTemp"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'gbTemp
        '
        Me.gbTemp.Controls.Add(Me.tboxTemp)
        Me.gbTemp.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.gbTemp, "gbTemp")
        Me.gbTemp.Name = "gbTemp"
        Me.gbTemp.TabStop = False
        '
        'gbVoltage
        '
        Me.gbVoltage.Controls.Add(Me.cboxVoltage)
        Me.gbVoltage.Controls.Add(Me.Label6)
        resources.ApplyResources(Me.gbVoltage, "gbVoltage")
        Me.gbVoltage.Name = "gbVoltage"
        Me.gbVoltage.TabStop = False
        '
        'statusLabel
        '
        resources.ApplyResources(Me.statusLabel, "statusLabel")
        Me.statusLabel.Name = "statusLabel"
        '
        'FormComboTest
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.statusLabel)
        Me.Controls.Add(Me.gbVoltage)
        Me.Controls.Add(Me.gbTemp)
        Me.Controls.Add(Me.DataGrid)
        Me.Controls.Add(Me.stateLabel)
        Me.Controls.Add(Me.testProgressPanel)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.PanelNameplate)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRunTest)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.resultsListBoxTestOne)
        Me.Controls.Add(Me.DataGridTestOne)
        Me.Name = "FormComboTest"
        CType(Me.DataGridTestOne, System.ComponentModel.ISupportInitialize).EndInit()
        Me.testProgressPanel.ResumeLayout(False)
        Me.testProgressPanel.PerformLayout()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbTemp.ResumeLayout(False)
        Me.gbTemp.PerformLayout()
        Me.gbVoltage.ResumeLayout(False)
        Me.gbVoltage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridTestOne As FarPoint.Win.Spread.FpSpread
    Friend WithEvents resultsListBoxTestOne As System.Windows.Forms.ListBox
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents lblTotalTest As System.Windows.Forms.Label
    Friend WithEvents lblSubTest As System.Windows.Forms.Label
    Friend WithEvents totalProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents subtestProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnRunTest As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents PanelNameplate As System.Windows.Forms.Panel
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents testProgressPanel As System.Windows.Forms.Panel
    Friend WithEvents stateLabel As System.Windows.Forms.Label
    Friend WithEvents btnReRunSelectedTest As System.Windows.Forms.Button
    Friend WithEvents DataGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents DataGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents cboxVoltage As System.Windows.Forms.ComboBox
    Friend WithEvents tboxTemp As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents gbTemp As System.Windows.Forms.GroupBox
    Friend WithEvents gbVoltage As System.Windows.Forms.GroupBox
    Friend WithEvents statusLabel As System.Windows.Forms.Label

#End Region

End Class
End Namespace
