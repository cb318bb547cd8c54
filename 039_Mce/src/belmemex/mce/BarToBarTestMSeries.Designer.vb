Namespace belmemex.mce
Partial Class BarToBarTestMSeries
    Inherits Global.belmemex.util.BelmemexForm

    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents LeadCheckResistanceLabel As Label
    Friend WithEvents LeadCheckResistance As Label
    Friend WithEvents ConditionCodeControl1 As Global.belmemex.util.healthLevelControl
    Friend WithEvents lblLead2 As System.Windows.Forms.Label
    Friend WithEvents lblLead1 As System.Windows.Forms.Label
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents ButtonTest As System.Windows.Forms.Button
    Friend WithEvents ButtonPause As System.Windows.Forms.Button
    Friend WithEvents ButtonNewSpan As System.Windows.Forms.Button
    Friend WithEvents lblTestProgress As System.Windows.Forms.Label
    Friend WithEvents DataGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents DataGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ButtonPractice As System.Windows.Forms.Button
    Friend WithEvents txtValSpan As System.Windows.Forms.TextBox
    Friend WithEvents lblValSpan As System.Windows.Forms.Label
    Friend WithEvents txtValSpanLabel As System.Windows.Forms.Label
    Friend WithEvents lblValMotSect As System.Windows.Forms.Label
    Friend WithEvents lblMotSect As System.Windows.Forms.Label
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelDataGrid As System.Windows.Forms.Panel
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
    Friend WithEvents Chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents GraphSlider As System.Windows.Forms.HScrollBar
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents PanelChart As System.Windows.Forms.Panel
    Friend WithEvents PanelChartSelections As System.Windows.Forms.Panel
    Friend WithEvents chkTestAndContinue As CheckBox
    Friend WithEvents ButtonExit As Button
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BarToBarTestMSeries))
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.lblLead2 = New System.Windows.Forms.Label()
        Me.lblLead1 = New System.Windows.Forms.Label()
        Me.LeadCheckResistance = New System.Windows.Forms.Label()
        Me.LeadCheckResistanceLabel = New System.Windows.Forms.Label()
        Me.chkTestAndContinue = New System.Windows.Forms.CheckBox()
        Me.lblTestProgress = New System.Windows.Forms.Label()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.ButtonPause = New System.Windows.Forms.Button()
        Me.ButtonNewSpan = New System.Windows.Forms.Button()
        Me.ButtonTest = New System.Windows.Forms.Button()
        Me.ButtonPractice = New System.Windows.Forms.Button()
        Me.txtValSpan = New System.Windows.Forms.TextBox()
        Me.txtValSpanLabel = New System.Windows.Forms.Label()
        Me.lblValSpan = New System.Windows.Forms.Label()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.PanelChart = New System.Windows.Forms.Panel()
        Me.Chart = New C1.Win.C1Chart.C1Chart()
        Me.PanelChartSelections = New System.Windows.Forms.Panel()
        Me.GraphSlider = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
        Me.PanelDataGrid = New System.Windows.Forms.Panel()
        Me.DataGrid = New FarPoint.Win.Spread.FpSpread()
        Me.DataGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelRight = New System.Windows.Forms.Panel()
        Me.PanelNamePlate = New System.Windows.Forms.Panel()
        Me.lblValMotSect = New System.Windows.Forms.Label()
        Me.lblMotSect = New System.Windows.Forms.Label()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.ConditionCodeControl1 = New Global.belmemex.util.healthLevelControl()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.PanelBottom.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.PanelChart.SuspendLayout()
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChartSelections.SuspendLayout()
        Me.PanelDataGrid.SuspendLayout()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelRight.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.lblLead2)
        Me.PanelBottom.Controls.Add(Me.lblLead1)
        Me.PanelBottom.Controls.Add(Me.LeadCheckResistance)
        Me.PanelBottom.Controls.Add(Me.LeadCheckResistanceLabel)
        Me.PanelBottom.Controls.Add(Me.chkTestAndContinue)
        Me.PanelBottom.Controls.Add(Me.lblTestProgress)
        Me.PanelBottom.Controls.Add(Me.ButtonExit)
        Me.PanelBottom.Controls.Add(Me.ButtonPause)
        Me.PanelBottom.Controls.Add(Me.ButtonNewSpan)
        Me.PanelBottom.Controls.Add(Me.ButtonTest)
        Me.PanelBottom.Controls.Add(Me.ButtonPractice)
        Me.PanelBottom.Controls.Add(Me.txtValSpan)
        Me.PanelBottom.Controls.Add(Me.txtValSpanLabel)
        Me.PanelBottom.Controls.Add(Me.lblValSpan)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'lblLead2
        '
        resources.ApplyResources(Me.lblLead2, "lblLead2")
        Me.lblLead2.Name = "lblLead2"
        '
        'lblLead1
        '
        resources.ApplyResources(Me.lblLead1, "lblLead1")
        Me.lblLead1.Name = "lblLead1"
        '
        'LeadCheckResistance
        '
        Me.LeadCheckResistance.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.LeadCheckResistance.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LeadCheckResistance, "LeadCheckResistance")
        Me.LeadCheckResistance.Name = "LeadCheckResistance"
        '
        'LeadCheckResistanceLabel
        '
        resources.ApplyResources(Me.LeadCheckResistanceLabel, "LeadCheckResistanceLabel")
        Me.LeadCheckResistanceLabel.Name = "LeadCheckResistanceLabel"
        '
        'chkTestAndContinue
        '
        resources.ApplyResources(Me.chkTestAndContinue, "chkTestAndContinue")
        Me.chkTestAndContinue.Name = "chkTestAndContinue"
        '
        'lblTestProgress
        '
        Me.lblTestProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblTestProgress, "lblTestProgress")
        Me.lblTestProgress.Name = "lblTestProgress"
        '
        'ButtonExit
        '
        resources.ApplyResources(Me.ButtonExit, "ButtonExit")
        Me.ButtonExit.Name = "ButtonExit"
        '
        'ButtonPause
        '
        resources.ApplyResources(Me.ButtonPause, "ButtonPause")
        Me.ButtonPause.Name = "ButtonPause"
        '
        'ButtonNewSpan
        '
        resources.ApplyResources(Me.ButtonNewSpan, "ButtonNewSpan")
        Me.ButtonNewSpan.Name = "ButtonNewSpan"
        '
        'ButtonTest
        '
        resources.ApplyResources(Me.ButtonTest, "ButtonTest")
        Me.ButtonTest.Name = "ButtonTest"
        '
        'ButtonPractice
        '
        resources.ApplyResources(Me.ButtonPractice, "ButtonPractice")
        Me.ButtonPractice.Name = "ButtonPractice"
        '
        'txtValSpan
        '
        resources.ApplyResources(Me.txtValSpan, "txtValSpan")
        Me.txtValSpan.Name = "txtValSpan"
        '
        'txtValSpanLabel
        '
        resources.ApplyResources(Me.txtValSpanLabel, "txtValSpanLabel")
        Me.txtValSpanLabel.Name = "txtValSpanLabel"
        '
        'lblValSpan
        '
        Me.lblValSpan.BackColor = System.Drawing.SystemColors.Control
        Me.lblValSpan.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValSpan, "lblValSpan")
        Me.lblValSpan.Name = "lblValSpan"
        '
        'PanelMain
        '
        Me.PanelMain.Controls.Add(Me.PanelChart)
        Me.PanelMain.Controls.Add(Me.PanelDataGrid)
        resources.ApplyResources(Me.PanelMain, "PanelMain")
        Me.PanelMain.Name = "PanelMain"
        '
        'PanelChart
        '
        Me.PanelChart.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelChart.Controls.Add(Me.Chart)
        Me.PanelChart.Controls.Add(Me.PanelChartSelections)
        resources.ApplyResources(Me.PanelChart, "PanelChart")
        Me.PanelChart.Name = "PanelChart"
        '
        'Chart
        '
        Me.Chart.AccessibleRole = System.Windows.Forms.AccessibleRole.StaticText
        resources.ApplyResources(Me.Chart, "Chart")
        Me.Chart.Name = "Chart"
        Me.Chart.PropBag = resources.GetString("Chart.PropBag")
        '
        'PanelChartSelections
        '
        Me.PanelChartSelections.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChartSelections.Controls.Add(Me.GraphSlider)
        Me.PanelChartSelections.Controls.Add(Me.cboScale)
        resources.ApplyResources(Me.PanelChartSelections, "PanelChartSelections")
        Me.PanelChartSelections.Name = "PanelChartSelections"
        '
        'GraphSlider
        '
        resources.ApplyResources(Me.GraphSlider, "GraphSlider")
        Me.GraphSlider.Name = "GraphSlider"
        '
        'cboScale
        '
        resources.ApplyResources(Me.cboScale, "cboScale")
        Me.cboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScale.Name = "cboScale"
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
        Me.DataGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.DataGrid.Name = "DataGrid"
        Me.DataGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.DataGrid_Sheet1})
        Me.DataGrid.SetViewportTopRow(0, 0, 2)
        Me.DataGrid.SetActiveViewport(0, -1, 0)
        '
        'DataGrid_Sheet1
        '
        Me.DataGrid_Sheet1.Reset()
        Me.DataGrid_Sheet1.SheetName = "Sheet1"
        Me.DataGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.DataGrid_Sheet1.ColumnCount = 2
        Me.DataGrid_Sheet1.RowCount = 25
        Me.DataGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin2", System.Drawing.SystemColors.Control, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Gray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.DataGrid_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Cells.Get(0, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(0, 0).Value = "Bar Num"
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.DataGrid_Sheet1.Cells.Get(0, 1).CellType = TextCellType1
        Me.DataGrid_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Cells.Get(0, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(0, 1).Value = "Ohms"
        Me.DataGrid_Sheet1.Cells.Get(1, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(1, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(2, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(2, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(3, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(3, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(4, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(4, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(5, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(5, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(6, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(6, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(7, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(7, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(8, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(8, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(9, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(9, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(10, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(10, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(11, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(11, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(12, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(12, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(13, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(13, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(14, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(14, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(15, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(15, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(16, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(16, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(17, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(17, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(18, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(18, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(19, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(19, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(20, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(20, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(21, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(21, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(22, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(22, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(23, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(23, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(24, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(24, 1).Locked = True
        Me.DataGrid_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.DataGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.DataGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.DataGrid_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.DataGrid_Sheet1.Columns.Get(0).CellType = TextCellType2
        Me.DataGrid_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(0).Width = 144.0!
        TextCellType3.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        Me.DataGrid_Sheet1.Columns.Get(1).CellType = TextCellType3
        Me.DataGrid_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(1).Width = 123.0!
        Me.DataGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.FrozenRowCount = 2
        Me.DataGrid_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.DataGrid_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.DataGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.DataGrid_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.DataGrid_Sheet1.RowHeader.Visible = False
        Me.DataGrid_Sheet1.Rows.Default.Height = 16.0!
        Me.DataGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelRight
        '
        resources.ApplyResources(Me.PanelRight, "PanelRight")
        Me.PanelRight.BackColor = System.Drawing.Color.White
        Me.PanelRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelRight.Controls.Add(Me.PanelNamePlate)
        Me.PanelRight.Name = "PanelRight"
        '
        'PanelNamePlate
        '
        resources.ApplyResources(Me.PanelNamePlate, "PanelNamePlate")
        Me.PanelNamePlate.Name = "PanelNamePlate"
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
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.ConditionCodeControl1)
        Me.PanelTop.Controls.Add(Me.lblValMotSect)
        Me.PanelTop.Controls.Add(Me.lblMotSect)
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
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'BarToBarTestMSeries
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelRight)
        Me.Name = "BarToBarTestMSeries"
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottom.PerformLayout()
        Me.PanelMain.ResumeLayout(False)
        Me.PanelChart.ResumeLayout(False)
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChartSelections.ResumeLayout(False)
        Me.PanelDataGrid.ResumeLayout(False)
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelRight.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
