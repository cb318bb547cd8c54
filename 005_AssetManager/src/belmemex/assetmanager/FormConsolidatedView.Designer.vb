Namespace belmemex.assetmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConsolidatedView
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormConsolidatedView))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.fpList = New FarPoint.Win.Spread.FpSpread()
        Me.fpList_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.RowContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveAssetFromSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnUpdateSelection = New System.Windows.Forms.Button()
        Me.btnRemoveFromSelection = New System.Windows.Forms.Button()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.btnAddSelection = New System.Windows.Forms.Button()
        Me.btnModelColor = New System.Windows.Forms.Button()
        Me.btnAssetColor = New System.Windows.Forms.Button()
        CType(Me.fpList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpList_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RowContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'fpList
        '
        resources.ApplyResources(Me.fpList, "fpList")
        Me.fpList.AllowDrop = True
        Me.fpList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fpList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fpList.ButtonDrawMode = CType(4, FarPoint.Win.Spread.ButtonDrawModes)
        Me.fpList.HorizontalScrollBarHeight = 15
        Me.fpList.HorizontalScrollBarPolicy = CType(0, FarPoint.Win.Spread.ScrollBarPolicy)
        Me.fpList.Name = "fpList"
        Me.fpList.SelectionBlockOptions = CType(2, FarPoint.Win.Spread.SelectionBlockOptions)
        Me.fpList.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpList_Sheet1})
        Me.fpList.TextTipPolicy = CType(1, FarPoint.Win.Spread.TextTipPolicy)
        Me.fpList.VerticalScrollBarPolicy = CType(0, FarPoint.Win.Spread.ScrollBarPolicy)
        '
        'fpList_Sheet1
        '
        Me.fpList_Sheet1.Reset()
        Me.fpList_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.fpList_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpList_Sheet1.ColumnCount = 0
        Me.fpList_Sheet1.RowCount = 0
        Me.fpList_Sheet1.ActiveColumnIndex = -1
        Me.fpList_Sheet1.ActiveRowIndex = -1
        Me.fpList_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("WatchList1", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.None, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.Empty, False, False, False, False, False, True, False, True, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.fpList_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.fpList_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.fpList_Sheet1.ColumnHeader.Rows.Get(0).Height = 15.0!
        Me.fpList_Sheet1.DataAutoCellTypes = False
        Me.fpList_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.fpList_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.fpList_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.fpList_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fpList_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.fpList_Sheet1.FilterBar.DefaultStyle.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        Me.fpList_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.fpList_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fpList_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.fpList_Sheet1.FilterBarHeaderStyle.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        Me.fpList_Sheet1.OperationMode = CType(5, FarPoint.Win.Spread.OperationMode)
        Me.fpList_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.fpList_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.fpList_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpList_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.fpList_Sheet1.Rows.Default.Height = 14.0!
        Me.fpList_Sheet1.SelectionPolicy = CType(2, FarPoint.Win.Spread.Model.SelectionPolicy)
        Me.fpList_Sheet1.SelectionUnit = CType(1, FarPoint.Win.Spread.Model.SelectionUnit)
        Me.fpList_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'RowContextMenuStrip
        '
        Me.RowContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveAssetFromSelectionToolStripMenuItem})
        Me.RowContextMenuStrip.Name = "RowContextMenuStrip"
        resources.ApplyResources(Me.RowContextMenuStrip, "RowContextMenuStrip")
        '
        'RemoveAssetFromSelectionToolStripMenuItem
        '
        Me.RemoveAssetFromSelectionToolStripMenuItem.Name = "RemoveAssetFromSelectionToolStripMenuItem"
        resources.ApplyResources(Me.RemoveAssetFromSelectionToolStripMenuItem, "RemoveAssetFromSelectionToolStripMenuItem")
        '
        'btnUpdateSelection
        '
        resources.ApplyResources(Me.btnUpdateSelection, "btnUpdateSelection")
        Me.btnUpdateSelection.Name = "btnUpdateSelection"
        Me.btnUpdateSelection.UseVisualStyleBackColor = True
        '
        'btnRemoveFromSelection
        '
        resources.ApplyResources(Me.btnRemoveFromSelection, "btnRemoveFromSelection")
        Me.btnRemoveFromSelection.ImageList = Me.ImageList
        Me.btnRemoveFromSelection.Name = "btnRemoveFromSelection"
        Me.btnRemoveFromSelection.UseVisualStyleBackColor = True
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "add_48.png")
        Me.ImageList.Images.SetKeyName(1, "cancel_48.png")
        '
        'btnAddSelection
        '
        resources.ApplyResources(Me.btnAddSelection, "btnAddSelection")
        Me.btnAddSelection.ImageList = Me.ImageList
        Me.btnAddSelection.Name = "btnAddSelection"
        Me.btnAddSelection.UseVisualStyleBackColor = True
        '
        'btnModelColor
        '
        resources.ApplyResources(Me.btnModelColor, "btnModelColor")
        Me.btnModelColor.Name = "btnModelColor"
        Me.btnModelColor.UseVisualStyleBackColor = True
        '
        'btnAssetColor
        '
        resources.ApplyResources(Me.btnAssetColor, "btnAssetColor")
        Me.btnAssetColor.Name = "btnAssetColor"
        Me.btnAssetColor.UseVisualStyleBackColor = True
        '
        'FormConsolidatedView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.fpList)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnModelColor)
        Me.Controls.Add(Me.btnAssetColor)
        Me.Controls.Add(Me.btnAddSelection)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRemoveFromSelection)
        Me.Controls.Add(Me.btnUpdateSelection)
        Me.Name = "FormConsolidatedView"
        CType(Me.fpList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpList_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RowContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Public WithEvents fpList As FarPoint.Win.Spread.FpSpread
    Public WithEvents fpList_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnUpdateSelection As System.Windows.Forms.Button
    Friend WithEvents RowContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveAssetFromSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnRemoveFromSelection As System.Windows.Forms.Button
    Friend WithEvents btnAddSelection As System.Windows.Forms.Button
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents btnModelColor As Button
    Friend WithEvents btnAssetColor As Button
End Class
End Namespace
