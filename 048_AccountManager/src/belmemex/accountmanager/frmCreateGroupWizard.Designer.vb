Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateGroupWizard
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCreateGroupWizard))
        Me.PanelGroupInformation = New System.Windows.Forms.Panel()
        Me.txtBoxDisplayName = New System.Windows.Forms.TextBox()
        Me.lblGroupName = New System.Windows.Forms.Label()
        Me.lblNewGroupInformation = New System.Windows.Forms.Label()
        Me.txtBoxDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.PanelGroupTypes = New System.Windows.Forms.Panel()
        Me.lblSelectAnGroupType = New System.Windows.Forms.Label()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.txtBoxItemDescription = New System.Windows.Forms.TextBox()
        Me.PanelAssignSites = New System.Windows.Forms.Panel()
        Me.lblAddUserToGroup = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnAddAccounts = New System.Windows.Forms.Button()
        Me.btnEditGroup = New System.Windows.Forms.Button()
        Me.richtxtAddNote = New System.Windows.Forms.RichTextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PanelGroupInformation.SuspendLayout()
        Me.PanelGroupTypes.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.PanelAssignSites.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelGroupInformation
        '
        resources.ApplyResources(Me.PanelGroupInformation, "PanelGroupInformation")
        Me.PanelGroupInformation.BackColor = System.Drawing.SystemColors.Control
        Me.PanelGroupInformation.Controls.Add(Me.txtBoxDisplayName)
        Me.PanelGroupInformation.Controls.Add(Me.lblGroupName)
        Me.PanelGroupInformation.Controls.Add(Me.lblNewGroupInformation)
        Me.PanelGroupInformation.Controls.Add(Me.txtBoxDescription)
        Me.PanelGroupInformation.Controls.Add(Me.lblDescription)
        Me.PanelGroupInformation.Name = "PanelGroupInformation"
        '
        'txtBoxDisplayName
        '
        resources.ApplyResources(Me.txtBoxDisplayName, "txtBoxDisplayName")
        Me.txtBoxDisplayName.Name = "txtBoxDisplayName"
        '
        'lblGroupName
        '
        resources.ApplyResources(Me.lblGroupName, "lblGroupName")
        Me.lblGroupName.Name = "lblGroupName"
        '
        'lblNewGroupInformation
        '
        resources.ApplyResources(Me.lblNewGroupInformation, "lblNewGroupInformation")
        Me.lblNewGroupInformation.Name = "lblNewGroupInformation"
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
        'PanelGroupTypes
        '
        Me.PanelGroupTypes.BackColor = System.Drawing.SystemColors.Control
        Me.PanelGroupTypes.Controls.Add(Me.lblSelectAnGroupType)
        resources.ApplyResources(Me.PanelGroupTypes, "PanelGroupTypes")
        Me.PanelGroupTypes.Name = "PanelGroupTypes"
        '
        'lblSelectAnGroupType
        '
        resources.ApplyResources(Me.lblSelectAnGroupType, "lblSelectAnGroupType")
        Me.lblSelectAnGroupType.Name = "lblSelectAnGroupType"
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
        'txtBoxItemDescription
        '
        resources.ApplyResources(Me.txtBoxItemDescription, "txtBoxItemDescription")
        Me.txtBoxItemDescription.BackColor = System.Drawing.SystemColors.Control
        Me.txtBoxItemDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBoxItemDescription.Name = "txtBoxItemDescription"
        Me.txtBoxItemDescription.ReadOnly = True
        Me.txtBoxItemDescription.TabStop = False
        '
        'PanelAssignSites
        '
        Me.PanelAssignSites.BackColor = System.Drawing.SystemColors.Control
        Me.PanelAssignSites.Controls.Add(Me.lblAddUserToGroup)
        Me.PanelAssignSites.Controls.Add(Me.Label1)
        Me.PanelAssignSites.Controls.Add(Me.btnAddAccounts)
        Me.PanelAssignSites.Controls.Add(Me.btnEditGroup)
        Me.PanelAssignSites.Controls.Add(Me.richtxtAddNote)
        Me.PanelAssignSites.Controls.Add(Me.Label13)
        resources.ApplyResources(Me.PanelAssignSites, "PanelAssignSites")
        Me.PanelAssignSites.Name = "PanelAssignSites"
        '
        'lblAddUserToGroup
        '
        resources.ApplyResources(Me.lblAddUserToGroup, "lblAddUserToGroup")
        Me.lblAddUserToGroup.Name = "lblAddUserToGroup"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnAddAccounts
        '
        resources.ApplyResources(Me.btnAddAccounts, "btnAddAccounts")
        Me.btnAddAccounts.Name = "btnAddAccounts"
        Me.btnAddAccounts.UseVisualStyleBackColor = True
        '
        'btnEditGroup
        '
        resources.ApplyResources(Me.btnEditGroup, "btnEditGroup")
        Me.btnEditGroup.Name = "btnEditGroup"
        Me.btnEditGroup.UseVisualStyleBackColor = True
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
        'frmCreateGroupWizard
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.txtBoxItemDescription)
        Me.Controls.Add(Me.PanelAssignSites)
        Me.Controls.Add(Me.PanelGroupTypes)
        Me.Controls.Add(Me.PanelGroupInformation)
        Me.Controls.Add(Me.PanelButtons)
        Me.Name = "frmCreateGroupWizard"
        Me.PanelGroupInformation.ResumeLayout(False)
        Me.PanelGroupInformation.PerformLayout()
        Me.PanelGroupTypes.ResumeLayout(False)
        Me.PanelGroupTypes.PerformLayout()
        Me.PanelButtons.ResumeLayout(False)
        Me.PanelAssignSites.ResumeLayout(False)
        Me.PanelAssignSites.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelGroupInformation As System.Windows.Forms.Panel
    Friend WithEvents PanelGroupTypes As System.Windows.Forms.Panel
    Friend WithEvents PanelAssignSites As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblNewGroupInformation As System.Windows.Forms.Label
    Friend WithEvents lblSelectAnGroupType As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtBoxDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxItemDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblGroupName As System.Windows.Forms.Label
    Friend WithEvents richtxtAddNote As System.Windows.Forms.RichTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnEditGroup As System.Windows.Forms.Button
    Friend WithEvents lblAddUserToGroup As System.Windows.Forms.Label
    Friend WithEvents btnAddAccounts As System.Windows.Forms.Button
End Class
End Namespace
