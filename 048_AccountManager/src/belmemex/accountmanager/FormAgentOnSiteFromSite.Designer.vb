Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAgentOnSiteFromSite
    Inherits clsAccountManagerUtil

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents PanelSitesList As System.Windows.Forms.Panel
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents LabelTopMessage As System.Windows.Forms.Label
    Friend WithEvents PanelLabel As System.Windows.Forms.Panel
    Friend WithEvents PanelTopDescription As System.Windows.Forms.Panel
    Friend WithEvents PanelSite As System.Windows.Forms.Panel
    Friend WithEvents PanelSiteTop As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAgentOnSiteFromSite))
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelTopDescription = New System.Windows.Forms.Panel()
        Me.LabelTopMessage = New System.Windows.Forms.Label()
        Me.PanelLabel = New System.Windows.Forms.Panel()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.PanelSite = New System.Windows.Forms.Panel()
        Me.PanelSitesList = New System.Windows.Forms.Panel()
        Me.PanelRight = New System.Windows.Forms.Panel()
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.PanelSiteTop = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelTop.SuspendLayout()
        Me.PanelTopDescription.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.PanelSite.SuspendLayout()
        Me.PanelRight.SuspendLayout()
        Me.PanelSiteTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.PanelTopDescription)
        Me.PanelTop.Controls.Add(Me.PanelLabel)
        resources.ApplyResources(Me.PanelTop, "PanelTop")
        Me.PanelTop.Name = "PanelTop"
        '
        'PanelTopDescription
        '
        Me.PanelTopDescription.Controls.Add(Me.LabelTopMessage)
        resources.ApplyResources(Me.PanelTopDescription, "PanelTopDescription")
        Me.PanelTopDescription.Name = "PanelTopDescription"
        '
        'LabelTopMessage
        '
        resources.ApplyResources(Me.LabelTopMessage, "LabelTopMessage")
        Me.LabelTopMessage.Name = "LabelTopMessage"
        '
        'PanelLabel
        '
        resources.ApplyResources(Me.PanelLabel, "PanelLabel")
        Me.PanelLabel.Name = "PanelLabel"
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.ButtonCancel)
        Me.PanelBottom.Controls.Add(Me.ButtonApply)
        Me.PanelBottom.Controls.Add(Me.ButtonOK)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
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
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        '
        'PanelSite
        '
        Me.PanelSite.Controls.Add(Me.PanelSitesList)
        resources.ApplyResources(Me.PanelSite, "PanelSite")
        Me.PanelSite.Name = "PanelSite"
        '
        'PanelSitesList
        '
        resources.ApplyResources(Me.PanelSitesList, "PanelSitesList")
        Me.PanelSitesList.BackColor = System.Drawing.Color.White
        Me.PanelSitesList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelSitesList.Name = "PanelSitesList"
        '
        'PanelRight
        '
        Me.PanelRight.Controls.Add(Me.LabelDescription)
        resources.ApplyResources(Me.PanelRight, "PanelRight")
        Me.PanelRight.Name = "PanelRight"
        '
        'LabelDescription
        '
        resources.ApplyResources(Me.LabelDescription, "LabelDescription")
        Me.LabelDescription.Name = "LabelDescription"
        '
        'PanelSiteTop
        '
        Me.PanelSiteTop.Controls.Add(Me.Label5)
        Me.PanelSiteTop.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.PanelSiteTop, "PanelSiteTop")
        Me.PanelSiteTop.Name = "PanelSiteTop"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Name = "Label1"
        '
        'FormAgentOnSiteFromSite
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelRight)
        Me.Controls.Add(Me.PanelSite)
        Me.Controls.Add(Me.PanelSiteTop)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTop)
        Me.Name = "FormAgentOnSiteFromSite"
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTopDescription.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelSite.ResumeLayout(False)
        Me.PanelRight.ResumeLayout(False)
        Me.PanelSiteTop.ResumeLayout(False)
        Me.PanelSiteTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
