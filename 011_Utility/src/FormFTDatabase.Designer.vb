<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormFTDatabase
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFTDatabase))
        Me.dbDescription = New System.Windows.Forms.Label()
        Me.clearDescription = New System.Windows.Forms.Label()
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.backupLabel = New System.Windows.Forms.Label()
        Me.backupDBBtn = New System.Windows.Forms.Button()
        Me.errorLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.detachDBBtn = New System.Windows.Forms.Button()
        Me.attachDBBtn = New System.Windows.Forms.Button()
        Me.clearDBBtn = New System.Windows.Forms.Button()
        Me.diagnosticLabel1 = New System.Windows.Forms.Label()
        Me.localDBBtn = New System.Windows.Forms.Button()
        Me.locaDBLabel = New System.Windows.Forms.Label()
        Me.diagnosticsBtn1 = New System.Windows.Forms.Button()
        Me.serverConnectionPanel = New System.Windows.Forms.Panel()
        Me.securityBtn = New System.Windows.Forms.Button()
        Me.wsSecurityCB = New System.Windows.Forms.ComboBox()
        Me.wsSecurityLabel = New System.Windows.Forms.Label()
        Me.portCB = New System.Windows.Forms.CheckBox()
        Me.rightsTestBtn = New System.Windows.Forms.Button()
        Me.testServerBtn = New System.Windows.Forms.Button()
        Me.portLabel = New System.Windows.Forms.Label()
        Me.portTB = New System.Windows.Forms.TextBox()
        Me.submitBtn = New System.Windows.Forms.Button()
        Me.dbToolsPanel = New System.Windows.Forms.Panel()
        Me.diagnosticsBtn2 = New System.Windows.Forms.Button()
        Me.dbToolsLabel = New System.Windows.Forms.Label()
        Me.diagnosticLabel2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.webServicesRB = New System.Windows.Forms.RadioButton()
        Me.secSqlRB = New System.Windows.Forms.RadioButton()
        Me.secWinRB = New System.Windows.Forms.RadioButton()
        Me.serverTB = New System.Windows.Forms.TextBox()
        Me.databaseTB = New System.Windows.Forms.TextBox()
        Me.connectionNameTB = New System.Windows.Forms.TextBox()
        Me.serverLabel = New System.Windows.Forms.Label()
        Me.databaseLabel = New System.Windows.Forms.Label()
        Me.connectionLabel = New System.Windows.Forms.Label()
        Me.networkLabel = New System.Windows.Forms.Label()
        Me.passwordLabel = New System.Windows.Forms.Label()
        Me.logInLabel = New System.Windows.Forms.Label()
        Me.passwordTB = New System.Windows.Forms.TextBox()
        Me.logInTB = New System.Windows.Forms.TextBox()
        Me.PanelChild.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.serverConnectionPanel.SuspendLayout()
        Me.dbToolsPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dbDescription
        '
        Me.dbDescription.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.dbDescription, "dbDescription")
        Me.dbDescription.Name = "dbDescription"
        '
        'clearDescription
        '
        Me.clearDescription.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.clearDescription, "clearDescription")
        Me.clearDescription.Name = "clearDescription"
        '
        'PanelChild
        '
        Me.PanelChild.Controls.Add(Me.SplitContainer1)
        resources.ApplyResources(Me.PanelChild, "PanelChild")
        Me.PanelChild.Name = "PanelChild"
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.backupLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.backupDBBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.errorLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.detachDBBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.dbDescription)
        Me.SplitContainer1.Panel1.Controls.Add(Me.attachDBBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.clearDescription)
        Me.SplitContainer1.Panel1.Controls.Add(Me.clearDBBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.diagnosticLabel1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.localDBBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.locaDBLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.diagnosticsBtn1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.serverConnectionPanel)
        '
        'backupLabel
        '
        Me.backupLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.backupLabel, "backupLabel")
        Me.backupLabel.Name = "backupLabel"
        '
        'backupDBBtn
        '
        Me.backupDBBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.backupDBBtn, "backupDBBtn")
        Me.backupDBBtn.Name = "backupDBBtn"
        Me.backupDBBtn.UseVisualStyleBackColor = False
        '
        'errorLabel
        '
        Me.errorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.errorLabel, "errorLabel")
        Me.errorLabel.Name = "errorLabel"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'detachDBBtn
        '
        Me.detachDBBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.detachDBBtn, "detachDBBtn")
        Me.detachDBBtn.Name = "detachDBBtn"
        Me.detachDBBtn.UseVisualStyleBackColor = False
        '
        'attachDBBtn
        '
        Me.attachDBBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.attachDBBtn, "attachDBBtn")
        Me.attachDBBtn.Name = "attachDBBtn"
        Me.attachDBBtn.UseVisualStyleBackColor = False
        '
        'clearDBBtn
        '
        Me.clearDBBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.clearDBBtn, "clearDBBtn")
        Me.clearDBBtn.Name = "clearDBBtn"
        Me.clearDBBtn.UseVisualStyleBackColor = False
        '
        'diagnosticLabel1
        '
        Me.diagnosticLabel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.diagnosticLabel1, "diagnosticLabel1")
        Me.diagnosticLabel1.Name = "diagnosticLabel1"
        '
        'localDBBtn
        '
        Me.localDBBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.localDBBtn, "localDBBtn")
        Me.localDBBtn.Name = "localDBBtn"
        Me.localDBBtn.UseVisualStyleBackColor = False
        '
        'locaDBLabel
        '
        Me.locaDBLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.locaDBLabel, "locaDBLabel")
        Me.locaDBLabel.Name = "locaDBLabel"
        '
        'diagnosticsBtn1
        '
        Me.diagnosticsBtn1.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.diagnosticsBtn1, "diagnosticsBtn1")
        Me.diagnosticsBtn1.Name = "diagnosticsBtn1"
        Me.diagnosticsBtn1.UseVisualStyleBackColor = False
        '
        'serverConnectionPanel
        '
        Me.serverConnectionPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.serverConnectionPanel.Controls.Add(Me.securityBtn)
        Me.serverConnectionPanel.Controls.Add(Me.wsSecurityCB)
        Me.serverConnectionPanel.Controls.Add(Me.wsSecurityLabel)
        Me.serverConnectionPanel.Controls.Add(Me.portCB)
        Me.serverConnectionPanel.Controls.Add(Me.rightsTestBtn)
        Me.serverConnectionPanel.Controls.Add(Me.testServerBtn)
        Me.serverConnectionPanel.Controls.Add(Me.portLabel)
        Me.serverConnectionPanel.Controls.Add(Me.portTB)
        Me.serverConnectionPanel.Controls.Add(Me.submitBtn)
        Me.serverConnectionPanel.Controls.Add(Me.dbToolsPanel)
        Me.serverConnectionPanel.Controls.Add(Me.GroupBox1)
        Me.serverConnectionPanel.Controls.Add(Me.serverTB)
        Me.serverConnectionPanel.Controls.Add(Me.databaseTB)
        Me.serverConnectionPanel.Controls.Add(Me.connectionNameTB)
        Me.serverConnectionPanel.Controls.Add(Me.serverLabel)
        Me.serverConnectionPanel.Controls.Add(Me.databaseLabel)
        Me.serverConnectionPanel.Controls.Add(Me.connectionLabel)
        Me.serverConnectionPanel.Controls.Add(Me.networkLabel)
        Me.serverConnectionPanel.Controls.Add(Me.passwordLabel)
        Me.serverConnectionPanel.Controls.Add(Me.logInLabel)
        Me.serverConnectionPanel.Controls.Add(Me.passwordTB)
        Me.serverConnectionPanel.Controls.Add(Me.logInTB)
        resources.ApplyResources(Me.serverConnectionPanel, "serverConnectionPanel")
        Me.serverConnectionPanel.Name = "serverConnectionPanel"
        '
        'securityBtn
        '
        Me.securityBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.securityBtn, "securityBtn")
        Me.securityBtn.Name = "securityBtn"
        Me.securityBtn.UseVisualStyleBackColor = False
        '
        'wsSecurityCB
        '
        Me.wsSecurityCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.wsSecurityCB, "wsSecurityCB")
        Me.wsSecurityCB.FormattingEnabled = True
        Me.wsSecurityCB.Name = "wsSecurityCB"
        '
        'wsSecurityLabel
        '
        Me.wsSecurityLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.wsSecurityLabel, "wsSecurityLabel")
        Me.wsSecurityLabel.Name = "wsSecurityLabel"
        '
        'portCB
        '
        resources.ApplyResources(Me.portCB, "portCB")
        Me.portCB.Name = "portCB"
        Me.portCB.UseVisualStyleBackColor = True
        '
        'rightsTestBtn
        '
        Me.rightsTestBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.rightsTestBtn, "rightsTestBtn")
        Me.rightsTestBtn.Name = "rightsTestBtn"
        Me.rightsTestBtn.UseVisualStyleBackColor = False
        '
        'testServerBtn
        '
        Me.testServerBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.testServerBtn, "testServerBtn")
        Me.testServerBtn.Name = "testServerBtn"
        Me.testServerBtn.UseVisualStyleBackColor = False
        '
        'portLabel
        '
        Me.portLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.portLabel, "portLabel")
        Me.portLabel.Name = "portLabel"
        '
        'portTB
        '
        resources.ApplyResources(Me.portTB, "portTB")
        Me.portTB.Name = "portTB"
        '
        'submitBtn
        '
        Me.submitBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.submitBtn, "submitBtn")
        Me.submitBtn.Name = "submitBtn"
        Me.submitBtn.UseVisualStyleBackColor = False
        '
        'dbToolsPanel
        '
        Me.dbToolsPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dbToolsPanel.Controls.Add(Me.diagnosticsBtn2)
        Me.dbToolsPanel.Controls.Add(Me.dbToolsLabel)
        Me.dbToolsPanel.Controls.Add(Me.diagnosticLabel2)
        resources.ApplyResources(Me.dbToolsPanel, "dbToolsPanel")
        Me.dbToolsPanel.Name = "dbToolsPanel"
        '
        'diagnosticsBtn2
        '
        Me.diagnosticsBtn2.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.diagnosticsBtn2, "diagnosticsBtn2")
        Me.diagnosticsBtn2.Name = "diagnosticsBtn2"
        Me.diagnosticsBtn2.UseVisualStyleBackColor = False
        '
        'dbToolsLabel
        '
        resources.ApplyResources(Me.dbToolsLabel, "dbToolsLabel")
        Me.dbToolsLabel.Name = "dbToolsLabel"
        '
        'diagnosticLabel2
        '
        Me.diagnosticLabel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.diagnosticLabel2, "diagnosticLabel2")
        Me.diagnosticLabel2.Name = "diagnosticLabel2"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.webServicesRB)
        Me.GroupBox1.Controls.Add(Me.secSqlRB)
        Me.GroupBox1.Controls.Add(Me.secWinRB)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'webServicesRB
        '
        resources.ApplyResources(Me.webServicesRB, "webServicesRB")
        Me.webServicesRB.Name = "webServicesRB"
        Me.webServicesRB.UseVisualStyleBackColor = True
        '
        'secSqlRB
        '
        resources.ApplyResources(Me.secSqlRB, "secSqlRB")
        Me.secSqlRB.Checked = True
        Me.secSqlRB.Name = "secSqlRB"
        Me.secSqlRB.TabStop = True
        Me.secSqlRB.UseVisualStyleBackColor = True
        '
        'secWinRB
        '
        resources.ApplyResources(Me.secWinRB, "secWinRB")
        Me.secWinRB.Name = "secWinRB"
        Me.secWinRB.UseVisualStyleBackColor = True
        '
        'serverTB
        '
        resources.ApplyResources(Me.serverTB, "serverTB")
        Me.serverTB.Name = "serverTB"
        '
        'databaseTB
        '
        resources.ApplyResources(Me.databaseTB, "databaseTB")
        Me.databaseTB.Name = "databaseTB"
        '
        'connectionNameTB
        '
        resources.ApplyResources(Me.connectionNameTB, "connectionNameTB")
        Me.connectionNameTB.Name = "connectionNameTB"
        Me.connectionNameTB.ReadOnly = True
        '
        'serverLabel
        '
        Me.serverLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.serverLabel, "serverLabel")
        Me.serverLabel.Name = "serverLabel"
        '
        'databaseLabel
        '
        Me.databaseLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.databaseLabel, "databaseLabel")
        Me.databaseLabel.Name = "databaseLabel"
        '
        'connectionLabel
        '
        Me.connectionLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.connectionLabel, "connectionLabel")
        Me.connectionLabel.Name = "connectionLabel"
        '
        'networkLabel
        '
        resources.ApplyResources(Me.networkLabel, "networkLabel")
        Me.networkLabel.Name = "networkLabel"
        '
        'passwordLabel
        '
        Me.passwordLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.passwordLabel, "passwordLabel")
        Me.passwordLabel.Name = "passwordLabel"
        '
        'logInLabel
        '
        Me.logInLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.logInLabel, "logInLabel")
        Me.logInLabel.Name = "logInLabel"
        '
        'passwordTB
        '
        resources.ApplyResources(Me.passwordTB, "passwordTB")
        Me.passwordTB.Name = "passwordTB"
        Me.passwordTB.UseSystemPasswordChar = True
        '
        'logInTB
        '
        resources.ApplyResources(Me.logInTB, "logInTB")
        Me.logInTB.Name = "logInTB"
        '
        'FormFTDatabase
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormFTDatabase"
        Me.PanelChild.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.serverConnectionPanel.ResumeLayout(False)
        Me.serverConnectionPanel.PerformLayout()
        Me.dbToolsPanel.ResumeLayout(False)
        Me.dbToolsPanel.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dbDescription As System.Windows.Forms.Label
    Friend WithEvents clearDescription As System.Windows.Forms.Label
    Friend WithEvents locaDBLabel As System.Windows.Forms.Label
    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents serverConnectionPanel As System.Windows.Forms.Panel
    Friend WithEvents serverTB As System.Windows.Forms.TextBox
    Friend WithEvents databaseTB As System.Windows.Forms.TextBox
    Friend WithEvents connectionNameTB As System.Windows.Forms.TextBox
    Friend WithEvents serverLabel As System.Windows.Forms.Label
    Friend WithEvents databaseLabel As System.Windows.Forms.Label
    Friend WithEvents connectionLabel As System.Windows.Forms.Label
    Friend WithEvents networkLabel As System.Windows.Forms.Label
    Friend WithEvents passwordLabel As System.Windows.Forms.Label
    Friend WithEvents logInLabel As System.Windows.Forms.Label
    Friend WithEvents passwordTB As System.Windows.Forms.TextBox
    Friend WithEvents logInTB As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents secSqlRB As System.Windows.Forms.RadioButton
    Friend WithEvents secWinRB As System.Windows.Forms.RadioButton
    Friend WithEvents diagnosticLabel2 As System.Windows.Forms.Label
    Friend WithEvents diagnosticLabel1 As System.Windows.Forms.Label
    Friend WithEvents dbToolsLabel As System.Windows.Forms.Label
    Friend WithEvents dbToolsPanel As System.Windows.Forms.Panel
    Friend WithEvents diagnosticsBtn2 As System.Windows.Forms.Button
    Friend WithEvents diagnosticsBtn1 As System.Windows.Forms.Button
    Friend WithEvents submitBtn As System.Windows.Forms.Button
    Friend WithEvents testServerBtn As System.Windows.Forms.Button
    Friend WithEvents localDBBtn As System.Windows.Forms.Button
    Friend WithEvents clearDBBtn As System.Windows.Forms.Button
    Friend WithEvents attachDBBtn As System.Windows.Forms.Button
    Friend WithEvents detachDBBtn As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents rightsTestBtn As System.Windows.Forms.Button
    Friend WithEvents errorLabel As System.Windows.Forms.Label
    Friend WithEvents backupLabel As System.Windows.Forms.Label
    Friend WithEvents backupDBBtn As System.Windows.Forms.Button
    Friend WithEvents portLabel As System.Windows.Forms.Label
    Friend WithEvents portTB As System.Windows.Forms.TextBox
    Friend WithEvents portCB As System.Windows.Forms.CheckBox
    Friend WithEvents webServicesRB As System.Windows.Forms.RadioButton
    Friend WithEvents wsSecurityCB As System.Windows.Forms.ComboBox
    Friend WithEvents wsSecurityLabel As System.Windows.Forms.Label
    Friend WithEvents securityBtn As Button
End Class
