<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSQLAdvanced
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
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.defPasswordCB = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.defaultRB = New System.Windows.Forms.RadioButton()
        Me.swedenRB = New System.Windows.Forms.RadioButton()
        Me.germanRB = New System.Windows.Forms.RadioButton()
        Me.frenchRB = New System.Windows.Forms.RadioButton()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.okBtn = New System.Windows.Forms.Button()
        Me.passwordTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.sqlTT = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelChild.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.defPasswordCB)
        Me.PanelChild.Controls.Add(Me.GroupBox1)
        Me.PanelChild.Controls.Add(Me.cancelBtn)
        Me.PanelChild.Controls.Add(Me.okBtn)
        Me.PanelChild.Controls.Add(Me.passwordTB)
        Me.PanelChild.Controls.Add(Me.Label1)
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(441, 187)
        Me.PanelChild.TabIndex = 0
        '
        'defPasswordCB
        '
        Me.defPasswordCB.Location = New System.Drawing.Point(326, 91)
        Me.defPasswordCB.Name = "defPasswordCB"
        Me.defPasswordCB.Size = New System.Drawing.Size(104, 35)
        Me.defPasswordCB.TabIndex = 16
        Me.defPasswordCB.Text = "Use Default Password"
        Me.defPasswordCB.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.defaultRB)
        Me.GroupBox1.Controls.Add(Me.swedenRB)
        Me.GroupBox1.Controls.Add(Me.germanRB)
        Me.GroupBox1.Controls.Add(Me.frenchRB)
        Me.GroupBox1.Location = New System.Drawing.Point(28, 22)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(375, 53)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Languages"
        '
        'defaultRB
        '
        Me.defaultRB.AutoSize = True
        Me.defaultRB.Location = New System.Drawing.Point(39, 21)
        Me.defaultRB.Name = "defaultRB"
        Me.defaultRB.Size = New System.Drawing.Size(59, 17)
        Me.defaultRB.TabIndex = 10
        Me.defaultRB.TabStop = True
        Me.defaultRB.Text = "Default"
        Me.defaultRB.UseVisualStyleBackColor = True
        '
        'swedenRB
        '
        Me.swedenRB.AutoSize = True
        Me.swedenRB.Location = New System.Drawing.Point(269, 21)
        Me.swedenRB.Name = "swedenRB"
        Me.swedenRB.Size = New System.Drawing.Size(64, 17)
        Me.swedenRB.TabIndex = 13
        Me.swedenRB.TabStop = True
        Me.swedenRB.Text = "Sweden"
        Me.swedenRB.UseVisualStyleBackColor = True
        '
        'germanRB
        '
        Me.germanRB.AutoSize = True
        Me.germanRB.Location = New System.Drawing.Point(109, 21)
        Me.germanRB.Name = "germanRB"
        Me.germanRB.Size = New System.Drawing.Size(62, 17)
        Me.germanRB.TabIndex = 11
        Me.germanRB.TabStop = True
        Me.germanRB.Text = "German"
        Me.germanRB.UseVisualStyleBackColor = True
        '
        'frenchRB
        '
        Me.frenchRB.AutoSize = True
        Me.frenchRB.Location = New System.Drawing.Point(189, 21)
        Me.frenchRB.Name = "frenchRB"
        Me.frenchRB.Size = New System.Drawing.Size(58, 17)
        Me.frenchRB.TabIndex = 12
        Me.frenchRB.TabStop = True
        Me.frenchRB.Text = "French"
        Me.frenchRB.UseVisualStyleBackColor = True
        '
        'cancelBtn
        '
        Me.cancelBtn.Location = New System.Drawing.Point(276, 141)
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.Size = New System.Drawing.Size(85, 23)
        Me.cancelBtn.TabIndex = 3
        Me.cancelBtn.Text = "Cancel"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'okBtn
        '
        Me.okBtn.Location = New System.Drawing.Point(127, 141)
        Me.okBtn.Name = "okBtn"
        Me.okBtn.Size = New System.Drawing.Size(85, 23)
        Me.okBtn.TabIndex = 2
        Me.okBtn.Text = "OK"
        Me.okBtn.UseVisualStyleBackColor = True
        '
        'passwordTB
        '
        Me.passwordTB.Location = New System.Drawing.Point(114, 98)
        Me.passwordTB.Name = "passwordTB"
        Me.passwordTB.Size = New System.Drawing.Size(191, 20)
        Me.passwordTB.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 101)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "SQL Password :"
        '
        'FormSQLAdvanced
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(441, 187)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelChild)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSQLAdvanced"
        Me.Text = "FormAdvancedOptions"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents cancelBtn As System.Windows.Forms.Button
    Friend WithEvents okBtn As System.Windows.Forms.Button
    Friend WithEvents passwordTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents sqlTT As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents defaultRB As System.Windows.Forms.RadioButton
    Friend WithEvents swedenRB As System.Windows.Forms.RadioButton
    Friend WithEvents germanRB As System.Windows.Forms.RadioButton
    Friend WithEvents frenchRB As System.Windows.Forms.RadioButton
    Friend WithEvents defPasswordCB As System.Windows.Forms.CheckBox
End Class
