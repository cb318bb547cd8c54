Namespace belmemex.accountmanager
Partial Class formEditSite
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

    Friend WithEvents PanelSiteInformation As System.Windows.Forms.Panel
    Friend WithEvents PanelGroupTypes As System.Windows.Forms.Panel
    Friend WithEvents PanelAssignSites As System.Windows.Forms.Panel
    Friend WithEvents PanelItemDescriptions As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtBoxDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxItemDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSiteName As System.Windows.Forms.Label
    Friend WithEvents richtxtAddNote As RichTextBox
    Friend WithEvents PanelTab As Panel
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPageDetails As TabPage
    Friend WithEvents TabPageRoleType As TabPage
    Friend WithEvents TabPageAssignments As TabPage
    Friend WithEvents btnApply As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btnAddGroups As Button
    Friend WithEvents btnAddAccounts As Button
#Region "      Form Declarations - variables, enums, datasets, etc.. "
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formEditSite))
        Me.PanelSiteInformation = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtBoxDisplayName = New System.Windows.Forms.TextBox()
        Me.lblSiteName = New System.Windows.Forms.Label()
        Me.PanelGroupTypes = New System.Windows.Forms.Panel()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.PanelItemDescriptions = New System.Windows.Forms.Panel()
        Me.txtBoxItemDescription = New System.Windows.Forms.TextBox()
        Me.PanelAssignSites = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnAddGroups = New System.Windows.Forms.Button()
        Me.btnAddAccounts = New System.Windows.Forms.Button()
        Me.richtxtAddNote = New System.Windows.Forms.RichTextBox()
        Me.PanelTab = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageDetails = New System.Windows.Forms.TabPage()
        Me.TabPageAssignments = New System.Windows.Forms.TabPage()
        Me.TabPageRoleType = New System.Windows.Forms.TabPage()
        Me.PanelSiteInformation.SuspendLayout()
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
        'PanelSiteInformation
        '
        resources.ApplyResources(Me.PanelSiteInformation, "PanelSiteInformation")
        Me.PanelSiteInformation.BackColor = System.Drawing.SystemColors.Control
        Me.PanelSiteInformation.Controls.Add(Me.Label5)
        Me.PanelSiteInformation.Controls.Add(Me.txtBoxDisplayName)
        Me.PanelSiteInformation.Controls.Add(Me.lblSiteName)
        Me.PanelSiteInformation.Name = "PanelSiteInformation"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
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
        Me.PanelAssignSites.Controls.Add(Me.Label6)
        Me.PanelAssignSites.Controls.Add(Me.Label1)
        Me.PanelAssignSites.Controls.Add(Me.btnAddGroups)
        Me.PanelAssignSites.Controls.Add(Me.btnAddAccounts)
        Me.PanelAssignSites.Controls.Add(Me.richtxtAddNote)
        resources.ApplyResources(Me.PanelAssignSites, "PanelAssignSites")
        Me.PanelAssignSites.Name = "PanelAssignSites"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnAddGroups
        '
        resources.ApplyResources(Me.btnAddGroups, "btnAddGroups")
        Me.btnAddGroups.Name = "btnAddGroups"
        Me.btnAddGroups.UseVisualStyleBackColor = True
        '
        'btnAddAccounts
        '
        resources.ApplyResources(Me.btnAddAccounts, "btnAddAccounts")
        Me.btnAddAccounts.Name = "btnAddAccounts"
        Me.btnAddAccounts.UseVisualStyleBackColor = True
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
        Me.TabPageDetails.Controls.Add(Me.PanelSiteInformation)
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
        'formEditSite
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelTab)
        Me.Controls.Add(Me.PanelItemDescriptions)
        Me.Controls.Add(Me.PanelButtons)
        Me.Name = "formEditSite"
        Me.PanelSiteInformation.ResumeLayout(False)
        Me.PanelSiteInformation.PerformLayout()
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

#End Region


End Class
End Namespace
