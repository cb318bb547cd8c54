Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectFromList
    Inherits clsAccountManagerUtil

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
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents ListBoxItemList As System.Windows.Forms.ListBox
    Friend WithEvents Linklabel0 As System.Windows.Forms.LinkLabel
    Friend WithEvents bodySC As System.Windows.Forms.SplitContainer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSelectFromList))
        Me.bodySC = New System.Windows.Forms.SplitContainer()
        Me.ListBoxItemList = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Linklabel0 = New System.Windows.Forms.LinkLabel()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.bodySC.Panel1.SuspendLayout()
        Me.bodySC.Panel2.SuspendLayout()
        Me.bodySC.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'bodySC
        '
        resources.ApplyResources(Me.bodySC, "bodySC")
        Me.bodySC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.bodySC.Name = "bodySC"
        '
        'bodySC.Panel1
        '
        Me.bodySC.Panel1.Controls.Add(Me.ListBoxItemList)
        resources.ApplyResources(Me.bodySC.Panel1, "bodySC.Panel1")
        '
        'bodySC.Panel2
        '
        Me.bodySC.Panel2.Controls.Add(Me.Label1)
        Me.bodySC.Panel2.Controls.Add(Me.Linklabel0)
        resources.ApplyResources(Me.bodySC.Panel2, "bodySC.Panel2")
        '
        'ListBoxItemList
        '
        resources.ApplyResources(Me.ListBoxItemList, "ListBoxItemList")
        Me.ListBoxItemList.Name = "ListBoxItemList"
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
        'FormSelectFromList
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.bodySC)
        Me.Controls.Add(Me.PanelBottom)
        Me.Name = "FormSelectFromList"
        Me.TopLevel = True
        Me.bodySC.Panel1.ResumeLayout(False)
        Me.bodySC.Panel2.ResumeLayout(False)
        Me.bodySC.Panel2.PerformLayout()
        Me.bodySC.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
