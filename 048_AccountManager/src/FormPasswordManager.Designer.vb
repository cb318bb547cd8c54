<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPasswordManager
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPasswordManager))
        Me.label0 = New System.Windows.Forms.Label()
        Me.minLengthTB = New System.Windows.Forms.TextBox()
        Me.expirationTB = New System.Windows.Forms.TextBox()
        Me.minNumbersTB = New System.Windows.Forms.TextBox()
        Me.minUpperTB = New System.Windows.Forms.TextBox()
        Me.minSpecialCharTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.applyBtn = New System.Windows.Forms.Button()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.allowOldPasswordCB = New System.Windows.Forms.ComboBox()
        Me.formToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'label0
        '
        Me.label0.AutoSize = True
        Me.label0.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.label0.Location = New System.Drawing.Point(24, 48)
        Me.label0.Name = "label0"
        Me.label0.Size = New System.Drawing.Size(128, 13)
        Me.label0.TabIndex = 17
        Me.label0.Text = "Password minimum length"
        Me.label0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'minLengthTB
        '
        Me.minLengthTB.Location = New System.Drawing.Point(249, 45)
        Me.minLengthTB.Name = "minLengthTB"
        Me.minLengthTB.Size = New System.Drawing.Size(100, 20)
        Me.minLengthTB.TabIndex = 19
        '
        'expirationTB
        '
        Me.expirationTB.Location = New System.Drawing.Point(249, 217)
        Me.expirationTB.Name = "expirationTB"
        Me.expirationTB.Size = New System.Drawing.Size(100, 20)
        Me.expirationTB.TabIndex = 21
        '
        'minNumbersTB
        '
        Me.minNumbersTB.Location = New System.Drawing.Point(249, 176)
        Me.minNumbersTB.Name = "minNumbersTB"
        Me.minNumbersTB.Size = New System.Drawing.Size(100, 20)
        Me.minNumbersTB.TabIndex = 22
        '
        'minUpperTB
        '
        Me.minUpperTB.Location = New System.Drawing.Point(249, 129)
        Me.minUpperTB.Name = "minUpperTB"
        Me.minUpperTB.Size = New System.Drawing.Size(100, 20)
        Me.minUpperTB.TabIndex = 23
        '
        'minSpecialCharTB
        '
        Me.minSpecialCharTB.Location = New System.Drawing.Point(249, 89)
        Me.minSpecialCharTB.Name = "minSpecialCharTB"
        Me.minSpecialCharTB.Size = New System.Drawing.Size(100, 20)
        Me.minSpecialCharTB.TabIndex = 24
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(24, 92)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 13)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Minimum special characters"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(24, 132)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(154, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Minimum uppercase characters"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(24, 179)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Minimum number"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(24, 220)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Expiration in days"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'applyBtn
        '
        Me.applyBtn.Location = New System.Drawing.Point(73, 322)
        Me.applyBtn.Name = "applyBtn"
        Me.applyBtn.Size = New System.Drawing.Size(75, 23)
        Me.applyBtn.TabIndex = 29
        Me.applyBtn.Text = "Apply"
        Me.applyBtn.UseVisualStyleBackColor = True
        '
        'cancelBtn
        '
        Me.cancelBtn.Location = New System.Drawing.Point(206, 322)
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.cancelBtn.TabIndex = 30
        Me.cancelBtn.Text = "Cancel"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(24, 266)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(209, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Allow previous password for new password"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'allowOldPasswordCB
        '
        Me.allowOldPasswordCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.allowOldPasswordCB.FormattingEnabled = True
        Me.allowOldPasswordCB.Location = New System.Drawing.Point(249, 258)
        Me.allowOldPasswordCB.Name = "allowOldPasswordCB"
        Me.allowOldPasswordCB.Size = New System.Drawing.Size(100, 21)
        Me.allowOldPasswordCB.TabIndex = 32
        '
        'FormPasswordManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(375, 373)
        Me.Controls.Add(Me.allowOldPasswordCB)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cancelBtn)
        Me.Controls.Add(Me.applyBtn)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.minSpecialCharTB)
        Me.Controls.Add(Me.minUpperTB)
        Me.Controls.Add(Me.minNumbersTB)
        Me.Controls.Add(Me.expirationTB)
        Me.Controls.Add(Me.minLengthTB)
        Me.Controls.Add(Me.label0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormPasswordManager"
        Me.Text = "Password Manager"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents label0 As System.Windows.Forms.Label
    Friend WithEvents minLengthTB As System.Windows.Forms.TextBox
    Friend WithEvents expirationTB As System.Windows.Forms.TextBox
    Friend WithEvents minNumbersTB As System.Windows.Forms.TextBox
    Friend WithEvents minUpperTB As System.Windows.Forms.TextBox
    Friend WithEvents minSpecialCharTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents applyBtn As System.Windows.Forms.Button
    Friend WithEvents cancelBtn As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents allowOldPasswordCB As System.Windows.Forms.ComboBox
    Friend WithEvents formToolTip As System.Windows.Forms.ToolTip
End Class
