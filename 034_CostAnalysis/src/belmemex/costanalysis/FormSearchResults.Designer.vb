Namespace belmemex.costanalysis
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSearchResults
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSearchResults))
        Dim TipAppearance3 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Me.fpAdvSearch = New FarPoint.Win.Spread.FpSpread()
        Me.fpAdvSearch_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_ShowHistory = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.fpAdvSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpAdvSearch_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'fpAdvSearch
        '
        resources.ApplyResources(Me.fpAdvSearch, "fpAdvSearch")
        Me.fpAdvSearch.BackColor = System.Drawing.Color.White
        Me.fpAdvSearch.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpAdvSearch.Name = "fpAdvSearch"
        Me.fpAdvSearch.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Columns
        Me.fpAdvSearch.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Floating
        Me.fpAdvSearch.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpAdvSearch.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpAdvSearch_Sheet1})
        TipAppearance3.BackColor = System.Drawing.SystemColors.Info
        TipAppearance3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance3.ForeColor = System.Drawing.SystemColors.InfoText
        Me.fpAdvSearch.TextTipAppearance = TipAppearance3
        '
        'fpAdvSearch_Sheet1
        '
        Me.fpAdvSearch_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("CustomSkin1", System.Drawing.SystemColors.AppWorkspace, System.Drawing.Color.White, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(222, Byte), Integer)), FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Transparent, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(93, Byte), Integer), CType(CType(90, Byte), Integer)), System.Drawing.Color.White, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.White, True, True, False, True, True)
        Me.fpAdvSearch_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.SingleSelect
        Me.fpAdvSearch_Sheet1.RestrictColumns = True
        Me.fpAdvSearch_Sheet1.RestrictRows = True
        Me.fpAdvSearch_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.[Single]
        Me.fpAdvSearch_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.fpAdvSearch_Sheet1.SheetName = "Sheet1"
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.Color.Transparent
        Me.pnlBottom.Controls.Add(Me.Label2)
        Me.pnlBottom.Controls.Add(Me.Label1)
        Me.pnlBottom.Controls.Add(Me.btn_ShowHistory)
        Me.pnlBottom.Controls.Add(Me.Button1)
        Me.pnlBottom.Controls.Add(Me.btnClose)
        resources.ApplyResources(Me.pnlBottom, "pnlBottom")
        Me.pnlBottom.Name = "pnlBottom"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btn_ShowHistory
        '
        resources.ApplyResources(Me.btn_ShowHistory, "btn_ShowHistory")
        Me.btn_ShowHistory.Name = "btn_ShowHistory"
        Me.btn_ShowHistory.UseVisualStyleBackColor = True
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'FormSearchResults
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.fpAdvSearch)
        Me.Name = "FormSearchResults"
        CType(Me.fpAdvSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpAdvSearch_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Button1 As Button
    Friend WithEvents btn_ShowHistory As Button
    Friend WithEvents fpAdvSearch As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpAdvSearch_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
End Class
End Namespace
