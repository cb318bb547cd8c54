Namespace belmemex.accountmanager
Partial Class formEditAgentGroup
    Inherits clsAccountManagerUtil

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelGroupInformation As System.Windows.Forms.Panel
    Friend WithEvents PanelGroupTypes As System.Windows.Forms.Panel
    Friend WithEvents PanelAssignSites As System.Windows.Forms.Panel
    Friend WithEvents PanelItemDescriptions As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtBoxDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxItemDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblGroupName As System.Windows.Forms.Label
    Friend WithEvents richtxtAddNote As System.Windows.Forms.RichTextBox
    Friend WithEvents PanelTab As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageDetails As System.Windows.Forms.TabPage
    Friend WithEvents TabPageRoleType As System.Windows.Forms.TabPage
    Friend WithEvents TabPageAssignments As System.Windows.Forms.TabPage
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnEditGroup As System.Windows.Forms.Button
    Friend WithEvents btnEditAccountAssignments As System.Windows.Forms.Button
    Friend WithEvents btnEditSites As System.Windows.Forms.Button
    Friend WithEvents lblEditAccounts As System.Windows.Forms.Label
    Friend WithEvents lblEditGroups As System.Windows.Forms.Label
    Friend WithEvents lblEditSites As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formEditAgentGroup))
        Me.PanelGroupInformation = New System.Windows.Forms.Panel()
        Me.txtBoxDisplayName = New System.Windows.Forms.TextBox()
        Me.lblGroupName = New System.Windows.Forms.Label()
        Me.txtBoxDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.PanelGroupTypes = New System.Windows.Forms.Panel()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.PanelItemDescriptions = New System.Windows.Forms.Panel()
        Me.txtBoxItemDescription = New System.Windows.Forms.TextBox()
        Me.PanelAssignSites = New System.Windows.Forms.Panel()
        Me.lblEditSites = New System.Windows.Forms.Label()
        Me.lblEditAccounts = New System.Windows.Forms.Label()
        Me.lblEditGroups = New System.Windows.Forms.Label()
        Me.btnEditSites = New System.Windows.Forms.Button()
        Me.btnEditAccountAssignments = New System.Windows.Forms.Button()
        Me.btnEditGroup = New System.Windows.Forms.Button()
        Me.richtxtAddNote = New System.Windows.Forms.RichTextBox()
        Me.PanelTab = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageDetails = New System.Windows.Forms.TabPage()
        Me.TabPageAssignments = New System.Windows.Forms.TabPage()
        Me.TabPageRoleType = New System.Windows.Forms.TabPage()
        Me.PanelGroupInformation.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.PanelItemDescriptions.SuspendLayout()
        Me.PanelAssignSites.SuspendLayout()
        Me.PanelTab.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPageDetails.SuspendLayout()
        Me.TabPageAssignments.SuspendLayout()
        Me.TabPageRoleType.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelGroupInformation
        '
        resources.ApplyResources(Me.PanelGroupInformation, "PanelGroupInformation")
        Me.PanelGroupInformation.BackColor = System.Drawing.SystemColors.Control
        Me.PanelGroupInformation.Controls.Add(Me.txtBoxDisplayName)
        Me.PanelGroupInformation.Controls.Add(Me.lblGroupName)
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
        resources.ApplyResources(Me.PanelGroupTypes, "PanelGroupTypes")
        Me.PanelGroupTypes.Name = "PanelGroupTypes"
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.btnCancel)
        Me.PanelButtons.Controls.Add(Me.btnApply)
        Me.PanelButtons.Controls.Add(Me.btnOK)
        resources.ApplyResources(Me.PanelButtons, "PanelButtons")
        Me.PanelButtons.Name = "PanelButtons"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Name = "btnApply"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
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
        Me.PanelAssignSites.Controls.Add(Me.lblEditSites)
        Me.PanelAssignSites.Controls.Add(Me.lblEditAccounts)
        Me.PanelAssignSites.Controls.Add(Me.lblEditGroups)
        Me.PanelAssignSites.Controls.Add(Me.btnEditSites)
        Me.PanelAssignSites.Controls.Add(Me.btnEditAccountAssignments)
        Me.PanelAssignSites.Controls.Add(Me.btnEditGroup)
        Me.PanelAssignSites.Controls.Add(Me.richtxtAddNote)
        resources.ApplyResources(Me.PanelAssignSites, "PanelAssignSites")
        Me.PanelAssignSites.Name = "PanelAssignSites"
        '
        'lblEditSites
        '
        resources.ApplyResources(Me.lblEditSites, "lblEditSites")
        Me.lblEditSites.Name = "lblEditSites"
        '
        'lblEditAccounts
        '
        resources.ApplyResources(Me.lblEditAccounts, "lblEditAccounts")
        Me.lblEditAccounts.Name = "lblEditAccounts"
        '
        'lblEditGroups
        '
        resources.ApplyResources(Me.lblEditGroups, "lblEditGroups")
        Me.lblEditGroups.Name = "lblEditGroups"
        '
        'btnEditSites
        '
        resources.ApplyResources(Me.btnEditSites, "btnEditSites")
        Me.btnEditSites.Name = "btnEditSites"
        Me.btnEditSites.UseVisualStyleBackColor = True
        '
        'btnEditAccountAssignments
        '
        resources.ApplyResources(Me.btnEditAccountAssignments, "btnEditAccountAssignments")
        Me.btnEditAccountAssignments.Name = "btnEditAccountAssignments"
        Me.btnEditAccountAssignments.UseVisualStyleBackColor = True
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
        'PanelTab
        '
        Me.PanelTab.Controls.Add(Me.TabControl1)
        resources.ApplyResources(Me.PanelTab, "PanelTab")
        Me.PanelTab.Name = "PanelTab"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageDetails)
        Me.TabControl1.Controls.Add(Me.TabPageAssignments)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPageDetails
        '
        Me.TabPageDetails.Controls.Add(Me.PanelGroupInformation)
        resources.ApplyResources(Me.TabPageDetails, "TabPageDetails")
        Me.TabPageDetails.Name = "TabPageDetails"
        '
        'TabPageAssignments
        '
        Me.TabPageAssignments.Controls.Add(Me.PanelAssignSites)
        resources.ApplyResources(Me.TabPageAssignments, "TabPageAssignments")
        Me.TabPageAssignments.Name = "TabPageAssignments"
        '
        'TabPageRoleType
        '
        Me.TabPageRoleType.Controls.Add(Me.PanelGroupTypes)
        resources.ApplyResources(Me.TabPageRoleType, "TabPageRoleType")
        Me.TabPageRoleType.Name = "TabPageRoleType"
        '
        'formEditAgentGroup
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelTab)
        Me.Controls.Add(Me.PanelItemDescriptions)
        Me.Controls.Add(Me.PanelButtons)
        Me.Name = "formEditAgentGroup"
        Me.TopLevel = True
        Me.PanelGroupInformation.ResumeLayout(False)
        Me.PanelGroupInformation.PerformLayout()
        Me.PanelButtons.ResumeLayout(False)
        Me.PanelItemDescriptions.ResumeLayout(False)
        Me.PanelItemDescriptions.PerformLayout()
        Me.PanelAssignSites.ResumeLayout(False)
        Me.PanelTab.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageDetails.ResumeLayout(False)
        Me.TabPageAssignments.ResumeLayout(False)
        Me.TabPageRoleType.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
