Namespace belmemex.mce
Partial Class BarToBarData
    Inherits Global.belmemex.util.BelmemexForm

    Friend WithEvents ConditionCodeControl1 As Global.belmemex.util.healthLevelControl

    Public Sub New(ByRef referenceObject As ReferenceObjects)
        MyBase.New(referenceObject)

        'This call is required by the designer.
        InitializeComponent()

    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PanelMiddle As System.Windows.Forms.Panel
    Friend WithEvents PanelDataGrid As System.Windows.Forms.Panel
    Friend WithEvents DataGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents lblValSpan As System.Windows.Forms.Label
    Friend WithEvents lblSpan As System.Windows.Forms.Label
    Friend WithEvents lblValMotSect As System.Windows.Forms.Label
    Friend WithEvents lblMotSect As System.Windows.Forms.Label
    Friend WithEvents DataGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents PanelGraph2 As System.Windows.Forms.Panel
    Friend WithEvents Chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents GraphSlider As System.Windows.Forms.HScrollBar
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BarToBarData))
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Me.PanelMiddle = New System.Windows.Forms.Panel()
        Me.PanelGraph2 = New System.Windows.Forms.Panel()
        Me.Chart = New C1.Win.C1Chart.C1Chart()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.GraphSlider = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
        Me.PanelDataGrid = New System.Windows.Forms.Panel()
        Me.DataGrid = New FarPoint.Win.Spread.FpSpread()
        Me.DataGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelNamePlate = New System.Windows.Forms.Panel()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.ConditionCodeControl1 = New Global.belmemex.util.healthLevelControl()
        Me.lblValSpan = New System.Windows.Forms.Label()
        Me.lblSpan = New System.Windows.Forms.Label()
        Me.lblValMotSect = New System.Windows.Forms.Label()
        Me.lblMotSect = New System.Windows.Forms.Label()
        Me.PanelMiddle.SuspendLayout()
        Me.PanelGraph2.SuspendLayout()
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.PanelDataGrid.SuspendLayout()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelMiddle
        '
        Me.PanelMiddle.Controls.Add(Me.PanelGraph2)
        Me.PanelMiddle.Controls.Add(Me.PanelDataGrid)
        Me.PanelMiddle.Controls.Add(Me.PanelNamePlate)
        resources.ApplyResources(Me.PanelMiddle, "PanelMiddle")
        Me.PanelMiddle.Name = "PanelMiddle"
        '
        'PanelGraph2
        '
        Me.PanelGraph2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelGraph2.Controls.Add(Me.Chart)
        Me.PanelGraph2.Controls.Add(Me.Panel5)
        resources.ApplyResources(Me.PanelGraph2, "PanelGraph2")
        Me.PanelGraph2.Name = "PanelGraph2"
        '
        'Chart
        '
        Me.Chart.AccessibleRole = System.Windows.Forms.AccessibleRole.StaticText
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
        Me.DataGrid.BackColor = System.Drawing.Color.White
        Me.DataGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.DataGrid.Name = "DataGrid"
        Me.DataGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.DataGrid_Sheet1})
        '
        'DataGrid_Sheet1
        '
        Me.DataGrid_Sheet1.Reset()
        Me.DataGrid_Sheet1.SheetName = "Sheet1"
        Me.DataGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.DataGrid_Sheet1.ColumnCount = 2
        Me.DataGrid_Sheet1.RowCount = 25
        Me.DataGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin2", System.Drawing.SystemColors.Control, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Gray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, False, False, False, CType(Nothing, String), CType(Nothing, String), CType(Nothing, String), CType(Nothing, String), CType(Nothing, String))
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
        Me.DataGrid_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.DataGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.DataGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.DataGrid_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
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
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(211, 220, 233)
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.DataGrid_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(228, 236, 247)
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.DataGrid_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.DataGrid_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.DataGrid_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.DataGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DataGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.DataGrid_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.DataGrid_Sheet1.RowHeader.Visible = False
        Me.DataGrid_Sheet1.Rows.Default.Height = 16.0!
        Me.DataGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelNamePlate
        '
        Me.PanelNamePlate.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.PanelNamePlate, "PanelNamePlate")
        Me.PanelNamePlate.Name = "PanelNamePlate"
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.ConditionCodeControl1)
        Me.PanelTop.Controls.Add(Me.lblValSpan)
        Me.PanelTop.Controls.Add(Me.lblSpan)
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
        'lblValSpan
        '
        Me.lblValSpan.BackColor = System.Drawing.SystemColors.Control
        Me.lblValSpan.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValSpan, "lblValSpan")
        Me.lblValSpan.Name = "lblValSpan"
        '
        'lblSpan
        '
        resources.ApplyResources(Me.lblSpan, "lblSpan")
        Me.lblSpan.Name = "lblSpan"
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
        'BarToBarData
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelMiddle)
        Me.Controls.Add(Me.PanelTop)
        Me.Name = "BarToBarData"
        Me.PanelMiddle.ResumeLayout(False)
        Me.PanelGraph2.ResumeLayout(False)
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.PanelDataGrid.ResumeLayout(False)
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
