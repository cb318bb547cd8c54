Namespace belmemex.assetmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWatchListTemplate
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWatchListTemplate))
        Me.PanelCopy = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabelCopyOfVal = New System.Windows.Forms.Label()
        Me.LabelCopyOf = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.textName = New System.Windows.Forms.TextBox()
        Me.LabelCreatedBy = New System.Windows.Forms.Label()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.rtfDescription = New System.Windows.Forms.TextBox()
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.LabelSite = New System.Windows.Forms.Label()
        Me.LabelIsShared = New System.Windows.Forms.Label()
        Me.chkIsShared = New System.Windows.Forms.CheckBox()
        Me.LabelCreatedByVal = New System.Windows.Forms.Label()
        Me.LabelSiteVal = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.LabelDateCreated = New System.Windows.Forms.Label()
        Me.LabelDateCreatedVal = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelCopy.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCopy
        '
        Me.PanelCopy.BackColor = System.Drawing.SystemColors.Control
        Me.PanelCopy.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.PanelCopy, "PanelCopy")
        Me.PanelCopy.Name = "PanelCopy"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.LabelCopyOfVal)
        Me.Panel1.Controls.Add(Me.LabelCopyOf)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'LabelCopyOfVal
        '
        resources.ApplyResources(Me.LabelCopyOfVal, "LabelCopyOfVal")
        Me.LabelCopyOfVal.Name = "LabelCopyOfVal"
        '
        'LabelCopyOf
        '
        resources.ApplyResources(Me.LabelCopyOf, "LabelCopyOf")
        Me.LabelCopyOf.Name = "LabelCopyOf"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'ButtonApply
        '
        resources.ApplyResources(Me.ButtonApply, "ButtonApply")
        Me.ButtonApply.Name = "ButtonApply"
        '
        'textName
        '
        resources.ApplyResources(Me.textName, "textName")
        Me.textName.Name = "textName"
        '
        'LabelCreatedBy
        '
        resources.ApplyResources(Me.LabelCreatedBy, "LabelCreatedBy")
        Me.LabelCreatedBy.Name = "LabelCreatedBy"
        '
        'LabelName
        '
        resources.ApplyResources(Me.LabelName, "LabelName")
        Me.LabelName.Name = "LabelName"
        '
        'rtfDescription
        '
        resources.ApplyResources(Me.rtfDescription, "rtfDescription")
        Me.rtfDescription.Name = "rtfDescription"
        Me.ToolTip1.SetToolTip(Me.rtfDescription, resources.GetString("rtfDescription.ToolTip"))
        '
        'LabelDescription
        '
        resources.ApplyResources(Me.LabelDescription, "LabelDescription")
        Me.LabelDescription.Name = "LabelDescription"
        '
        'LabelSite
        '
        resources.ApplyResources(Me.LabelSite, "LabelSite")
        Me.LabelSite.Name = "LabelSite"
        '
        'LabelIsShared
        '
        resources.ApplyResources(Me.LabelIsShared, "LabelIsShared")
        Me.LabelIsShared.Name = "LabelIsShared"
        '
        'chkIsShared
        '
        resources.ApplyResources(Me.chkIsShared, "chkIsShared")
        Me.chkIsShared.Name = "chkIsShared"
        '
        'LabelCreatedByVal
        '
        resources.ApplyResources(Me.LabelCreatedByVal, "LabelCreatedByVal")
        Me.LabelCreatedByVal.Name = "LabelCreatedByVal"
        '
        'LabelSiteVal
        '
        resources.ApplyResources(Me.LabelSiteVal, "LabelSiteVal")
        Me.LabelSiteVal.Name = "LabelSiteVal"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.LabelDateCreated)
        Me.Panel2.Controls.Add(Me.LabelDateCreatedVal)
        Me.Panel2.Controls.Add(Me.ButtonApply)
        Me.Panel2.Controls.Add(Me.ButtonCancel)
        Me.Panel2.Controls.Add(Me.textName)
        Me.Panel2.Controls.Add(Me.LabelSite)
        Me.Panel2.Controls.Add(Me.LabelCreatedByVal)
        Me.Panel2.Controls.Add(Me.chkIsShared)
        Me.Panel2.Controls.Add(Me.LabelDescription)
        Me.Panel2.Controls.Add(Me.LabelCreatedBy)
        Me.Panel2.Controls.Add(Me.LabelName)
        Me.Panel2.Controls.Add(Me.LabelSiteVal)
        Me.Panel2.Controls.Add(Me.rtfDescription)
        Me.Panel2.Controls.Add(Me.LabelIsShared)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'LabelDateCreated
        '
        resources.ApplyResources(Me.LabelDateCreated, "LabelDateCreated")
        Me.LabelDateCreated.Name = "LabelDateCreated"
        '
        'LabelDateCreatedVal
        '
        resources.ApplyResources(Me.LabelDateCreatedVal, "LabelDateCreatedVal")
        Me.LabelDateCreatedVal.Name = "LabelDateCreatedVal"
        '
        'FormWatchListTemplate
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.PanelCopy)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FormWatchListTemplate"
        Me.PanelCopy.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LabelCreatedBy As System.Windows.Forms.Label
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents LabelSite As System.Windows.Forms.Label
    Friend WithEvents LabelIsShared As System.Windows.Forms.Label
    Friend WithEvents textName As System.Windows.Forms.TextBox
    Friend WithEvents chkIsShared As System.Windows.Forms.CheckBox
    Friend WithEvents LabelCreatedByVal As System.Windows.Forms.Label
    Friend WithEvents LabelSiteVal As System.Windows.Forms.Label
    Friend WithEvents LabelDateCreated As System.Windows.Forms.Label
    Friend WithEvents LabelDateCreatedVal As System.Windows.Forms.Label
    Friend WithEvents PanelCopy As System.Windows.Forms.Panel
    Friend WithEvents LabelCopyOf As System.Windows.Forms.Label
    Friend WithEvents LabelCopyOfVal As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents rtfDescription As TextBox
End Class
End Namespace
