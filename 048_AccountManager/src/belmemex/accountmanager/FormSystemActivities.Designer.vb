Namespace belmemex.accountmanager
Partial Class FormSystemActivities
    Inherits clsAccountManagerUtil

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSystemActivities))
        Me.bodySC = New System.Windows.Forms.SplitContainer()
        Me.FpSpread = New FarPoint.Win.Spread.FpSpread()
        Me.FpSheet = New FarPoint.Win.Spread.SheetView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Linklabel0 = New System.Windows.Forms.LinkLabel()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ButtonClose = New System.Windows.Forms.Button()
        CType(Me.bodySC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.bodySC.Panel1.SuspendLayout()
        Me.bodySC.Panel2.SuspendLayout()
        Me.bodySC.SuspendLayout()
        CType(Me.FpSpread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSheet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'bodySC
        '
        resources.ApplyResources(Me.bodySC, "bodySC")
        Me.bodySC.Name = "bodySC"
        '
        'bodySC.Panel1
        '
        Me.bodySC.Panel1.Controls.Add(Me.FpSpread)
        resources.ApplyResources(Me.bodySC.Panel1, "bodySC.Panel1")
        '
        'bodySC.Panel2
        '
        Me.bodySC.Panel2.Controls.Add(Me.Label1)
        Me.bodySC.Panel2.Controls.Add(Me.Linklabel0)
        resources.ApplyResources(Me.bodySC.Panel2, "bodySC.Panel2")
        '
        'FpSpread
        '
        resources.ApplyResources(Me.FpSpread, "FpSpread")
        Me.FpSpread.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.FpSpread.Name = "FpSpread"
        Me.FpSpread.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Rows
        Me.FpSpread.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSheet})
        '
        'FpSheet
        '
        Me.FpSheet.Reset()
        Me.FpSheet.SheetName = "Sheet1"
        Me.FpSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.FpSheet.Models = CType(resources.GetObject("FpSheet.Models"), FarPoint.Win.Spread.SheetView.DocumentModels)
        Me.FpSheet.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.FpSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Linklabel0
        '
        Me.Linklabel0.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        resources.ApplyResources(Me.Linklabel0, "Linklabel0")
        Me.Linklabel0.Name = "Linklabel0"
        Me.Linklabel0.TabStop = True
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.ButtonClose)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'ButtonClose
        '
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.Name = "ButtonClose"
        '
        'FormSystemActivities
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.bodySC)
        Me.Controls.Add(Me.PanelBottom)
        Me.Name = "FormSystemActivities"
        Me.bodySC.Panel1.ResumeLayout(False)
        Me.bodySC.Panel2.ResumeLayout(False)
        Me.bodySC.Panel2.PerformLayout()
        CType(Me.bodySC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.bodySC.ResumeLayout(False)
        CType(Me.FpSpread, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSheet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FpSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSheet As FarPoint.Win.Spread.SheetView
    Friend WithEvents bodySC As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents Linklabel0 As System.Windows.Forms.LinkLabel
End Class
End Namespace
