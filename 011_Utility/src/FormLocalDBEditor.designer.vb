Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLocalDBEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLocalDBEditor))
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.sqlLangLabel = New System.Windows.Forms.Label()
        Me.sqlVersionLabel = New System.Windows.Forms.Label()
        Me.clearInstallationBtn = New System.Windows.Forms.Button()
        Me.sqlInfoLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.restore2008Btn = New System.Windows.Forms.Button()
        Me.restore2005Btn = New System.Windows.Forms.Button()
        Me.submitBtn = New System.Windows.Forms.Button()
        Me.infoLabel = New System.Windows.Forms.Label()
        Me.serverTB = New System.Windows.Forms.TextBox()
        Me.databaseTB = New System.Windows.Forms.TextBox()
        Me.serverLabel = New System.Windows.Forms.Label()
        Me.databaseLabel = New System.Windows.Forms.Label()
        Me.passwordLabel = New System.Windows.Forms.Label()
        Me.logInLabel = New System.Windows.Forms.Label()
        Me.passwordTB = New System.Windows.Forms.TextBox()
        Me.logInTB = New System.Windows.Forms.TextBox()
        Me.networkLabel = New System.Windows.Forms.Label()
        Me.PanelChild.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.GroupBox2)
        Me.PanelChild.Controls.Add(Me.GroupBox1)
        Me.PanelChild.Controls.Add(Me.networkLabel)
        resources.ApplyResources(Me.PanelChild, "PanelChild")
        Me.PanelChild.Name = "PanelChild"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.sqlLangLabel)
        Me.GroupBox2.Controls.Add(Me.sqlVersionLabel)
        Me.GroupBox2.Controls.Add(Me.clearInstallationBtn)
        Me.GroupBox2.Controls.Add(Me.sqlInfoLabel)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'sqlLangLabel
        '
        Me.sqlLangLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.sqlLangLabel, "sqlLangLabel")
        Me.sqlLangLabel.Name = "sqlLangLabel"
        '
        'sqlVersionLabel
        '
        Me.sqlVersionLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.sqlVersionLabel, "sqlVersionLabel")
        Me.sqlVersionLabel.Name = "sqlVersionLabel"
        '
        'clearInstallationBtn
        '
        Me.clearInstallationBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.clearInstallationBtn, "clearInstallationBtn")
        Me.clearInstallationBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.clearInstallationBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.clearInstallationBtn.Name = "clearInstallationBtn"
        Me.clearInstallationBtn.UseVisualStyleBackColor = False
        '
        'sqlInfoLabel
        '
        resources.ApplyResources(Me.sqlInfoLabel, "sqlInfoLabel")
        Me.sqlInfoLabel.Name = "sqlInfoLabel"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.restore2008Btn)
        Me.GroupBox1.Controls.Add(Me.restore2005Btn)
        Me.GroupBox1.Controls.Add(Me.submitBtn)
        Me.GroupBox1.Controls.Add(Me.infoLabel)
        Me.GroupBox1.Controls.Add(Me.serverTB)
        Me.GroupBox1.Controls.Add(Me.databaseTB)
        Me.GroupBox1.Controls.Add(Me.serverLabel)
        Me.GroupBox1.Controls.Add(Me.databaseLabel)
        Me.GroupBox1.Controls.Add(Me.passwordLabel)
        Me.GroupBox1.Controls.Add(Me.logInLabel)
        Me.GroupBox1.Controls.Add(Me.passwordTB)
        Me.GroupBox1.Controls.Add(Me.logInTB)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'restore2008Btn
        '
        Me.restore2008Btn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.restore2008Btn, "restore2008Btn")
        Me.restore2008Btn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.restore2008Btn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.restore2008Btn.Name = "restore2008Btn"
        Me.restore2008Btn.UseVisualStyleBackColor = False
        '
        'restore2005Btn
        '
        Me.restore2005Btn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.restore2005Btn, "restore2005Btn")
        Me.restore2005Btn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.restore2005Btn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.restore2005Btn.Name = "restore2005Btn"
        Me.restore2005Btn.UseVisualStyleBackColor = False
        '
        'submitBtn
        '
        Me.submitBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.submitBtn, "submitBtn")
        Me.submitBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.submitBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.submitBtn.Name = "submitBtn"
        Me.submitBtn.UseVisualStyleBackColor = False
        '
        'infoLabel
        '
        resources.ApplyResources(Me.infoLabel, "infoLabel")
        Me.infoLabel.Name = "infoLabel"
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
        'networkLabel
        '
        resources.ApplyResources(Me.networkLabel, "networkLabel")
        Me.networkLabel.Name = "networkLabel"
        '
        'FormLocalDBEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormLocalDBEditor"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents serverTB As System.Windows.Forms.TextBox
    Friend WithEvents databaseTB As System.Windows.Forms.TextBox
    Friend WithEvents serverLabel As System.Windows.Forms.Label
    Friend WithEvents databaseLabel As System.Windows.Forms.Label
    Friend WithEvents networkLabel As System.Windows.Forms.Label
    Friend WithEvents passwordLabel As System.Windows.Forms.Label
    Friend WithEvents logInLabel As System.Windows.Forms.Label
    Friend WithEvents passwordTB As System.Windows.Forms.TextBox
    Friend WithEvents logInTB As System.Windows.Forms.TextBox
    Friend WithEvents infoLabel As System.Windows.Forms.Label
    Public WithEvents PanelChild As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents sqlInfoLabel As Label
    Friend WithEvents submitBtn As Button
    Friend WithEvents restore2005Btn As Button
    Friend WithEvents clearInstallationBtn As Button
    Friend WithEvents sqlVersionLabel As Label
    Friend WithEvents sqlLangLabel As Label
    Friend WithEvents restore2008Btn As Button
End Class
