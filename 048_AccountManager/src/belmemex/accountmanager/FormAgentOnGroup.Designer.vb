Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAgentOnGroup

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
    Friend WithEvents croupListTC As System.Windows.Forms.TabControl
    Friend WithEvents siteTB As System.Windows.Forms.TabPage
    Friend WithEvents enterpriseTB As System.Windows.Forms.TabPage
    Friend WithEvents globalGroupsList As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents checkAllCB As System.Windows.Forms.CheckBox
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents siteGroupsList As System.Windows.Forms.Panel
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents PanelTopDescription As Panel
    Friend WithEvents LabelTopMessage As Label
    Friend WithEvents PanelLabel As Panel
    Friend WithEvents PanelGroup As System.Windows.Forms.Panel
    Friend WithEvents PanelGroupTop As Panel
    Friend WithEvents Label5 As Label
    Friend WithEvents Label1 As Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAgentOnGroup))
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelTopDescription = New System.Windows.Forms.Panel()
        Me.LabelTopMessage = New System.Windows.Forms.Label()
        Me.PanelLabel = New System.Windows.Forms.Panel()
        Me.croupListTC = New System.Windows.Forms.TabControl()
        Me.siteTB = New System.Windows.Forms.TabPage()
        Me.siteGroupsList = New System.Windows.Forms.Panel()
        Me.enterpriseTB = New System.Windows.Forms.TabPage()
        Me.globalGroupsList = New System.Windows.Forms.Panel()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.PanelGroup = New System.Windows.Forms.Panel()
        Me.PanelGroupTop = New System.Windows.Forms.Panel()
        Me.checkAllCB = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelTop.SuspendLayout()
        Me.PanelTopDescription.SuspendLayout()
        Me.croupListTC.SuspendLayout()
        Me.siteTB.SuspendLayout()
        Me.enterpriseTB.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.PanelGroup.SuspendLayout()
        Me.PanelGroupTop.SuspendLayout()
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
        'croupListTC
        '
        Me.croupListTC.Controls.Add(Me.siteTB)
        Me.croupListTC.Controls.Add(Me.enterpriseTB)
        resources.ApplyResources(Me.croupListTC, "croupListTC")
        Me.croupListTC.Name = "croupListTC"
        Me.croupListTC.SelectedIndex = 0
        '
        'siteTB
        '
        Me.siteTB.Controls.Add(Me.siteGroupsList)
        resources.ApplyResources(Me.siteTB, "siteTB")
        Me.siteTB.Name = "siteTB"
        Me.siteTB.UseVisualStyleBackColor = True
        '
        'siteGroupsList
        '
        resources.ApplyResources(Me.siteGroupsList, "siteGroupsList")
        Me.siteGroupsList.BackColor = System.Drawing.Color.White
        Me.siteGroupsList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.siteGroupsList.Name = "siteGroupsList"
        '
        'enterpriseTB
        '
        Me.enterpriseTB.Controls.Add(Me.globalGroupsList)
        resources.ApplyResources(Me.enterpriseTB, "enterpriseTB")
        Me.enterpriseTB.Name = "enterpriseTB"
        Me.enterpriseTB.UseVisualStyleBackColor = True
        '
        'globalGroupsList
        '
        resources.ApplyResources(Me.globalGroupsList, "globalGroupsList")
        Me.globalGroupsList.BackColor = System.Drawing.Color.White
        Me.globalGroupsList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.globalGroupsList.Name = "globalGroupsList"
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
        'PanelGroup
        '
        Me.PanelGroup.Controls.Add(Me.croupListTC)
        Me.PanelGroup.Controls.Add(Me.PanelGroupTop)
        resources.ApplyResources(Me.PanelGroup, "PanelGroup")
        Me.PanelGroup.Name = "PanelGroup"
        '
        'PanelGroupTop
        '
        Me.PanelGroupTop.Controls.Add(Me.checkAllCB)
        Me.PanelGroupTop.Controls.Add(Me.Label5)
        Me.PanelGroupTop.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.PanelGroupTop, "PanelGroupTop")
        Me.PanelGroupTop.Name = "PanelGroupTop"
        '
        'checkAllCB
        '
        resources.ApplyResources(Me.checkAllCB, "checkAllCB")
        Me.checkAllCB.Name = "checkAllCB"
        Me.checkAllCB.UseVisualStyleBackColor = True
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
        'FormAgentOnGroup
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelGroup)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTop)
        Me.Name = "FormAgentOnGroup"
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTopDescription.ResumeLayout(False)
        Me.croupListTC.ResumeLayout(False)
        Me.siteTB.ResumeLayout(False)
        Me.enterpriseTB.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelGroup.ResumeLayout(False)
        Me.PanelGroupTop.ResumeLayout(False)
        Me.PanelGroupTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
