Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateAgentWizard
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelAgentInformation As System.Windows.Forms.Panel
    Friend WithEvents PanelAccountTypes As System.Windows.Forms.Panel
    Friend WithEvents PanelAssignSites As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblNewAccountInformation As System.Windows.Forms.Label
    Friend WithEvents lblSelectAnAccountType As System.Windows.Forms.Label
    Friend WithEvents lblDisplayName As System.Windows.Forms.Label
    Friend WithEvents lblLogonID As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtBoxLogonID As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxItemDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtBoxConfPWord As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxPWord As System.Windows.Forms.TextBox
    Friend WithEvents lblConfirmPassword As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblAddToSite As System.Windows.Forms.Label
    Friend WithEvents btnAddToSites As System.Windows.Forms.Button
    Friend WithEvents lblAddToGroup As System.Windows.Forms.Label
    Friend WithEvents btnAddToGroup As System.Windows.Forms.Button
    Friend WithEvents AccountErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents txtBoxLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxFirstName As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCreateAgentWizard))
        Me.PanelAgentInformation = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.lblLogonID = New System.Windows.Forms.Label()
        Me.txtBoxConfPWord = New System.Windows.Forms.TextBox()
        Me.txtBoxLastName = New System.Windows.Forms.TextBox()
        Me.txtBoxPWord = New System.Windows.Forms.TextBox()
        Me.lblConfirmPassword = New System.Windows.Forms.Label()
        Me.txtBoxFirstName = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblDisplayName = New System.Windows.Forms.Label()
        Me.txtBoxDisplayName = New System.Windows.Forms.TextBox()
        Me.txtBoxLogonID = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.txtBoxTitle = New System.Windows.Forms.TextBox()
        Me.txtBoxEmail = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtBoxDescription = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblNewAccountInformation = New System.Windows.Forms.Label()
        Me.txtBoxItemDescription = New System.Windows.Forms.TextBox()
        Me.PanelAccountTypes = New System.Windows.Forms.Panel()
        Me.lblSelectAnAccountType = New System.Windows.Forms.Label()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.PanelAssignSites = New System.Windows.Forms.Panel()
        Me.lblAddToGroup = New System.Windows.Forms.Label()
        Me.lblAddToSite = New System.Windows.Forms.Label()
        Me.btnAddToGroup = New System.Windows.Forms.Button()
        Me.btnAddToSites = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.AccountErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.PanelAgentInformation.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PanelAccountTypes.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.PanelAssignSites.SuspendLayout()
        CType(Me.AccountErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelAgentInformation
        '
        resources.ApplyResources(Me.PanelAgentInformation, "PanelAgentInformation")
        Me.PanelAgentInformation.BackColor = System.Drawing.SystemColors.Control
        Me.PanelAgentInformation.Controls.Add(Me.GroupBox2)
        Me.PanelAgentInformation.Controls.Add(Me.GroupBox1)
        Me.PanelAgentInformation.Controls.Add(Me.lblNewAccountInformation)
        Me.PanelAgentInformation.Name = "PanelAgentInformation"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblFirstName)
        Me.GroupBox2.Controls.Add(Me.lblLastName)
        Me.GroupBox2.Controls.Add(Me.lblLogonID)
        Me.GroupBox2.Controls.Add(Me.txtBoxConfPWord)
        Me.GroupBox2.Controls.Add(Me.txtBoxLastName)
        Me.GroupBox2.Controls.Add(Me.txtBoxPWord)
        Me.GroupBox2.Controls.Add(Me.lblConfirmPassword)
        Me.GroupBox2.Controls.Add(Me.txtBoxFirstName)
        Me.GroupBox2.Controls.Add(Me.lblPassword)
        Me.GroupBox2.Controls.Add(Me.lblDisplayName)
        Me.GroupBox2.Controls.Add(Me.txtBoxDisplayName)
        Me.GroupBox2.Controls.Add(Me.txtBoxLogonID)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'lblFirstName
        '
        resources.ApplyResources(Me.lblFirstName, "lblFirstName")
        Me.lblFirstName.Name = "lblFirstName"
        '
        'lblLastName
        '
        resources.ApplyResources(Me.lblLastName, "lblLastName")
        Me.lblLastName.Name = "lblLastName"
        '
        'lblLogonID
        '
        resources.ApplyResources(Me.lblLogonID, "lblLogonID")
        Me.lblLogonID.Name = "lblLogonID"
        '
        'txtBoxConfPWord
        '
        resources.ApplyResources(Me.txtBoxConfPWord, "txtBoxConfPWord")
        Me.txtBoxConfPWord.Name = "txtBoxConfPWord"
        '
        'txtBoxLastName
        '
        resources.ApplyResources(Me.txtBoxLastName, "txtBoxLastName")
        Me.txtBoxLastName.Name = "txtBoxLastName"
        '
        'txtBoxPWord
        '
        resources.ApplyResources(Me.txtBoxPWord, "txtBoxPWord")
        Me.txtBoxPWord.Name = "txtBoxPWord"
        '
        'lblConfirmPassword
        '
        resources.ApplyResources(Me.lblConfirmPassword, "lblConfirmPassword")
        Me.lblConfirmPassword.Name = "lblConfirmPassword"
        '
        'txtBoxFirstName
        '
        resources.ApplyResources(Me.txtBoxFirstName, "txtBoxFirstName")
        Me.txtBoxFirstName.Name = "txtBoxFirstName"
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'lblDisplayName
        '
        resources.ApplyResources(Me.lblDisplayName, "lblDisplayName")
        Me.lblDisplayName.Name = "lblDisplayName"
        '
        'txtBoxDisplayName
        '
        resources.ApplyResources(Me.txtBoxDisplayName, "txtBoxDisplayName")
        Me.txtBoxDisplayName.Name = "txtBoxDisplayName"
        '
        'txtBoxLogonID
        '
        resources.ApplyResources(Me.txtBoxLogonID, "txtBoxLogonID")
        Me.txtBoxLogonID.Name = "txtBoxLogonID"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblTitle)
        Me.GroupBox1.Controls.Add(Me.lblEmail)
        Me.GroupBox1.Controls.Add(Me.txtBoxTitle)
        Me.GroupBox1.Controls.Add(Me.txtBoxEmail)
        Me.GroupBox1.Controls.Add(Me.lblDescription)
        Me.GroupBox1.Controls.Add(Me.txtBoxDescription)
        Me.GroupBox1.Controls.Add(Me.Label6)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'lblEmail
        '
        resources.ApplyResources(Me.lblEmail, "lblEmail")
        Me.lblEmail.Name = "lblEmail"
        '
        'txtBoxTitle
        '
        resources.ApplyResources(Me.txtBoxTitle, "txtBoxTitle")
        Me.txtBoxTitle.Name = "txtBoxTitle"
        '
        'txtBoxEmail
        '
        resources.ApplyResources(Me.txtBoxEmail, "txtBoxEmail")
        Me.txtBoxEmail.Name = "txtBoxEmail"
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'txtBoxDescription
        '
        resources.ApplyResources(Me.txtBoxDescription, "txtBoxDescription")
        Me.txtBoxDescription.Name = "txtBoxDescription"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'lblNewAccountInformation
        '
        resources.ApplyResources(Me.lblNewAccountInformation, "lblNewAccountInformation")
        Me.lblNewAccountInformation.Name = "lblNewAccountInformation"
        '
        'txtBoxItemDescription
        '
        resources.ApplyResources(Me.txtBoxItemDescription, "txtBoxItemDescription")
        Me.txtBoxItemDescription.BackColor = System.Drawing.SystemColors.Control
        Me.txtBoxItemDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBoxItemDescription.Name = "txtBoxItemDescription"
        Me.txtBoxItemDescription.ReadOnly = True
        Me.txtBoxItemDescription.TabStop = False
        '
        'PanelAccountTypes
        '
        Me.PanelAccountTypes.BackColor = System.Drawing.SystemColors.Control
        Me.PanelAccountTypes.Controls.Add(Me.lblSelectAnAccountType)
        resources.ApplyResources(Me.PanelAccountTypes, "PanelAccountTypes")
        Me.PanelAccountTypes.Name = "PanelAccountTypes"
        '
        'lblSelectAnAccountType
        '
        resources.ApplyResources(Me.lblSelectAnAccountType, "lblSelectAnAccountType")
        Me.lblSelectAnAccountType.Name = "lblSelectAnAccountType"
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.btnCancel)
        Me.PanelButtons.Controls.Add(Me.btnNext)
        Me.PanelButtons.Controls.Add(Me.btnCreate)
        Me.PanelButtons.Controls.Add(Me.btnBack)
        resources.ApplyResources(Me.PanelButtons, "PanelButtons")
        Me.PanelButtons.Name = "PanelButtons"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.Name = "btnNext"
        '
        'btnCreate
        '
        resources.ApplyResources(Me.btnCreate, "btnCreate")
        Me.btnCreate.Name = "btnCreate"
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.Name = "btnBack"
        '
        'PanelAssignSites
        '
        Me.PanelAssignSites.BackColor = System.Drawing.SystemColors.Control
        Me.PanelAssignSites.Controls.Add(Me.lblAddToGroup)
        Me.PanelAssignSites.Controls.Add(Me.lblAddToSite)
        Me.PanelAssignSites.Controls.Add(Me.btnAddToGroup)
        Me.PanelAssignSites.Controls.Add(Me.btnAddToSites)
        Me.PanelAssignSites.Controls.Add(Me.Label1)
        Me.PanelAssignSites.Controls.Add(Me.Label13)
        resources.ApplyResources(Me.PanelAssignSites, "PanelAssignSites")
        Me.PanelAssignSites.Name = "PanelAssignSites"
        '
        'lblAddToGroup
        '
        resources.ApplyResources(Me.lblAddToGroup, "lblAddToGroup")
        Me.lblAddToGroup.Name = "lblAddToGroup"
        '
        'lblAddToSite
        '
        resources.ApplyResources(Me.lblAddToSite, "lblAddToSite")
        Me.lblAddToSite.Name = "lblAddToSite"
        '
        'btnAddToGroup
        '
        resources.ApplyResources(Me.btnAddToGroup, "btnAddToGroup")
        Me.btnAddToGroup.Name = "btnAddToGroup"
        Me.btnAddToGroup.UseVisualStyleBackColor = True
        '
        'btnAddToSites
        '
        resources.ApplyResources(Me.btnAddToSites, "btnAddToSites")
        Me.btnAddToSites.Name = "btnAddToSites"
        Me.btnAddToSites.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'AccountErrorProvider
        '
        Me.AccountErrorProvider.BlinkRate = 0
        Me.AccountErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.AccountErrorProvider.ContainerControl = Me
        '
        'frmCreateAgentWizard
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelAssignSites)
        Me.Controls.Add(Me.txtBoxItemDescription)
        Me.Controls.Add(Me.PanelAgentInformation)
        Me.Controls.Add(Me.PanelAccountTypes)
        Me.Controls.Add(Me.PanelButtons)
        Me.Name = "frmCreateAgentWizard"
        Me.PanelAgentInformation.ResumeLayout(False)
        Me.PanelAgentInformation.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PanelAccountTypes.ResumeLayout(False)
        Me.PanelButtons.ResumeLayout(False)
        Me.PanelAssignSites.ResumeLayout(False)
        Me.PanelAssignSites.PerformLayout()
        CType(Me.AccountErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
