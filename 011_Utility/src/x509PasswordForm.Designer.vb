<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class x509PasswordForm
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
        Me.applyBtn = New System.Windows.Forms.Button()
        Me.passwordTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.x509PathTB = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.useDefaultPasswordCB = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'applyBtn
        '
        Me.applyBtn.Location = New System.Drawing.Point(54, 129)
        Me.applyBtn.Name = "applyBtn"
        Me.applyBtn.Size = New System.Drawing.Size(75, 23)
        Me.applyBtn.TabIndex = 0
        Me.applyBtn.Text = "Apply"
        Me.applyBtn.UseVisualStyleBackColor = True
        '
        'passwordTB
        '
        Me.passwordTB.Location = New System.Drawing.Point(76, 71)
        Me.passwordTB.MaxLength = 20
        Me.passwordTB.Name = "passwordTB"
        Me.passwordTB.Size = New System.Drawing.Size(230, 20)
        Me.passwordTB.TabIndex = 1
        Me.passwordTB.UseSystemPasswordChar = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Password"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "File Path"
        '
        'x509PathTB
        '
        Me.x509PathTB.Location = New System.Drawing.Point(76, 45)
        Me.x509PathTB.Name = "x509PathTB"
        Me.x509PathTB.Size = New System.Drawing.Size(230, 20)
        Me.x509PathTB.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(13, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(332, 21)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "The x509 Certificate requires a password in order to be used"
        '
        'cancelBtn
        '
        Me.cancelBtn.Location = New System.Drawing.Point(200, 129)
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.cancelBtn.TabIndex = 6
        Me.cancelBtn.Text = "Cancel"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'useDefaultPasswordCB
        '
        Me.useDefaultPasswordCB.AutoSize = True
        Me.useDefaultPasswordCB.Location = New System.Drawing.Point(76, 97)
        Me.useDefaultPasswordCB.Name = "useDefaultPasswordCB"
        Me.useDefaultPasswordCB.Size = New System.Drawing.Size(131, 17)
        Me.useDefaultPasswordCB.TabIndex = 15
        Me.useDefaultPasswordCB.Text = "Use Default Password"
        Me.useDefaultPasswordCB.UseVisualStyleBackColor = True
        '
        'x509PasswordForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(357, 213)
        Me.ControlBox = False
        Me.Controls.Add(Me.useDefaultPasswordCB)
        Me.Controls.Add(Me.cancelBtn)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.x509PathTB)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.passwordTB)
        Me.Controls.Add(Me.applyBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "x509PasswordForm"
        Me.Text = "X509 Password"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents applyBtn As Button
    Friend WithEvents passwordTB As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents x509PathTB As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cancelBtn As Button
    Private WithEvents useDefaultPasswordCB As CheckBox
End Class
