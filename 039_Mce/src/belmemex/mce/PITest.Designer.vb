Namespace belmemex.mce
Partial Class PITest
    Inherits Global.belmemex.util.BelmemexForm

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

    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ButtonTest As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblEUVoltage As System.Windows.Forms.Label
    Friend WithEvents lblValMotSect As System.Windows.Forms.Label
    Friend WithEvents lblVoltage As System.Windows.Forms.Label
    Friend WithEvents lblMotSect As System.Windows.Forms.Label
    Friend WithEvents Chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents DataGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridData_oldSheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents cboTestLength As System.Windows.Forms.ComboBox
    Friend WithEvents lblSeconds As System.Windows.Forms.Label
    Friend WithEvents tmrTestTime As System.Windows.Forms.Timer
    Friend WithEvents lblAveragedDataPi As System.Windows.Forms.Label
    Friend WithEvents lblAveragedDataDA As System.Windows.Forms.Label
    Friend WithEvents lblIndex As System.Windows.Forms.Label
    Friend WithEvents lblRatio As System.Windows.Forms.Label
    Friend WithEvents DataGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblTestProgress As System.Windows.Forms.Label
    Friend WithEvents lblLengthTest As System.Windows.Forms.Label
    Friend WithEvents lblTestLength As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents PanelNP As System.Windows.Forms.Panel
    Friend WithEvents PanelGraph As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PITest))
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.ButtonTest = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.lblTestProgress = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Chart = New C1.Win.C1Chart.C1Chart
        Me.DataGrid = New FarPoint.Win.Spread.FpSpread
        Me.DataGrid_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ConditionCodeControl1 = New Global.belmemex.util.healthLevelControl
        Me.lblRawDataPI = New System.Windows.Forms.Label
        Me.lblRawDataDA = New System.Windows.Forms.Label
        Me.RawData = New System.Windows.Forms.CheckBox
        Me.cbVoltage = New System.Windows.Forms.ComboBox
        Me.AveragedData = New System.Windows.Forms.CheckBox
        Me.lblTestLength = New System.Windows.Forms.Label
        Me.lblAveragedDataPi = New System.Windows.Forms.Label
        Me.lblAveragedDataDA = New System.Windows.Forms.Label
        Me.lblIndex = New System.Windows.Forms.Label
        Me.lblRatio = New System.Windows.Forms.Label
        Me.lblSeconds = New System.Windows.Forms.Label
        Me.cboTestLength = New System.Windows.Forms.ComboBox
        Me.lblEUVoltage = New System.Windows.Forms.Label
        Me.lblValMotSect = New System.Windows.Forms.Label
        Me.lblVoltage = New System.Windows.Forms.Label
        Me.lblMotSect = New System.Windows.Forms.Label
        Me.lblLengthTest = New System.Windows.Forms.Label
        Me.gridData_oldSheet1 = New FarPoint.Win.Spread.SheetView
        Me.tmrTestTime = New System.Windows.Forms.Timer(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.PanelNP = New System.Windows.Forms.Panel
        Me.PanelGraph = New System.Windows.Forms.Panel
        Me.Panel2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.gridData_oldSheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelGraph.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.FlowLayoutPanel1)
        Me.Panel2.Controls.Add(Me.lblTestProgress)
        Me.Panel2.Controls.Add(Me.ProgressBar1)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.ButtonTest)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnExit)
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        '
        'ButtonTest
        '
        resources.ApplyResources(Me.ButtonTest, "ButtonTest")
        Me.ButtonTest.Name = "ButtonTest"
        '
        'btnExit
        '
        resources.ApplyResources(Me.btnExit, "btnExit")
        Me.btnExit.Name = "btnExit"
        Me.btnExit.UseVisualStyleBackColor = True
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
        Me.DataGrid.ScrollBarTrackPolicy = FarPoint.Win.Spread.ScrollBarTrackPolicy.Vertical
        Me.DataGrid.ScrollTipPolicy = FarPoint.Win.Spread.ScrollTipPolicy.Vertical
        Me.DataGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.DataGrid_Sheet1})
        '
        'DataGrid_Sheet1
        '
        Me.DataGrid_Sheet1.Reset()
        Me.DataGrid_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.DataGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.DataGrid_Sheet1.ColumnCount = 2
        Me.DataGrid_Sheet1.RowCount = 20
        Me.DataGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin2", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Gray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.DataGrid_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Cells.Get(0, 0).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(0, 0).Value = "Seconds"
        Me.DataGrid_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Cells.Get(0, 1).Locked = True
        Me.DataGrid_Sheet1.Cells.Get(0, 1).Value = "Mohms"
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
        CType(Me.DataGrid_Sheet1.ColumnFooter.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        CType(Me.DataGrid_Sheet1.ColumnFooter.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        CType(Me.DataGrid_Sheet1.ColumnHeader.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        CType(Me.DataGrid_Sheet1.ColumnHeader.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Off
        TextCellType1.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.DataGrid_Sheet1.Columns.Get(0).CellType = TextCellType1
        Me.DataGrid_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(0).Locked = True
        Me.DataGrid_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(0).Width = 79.0!
        TextCellType2.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.None
        Me.DataGrid_Sheet1.Columns.Get(1).CellType = TextCellType2
        Me.DataGrid_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGrid_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(1).Locked = True
        Me.DataGrid_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.Columns.Get(1).Width = 100.0!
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
        CType(Me.DataGrid_Sheet1.RowHeader.Columns.Default, FarPoint.Win.Spread.Column).Resizable = False
        CType(Me.DataGrid_Sheet1.RowHeader.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        CType(Me.DataGrid_Sheet1.RowHeader.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.RowHeader.Visible = False
        CType(Me.DataGrid_Sheet1.Rows.Default, FarPoint.Win.Spread.Row).Height = 16.0!
        Me.DataGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ConditionCodeControl1)
        Me.Panel1.Controls.Add(Me.lblRawDataPI)
        Me.Panel1.Controls.Add(Me.lblRawDataDA)
        Me.Panel1.Controls.Add(Me.RawData)
        Me.Panel1.Controls.Add(Me.cbVoltage)
        Me.Panel1.Controls.Add(Me.AveragedData)
        Me.Panel1.Controls.Add(Me.lblTestLength)
        Me.Panel1.Controls.Add(Me.lblAveragedDataPi)
        Me.Panel1.Controls.Add(Me.lblAveragedDataDA)
        Me.Panel1.Controls.Add(Me.lblIndex)
        Me.Panel1.Controls.Add(Me.lblRatio)
        Me.Panel1.Controls.Add(Me.lblSeconds)
        Me.Panel1.Controls.Add(Me.cboTestLength)
        Me.Panel1.Controls.Add(Me.lblEUVoltage)
        Me.Panel1.Controls.Add(Me.lblValMotSect)
        Me.Panel1.Controls.Add(Me.lblVoltage)
        Me.Panel1.Controls.Add(Me.lblMotSect)
        Me.Panel1.Controls.Add(Me.lblLengthTest)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'ConditionCodeControl1
        '
        Me.ConditionCodeControl1.AssetDS = Nothing
        resources.ApplyResources(Me.ConditionCodeControl1, "ConditionCodeControl1")
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.References = Nothing
        Me.ConditionCodeControl1.SelectedAsset = Nothing
        Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
        Me.ConditionCodeControl1.HealthName = Nothing
        Me.ConditionCodeControl1.HealthLevelID = 0
        '
        'lblRawDataPI
        '
        Me.lblRawDataPI.BackColor = System.Drawing.SystemColors.Control
        Me.lblRawDataPI.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblRawDataPI, "lblRawDataPI")
        Me.lblRawDataPI.Name = "lblRawDataPI"
        '
        'lblRawDataDA
        '
        Me.lblRawDataDA.BackColor = System.Drawing.SystemColors.Control
        Me.lblRawDataDA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblRawDataDA, "lblRawDataDA")
        Me.lblRawDataDA.Name = "lblRawDataDA"
        '
        'RawData
        '
        resources.ApplyResources(Me.RawData, "RawData")
        Me.RawData.Name = "RawData"
        Me.RawData.UseVisualStyleBackColor = True
        '
        'cbVoltage
        '
        Me.cbVoltage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVoltage.FormattingEnabled = True
        resources.ApplyResources(Me.cbVoltage, "cbVoltage")
        Me.cbVoltage.Name = "cbVoltage"
        '
        'AveragedData
        '
        resources.ApplyResources(Me.AveragedData, "AveragedData")
        Me.AveragedData.Name = "AveragedData"
        Me.AveragedData.UseVisualStyleBackColor = True
        '
        'lblTestLength
        '
        Me.lblTestLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblTestLength, "lblTestLength")
        Me.lblTestLength.Name = "lblTestLength"
        '
        'lblAveragedDataPi
        '
        Me.lblAveragedDataPi.BackColor = System.Drawing.SystemColors.Control
        Me.lblAveragedDataPi.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblAveragedDataPi, "lblAveragedDataPi")
        Me.lblAveragedDataPi.Name = "lblAveragedDataPi"
        '
        'lblAveragedDataDA
        '
        Me.lblAveragedDataDA.BackColor = System.Drawing.SystemColors.Control
        Me.lblAveragedDataDA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblAveragedDataDA, "lblAveragedDataDA")
        Me.lblAveragedDataDA.Name = "lblAveragedDataDA"
        '
        'lblIndex
        '
        resources.ApplyResources(Me.lblIndex, "lblIndex")
        Me.lblIndex.Name = "lblIndex"
        '
        'lblRatio
        '
        resources.ApplyResources(Me.lblRatio, "lblRatio")
        Me.lblRatio.Name = "lblRatio"
        '
        'lblSeconds
        '
        resources.ApplyResources(Me.lblSeconds, "lblSeconds")
        Me.lblSeconds.Name = "lblSeconds"
        '
        'cboTestLength
        '
        Me.cboTestLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTestLength.Items.AddRange(New Object() {resources.GetString("cboTestLength.Items"), resources.GetString("cboTestLength.Items1")})
        resources.ApplyResources(Me.cboTestLength, "cboTestLength")
        Me.cboTestLength.Name = "cboTestLength"
        '
        'lblEUVoltage
        '
        resources.ApplyResources(Me.lblEUVoltage, "lblEUVoltage")
        Me.lblEUVoltage.Name = "lblEUVoltage"
        '
        'lblValMotSect
        '
        Me.lblValMotSect.BackColor = System.Drawing.SystemColors.Control
        Me.lblValMotSect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValMotSect, "lblValMotSect")
        Me.lblValMotSect.Name = "lblValMotSect"
        '
        'lblVoltage
        '
        resources.ApplyResources(Me.lblVoltage, "lblVoltage")
        Me.lblVoltage.Name = "lblVoltage"
        '
        'lblMotSect
        '
        resources.ApplyResources(Me.lblMotSect, "lblMotSect")
        Me.lblMotSect.Name = "lblMotSect"
        '
        'lblLengthTest
        '
        resources.ApplyResources(Me.lblLengthTest, "lblLengthTest")
        Me.lblLengthTest.Name = "lblLengthTest"
        '
        'gridData_oldSheet1
        '
        Me.gridData_oldSheet1.Reset()
        Me.gridData_oldSheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.gridData_oldSheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.gridData_oldSheet1.ColumnCount = 2
        Me.gridData_oldSheet1.RowCount = 2
        Me.gridData_oldSheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CleanSkin", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.White, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        Me.gridData_oldSheet1.Models = CType(resources.GetObject("gridData_oldSheet1.Models"), FarPoint.Win.Spread.SheetView.DocumentModels)
        Me.gridData_oldSheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.gridData_oldSheet1.RowHeader.Visible = False
        '
        'tmrTestTime
        '
        Me.tmrTestTime.Interval = 5000
        '
        'PanelNP
        '
        Me.PanelNP.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.PanelNP, "PanelNP")
        Me.PanelNP.Name = "PanelNP"
        '
        'PanelGraph
        '
        Me.PanelGraph.Controls.Add(Me.Chart)
        resources.ApplyResources(Me.PanelGraph, "PanelGraph")
        Me.PanelGraph.Name = "PanelGraph"
        '
        'PITest
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelGraph)
        Me.Controls.Add(Me.PanelNP)
        Me.Controls.Add(Me.DataGrid)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Menu = Me.MainMenu1
        Me.Name = "PITest"
        Me.Panel2.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.gridData_oldSheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelGraph.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cbVoltage As System.Windows.Forms.ComboBox
    Friend WithEvents lblRawDataPI As System.Windows.Forms.Label
    Friend WithEvents lblRawDataDA As System.Windows.Forms.Label
    Friend WithEvents RawData As System.Windows.Forms.CheckBox
    Friend WithEvents AveragedData As System.Windows.Forms.CheckBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents ConditionCodeControl1 As Global.belmemex.util.healthLevelControl

End Class
End Namespace
