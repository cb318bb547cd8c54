Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formEditBelmeMexAgent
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
    Friend WithEvents PanelAgentInformation As System.Windows.Forms.Panel
    Friend WithEvents PanelAccountTypes As System.Windows.Forms.Panel
    Friend WithEvents PanelAssignSites As System.Windows.Forms.Panel
    Friend WithEvents PanelItemDescriptions As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblDisplayName As System.Windows.Forms.Label
    Friend WithEvents lblLogonID As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtBoxLogonID As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxItemDescription As System.Windows.Forms.TextBox
    Friend WithEvents accountLinkedtoWindowsAccountCB As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents PanelTabs As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageDetails As System.Windows.Forms.TabPage
    Friend WithEvents TabPageTypes As System.Windows.Forms.TabPage
    Friend WithEvents TabPageAssignments As System.Windows.Forms.TabPage
    Friend WithEvents LinklabelPassword As System.Windows.Forms.LinkLabel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents CheckBoxStatus As System.Windows.Forms.CheckBox
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents lblAddToSite As System.Windows.Forms.Label
    Friend WithEvents btnAddGroups As System.Windows.Forms.Button
    Friend WithEvents btnAddSites As System.Windows.Forms.Button
    Friend WithEvents lblAddToGroup As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formEditBelmeMexAgent))
        Me.PanelAgentInformation = New System.Windows.Forms.Panel()
        Me.CheckBoxStatus = New System.Windows.Forms.CheckBox()
        Me.accountLinkedtoWindowsAccountCB = New System.Windows.Forms.CheckBox()
        Me.LinklabelPassword = New System.Windows.Forms.LinkLabel()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtBoxDisplayName = New System.Windows.Forms.TextBox()
        Me.txtBoxLogonID = New System.Windows.Forms.TextBox()
        Me.lblDisplayName = New System.Windows.Forms.Label()
        Me.lblLogonID = New System.Windows.Forms.Label()
        Me.txtBoxDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtBoxFirstName = New System.Windows.Forms.TextBox()
        Me.txtBoxLastName = New System.Windows.Forms.TextBox()
        Me.txtBoxEmail = New System.Windows.Forms.TextBox()
        Me.txtBoxTitle = New System.Windows.Forms.TextBox()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.PanelAccountTypes = New System.Windows.Forms.Panel()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.PanelItemDescriptions = New System.Windows.Forms.Panel()
        Me.txtBoxItemDescription = New System.Windows.Forms.TextBox()
        Me.PanelAssignSites = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblAddToGroup = New System.Windows.Forms.Label()
        Me.lblAddToSite = New System.Windows.Forms.Label()
        Me.btnAddGroups = New System.Windows.Forms.Button()
        Me.btnAddSites = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PanelTabs = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageDetails = New System.Windows.Forms.TabPage()
        Me.TabPageTypes = New System.Windows.Forms.TabPage()
        Me.TabPageAssignments = New System.Windows.Forms.TabPage()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelAgentInformation.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.PanelItemDescriptions.SuspendLayout()
        Me.PanelAssignSites.SuspendLayout()
        Me.PanelTabs.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPageDetails.SuspendLayout()
        Me.TabPageTypes.SuspendLayout()
        Me.TabPageAssignments.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelAgentInformation
        '
        resources.ApplyResources(Me.PanelAgentInformation, "PanelAgentInformation")
        Me.PanelAgentInformation.BackColor = System.Drawing.SystemColors.Control
        Me.PanelAgentInformation.Controls.Add(Me.CheckBoxStatus)
        Me.PanelAgentInformation.Controls.Add(Me.accountLinkedtoWindowsAccountCB)
        Me.PanelAgentInformation.Controls.Add(Me.LinklabelPassword)
        Me.PanelAgentInformation.Controls.Add(Me.lblPassword)
        Me.PanelAgentInformation.Controls.Add(Me.txtBoxDisplayName)
        Me.PanelAgentInformation.Controls.Add(Me.txtBoxLogonID)
        Me.PanelAgentInformation.Controls.Add(Me.lblDisplayName)
        Me.PanelAgentInformation.Controls.Add(Me.lblLogonID)
        Me.PanelAgentInformation.Controls.Add(Me.txtBoxDescription)
        Me.PanelAgentInformation.Controls.Add(Me.lblDescription)
        Me.PanelAgentInformation.Controls.Add(Me.txtBoxFirstName)
        Me.PanelAgentInformation.Controls.Add(Me.txtBoxLastName)
        Me.PanelAgentInformation.Controls.Add(Me.txtBoxEmail)
        Me.PanelAgentInformation.Controls.Add(Me.txtBoxTitle)
        Me.PanelAgentInformation.Controls.Add(Me.lblEmail)
        Me.PanelAgentInformation.Controls.Add(Me.lblLastName)
        Me.PanelAgentInformation.Controls.Add(Me.lblFirstName)
        Me.PanelAgentInformation.Controls.Add(Me.lblTitle)
        Me.PanelAgentInformation.Name = "PanelAgentInformation"
        '
        'CheckBoxStatus
        '
        resources.ApplyResources(Me.CheckBoxStatus, "CheckBoxStatus")
        Me.CheckBoxStatus.Name = "CheckBoxStatus"
        '
        'accountLinkedtoWindowsAccountCB
        '
        resources.ApplyResources(Me.accountLinkedtoWindowsAccountCB, "accountLinkedtoWindowsAccountCB")
        Me.accountLinkedtoWindowsAccountCB.Name = "accountLinkedtoWindowsAccountCB"
        '
        'LinklabelPassword
        '
        Me.LinklabelPassword.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        resources.ApplyResources(Me.LinklabelPassword, "LinklabelPassword")
        Me.LinklabelPassword.Name = "LinklabelPassword"
        Me.LinklabelPassword.TabStop = True
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'txtBoxDisplayName
        '
        resources.ApplyResources(Me.txtBoxDisplayName, "txtBoxDisplayName")
        Me.txtBoxDisplayName.Name = "txtBoxDisplayName"
        '
        'txtBoxLogonID
        '
        Me.txtBoxLogonID.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtBoxLogonID, "txtBoxLogonID")
        Me.txtBoxLogonID.Name = "txtBoxLogonID"
        '
        'lblDisplayName
        '
        resources.ApplyResources(Me.lblDisplayName, "lblDisplayName")
        Me.lblDisplayName.Name = "lblDisplayName"
        '
        'lblLogonID
        '
        resources.ApplyResources(Me.lblLogonID, "lblLogonID")
        Me.lblLogonID.Name = "lblLogonID"
        '
        'txtBoxDescription
        '
        resources.ApplyResources(Me.txtBoxDescription, "txtBoxDescription")
        Me.txtBoxDescription.Name = "txtBoxDescription"
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'txtBoxFirstName
        '
        resources.ApplyResources(Me.txtBoxFirstName, "txtBoxFirstName")
        Me.txtBoxFirstName.Name = "txtBoxFirstName"
        '
        'txtBoxLastName
        '
        resources.ApplyResources(Me.txtBoxLastName, "txtBoxLastName")
        Me.txtBoxLastName.Name = "txtBoxLastName"
        '
        'txtBoxEmail
        '
        resources.ApplyResources(Me.txtBoxEmail, "txtBoxEmail")
        Me.txtBoxEmail.Name = "txtBoxEmail"
        '
        'txtBoxTitle
        '
        resources.ApplyResources(Me.txtBoxTitle, "txtBoxTitle")
        Me.txtBoxTitle.Name = "txtBoxTitle"
        '
        'lblEmail
        '
        resources.ApplyResources(Me.lblEmail, "lblEmail")
        Me.lblEmail.Name = "lblEmail"
        '
        'lblLastName
        '
        resources.ApplyResources(Me.lblLastName, "lblLastName")
        Me.lblLastName.Name = "lblLastName"
        '
        'lblFirstName
        '
        resources.ApplyResources(Me.lblFirstName, "lblFirstName")
        Me.lblFirstName.Name = "lblFirstName"
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'PanelAccountTypes
        '
        Me.PanelAccountTypes.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.PanelAccountTypes, "PanelAccountTypes")
        Me.PanelAccountTypes.Name = "PanelAccountTypes"
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.btnCancel)
        Me.PanelButtons.Controls.Add(Me.btnOK)
        Me.PanelButtons.Controls.Add(Me.btnApply)
        resources.ApplyResources(Me.PanelButtons, "PanelButtons")
        Me.PanelButtons.Name = "PanelButtons"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Name = "btnApply"
        '
        'PanelItemDescriptions
        '
        Me.PanelItemDescriptions.Controls.Add(Me.txtBoxItemDescription)
        resources.ApplyResources(Me.PanelItemDescriptions, "PanelItemDescriptions")
        Me.PanelItemDescriptions.Name = "PanelItemDescriptions"
        '
        'txtBoxItemDescription
        '
        Me.txtBoxItemDescription.BackColor = System.Drawing.SystemColors.Control
        Me.txtBoxItemDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtBoxItemDescription, "txtBoxItemDescription")
        Me.txtBoxItemDescription.Name = "txtBoxItemDescription"
        Me.txtBoxItemDescription.ReadOnly = True
        Me.txtBoxItemDescription.TabStop = False
        '
        'PanelAssignSites
        '
        Me.PanelAssignSites.BackColor = System.Drawing.SystemColors.Control
        Me.PanelAssignSites.Controls.Add(Me.Label1)
        Me.PanelAssignSites.Controls.Add(Me.lblAddToGroup)
        Me.PanelAssignSites.Controls.Add(Me.lblAddToSite)
        Me.PanelAssignSites.Controls.Add(Me.btnAddGroups)
        Me.PanelAssignSites.Controls.Add(Me.btnAddSites)
        Me.PanelAssignSites.Controls.Add(Me.Label13)
        resources.ApplyResources(Me.PanelAssignSites, "PanelAssignSites")
        Me.PanelAssignSites.Name = "PanelAssignSites"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblAddToGroup
        '
        Me.lblAddToGroup.AutoEllipsis = True
        resources.ApplyResources(Me.lblAddToGroup, "lblAddToGroup")
        Me.lblAddToGroup.Name = "lblAddToGroup"
        '
        'lblAddToSite
        '
        Me.lblAddToSite.AutoEllipsis = True
        resources.ApplyResources(Me.lblAddToSite, "lblAddToSite")
        Me.lblAddToSite.Name = "lblAddToSite"
        '
        'btnAddGroups
        '
        resources.ApplyResources(Me.btnAddGroups, "btnAddGroups")
        Me.btnAddGroups.Name = "btnAddGroups"
        Me.btnAddGroups.UseVisualStyleBackColor = True
        '
        'btnAddSites
        '
        resources.ApplyResources(Me.btnAddSites, "btnAddSites")
        Me.btnAddSites.Name = "btnAddSites"
        Me.btnAddSites.UseVisualStyleBackColor = True
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'PanelTabs
        '
        Me.PanelTabs.Controls.Add(Me.TabControl1)
        resources.ApplyResources(Me.PanelTabs, "PanelTabs")
        Me.PanelTabs.Name = "PanelTabs"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageDetails)
        Me.TabControl1.Controls.Add(Me.TabPageTypes)
        Me.TabControl1.Controls.Add(Me.TabPageAssignments)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPageDetails
        '
        Me.TabPageDetails.Controls.Add(Me.PanelAgentInformation)
        resources.ApplyResources(Me.TabPageDetails, "TabPageDetails")
        Me.TabPageDetails.Name = "TabPageDetails"
        '
        'TabPageTypes
        '
        Me.TabPageTypes.Controls.Add(Me.PanelAccountTypes)
        resources.ApplyResources(Me.TabPageTypes, "TabPageTypes")
        Me.TabPageTypes.Name = "TabPageTypes"
        '
        'TabPageAssignments
        '
        Me.TabPageAssignments.Controls.Add(Me.PanelAssignSites)
        resources.ApplyResources(Me.TabPageAssignments, "TabPageAssignments")
        Me.TabPageAssignments.Name = "TabPageAssignments"
        '
        'PanelTop
        '
        resources.ApplyResources(Me.PanelTop, "PanelTop")
        Me.PanelTop.Name = "PanelTop"
        '
        'formEditBelmeMexAgent
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelTabs)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelItemDescriptions)
        Me.Controls.Add(Me.PanelButtons)
        Me.Name = "formEditBelmeMexAgent"
        Me.PanelAgentInformation.ResumeLayout(False)
        Me.PanelAgentInformation.PerformLayout()
        Me.PanelButtons.ResumeLayout(False)
        Me.PanelItemDescriptions.ResumeLayout(False)
        Me.PanelItemDescriptions.PerformLayout()
        Me.PanelAssignSites.ResumeLayout(False)
        Me.PanelTabs.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageDetails.ResumeLayout(False)
        Me.TabPageTypes.ResumeLayout(False)
        Me.TabPageAssignments.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
