Namespace belmemex.assetmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAdvancedSearchResults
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents fpAdvSearch As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpAdvSearch_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents LabelResultsCount As System.Windows.Forms.Label
    Friend WithEvents LabelSelectedCount As System.Windows.Forms.Label
    Friend WithEvents ButtonSelectAll As System.Windows.Forms.Button
    Friend WithEvents TextBoxSearchCriteria As System.Windows.Forms.TextBox
    Friend WithEvents ButtonShowSearchCriteria As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAdvancedSearchResults))
        Me.fpAdvSearch = New FarPoint.Win.Spread.FpSpread()
        Me.fpAdvSearch_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.LabelResultsCount = New System.Windows.Forms.Label()
        Me.ButtonSelectAll = New System.Windows.Forms.Button()
        Me.LabelSelectedCount = New System.Windows.Forms.Label()
        Me.TextBoxSearchCriteria = New System.Windows.Forms.TextBox()
        Me.ButtonShowSearchCriteria = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.fpAdvSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpAdvSearch_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fpAdvSearch
        '
        resources.ApplyResources(Me.fpAdvSearch, "fpAdvSearch")
        Me.fpAdvSearch.AllowDrop = True
        Me.fpAdvSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fpAdvSearch.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.CurrentColumn
        Me.fpAdvSearch.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpAdvSearch.Name = "fpAdvSearch"
        Me.fpAdvSearch.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Columns
        Me.fpAdvSearch.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpAdvSearch_Sheet1})
        Me.fpAdvSearch.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Floating
        Me.fpAdvSearch.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'fpAdvSearch_Sheet1
        '
        Me.fpAdvSearch_Sheet1.Reset()
        Me.fpAdvSearch_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.fpAdvSearch_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpAdvSearch_Sheet1.ColumnCount = 0
        Me.fpAdvSearch_Sheet1.RowCount = 0
        Me.fpAdvSearch_Sheet1.ActiveColumnIndex = -1
        Me.fpAdvSearch_Sheet1.ActiveRowIndex = -1
        Me.fpAdvSearch_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("WatchList1", System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.None, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.Empty, False, False, False, False, False, True, False, True, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.fpAdvSearch_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpAdvSearch_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpAdvSearch_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpAdvSearch_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpAdvSearch_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.fpAdvSearch_Sheet1.ColumnHeader.Rows.Get(0).Height = 15.0!
        Me.fpAdvSearch_Sheet1.DataAutoCellTypes = False
        Me.fpAdvSearch_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpAdvSearch_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpAdvSearch_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.fpAdvSearch_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.fpAdvSearch_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fpAdvSearch_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpAdvSearch_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.fpAdvSearch_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.fpAdvSearch_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.fpAdvSearch_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fpAdvSearch_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpAdvSearch_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.fpAdvSearch_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.fpAdvSearch_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ExtendedSelect
        CType(Me.fpAdvSearch_Sheet1.RowHeader.Columns.Default, FarPoint.Win.Spread.Column).Resizable = False
        Me.fpAdvSearch_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fpAdvSearch_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpAdvSearch_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        CType(Me.fpAdvSearch_Sheet1.Rows.Default, FarPoint.Win.Spread.Row).Height = 14.0!
        Me.fpAdvSearch_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        Me.fpAdvSearch_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.fpAdvSearch_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        '
        'LabelResultsCount
        '
        resources.ApplyResources(Me.LabelResultsCount, "LabelResultsCount")
        Me.LabelResultsCount.Name = "LabelResultsCount"
        '
        'ButtonSelectAll
        '
        resources.ApplyResources(Me.ButtonSelectAll, "ButtonSelectAll")
        Me.ButtonSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.ButtonSelectAll.Name = "ButtonSelectAll"
        Me.ButtonSelectAll.UseVisualStyleBackColor = False
        '
        'LabelSelectedCount
        '
        resources.ApplyResources(Me.LabelSelectedCount, "LabelSelectedCount")
        Me.LabelSelectedCount.Name = "LabelSelectedCount"
        '
        'TextBoxSearchCriteria
        '
        resources.ApplyResources(Me.TextBoxSearchCriteria, "TextBoxSearchCriteria")
        Me.TextBoxSearchCriteria.Name = "TextBoxSearchCriteria"
        '
        'ButtonShowSearchCriteria
        '
        resources.ApplyResources(Me.ButtonShowSearchCriteria, "ButtonShowSearchCriteria")
        Me.ButtonShowSearchCriteria.Name = "ButtonShowSearchCriteria"
        Me.ButtonShowSearchCriteria.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'FormAdvancedSearchResults
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxSearchCriteria)
        Me.Controls.Add(Me.ButtonShowSearchCriteria)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.fpAdvSearch)
        Me.Controls.Add(Me.LabelSelectedCount)
        Me.Controls.Add(Me.ButtonSelectAll)
        Me.Controls.Add(Me.LabelResultsCount)
        Me.Name = "FormAdvancedSearchResults"
        CType(Me.fpAdvSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpAdvSearch_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
