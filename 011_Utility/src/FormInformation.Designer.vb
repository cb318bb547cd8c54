<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInformation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInformation))
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.dbVersionTB = New System.Windows.Forms.TextBox()
        Me.dbVersionLabel = New System.Windows.Forms.Label()
        Me.serialTB = New System.Windows.Forms.TextBox()
        Me.serialLabel = New System.Windows.Forms.Label()
        Me.modelTB = New System.Windows.Forms.TextBox()
        Me.modelLabel = New System.Windows.Forms.Label()
        Me.appTB = New System.Windows.Forms.TextBox()
        Me.appLabel = New System.Windows.Forms.Label()
        Me.featuresTB = New System.Windows.Forms.TextBox()
        Me.featuresLabel = New System.Windows.Forms.Label()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.installedTB = New System.Windows.Forms.TextBox()
        Me.installedLabel = New System.Windows.Forms.Label()
        Me.installedTechsTB = New System.Windows.Forms.TextBox()
        Me.modeTB = New System.Windows.Forms.TextBox()
        Me.companyTB = New System.Windows.Forms.TextBox()
        Me.installedTechsLabel = New System.Windows.Forms.Label()
        Me.modeLabel = New System.Windows.Forms.Label()
        Me.companyLabel = New System.Windows.Forms.Label()
        Me.appInfoLB = New System.Windows.Forms.Label()
        Me.licensedToLB = New System.Windows.Forms.Label()
        Me.appModeLB = New System.Windows.Forms.Label()
        Me.installedDirectoryLB = New System.Windows.Forms.Label()
        Me.dbVersionLB = New System.Windows.Forms.Label()
        Me.modelLB = New System.Windows.Forms.Label()
        Me.serialNumberLB = New System.Windows.Forms.Label()
        Me.installedTechLB = New System.Windows.Forms.Label()
        Me.activatedFeaturesLB = New System.Windows.Forms.Label()
        Me.PanelChild.SuspendLayout()
        Me.SuspendLayout
        '
        'PanelChild
        '
        Me.PanelChild.Controls.Add(Me.activatedFeaturesLB)
        Me.PanelChild.Controls.Add(Me.installedTechLB)
        Me.PanelChild.Controls.Add(Me.serialNumberLB)
        Me.PanelChild.Controls.Add(Me.modelLB)
        Me.PanelChild.Controls.Add(Me.dbVersionLB)
        Me.PanelChild.Controls.Add(Me.installedDirectoryLB)
        Me.PanelChild.Controls.Add(Me.appModeLB)
        Me.PanelChild.Controls.Add(Me.licensedToLB)
        Me.PanelChild.Controls.Add(Me.appInfoLB)
        Me.PanelChild.Controls.Add(Me.dbVersionTB)
        Me.PanelChild.Controls.Add(Me.dbVersionLabel)
        Me.PanelChild.Controls.Add(Me.serialTB)
        Me.PanelChild.Controls.Add(Me.serialLabel)
        Me.PanelChild.Controls.Add(Me.modelTB)
        Me.PanelChild.Controls.Add(Me.modelLabel)
        Me.PanelChild.Controls.Add(Me.appTB)
        Me.PanelChild.Controls.Add(Me.appLabel)
        Me.PanelChild.Controls.Add(Me.featuresTB)
        Me.PanelChild.Controls.Add(Me.featuresLabel)
        Me.PanelChild.Controls.Add(Me.headerLabel)
        Me.PanelChild.Controls.Add(Me.installedTB)
        Me.PanelChild.Controls.Add(Me.installedLabel)
        Me.PanelChild.Controls.Add(Me.installedTechsTB)
        Me.PanelChild.Controls.Add(Me.modeTB)
        Me.PanelChild.Controls.Add(Me.companyTB)
        Me.PanelChild.Controls.Add(Me.installedTechsLabel)
        Me.PanelChild.Controls.Add(Me.modeLabel)
        Me.PanelChild.Controls.Add(Me.companyLabel)
        resources.ApplyResources(Me.PanelChild, "PanelChild")
        Me.PanelChild.Name = "PanelChild"
        '
        'dbVersionTB
        '
        resources.ApplyResources(Me.dbVersionTB, "dbVersionTB")
        Me.dbVersionTB.Name = "dbVersionTB"
        '
        'dbVersionLabel
        '
        resources.ApplyResources(Me.dbVersionLabel, "dbVersionLabel")
        Me.dbVersionLabel.Name = "dbVersionLabel"
        '
        'serialTB
        '
        resources.ApplyResources(Me.serialTB, "serialTB")
        Me.serialTB.Name = "serialTB"
        '
        'serialLabel
        '
        resources.ApplyResources(Me.serialLabel, "serialLabel")
        Me.serialLabel.Name = "serialLabel"
        '
        'modelTB
        '
        resources.ApplyResources(Me.modelTB, "modelTB")
        Me.modelTB.Name = "modelTB"
        '
        'modelLabel
        '
        resources.ApplyResources(Me.modelLabel, "modelLabel")
        Me.modelLabel.Name = "modelLabel"
        '
        'appTB
        '
        resources.ApplyResources(Me.appTB, "appTB")
        Me.appTB.Name = "appTB"
        '
        'appLabel
        '
        resources.ApplyResources(Me.appLabel, "appLabel")
        Me.appLabel.Name = "appLabel"
        '
        'featuresTB
        '
        resources.ApplyResources(Me.featuresTB, "featuresTB")
        Me.featuresTB.Name = "featuresTB"
        '
        'featuresLabel
        '
        resources.ApplyResources(Me.featuresLabel, "featuresLabel")
        Me.featuresLabel.Name = "featuresLabel"
        '
        'headerLabel
        '
        resources.ApplyResources(Me.headerLabel, "headerLabel")
        Me.headerLabel.Name = "headerLabel"
        '
        'installedTB
        '
        resources.ApplyResources(Me.installedTB, "installedTB")
        Me.installedTB.Name = "installedTB"
        '
        'installedLabel
        '
        resources.ApplyResources(Me.installedLabel, "installedLabel")
        Me.installedLabel.Name = "installedLabel"
        '
        'installedTechsTB
        '
        resources.ApplyResources(Me.installedTechsTB, "installedTechsTB")
        Me.installedTechsTB.Name = "installedTechsTB"
        '
        'modeTB
        '
        resources.ApplyResources(Me.modeTB, "modeTB")
        Me.modeTB.Name = "modeTB"
        '
        'companyTB
        '
        resources.ApplyResources(Me.companyTB, "companyTB")
        Me.companyTB.Name = "companyTB"
        '
        'installedTechsLabel
        '
        resources.ApplyResources(Me.installedTechsLabel, "installedTechsLabel")
        Me.installedTechsLabel.Name = "installedTechsLabel"
        '
        'modeLabel
        '
        resources.ApplyResources(Me.modeLabel, "modeLabel")
        Me.modeLabel.Name = "modeLabel"
        '
        'companyLabel
        '
        resources.ApplyResources(Me.companyLabel, "companyLabel")
        Me.companyLabel.Name = "companyLabel"
        '
        'appInfoLB
        '
        Me.appInfoLB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.appInfoLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.appInfoLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.appInfoLB, "appInfoLB")
        Me.appInfoLB.Name = "appInfoLB"
        '
        'licensedToLB
        '
        Me.licensedToLB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.licensedToLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.licensedToLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.licensedToLB, "licensedToLB")
        Me.licensedToLB.Name = "licensedToLB"
        '
        'appModeLB
        '
        Me.appModeLB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.appModeLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.appModeLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.appModeLB, "appModeLB")
        Me.appModeLB.Name = "appModeLB"
        '
        'installedDirectoryLB
        '
        Me.installedDirectoryLB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.installedDirectoryLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.installedDirectoryLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.installedDirectoryLB, "installedDirectoryLB")
        Me.installedDirectoryLB.Name = "installedDirectoryLB"
        '
        'dbVersionLB
        '
        Me.dbVersionLB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.dbVersionLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dbVersionLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.dbVersionLB, "dbVersionLB")
        Me.dbVersionLB.Name = "dbVersionLB"
        '
        'modelLB
        '
        Me.modelLB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.modelLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.modelLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.modelLB, "modelLB")
        Me.modelLB.Name = "modelLB"
        '
        'serialNumberLB
        '
        Me.serialNumberLB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.serialNumberLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.serialNumberLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.serialNumberLB, "serialNumberLB")
        Me.serialNumberLB.Name = "serialNumberLB"
        '
        'installedTechLB
        '
        Me.installedTechLB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.installedTechLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.installedTechLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.installedTechLB, "installedTechLB")
        Me.installedTechLB.Name = "installedTechLB"
        '
        'activatedFeaturesLB
        '
        Me.activatedFeaturesLB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.activatedFeaturesLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.activatedFeaturesLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.activatedFeaturesLB, "activatedFeaturesLB")
        Me.activatedFeaturesLB.Name = "activatedFeaturesLB"
        '
        'FormInformation
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormInformation"
        Me.PanelChild.ResumeLayout(false)
        Me.PanelChild.PerformLayout
        Me.ResumeLayout(false)

End Sub

    Public WithEvents PanelChild As Panel
    Friend WithEvents companyLabel As Label
    Friend WithEvents modeTB As TextBox
    Friend WithEvents companyTB As TextBox
    Friend WithEvents installedTechsLabel As Label
    Friend WithEvents modeLabel As Label
    Friend WithEvents installedTechsTB As TextBox
    Friend WithEvents installedTB As TextBox
    Friend WithEvents installedLabel As Label
    Friend WithEvents headerLabel As Label
    Friend WithEvents featuresTB As TextBox
    Friend WithEvents featuresLabel As Label
    Friend WithEvents appTB As TextBox
    Friend WithEvents appLabel As Label
    Friend WithEvents modelTB As TextBox
    Friend WithEvents serialTB As TextBox
    Friend WithEvents serialLabel As Label
    Friend WithEvents modelLabel As Label
    Friend WithEvents dbVersionTB As TextBox
    Friend WithEvents dbVersionLabel As Label
    Friend WithEvents appInfoLB As Label
    Friend WithEvents licensedToLB As Label
    Friend WithEvents appModeLB As Label
    Friend WithEvents installedDirectoryLB As Label
    Friend WithEvents dbVersionLB As Label
    Friend WithEvents modelLB As Label
    Friend WithEvents serialNumberLB As Label
    Friend WithEvents installedTechLB As Label
    Friend WithEvents activatedFeaturesLB As Label
End Class
