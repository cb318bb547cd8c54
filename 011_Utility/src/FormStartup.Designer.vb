<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormStartup
    Inherits Form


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

    Friend WithEvents serverKeyGB As System.Windows.Forms.GroupBox
    Friend WithEvents informationGB As System.Windows.Forms.GroupBox
    Friend WithEvents licenseKeyGB As System.Windows.Forms.GroupBox
    Friend WithEvents DatabaseGB As System.Windows.Forms.GroupBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents busBtn As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormStartup))
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.serverKeyGB = New System.Windows.Forms.GroupBox()
        Me.serverKeyBtn = New System.Windows.Forms.Button()
        Me.SeverKeyDescription = New System.Windows.Forms.Label()
        Me.licenseKeyGB = New System.Windows.Forms.GroupBox()
        Me.licenseKeyBtn = New System.Windows.Forms.Button()
        Me.LKDescription = New System.Windows.Forms.Label()
        Me.informationGB = New System.Windows.Forms.GroupBox()
        Me.infoBtn = New System.Windows.Forms.Button()
        Me.informationLabel = New System.Windows.Forms.Label()
        Me.DatabaseGB = New System.Windows.Forms.GroupBox()
        Me.lblDBDiscription = New System.Windows.Forms.Label()
        Me.databaseBtn = New System.Windows.Forms.Button()
        Me.versionLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.busBtn = New System.Windows.Forms.Button()
        Me.PanelChild.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.serverKeyGB.SuspendLayout()
        Me.licenseKeyGB.SuspendLayout()
        Me.informationGB.SuspendLayout()
        Me.DatabaseGB.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.FlowLayoutPanel1)
        Me.PanelChild.Controls.Add(Me.versionLabel)
        resources.ApplyResources(Me.PanelChild, "PanelChild")
        Me.PanelChild.Name = "PanelChild"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.BackColor = System.Drawing.Color.White
        Me.FlowLayoutPanel1.Controls.Add(Me.serverKeyGB)
        Me.FlowLayoutPanel1.Controls.Add(Me.licenseKeyGB)
        Me.FlowLayoutPanel1.Controls.Add(Me.informationGB)
        Me.FlowLayoutPanel1.Controls.Add(Me.DatabaseGB)
        Me.FlowLayoutPanel1.Controls.Add(Me.GroupBox1)
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        '
        'serverKeyGB
        '
        Me.serverKeyGB.Controls.Add(Me.serverKeyBtn)
        Me.serverKeyGB.Controls.Add(Me.SeverKeyDescription)
        resources.ApplyResources(Me.serverKeyGB, "serverKeyGB")
        Me.serverKeyGB.Name = "serverKeyGB"
        Me.serverKeyGB.TabStop = False
        '
        'serverKeyBtn
        '
        Me.serverKeyBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.serverKeyBtn, "serverKeyBtn")
        Me.serverKeyBtn.Name = "serverKeyBtn"
        Me.serverKeyBtn.UseVisualStyleBackColor = False
        '
        'SeverKeyDescription
        '
        resources.ApplyResources(Me.SeverKeyDescription, "SeverKeyDescription")
        Me.SeverKeyDescription.Name = "SeverKeyDescription"
        '
        'licenseKeyGB
        '
        Me.licenseKeyGB.Controls.Add(Me.licenseKeyBtn)
        Me.licenseKeyGB.Controls.Add(Me.LKDescription)
        resources.ApplyResources(Me.licenseKeyGB, "licenseKeyGB")
        Me.licenseKeyGB.Name = "licenseKeyGB"
        Me.licenseKeyGB.TabStop = False
        '
        'licenseKeyBtn
        '
        Me.licenseKeyBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.licenseKeyBtn, "licenseKeyBtn")
        Me.licenseKeyBtn.Name = "licenseKeyBtn"
        Me.licenseKeyBtn.UseVisualStyleBackColor = False
        '
        'LKDescription
        '
        resources.ApplyResources(Me.LKDescription, "LKDescription")
        Me.LKDescription.Name = "LKDescription"
        '
        'informationGB
        '
        Me.informationGB.Controls.Add(Me.infoBtn)
        Me.informationGB.Controls.Add(Me.informationLabel)
        resources.ApplyResources(Me.informationGB, "informationGB")
        Me.informationGB.Name = "informationGB"
        Me.informationGB.TabStop = False
        '
        'infoBtn
        '
        Me.infoBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.infoBtn, "infoBtn")
        Me.infoBtn.Name = "infoBtn"
        Me.infoBtn.UseVisualStyleBackColor = False
        '
        'informationLabel
        '
        resources.ApplyResources(Me.informationLabel, "informationLabel")
        Me.informationLabel.Name = "informationLabel"
        '
        'DatabaseGB
        '
        Me.DatabaseGB.Controls.Add(Me.lblDBDiscription)
        Me.DatabaseGB.Controls.Add(Me.databaseBtn)
        resources.ApplyResources(Me.DatabaseGB, "DatabaseGB")
        Me.DatabaseGB.Name = "DatabaseGB"
        Me.DatabaseGB.TabStop = False
        '
        'lblDBDiscription
        '
        resources.ApplyResources(Me.lblDBDiscription, "lblDBDiscription")
        Me.lblDBDiscription.Name = "lblDBDiscription"
        '
        'databaseBtn
        '
        Me.databaseBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.databaseBtn, "databaseBtn")
        Me.databaseBtn.Name = "databaseBtn"
        Me.databaseBtn.UseVisualStyleBackColor = False
        '
        'versionLabel
        '
        resources.ApplyResources(Me.versionLabel, "versionLabel")
        Me.versionLabel.Name = "versionLabel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.busBtn)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'busBtn
        '
        Me.busBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.busBtn, "busBtn")
        Me.busBtn.Name = "busBtn"
        Me.busBtn.UseVisualStyleBackColor = False
        '
        'FormStartup
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormStartup"
        Me.PanelChild.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.serverKeyGB.ResumeLayout(False)
        Me.licenseKeyGB.ResumeLayout(False)
        Me.informationGB.ResumeLayout(False)
        Me.DatabaseGB.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents lblDBDiscription As System.Windows.Forms.Label
    Friend WithEvents LKDescription As System.Windows.Forms.Label
    Friend WithEvents versionLabel As System.Windows.Forms.Label
    Friend WithEvents informationLabel As System.Windows.Forms.Label
    Friend WithEvents databaseBtn As System.Windows.Forms.Button
    Friend WithEvents licenseKeyBtn As System.Windows.Forms.Button
    Friend WithEvents serverKeyBtn As System.Windows.Forms.Button
    Friend WithEvents infoBtn As System.Windows.Forms.Button
    Friend WithEvents SeverKeyDescription As System.Windows.Forms.Label
End Class
