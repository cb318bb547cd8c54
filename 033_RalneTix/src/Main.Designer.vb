<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.serverTB = New System.Windows.Forms.TextBox()
        Me.databaseTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.submit = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.winAuthRB = New System.Windows.Forms.RadioButton()
        Me.sqlAuthRB = New System.Windows.Forms.RadioButton()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.displayPasswordCB = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.passwordTB = New System.Windows.Forms.TextBox()
        Me.loginTB = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.hostTB = New System.Windows.Forms.TextBox()
        Me.btnPingHost = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.portHostTB = New System.Windows.Forms.TextBox()
        Me.portTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.portTestBtn = New System.Windows.Forms.Button()
        Me.Port = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportFromToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunDiagnosticToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(336, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(111, 28)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Test Server"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'serverTB
        '
        Me.serverTB.Location = New System.Drawing.Point(72, 19)
        Me.serverTB.Name = "serverTB"
        Me.serverTB.Size = New System.Drawing.Size(196, 20)
        Me.serverTB.TabIndex = 6
        '
        'databaseTB
        '
        Me.databaseTB.Location = New System.Drawing.Point(72, 45)
        Me.databaseTB.Name = "databaseTB"
        Me.databaseTB.Size = New System.Drawing.Size(194, 20)
        Me.databaseTB.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Server:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Database:"
        '
        'submit
        '
        Me.submit.Location = New System.Drawing.Point(274, 92)
        Me.submit.Name = "submit"
        Me.submit.Size = New System.Drawing.Size(173, 44)
        Me.submit.TabIndex = 12
        Me.submit.Text = "Test Connection"
        Me.submit.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.winAuthRB)
        Me.GroupBox1.Controls.Add(Me.sqlAuthRB)
        Me.GroupBox1.Location = New System.Drawing.Point(274, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(173, 69)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Connection Type"
        '
        'winAuthRB
        '
        Me.winAuthRB.AutoSize = True
        Me.winAuthRB.Location = New System.Drawing.Point(6, 42)
        Me.winAuthRB.Name = "winAuthRB"
        Me.winAuthRB.Size = New System.Drawing.Size(140, 17)
        Me.winAuthRB.TabIndex = 11
        Me.winAuthRB.Text = "Windows Authentication"
        Me.winAuthRB.UseVisualStyleBackColor = True
        '
        'sqlAuthRB
        '
        Me.sqlAuthRB.AutoSize = True
        Me.sqlAuthRB.Checked = True
        Me.sqlAuthRB.Location = New System.Drawing.Point(6, 19)
        Me.sqlAuthRB.Name = "sqlAuthRB"
        Me.sqlAuthRB.Size = New System.Drawing.Size(117, 17)
        Me.sqlAuthRB.TabIndex = 10
        Me.sqlAuthRB.TabStop = True
        Me.sqlAuthRB.Text = "SQL Authentication"
        Me.sqlAuthRB.UseVisualStyleBackColor = True
        '
        'statusLabel
        '
        Me.statusLabel.AutoSize = True
        Me.statusLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.statusLabel.Location = New System.Drawing.Point(12, 345)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(20, 17)
        Me.statusLabel.TabIndex = 4
        Me.statusLabel.Text = "..."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.displayPasswordCB)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.submit)
        Me.GroupBox2.Controls.Add(Me.GroupBox1)
        Me.GroupBox2.Controls.Add(Me.serverTB)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.passwordTB)
        Me.GroupBox2.Controls.Add(Me.loginTB)
        Me.GroupBox2.Controls.Add(Me.databaseTB)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 199)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(458, 143)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Server Connection"
        '
        'displayPasswordCB
        '
        Me.displayPasswordCB.AutoSize = True
        Me.displayPasswordCB.Location = New System.Drawing.Point(77, 119)
        Me.displayPasswordCB.Name = "displayPasswordCB"
        Me.displayPasswordCB.Size = New System.Drawing.Size(109, 17)
        Me.displayPasswordCB.TabIndex = 7
        Me.displayPasswordCB.Text = "Display Password"
        Me.displayPasswordCB.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Password:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Login:"
        '
        'passwordTB
        '
        Me.passwordTB.Location = New System.Drawing.Point(72, 97)
        Me.passwordTB.Name = "passwordTB"
        Me.passwordTB.Size = New System.Drawing.Size(194, 20)
        Me.passwordTB.TabIndex = 9
        Me.passwordTB.UseSystemPasswordChar = True
        '
        'loginTB
        '
        Me.loginTB.Location = New System.Drawing.Point(72, 71)
        Me.loginTB.Name = "loginTB"
        Me.loginTB.Size = New System.Drawing.Size(194, 20)
        Me.loginTB.TabIndex = 8
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 27)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(458, 52)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "BelmeMex Data Center"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(228, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Test your connection to the BelmeMex Data center"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.hostTB)
        Me.GroupBox4.Controls.Add(Me.btnPingHost)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 85)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(458, 52)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Ping Host"
        '
        'hostTB
        '
        Me.hostTB.Location = New System.Drawing.Point(44, 19)
        Me.hostTB.Name = "hostTB"
        Me.hostTB.Size = New System.Drawing.Size(286, 20)
        Me.hostTB.TabIndex = 1
        Me.hostTB.Text = "google.com"
        '
        'btnPingHost
        '
        Me.btnPingHost.Location = New System.Drawing.Point(336, 14)
        Me.btnPingHost.Name = "btnPingHost"
        Me.btnPingHost.Size = New System.Drawing.Size(111, 28)
        Me.btnPingHost.TabIndex = 2
        Me.btnPingHost.Text = "Ping"
        Me.btnPingHost.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Host:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.portHostTB)
        Me.GroupBox5.Controls.Add(Me.portTB)
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Controls.Add(Me.portTestBtn)
        Me.GroupBox5.Controls.Add(Me.Port)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(12, 143)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(458, 50)
        Me.GroupBox5.TabIndex = 6
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Port Test"
        '
        'portHostTB
        '
        Me.portHostTB.Location = New System.Drawing.Point(46, 19)
        Me.portHostTB.Name = "portHostTB"
        Me.portHostTB.Size = New System.Drawing.Size(196, 20)
        Me.portHostTB.TabIndex = 3
        Me.portHostTB.Text = "<host name>"
        '
        'portTB
        '
        Me.portTB.Location = New System.Drawing.Point(283, 19)
        Me.portTB.Name = "portTB"
        Me.portTB.Size = New System.Drawing.Size(47, 20)
        Me.portTB.TabIndex = 4
        Me.portTB.Text = "1433"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Host:"
        '
        'portTestBtn
        '
        Me.portTestBtn.Location = New System.Drawing.Point(336, 14)
        Me.portTestBtn.Name = "portTestBtn"
        Me.portTestBtn.Size = New System.Drawing.Size(111, 28)
        Me.portTestBtn.TabIndex = 5
        Me.portTestBtn.Text = "Test Port"
        Me.portTestBtn.UseVisualStyleBackColor = True
        '
        'Port
        '
        Me.Port.AutoSize = True
        Me.Port.Location = New System.Drawing.Point(248, 22)
        Me.Port.Name = "Port"
        Me.Port.Size = New System.Drawing.Size(29, 13)
        Me.Port.TabIndex = 2
        Me.Port.Text = "Port:"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem1, Me.HelpToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(484, 24)
        Me.MenuStrip1.TabIndex = 7
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem1
        '
        Me.FileToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportToolStripMenuItem, Me.ImportFromToolStripMenuItem, Me.RunDiagnosticToolStripMenuItem, Me.ExitToolStripMenuItem1})
        Me.FileToolStripMenuItem1.Name = "FileToolStripMenuItem1"
        Me.FileToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.FileToolStripMenuItem1.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem1.Text = "&File"
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.ImportToolStripMenuItem.Text = "Import"
        '
        'ImportFromToolStripMenuItem
        '
        Me.ImportFromToolStripMenuItem.Name = "ImportFromToolStripMenuItem"
        Me.ImportFromToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.ImportFromToolStripMenuItem.Text = "Import From..."
        '
        'RunDiagnosticToolStripMenuItem
        '
        Me.RunDiagnosticToolStripMenuItem.Name = "RunDiagnosticToolStripMenuItem"
        Me.RunDiagnosticToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.RunDiagnosticToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.RunDiagnosticToolStripMenuItem.Text = "&Run Diagnostic"
        '
        'ExitToolStripMenuItem1
        '
        Me.ExitToolStripMenuItem1.Name = "ExitToolStripMenuItem1"
        Me.ExitToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem1.Size = New System.Drawing.Size(191, 22)
        Me.ExitToolStripMenuItem1.Text = "E&xit"
        '
        'HelpToolStripMenuItem1
        '
        Me.HelpToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem1.Text = "&Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.AboutToolStripMenuItem.Text = "&About..."
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(195, 407)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(173, 39)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Run Diagnostic"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.CheckFileExists = False
        Me.SaveFileDialog.DefaultExt = "diag"
        Me.SaveFileDialog.Title = "Save Diagnostic Test As..."
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 367)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.statusLabel)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Main"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BelmeMex Server Connection Tester"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents serverTB As System.Windows.Forms.TextBox
    Friend WithEvents databaseTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents submit As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents winAuthRB As System.Windows.Forms.RadioButton
    Friend WithEvents sqlAuthRB As System.Windows.Forms.RadioButton
    Friend WithEvents statusLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents passwordTB As System.Windows.Forms.TextBox
    Friend WithEvents loginTB As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnPingHost As System.Windows.Forms.Button
    Friend WithEvents hostTB As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents portTB As System.Windows.Forms.TextBox
    Friend WithEvents portTestBtn As System.Windows.Forms.Button
    Friend WithEvents Port As System.Windows.Forms.Label
    Friend WithEvents portHostTB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents RunDiagnosticToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents displayPasswordCB As System.Windows.Forms.CheckBox
    Friend WithEvents ImportFromToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
