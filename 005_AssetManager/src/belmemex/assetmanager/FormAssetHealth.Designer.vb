Namespace belmemex.assetmanager
Partial Class FormAssetHealth
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents sheetContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents btnEAMDeleteTest As System.Windows.Forms.Button
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents fpsAssetCondition As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpsAssetCondition_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents PanelAll As System.Windows.Forms.Panel
    Friend WithEvents PanelTopB As System.Windows.Forms.Panel
    Friend WithEvents PanelMainSpread As System.Windows.Forms.Panel
    Friend WithEvents PanelTopA As System.Windows.Forms.Panel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents ButtonSelectAll As System.Windows.Forms.Button
    Friend WithEvents ButtonDragSelectedItems As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAssetHealth))
        Me.PanelAll = New System.Windows.Forms.Panel()
        Me.PanelMainSpread = New System.Windows.Forms.Panel()
        Me.fpsAssetCondition = New FarPoint.Win.Spread.FpSpread()
        Me.fpsAssetCondition_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ButtonDragSelectedItems = New System.Windows.Forms.Button()
        Me.ButtonSelectAll = New System.Windows.Forms.Button()
        Me.PanelTopB = New System.Windows.Forms.Panel()
        Me.PanelTopA = New System.Windows.Forms.Panel()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.sheetContextMenu = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.btnEAMDeleteTest = New System.Windows.Forms.Button()
        Me.PanelAll.SuspendLayout()
        Me.PanelMainSpread.SuspendLayout()
        CType(Me.fpsAssetCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpsAssetCondition_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelAll
        '
        Me.PanelAll.Controls.Add(Me.PanelMainSpread)
        Me.PanelAll.Controls.Add(Me.PanelBottom)
        Me.PanelAll.Controls.Add(Me.PanelTopB)
        Me.PanelAll.Controls.Add(Me.PanelTopA)
        resources.ApplyResources(Me.PanelAll, "PanelAll")
        Me.PanelAll.Name = "PanelAll"
        '
        'PanelMainSpread
        '
        Me.PanelMainSpread.Controls.Add(Me.fpsAssetCondition)
        resources.ApplyResources(Me.PanelMainSpread, "PanelMainSpread")
        Me.PanelMainSpread.Name = "PanelMainSpread"
        '
        'fpsAssetCondition
        '
        resources.ApplyResources(Me.fpsAssetCondition, "fpsAssetCondition")
        Me.fpsAssetCondition.AllowDragDrop = True
        Me.fpsAssetCondition.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fpsAssetCondition.ButtonDrawMode = CType(4, FarPoint.Win.Spread.ButtonDrawModes)
        Me.fpsAssetCondition.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpsAssetCondition.Name = "fpsAssetCondition"
        Me.fpsAssetCondition.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Columns
        Me.fpsAssetCondition.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpsAssetCondition_Sheet1})
        Me.fpsAssetCondition.TextTipPolicy = CType(1, FarPoint.Win.Spread.TextTipPolicy)
        Me.fpsAssetCondition.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'fpsAssetCondition_Sheet1
        '
        Me.fpsAssetCondition_Sheet1.Reset()
        Me.fpsAssetCondition_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.fpsAssetCondition_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpsAssetCondition_Sheet1.ColumnCount = 0
        Me.fpsAssetCondition_Sheet1.RowCount = 0
        Me.fpsAssetCondition_Sheet1.ActiveColumnIndex = -1
        Me.fpsAssetCondition_Sheet1.ActiveRowIndex = -1
        Me.fpsAssetCondition_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("WatchList1", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.None, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.Empty, False, False, False, False, False, True, False, True, Nothing, Nothing, Nothing, Nothing, Nothing)
        CType(Me.fpsAssetCondition_Sheet1.ColumnFooter.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        Me.fpsAssetCondition_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        CType(Me.fpsAssetCondition_Sheet1.ColumnFooter.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        Me.fpsAssetCondition_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        CType(Me.fpsAssetCondition_Sheet1.ColumnHeader.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        Me.fpsAssetCondition_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpsAssetCondition_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpsAssetCondition_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        CType(Me.fpsAssetCondition_Sheet1.ColumnHeader.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        Me.fpsAssetCondition_Sheet1.ColumnHeader.Rows.Get(0).Height = 15.0!
        Me.fpsAssetCondition_Sheet1.DataAutoCellTypes = False
        Me.fpsAssetCondition_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpsAssetCondition_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpsAssetCondition_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.fpsAssetCondition_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.fpsAssetCondition_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fpsAssetCondition_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpsAssetCondition_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.fpsAssetCondition_Sheet1.FilterBar.DefaultStyle.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        Me.fpsAssetCondition_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.fpsAssetCondition_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fpsAssetCondition_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpsAssetCondition_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.fpsAssetCondition_Sheet1.FilterBarHeaderStyle.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        Me.fpsAssetCondition_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ExtendedSelect
        CType(Me.fpsAssetCondition_Sheet1.RowHeader.Columns.Default, FarPoint.Win.Spread.Column).Resizable = False
        CType(Me.fpsAssetCondition_Sheet1.RowHeader.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        Me.fpsAssetCondition_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpsAssetCondition_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpsAssetCondition_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        CType(Me.fpsAssetCondition_Sheet1.RowHeader.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        CType(Me.fpsAssetCondition_Sheet1.Rows.Default, FarPoint.Win.Spread.Row).Height = 18.0!
        Me.fpsAssetCondition_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        Me.fpsAssetCondition_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.fpsAssetCondition_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.btnEAMDeleteTest)
        Me.PanelBottom.Controls.Add(Me.ButtonDragSelectedItems)
        Me.PanelBottom.Controls.Add(Me.ButtonSelectAll)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'ButtonDragSelectedItems
        '
        Me.ButtonDragSelectedItems.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ButtonDragSelectedItems, "ButtonDragSelectedItems")
        Me.ButtonDragSelectedItems.Name = "ButtonDragSelectedItems"
        Me.ToolTip1.SetToolTip(Me.ButtonDragSelectedItems, resources.GetString("ButtonDragSelectedItems.ToolTip"))
        Me.ButtonDragSelectedItems.UseVisualStyleBackColor = False
        '
        'ButtonSelectAll
        '
        Me.ButtonSelectAll.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ButtonSelectAll, "ButtonSelectAll")
        Me.ButtonSelectAll.Name = "ButtonSelectAll"
        Me.ToolTip1.SetToolTip(Me.ButtonSelectAll, resources.GetString("ButtonSelectAll.ToolTip"))
        Me.ButtonSelectAll.UseVisualStyleBackColor = False
        '
        'PanelTopB
        '
        resources.ApplyResources(Me.PanelTopB, "PanelTopB")
        Me.PanelTopB.Name = "PanelTopB"
        '
        'PanelTopA
        '
        resources.ApplyResources(Me.PanelTopA, "PanelTopA")
        Me.PanelTopA.Name = "PanelTopA"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        '
        'sheetContextMenu
        '
        Me.sheetContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'btnEAMDeleteTest
        '
        Me.btnEAMDeleteTest.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnEAMDeleteTest, "btnEAMDeleteTest")
        Me.btnEAMDeleteTest.Name = "btnEAMDeleteTest"
        Me.ToolTip1.SetToolTip(Me.btnEAMDeleteTest, resources.GetString("btnEAMDeleteTest.ToolTip"))
        Me.btnEAMDeleteTest.UseVisualStyleBackColor = False
        '
        'FormAssetHealth
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelAll)
        Me.Name = "FormAssetHealth"
        Me.PanelAll.ResumeLayout(False)
        Me.PanelMainSpread.ResumeLayout(False)
        CType(Me.fpsAssetCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpsAssetCondition_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
