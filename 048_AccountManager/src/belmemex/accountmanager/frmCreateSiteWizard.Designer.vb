Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateSiteWizard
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCreateSiteWizard))
        Me.PanelSiteInformation = New System.Windows.Forms.Panel()
        Me.txtBoxDisplayName = New System.Windows.Forms.TextBox()
        Me.lblSiteName = New System.Windows.Forms.Label()
        Me.lblNewSiteInformation = New System.Windows.Forms.Label()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.PanelItemDescriptions = New System.Windows.Forms.Panel()
        Me.txtBoxItemDescription = New System.Windows.Forms.TextBox()
        Me.PanelAssignSites = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnAddNewGroupToSite = New System.Windows.Forms.Button()
        Me.lblAddUserToSite = New System.Windows.Forms.Label()
        Me.btnAddAccountsToSite = New System.Windows.Forms.Button()
        Me.richtxtAddNote = New System.Windows.Forms.RichTextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PanelSiteInformation.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.PanelItemDescriptions.SuspendLayout()
        Me.PanelAssignSites.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelSiteInformation
        '
        resources.ApplyResources(Me.PanelSiteInformation, "PanelSiteInformation")
        Me.PanelSiteInformation.BackColor = System.Drawing.SystemColors.Control
        Me.PanelSiteInformation.Controls.Add(Me.txtBoxDisplayName)
        Me.PanelSiteInformation.Controls.Add(Me.lblSiteName)
        Me.PanelSiteInformation.Controls.Add(Me.lblNewSiteInformation)
        Me.PanelSiteInformation.Name = "PanelSiteInformation"
        '
        'txtBoxDisplayName
        '
        resources.ApplyResources(Me.txtBoxDisplayName, "txtBoxDisplayName")
        Me.txtBoxDisplayName.Name = "txtBoxDisplayName"
        '
        'lblSiteName
        '
        resources.ApplyResources(Me.lblSiteName, "lblSiteName")
        Me.lblSiteName.Name = "lblSiteName"
        '
        'lblNewSiteInformation
        '
        resources.ApplyResources(Me.lblNewSiteInformation, "lblNewSiteInformation")
        Me.lblNewSiteInformation.Name = "lblNewSiteInformation"
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.btnCancel)
        Me.PanelButtons.Controls.Add(Me.btnCreate)
        resources.ApplyResources(Me.PanelButtons, "PanelButtons")
        Me.PanelButtons.Name = "PanelButtons"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'btnCreate
        '
        resources.ApplyResources(Me.btnCreate, "btnCreate")
        Me.btnCreate.Name = "btnCreate"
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
        Me.PanelAssignSites.Controls.Add(Me.Label6)
        Me.PanelAssignSites.Controls.Add(Me.btnAddNewGroupToSite)
        Me.PanelAssignSites.Controls.Add(Me.lblAddUserToSite)
        Me.PanelAssignSites.Controls.Add(Me.btnAddAccountsToSite)
        Me.PanelAssignSites.Controls.Add(Me.richtxtAddNote)
        Me.PanelAssignSites.Controls.Add(Me.Label13)
        resources.ApplyResources(Me.PanelAssignSites, "PanelAssignSites")
        Me.PanelAssignSites.Name = "PanelAssignSites"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'btnAddNewGroupToSite
        '
        resources.ApplyResources(Me.btnAddNewGroupToSite, "btnAddNewGroupToSite")
        Me.btnAddNewGroupToSite.Name = "btnAddNewGroupToSite"
        Me.btnAddNewGroupToSite.UseVisualStyleBackColor = True
        '
        'lblAddUserToSite
        '
        resources.ApplyResources(Me.lblAddUserToSite, "lblAddUserToSite")
        Me.lblAddUserToSite.Name = "lblAddUserToSite"
        '
        'btnAddAccountsToSite
        '
        resources.ApplyResources(Me.btnAddAccountsToSite, "btnAddAccountsToSite")
        Me.btnAddAccountsToSite.Name = "btnAddAccountsToSite"
        Me.btnAddAccountsToSite.UseVisualStyleBackColor = True
        '
        'richtxtAddNote
        '
        Me.richtxtAddNote.BackColor = System.Drawing.SystemColors.Control
        Me.richtxtAddNote.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.richtxtAddNote, "richtxtAddNote")
        Me.richtxtAddNote.Name = "richtxtAddNote"
        Me.richtxtAddNote.TabStop = False
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'frmCreateSiteWizard
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelAssignSites)
        Me.Controls.Add(Me.PanelSiteInformation)
        Me.Controls.Add(Me.PanelItemDescriptions)
        Me.Controls.Add(Me.PanelButtons)
        Me.Name = "frmCreateSiteWizard"
        Me.TopLevel = True
        Me.PanelSiteInformation.ResumeLayout(False)
        Me.PanelSiteInformation.PerformLayout()
        Me.PanelButtons.ResumeLayout(False)
        Me.PanelItemDescriptions.ResumeLayout(False)
        Me.PanelItemDescriptions.PerformLayout()
        Me.PanelAssignSites.ResumeLayout(False)
        Me.PanelAssignSites.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelSiteInformation As System.Windows.Forms.Panel
    Friend WithEvents PanelAssignSites As System.Windows.Forms.Panel
    Friend WithEvents PanelItemDescriptions As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblNewSiteInformation As System.Windows.Forms.Label
    Friend WithEvents txtBoxDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxItemDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSiteName As System.Windows.Forms.Label
    Friend WithEvents richtxtAddNote As System.Windows.Forms.RichTextBox
    Friend WithEvents lblAddUserToSite As System.Windows.Forms.Label
    Friend WithEvents btnAddAccountsToSite As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnAddNewGroupToSite As System.Windows.Forms.Button
End Class
End Namespace
