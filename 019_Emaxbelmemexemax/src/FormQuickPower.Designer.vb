Partial Class FormQuickPower

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:Do not pass literals as localized parameters", MessageId:="System.Windows.Forms.Form.set_Text(System.String)")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:Do not pass literals as localized parameters", MessageId:="System.Windows.Forms.ToolStripItem.set_Text(System.String)")>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormQuickPower))
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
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
        Dim TextCellType30 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType31 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Me.btnContinue = New System.Windows.Forms.Button()
        Me.btnRetest = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.GridPhasor = New FarPoint.Win.Spread.FpSpread()
        Me.GridPhasor_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelNamePlate = New System.Windows.Forms.Panel()
        Me.lblAssetName = New System.Windows.Forms.Label()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridPhasor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridPhasor_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnContinue
        '
        Me.btnContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinue.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnContinue.Location = New System.Drawing.Point(444, 438)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(112, 34)
        Me.btnContinue.TabIndex = 0
        Me.btnContinue.Text = "Continue"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'btnRetest
        '
        Me.btnRetest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRetest.Location = New System.Drawing.Point(562, 438)
        Me.btnRetest.Name = "btnRetest"
        Me.btnRetest.Size = New System.Drawing.Size(112, 34)
        Me.btnRetest.TabIndex = 1
        Me.btnRetest.Text = "Re-Test"
        Me.btnRetest.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(680, 438)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 34)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chart
        '
        Me.chart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.chart.Location = New System.Drawing.Point(12, 40)
        Me.chart.Name = "chart"
        Me.chart.PropBag = resources.GetString("chart.PropBag")
        Me.chart.Size = New System.Drawing.Size(568, 383)
        Me.chart.TabIndex = 5
        '
        'GridPhasor
        '
        Me.GridPhasor.AccessibleDescription = ""
        Me.GridPhasor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridPhasor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GridPhasor.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.GridPhasor.Location = New System.Drawing.Point(586, 40)
        Me.GridPhasor.Name = "GridPhasor"
        Me.GridPhasor.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Sheet
        Me.GridPhasor.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.GridPhasor_Sheet1})
        Me.GridPhasor.Size = New System.Drawing.Size(206, 152)
        Me.GridPhasor.TabIndex = 6
        Me.GridPhasor.TabStripPolicy = FarPoint.Win.Spread.TabStripPolicy.Always
        Me.GridPhasor.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'GridPhasor_Sheet1
        '
        Me.GridPhasor_Sheet1.Reset()
        Me.GridPhasor_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.GridPhasor_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.GridPhasor_Sheet1.ColumnCount = 3
        Me.GridPhasor_Sheet1.RowCount = 10
        Me.GridPhasor_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin2", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.GridPhasor_Sheet1.Cells.Get(0, 0).BackColor = System.Drawing.Color.White
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(0, 0).CellType = TextCellType1
        Me.GridPhasor_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(0, 1).BackColor = System.Drawing.Color.White
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(0, 1).CellType = TextCellType2
        Me.GridPhasor_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridPhasor_Sheet1.Cells.Get(0, 1).ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridPhasor_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(0, 1).Locked = False
        Me.GridPhasor_Sheet1.Cells.Get(0, 1).Value = "Magnitude"
        Me.GridPhasor_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(0, 2).BackColor = System.Drawing.Color.White
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(0, 2).CellType = TextCellType3
        Me.GridPhasor_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridPhasor_Sheet1.Cells.Get(0, 2).ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridPhasor_Sheet1.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(0, 2).Locked = False
        Me.GridPhasor_Sheet1.Cells.Get(0, 2).Value = "Angle"
        Me.GridPhasor_Sheet1.Cells.Get(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(1, 0).BackColor = System.Drawing.Color.White
        TextCellType14.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(1, 0).CellType = TextCellType14
        Me.GridPhasor_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridPhasor_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(1, 0).Value = "Current 1"
        Me.GridPhasor_Sheet1.Cells.Get(1, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(1, 1).BackColor = System.Drawing.Color.White
        TextCellType15.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(1, 1).CellType = TextCellType15
        Me.GridPhasor_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(1, 2).BackColor = System.Drawing.Color.White
        TextCellType16.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(1, 2).CellType = TextCellType16
        Me.GridPhasor_Sheet1.Cells.Get(1, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(1, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(1, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(2, 0).BackColor = System.Drawing.Color.White
        TextCellType17.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(2, 0).CellType = TextCellType17
        Me.GridPhasor_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridPhasor_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(2, 0).Value = "Current 2"
        Me.GridPhasor_Sheet1.Cells.Get(2, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(2, 1).BackColor = System.Drawing.Color.White
        TextCellType18.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(2, 1).CellType = TextCellType18
        Me.GridPhasor_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(2, 2).BackColor = System.Drawing.Color.White
        TextCellType19.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(2, 2).CellType = TextCellType19
        Me.GridPhasor_Sheet1.Cells.Get(2, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(2, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(2, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(3, 0).BackColor = System.Drawing.Color.White
        TextCellType20.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(3, 0).CellType = TextCellType20
        Me.GridPhasor_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridPhasor_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(3, 0).Value = "Current 3"
        Me.GridPhasor_Sheet1.Cells.Get(3, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(3, 1).BackColor = System.Drawing.Color.White
        TextCellType21.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(3, 1).CellType = TextCellType21
        Me.GridPhasor_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(3, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(3, 2).BackColor = System.Drawing.Color.White
        TextCellType22.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(3, 2).CellType = TextCellType22
        Me.GridPhasor_Sheet1.Cells.Get(3, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(3, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(3, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(4, 0).BackColor = System.Drawing.Color.White
        TextCellType23.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(4, 0).CellType = TextCellType23
        Me.GridPhasor_Sheet1.Cells.Get(4, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridPhasor_Sheet1.Cells.Get(4, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(4, 0).Value = "Voltage 1"
        Me.GridPhasor_Sheet1.Cells.Get(4, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(4, 1).BackColor = System.Drawing.Color.White
        TextCellType24.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(4, 1).CellType = TextCellType24
        Me.GridPhasor_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(4, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(4, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(4, 2).BackColor = System.Drawing.Color.White
        TextCellType25.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(4, 2).CellType = TextCellType25
        Me.GridPhasor_Sheet1.Cells.Get(4, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(4, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(4, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(5, 0).BackColor = System.Drawing.Color.White
        TextCellType26.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(5, 0).CellType = TextCellType26
        Me.GridPhasor_Sheet1.Cells.Get(5, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridPhasor_Sheet1.Cells.Get(5, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(5, 0).Value = "Voltage 2"
        Me.GridPhasor_Sheet1.Cells.Get(5, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(5, 1).BackColor = System.Drawing.Color.White
        TextCellType27.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(5, 1).CellType = TextCellType27
        Me.GridPhasor_Sheet1.Cells.Get(5, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(5, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(5, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(5, 2).BackColor = System.Drawing.Color.White
        TextCellType28.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(5, 2).CellType = TextCellType28
        Me.GridPhasor_Sheet1.Cells.Get(5, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(5, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(5, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(6, 0).BackColor = System.Drawing.Color.White
        TextCellType29.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(6, 0).CellType = TextCellType29
        Me.GridPhasor_Sheet1.Cells.Get(6, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridPhasor_Sheet1.Cells.Get(6, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(6, 0).Value = "Voltage 3"
        Me.GridPhasor_Sheet1.Cells.Get(6, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(6, 1).BackColor = System.Drawing.Color.White
        TextCellType4.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(6, 1).CellType = TextCellType4
        Me.GridPhasor_Sheet1.Cells.Get(6, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(6, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(6, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(6, 2).BackColor = System.Drawing.Color.White
        TextCellType5.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(6, 2).CellType = TextCellType5
        Me.GridPhasor_Sheet1.Cells.Get(6, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(6, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(6, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(7, 0).BackColor = System.Drawing.Color.White
        TextCellType6.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(7, 0).CellType = TextCellType6
        Me.GridPhasor_Sheet1.Cells.Get(7, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridPhasor_Sheet1.Cells.Get(7, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(7, 0).Value = "Voltage 1-2"
        Me.GridPhasor_Sheet1.Cells.Get(7, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(7, 1).BackColor = System.Drawing.Color.White
        TextCellType7.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(7, 1).CellType = TextCellType7
        Me.GridPhasor_Sheet1.Cells.Get(7, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(7, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(7, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(7, 2).BackColor = System.Drawing.Color.White
        TextCellType8.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(7, 2).CellType = TextCellType8
        Me.GridPhasor_Sheet1.Cells.Get(7, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(7, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(7, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(8, 0).BackColor = System.Drawing.Color.White
        TextCellType9.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(8, 0).CellType = TextCellType9
        Me.GridPhasor_Sheet1.Cells.Get(8, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridPhasor_Sheet1.Cells.Get(8, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(8, 0).Value = "Voltage 2-3"
        Me.GridPhasor_Sheet1.Cells.Get(8, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(8, 1).BackColor = System.Drawing.Color.White
        TextCellType10.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(8, 1).CellType = TextCellType10
        Me.GridPhasor_Sheet1.Cells.Get(8, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(8, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(8, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(8, 2).BackColor = System.Drawing.Color.White
        TextCellType11.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(8, 2).CellType = TextCellType11
        Me.GridPhasor_Sheet1.Cells.Get(8, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(8, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(8, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(9, 0).BackColor = System.Drawing.Color.White
        TextCellType12.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(9, 0).CellType = TextCellType12
        Me.GridPhasor_Sheet1.Cells.Get(9, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridPhasor_Sheet1.Cells.Get(9, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(9, 0).Value = "Voltage 1-3"
        Me.GridPhasor_Sheet1.Cells.Get(9, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(9, 1).BackColor = System.Drawing.Color.White
        TextCellType13.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(9, 1).CellType = TextCellType13
        Me.GridPhasor_Sheet1.Cells.Get(9, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(9, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(9, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(9, 2).BackColor = System.Drawing.Color.White
        TextCellType30.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.Cells.Get(9, 2).CellType = TextCellType30
        Me.GridPhasor_Sheet1.Cells.Get(9, 2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Cells.Get(9, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.Cells.Get(9, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.GridPhasor_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridPhasor_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridPhasor_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridPhasor_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.GridPhasor_Sheet1.Columns.Default.Width = 80.0!
        Me.GridPhasor_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Columns.Get(0).Width = 70.0!
        Me.GridPhasor_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Columns.Get(1).Width = 70.0!
        Me.GridPhasor_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Columns.Get(2).Width = 70.0!
        TextCellType31.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.Both
        Me.GridPhasor_Sheet1.DefaultStyle.CellType = TextCellType31
        Me.GridPhasor_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.GridPhasor_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridPhasor_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.GridPhasor_Sheet1.DefaultStyle.Renderer = TextCellType31
        Me.GridPhasor_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.GridPhasor_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GridPhasor_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridPhasor_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.GridPhasor_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.GridPhasor_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.GridPhasor_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GridPhasor_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridPhasor_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.GridPhasor_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.On
        Me.GridPhasor_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.GridPhasor_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.GridPhasor_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.GridPhasor_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.GridPhasor_Sheet1.RowHeader.Visible = False
        Me.GridPhasor_Sheet1.Rows.Default.Height = 15.0!
        Me.GridPhasor_Sheet1.Rows.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Rows.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Rows.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Rows.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Rows.Get(4).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Rows.Get(5).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Rows.Get(6).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Rows.Get(7).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Rows.Get(8).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.Rows.Get(9).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GridPhasor_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelNamePlate
        '
        Me.PanelNamePlate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelNamePlate.BackColor = System.Drawing.SystemColors.Window
        Me.PanelNamePlate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelNamePlate.Location = New System.Drawing.Point(586, 198)
        Me.PanelNamePlate.Name = "PanelNamePlate"
        Me.PanelNamePlate.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelNamePlate.Size = New System.Drawing.Size(206, 225)
        Me.PanelNamePlate.TabIndex = 34
        '
        'lblAssetName
        '
        Me.lblAssetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAssetName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssetName.Location = New System.Drawing.Point(12, 1)
        Me.lblAssetName.Name = "lblAssetName"
        Me.lblAssetName.Size = New System.Drawing.Size(780, 36)
        Me.lblAssetName.TabIndex = 35
        Me.lblAssetName.Text = "AC Lesson Water Pump #2 (ID: 189441220)"
        Me.lblAssetName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormQuickPower
        '
        Me.ClientSize = New System.Drawing.Size(804, 484)
        Me.Controls.Add(Me.lblAssetName)
        Me.Controls.Add(Me.PanelNamePlate)
        Me.Controls.Add(Me.GridPhasor)
        Me.Controls.Add(Me.chart)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnRetest)
        Me.Controls.Add(Me.btnContinue)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(778, 488)
        Me.Name = "FormQuickPower"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pre-Emax Power Test Verification"
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridPhasor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridPhasor_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnContinue As System.Windows.Forms.Button
    Friend WithEvents btnRetest As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents GridPhasor As FarPoint.Win.Spread.FpSpread
    Friend WithEvents GridPhasor_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
    Friend WithEvents lblAssetName As System.Windows.Forms.Label
End Class
