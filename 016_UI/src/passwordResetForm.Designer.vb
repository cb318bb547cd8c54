<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class passwordResetForm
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
        Me.components = New System.ComponentModel.Container()
        Me.lblConfPassword = New System.Windows.Forms.Label()
        Me.newPasswordTB = New System.Windows.Forms.TextBox()
        Me.confPasswordTB = New System.Windows.Forms.TextBox()
        Me.lblNewPassword = New System.Windows.Forms.Label()
        Me.updateBtn = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.currentPasswordTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.passwordToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.mismatchPasswordErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.mismatchPasswordErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblConfPassword
        '
        Me.lblConfPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblConfPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblConfPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblConfPassword.Location = New System.Drawing.Point(12, 136)
        Me.lblConfPassword.Name = "lblConfPassword"
        Me.lblConfPassword.Size = New System.Drawing.Size(136, 14)
        Me.lblConfPassword.TabIndex = 63
        Me.lblConfPassword.Text = "Confirm Password: "
        '
        'newPasswordTB
        '
        Me.newPasswordTB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.newPasswordTB.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.newPasswordTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.newPasswordTB.Location = New System.Drawing.Point(15, 105)
        Me.newPasswordTB.MaxLength = 20
        Me.newPasswordTB.Name = "newPasswordTB"
        Me.newPasswordTB.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.newPasswordTB.Size = New System.Drawing.Size(232, 21)
        Me.newPasswordTB.TabIndex = 60
        Me.newPasswordTB.WordWrap = False
        '
        'confPasswordTB
        '
        Me.confPasswordTB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.confPasswordTB.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.confPasswordTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.confPasswordTB.Location = New System.Drawing.Point(15, 154)
        Me.confPasswordTB.MaxLength = 20
        Me.confPasswordTB.Name = "confPasswordTB"
        Me.confPasswordTB.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.confPasswordTB.Size = New System.Drawing.Size(232, 21)
        Me.confPasswordTB.TabIndex = 61
        Me.confPasswordTB.WordWrap = False
        '
        'lblNewPassword
        '
        Me.lblNewPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNewPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblNewPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblNewPassword.Location = New System.Drawing.Point(12, 85)
        Me.lblNewPassword.Name = "lblNewPassword"
        Me.lblNewPassword.Size = New System.Drawing.Size(112, 13)
        Me.lblNewPassword.TabIndex = 62
        Me.lblNewPassword.Text = "New Password:"
        '
        'updateBtn
        '
        Me.updateBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.updateBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.updateBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.updateBtn.Location = New System.Drawing.Point(22, 197)
        Me.updateBtn.Name = "updateBtn"
        Me.updateBtn.Size = New System.Drawing.Size(102, 26)
        Me.updateBtn.TabIndex = 65
        Me.updateBtn.Text = "Update"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ButtonCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonCancel.Location = New System.Drawing.Point(145, 197)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(102, 26)
        Me.ButtonCancel.TabIndex = 66
        Me.ButtonCancel.Text = "Cancel"
        '
        'currentPasswordTB
        '
        Me.currentPasswordTB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.currentPasswordTB.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.currentPasswordTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.currentPasswordTB.Location = New System.Drawing.Point(15, 36)
        Me.currentPasswordTB.MaxLength = 20
        Me.currentPasswordTB.Name = "currentPasswordTB"
        Me.currentPasswordTB.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.currentPasswordTB.Size = New System.Drawing.Size(232, 21)
        Me.currentPasswordTB.TabIndex = 67
        Me.currentPasswordTB.WordWrap = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 68
        Me.Label1.Text = "Current Password:"
        '
        'passwordToolTip
        '
        Me.passwordToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(198, 85)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(72, 13)
        Me.LinkLabel1.TabIndex = 69
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Requirements"
        '
        'mismatchPasswordErrorProvider
        '
        Me.mismatchPasswordErrorProvider.ContainerControl = Me
        '
        'passwordResetForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(282, 235)
        Me.ControlBox = False
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.currentPasswordTB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblConfPassword)
        Me.Controls.Add(Me.newPasswordTB)
        Me.Controls.Add(Me.confPasswordTB)
        Me.Controls.Add(Me.lblNewPassword)
        Me.Controls.Add(Me.updateBtn)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "passwordResetForm"
        Me.Text = "Reset Password"
        CType(Me.mismatchPasswordErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents lblConfPassword As Label
    Friend WithEvents newPasswordTB As TextBox
    Friend WithEvents confPasswordTB As TextBox
    Friend WithEvents lblNewPassword As Label
    Friend WithEvents updateBtn As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents currentPasswordTB As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents passwordToolTip As ToolTip
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents mismatchPasswordErrorProvider As ErrorProvider
End Class
