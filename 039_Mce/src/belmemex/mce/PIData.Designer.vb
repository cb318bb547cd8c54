Namespace belmemex.mce
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PIData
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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DataGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents DataSet1 As System.Data.DataSet
    Friend WithEvents DataTable1 As System.Data.DataTable
    Friend WithEvents lblValMotSect As System.Windows.Forms.Label
    Friend WithEvents lblIndex As System.Windows.Forms.Label
    Friend WithEvents lblRatio As System.Windows.Forms.Label
    Friend WithEvents lblMotSect As System.Windows.Forms.Label
    Friend WithEvents lblRawDataPI As System.Windows.Forms.Label
    Friend WithEvents lblRawDataDA As System.Windows.Forms.Label
    Friend WithEvents lblValVoltage As System.Windows.Forms.Label
    Friend WithEvents lblVoltage As System.Windows.Forms.Label
    Friend WithEvents lblEUVoltage As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents DataGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents GraphSlider As System.Windows.Forms.HScrollBar
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PIData))
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ConditionCodeControl1 = New Global.belmemex.util.healthLevelControl
        Me.RawDataCheckBox = New System.Windows.Forms.CheckBox
        Me.lblEUVoltage = New System.Windows.Forms.Label
        Me.AveragedDataCheckBox = New System.Windows.Forms.CheckBox
        Me.lblAveragedDataPi = New System.Windows.Forms.Label
        Me.lblRawDataPI = New System.Windows.Forms.Label
        Me.lblAveragedDataDA = New System.Windows.Forms.Label
        Me.lblRawDataDA = New System.Windows.Forms.Label
        Me.lblValVoltage = New System.Windows.Forms.Label
        Me.lblValMotSect = New System.Windows.Forms.Label
        Me.lblVoltage = New System.Windows.Forms.Label
        Me.lblMotSect = New System.Windows.Forms.Label
        Me.lblIndex = New System.Windows.Forms.Label
        Me.lblRatio = New System.Windows.Forms.Label
        Me.GraphSlider = New System.Windows.Forms.HScrollBar
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.DataGrid = New FarPoint.Win.Spread.FpSpread
        Me.DataGrid_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.DataSet1 = New System.Data.DataSet
        Me.DataTable1 = New System.Data.DataTable
        Me.PanelNamePlate = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Chart = New C1.Win.C1Chart.C1Chart
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.cboScale = New System.Windows.Forms.ComboBox
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ConditionCodeControl1)
        Me.Panel1.Controls.Add(Me.RawDataCheckBox)
        Me.Panel1.Controls.Add(Me.lblEUVoltage)
        Me.Panel1.Controls.Add(Me.AveragedDataCheckBox)
        Me.Panel1.Controls.Add(Me.lblAveragedDataPi)
        Me.Panel1.Controls.Add(Me.lblRawDataPI)
        Me.Panel1.Controls.Add(Me.lblAveragedDataDA)
        Me.Panel1.Controls.Add(Me.lblRawDataDA)
        Me.Panel1.Controls.Add(Me.lblValVoltage)
        Me.Panel1.Controls.Add(Me.lblValMotSect)
        Me.Panel1.Controls.Add(Me.lblVoltage)
        Me.Panel1.Controls.Add(Me.lblMotSect)
        Me.Panel1.Controls.Add(Me.lblIndex)
        Me.Panel1.Controls.Add(Me.lblRatio)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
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
        'RawDataCheckBox
        '
        resources.ApplyResources(Me.RawDataCheckBox, "RawDataCheckBox")
        Me.RawDataCheckBox.Name = "RawDataCheckBox"
        Me.RawDataCheckBox.UseVisualStyleBackColor = True
        '
        'lblEUVoltage
        '
        resources.ApplyResources(Me.lblEUVoltage, "lblEUVoltage")
        Me.lblEUVoltage.Name = "lblEUVoltage"
        '
        'AveragedDataCheckBox
        '
        resources.ApplyResources(Me.AveragedDataCheckBox, "AveragedDataCheckBox")
        Me.AveragedDataCheckBox.Checked = True
        Me.AveragedDataCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AveragedDataCheckBox.Name = "AveragedDataCheckBox"
        Me.AveragedDataCheckBox.UseVisualStyleBackColor = True
        '
        'lblAveragedDataPi
        '
        Me.lblAveragedDataPi.BackColor = System.Drawing.SystemColors.Control
        Me.lblAveragedDataPi.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblAveragedDataPi, "lblAveragedDataPi")
        Me.lblAveragedDataPi.Name = "lblAveragedDataPi"
        '
        'lblRawDataPI
        '
        Me.lblRawDataPI.BackColor = System.Drawing.SystemColors.Control
        Me.lblRawDataPI.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblRawDataPI, "lblRawDataPI")
        Me.lblRawDataPI.Name = "lblRawDataPI"
        '
        'lblAveragedDataDA
        '
        Me.lblAveragedDataDA.BackColor = System.Drawing.SystemColors.Control
        Me.lblAveragedDataDA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblAveragedDataDA, "lblAveragedDataDA")
        Me.lblAveragedDataDA.Name = "lblAveragedDataDA"
        '
        'lblRawDataDA
        '
        Me.lblRawDataDA.BackColor = System.Drawing.SystemColors.Control
        Me.lblRawDataDA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblRawDataDA, "lblRawDataDA")
        Me.lblRawDataDA.Name = "lblRawDataDA"
        '
        'lblValVoltage
        '
        Me.lblValVoltage.BackColor = System.Drawing.SystemColors.Control
        Me.lblValVoltage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValVoltage, "lblValVoltage")
        Me.lblValVoltage.Name = "lblValVoltage"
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
        'GraphSlider
        '
        resources.ApplyResources(Me.GraphSlider, "GraphSlider")
        Me.GraphSlider.Name = "GraphSlider"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.DataGrid)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'DataGrid
        '
        resources.ApplyResources(Me.DataGrid, "DataGrid")
        Me.DataGrid.ColumnSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.DataGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Always
        Me.DataGrid.Name = "DataGrid"
        Me.DataGrid.RowSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.DataGrid.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Columns
        Me.DataGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.DataGrid_Sheet1})
        Me.DataGrid.TabStripPolicy = FarPoint.Win.Spread.TabStripPolicy.Never
        Me.DataGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'DataGrid_Sheet1
        '
        Me.DataGrid_Sheet1.Reset()
        Me.DataGrid_Sheet1.SheetName = "Sheet1"
        Me.DataGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        Me.DataGrid_Sheet1.ColumnCount = 2
        Me.DataGrid_Sheet1.ColumnHeader.RowCount = 0
        Me.DataGrid_Sheet1.RowCount = 0
        Me.DataGrid_Sheet1.RowHeader.ColumnCount = 0
        Me.DataGrid_Sheet1.ActiveColumnIndex = -1
        Me.DataGrid_Sheet1.ActiveRowIndex = -1
        Me.DataGrid_Sheet1.ColumnFooter.Columns.Default.Width = 50.0!
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.DataGrid_Sheet1.Columns.Default.Width = 50.0!
        TextCellType1.AcceptsArrowKeys = CType(1, FarPoint.Win.SuperEdit.AcceptsArrowKeys)
        Me.DataGrid_Sheet1.Columns.Get(0).CellType = TextCellType1
        Me.DataGrid_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.DataGrid_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.DataGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.DataGrid_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.DataGrid_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.DataGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        '
        'DataSet1
        '
        Me.DataSet1.DataSetName = "NewDataSet"
        Me.DataSet1.Locale = New System.Globalization.CultureInfo("en-US")
        Me.DataSet1.Tables.AddRange(New System.Data.DataTable() {Me.DataTable1})
        '
        'DataTable1
        '
        Me.DataTable1.TableName = "Table1"
        '
        'PanelNamePlate
        '
        Me.PanelNamePlate.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.PanelNamePlate, "PanelNamePlate")
        Me.PanelNamePlate.Name = "PanelNamePlate"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Chart)
        Me.Panel3.Controls.Add(Me.Panel5)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'Chart
        '
        Me.Chart.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.Chart, "Chart")
        Me.Chart.Name = "Chart"
        Me.Chart.PropBag = resources.GetString("Chart.PropBag")
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.GraphSlider)
        Me.Panel5.Controls.Add(Me.cboScale)
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Name = "Panel5"
        '
        'cboScale
        '
        resources.ApplyResources(Me.cboScale, "cboScale")
        Me.cboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScale.Name = "cboScale"
        '
        'PIData
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.PanelNamePlate)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "PIData"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents RawDataCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AveragedDataCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents lblAveragedDataPi As System.Windows.Forms.Label
    Friend WithEvents lblAveragedDataDA As System.Windows.Forms.Label
    Friend WithEvents ConditionCodeControl1 As Global.belmemex.util.healthLevelControl
End Class
End Namespace
