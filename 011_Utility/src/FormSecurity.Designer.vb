<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormSecurity
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.submitBtn = New System.Windows.Forms.Button()
        Me.connectionNameTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.webServicesLocationLabel = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.getWSSecurity = New System.Windows.Forms.Button()
        Me.serverSecurityLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.getCertsBtn = New System.Windows.Forms.Button()
        Me.label19 = New System.Windows.Forms.Label()
        Me.label18 = New System.Windows.Forms.Label()
        Me.storeNameCB = New System.Windows.Forms.ComboBox()
        Me.storeLocCB = New System.Windows.Forms.ComboBox()
        Me.x509FileSelectorBtn = New System.Windows.Forms.Button()
        Me.fileLocationLabel = New System.Windows.Forms.Label()
        Me.x509LB = New System.Windows.Forms.ListBox()
        Me.FromCertFileLocationRB = New System.Windows.Forms.RadioButton()
        Me.localX509FromStoreRB = New System.Windows.Forms.RadioButton()
        Me.PanelChild.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.submitBtn)
        Me.PanelChild.Controls.Add(Me.connectionNameTB)
        Me.PanelChild.Controls.Add(Me.Label2)
        Me.PanelChild.Controls.Add(Me.Label1)
        Me.PanelChild.Controls.Add(Me.webServicesLocationLabel)
        Me.PanelChild.Controls.Add(Me.GroupBox2)
        Me.PanelChild.Controls.Add(Me.GroupBox1)
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(814, 420)
        Me.PanelChild.TabIndex = 1
        '
        'submitBtn
        '
        Me.submitBtn.BackColor = System.Drawing.Color.WhiteSmoke
        Me.submitBtn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.submitBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.submitBtn.Font = New System.Drawing.Font("Lucida Sans", 10.0!)
        Me.submitBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.submitBtn.Location = New System.Drawing.Point(619, 355)
        Me.submitBtn.Name = "submitBtn"
        Me.submitBtn.Size = New System.Drawing.Size(113, 59)
        Me.submitBtn.TabIndex = 84
        Me.submitBtn.Text = "Update Security"
        Me.submitBtn.UseVisualStyleBackColor = False
        '
        'connectionNameTB
        '
        Me.connectionNameTB.Location = New System.Drawing.Point(149, 49)
        Me.connectionNameTB.Name = "connectionNameTB"
        Me.connectionNameTB.Size = New System.Drawing.Size(425, 20)
        Me.connectionNameTB.TabIndex = 83
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(12, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(131, 21)
        Me.Label2.TabIndex = 82
        Me.Label2.Text = "Connection Name"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(12, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(131, 21)
        Me.Label1.TabIndex = 80
        Me.Label1.Text = "Web URL"
        '
        'webServicesLocationLabel
        '
        Me.webServicesLocationLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.webServicesLocationLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.webServicesLocationLabel.Location = New System.Drawing.Point(149, 21)
        Me.webServicesLocationLabel.Name = "webServicesLocationLabel"
        Me.webServicesLocationLabel.Size = New System.Drawing.Size(425, 21)
        Me.webServicesLocationLabel.TabIndex = 79
        Me.webServicesLocationLabel.Text = "Label3"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.getWSSecurity)
        Me.GroupBox2.Controls.Add(Me.serverSecurityLabel)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 338)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(588, 76)
        Me.GroupBox2.TabIndex = 50
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Server Security"
        '
        'getWSSecurity
        '
        Me.getWSSecurity.BackColor = System.Drawing.Color.WhiteSmoke
        Me.getWSSecurity.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.getWSSecurity.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.getWSSecurity.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.getWSSecurity.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.getWSSecurity.Font = New System.Drawing.Font("Lucida Sans", 10.0!)
        Me.getWSSecurity.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.getWSSecurity.Location = New System.Drawing.Point(415, 22)
        Me.getWSSecurity.Name = "getWSSecurity"
        Me.getWSSecurity.Size = New System.Drawing.Size(167, 44)
        Me.getWSSecurity.TabIndex = 77
        Me.getWSSecurity.Text = "Refresh Server Certificate"
        Me.getWSSecurity.UseVisualStyleBackColor = False
        '
        'serverSecurityLabel
        '
        Me.serverSecurityLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.serverSecurityLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.serverSecurityLabel.Location = New System.Drawing.Point(15, 22)
        Me.serverSecurityLabel.Name = "serverSecurityLabel"
        Me.serverSecurityLabel.Size = New System.Drawing.Size(389, 38)
        Me.serverSecurityLabel.TabIndex = 49
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.getCertsBtn)
        Me.GroupBox1.Controls.Add(Me.label19)
        Me.GroupBox1.Controls.Add(Me.label18)
        Me.GroupBox1.Controls.Add(Me.storeNameCB)
        Me.GroupBox1.Controls.Add(Me.storeLocCB)
        Me.GroupBox1.Controls.Add(Me.x509FileSelectorBtn)
        Me.GroupBox1.Controls.Add(Me.fileLocationLabel)
        Me.GroupBox1.Controls.Add(Me.x509LB)
        Me.GroupBox1.Controls.Add(Me.FromCertFileLocationRB)
        Me.GroupBox1.Controls.Add(Me.localX509FromStoreRB)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 80)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(588, 252)
        Me.GroupBox1.TabIndex = 49
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Local Security"
        '
        'getCertsBtn
        '
        Me.getCertsBtn.BackColor = System.Drawing.Color.WhiteSmoke
        Me.getCertsBtn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.getCertsBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.getCertsBtn.Font = New System.Drawing.Font("Lucida Sans", 10.0!)
        Me.getCertsBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.getCertsBtn.Location = New System.Drawing.Point(433, 13)
        Me.getCertsBtn.Name = "getCertsBtn"
        Me.getCertsBtn.Size = New System.Drawing.Size(149, 28)
        Me.getCertsBtn.TabIndex = 88
        Me.getCertsBtn.Text = "Get Certificates"
        Me.getCertsBtn.UseVisualStyleBackColor = False
        '
        'label19
        '
        Me.label19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic)
        Me.label19.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.label19.Location = New System.Drawing.Point(278, 46)
        Me.label19.Name = "label19"
        Me.label19.Size = New System.Drawing.Size(125, 20)
        Me.label19.TabIndex = 92
        Me.label19.Text = "Store Name"
        '
        'label18
        '
        Me.label18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic)
        Me.label18.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.label18.Location = New System.Drawing.Point(34, 46)
        Me.label18.Name = "label18"
        Me.label18.Size = New System.Drawing.Size(125, 20)
        Me.label18.TabIndex = 91
        Me.label18.Text = "Store Location"
        '
        'storeNameCB
        '
        Me.storeNameCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.storeNameCB.FormattingEnabled = True
        Me.storeNameCB.Location = New System.Drawing.Point(278, 69)
        Me.storeNameCB.Name = "storeNameCB"
        Me.storeNameCB.Size = New System.Drawing.Size(202, 21)
        Me.storeNameCB.TabIndex = 90
        '
        'storeLocCB
        '
        Me.storeLocCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.storeLocCB.FormattingEnabled = True
        Me.storeLocCB.Location = New System.Drawing.Point(34, 69)
        Me.storeLocCB.Name = "storeLocCB"
        Me.storeLocCB.Size = New System.Drawing.Size(202, 21)
        Me.storeLocCB.TabIndex = 89
        '
        'x509FileSelectorBtn
        '
        Me.x509FileSelectorBtn.BackColor = System.Drawing.Color.WhiteSmoke
        Me.x509FileSelectorBtn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.x509FileSelectorBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.x509FileSelectorBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.x509FileSelectorBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.x509FileSelectorBtn.Font = New System.Drawing.Font("Lucida Sans", 10.0!)
        Me.x509FileSelectorBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.x509FileSelectorBtn.Location = New System.Drawing.Point(415, 213)
        Me.x509FileSelectorBtn.Name = "x509FileSelectorBtn"
        Me.x509FileSelectorBtn.Size = New System.Drawing.Size(167, 30)
        Me.x509FileSelectorBtn.TabIndex = 83
        Me.x509FileSelectorBtn.Text = "..."
        Me.x509FileSelectorBtn.UseVisualStyleBackColor = False
        '
        'fileLocationLabel
        '
        Me.fileLocationLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.fileLocationLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.fileLocationLabel.Location = New System.Drawing.Point(34, 213)
        Me.fileLocationLabel.Name = "fileLocationLabel"
        Me.fileLocationLabel.Size = New System.Drawing.Size(370, 30)
        Me.fileLocationLabel.TabIndex = 82
        '
        'x509LB
        '
        Me.x509LB.FormattingEnabled = True
        Me.x509LB.Location = New System.Drawing.Point(34, 99)
        Me.x509LB.Name = "x509LB"
        Me.x509LB.Size = New System.Drawing.Size(370, 69)
        Me.x509LB.TabIndex = 81
        '
        'FromCertFileLocationRB
        '
        Me.FromCertFileLocationRB.AutoSize = True
        Me.FromCertFileLocationRB.Location = New System.Drawing.Point(15, 190)
        Me.FromCertFileLocationRB.Name = "FromCertFileLocationRB"
        Me.FromCertFileLocationRB.Size = New System.Drawing.Size(92, 17)
        Me.FromCertFileLocationRB.TabIndex = 80
        Me.FromCertFileLocationRB.TabStop = True
        Me.FromCertFileLocationRB.Text = "From Location"
        Me.FromCertFileLocationRB.UseVisualStyleBackColor = False
        '
        'localX509FromStoreRB
        '
        Me.localX509FromStoreRB.AutoSize = True
        Me.localX509FromStoreRB.Location = New System.Drawing.Point(15, 19)
        Me.localX509FromStoreRB.Name = "localX509FromStoreRB"
        Me.localX509FromStoreRB.Size = New System.Drawing.Size(157, 17)
        Me.localX509FromStoreRB.TabIndex = 79
        Me.localX509FromStoreRB.TabStop = True
        Me.localX509FromStoreRB.Text = "From Registered Certificates"
        Me.localX509FromStoreRB.UseVisualStyleBackColor = True
        '
        'FormSecurity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(814, 420)
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormSecurity"
        Me.Text = "FormSecurity"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents getWSSecurity As System.Windows.Forms.Button
    Friend WithEvents serverSecurityLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FromCertFileLocationRB As System.Windows.Forms.RadioButton
    Friend WithEvents localX509FromStoreRB As System.Windows.Forms.RadioButton
    Friend WithEvents webServicesLocationLabel As System.Windows.Forms.Label
    Friend WithEvents x509LB As System.Windows.Forms.ListBox
    Friend WithEvents x509FileSelectorBtn As System.Windows.Forms.Button
    Friend WithEvents fileLocationLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents connectionNameTB As System.Windows.Forms.TextBox
    Friend WithEvents submitBtn As System.Windows.Forms.Button
    Friend WithEvents getCertsBtn As System.Windows.Forms.Button
    Friend WithEvents label19 As System.Windows.Forms.Label
    Friend WithEvents label18 As System.Windows.Forms.Label
    Friend WithEvents storeNameCB As System.Windows.Forms.ComboBox
    Friend WithEvents storeLocCB As System.Windows.Forms.ComboBox

End Class
