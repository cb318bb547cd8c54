<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormUpdate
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
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.uninstallButton = New System.Windows.Forms.Button()
        Me.updateButton = New System.Windows.Forms.Button()
        Me.uninstallLabel = New System.Windows.Forms.Label()
        Me.updateLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PanelChild.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.GroupBox2)
        Me.PanelChild.Controls.Add(Me.GroupBox1)
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(582, 266)
        Me.PanelChild.TabIndex = 0
        '
        'uninstallButton
        '
        Me.uninstallButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.uninstallButton.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.uninstallButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.uninstallButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uninstallButton.ForeColor = System.Drawing.Color.Black
        Me.uninstallButton.Location = New System.Drawing.Point(457, 39)
        Me.uninstallButton.Name = "uninstallButton"
        Me.uninstallButton.Size = New System.Drawing.Size(78, 31)
        Me.uninstallButton.TabIndex = 5
        Me.uninstallButton.Text = "Uninstall"
        Me.uninstallButton.UseVisualStyleBackColor = False
        '
        'updateButton
        '
        Me.updateButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.updateButton.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.updateButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.updateButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.updateButton.Location = New System.Drawing.Point(457, 35)
        Me.updateButton.Name = "updateButton"
        Me.updateButton.Size = New System.Drawing.Size(78, 31)
        Me.updateButton.TabIndex = 3
        Me.updateButton.Text = "Update"
        Me.updateButton.UseVisualStyleBackColor = False
        '
        'uninstallLabel
        '
        Me.uninstallLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uninstallLabel.Location = New System.Drawing.Point(15, 46)
        Me.uninstallLabel.Name = "uninstallLabel"
        Me.uninstallLabel.Size = New System.Drawing.Size(417, 31)
        Me.uninstallLabel.TabIndex = 6
        Me.uninstallLabel.Text = "uninstall Label"
        '
        'updateLabel
        '
        Me.updateLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.updateLabel.Location = New System.Drawing.Point(15, 42)
        Me.updateLabel.Name = "updateLabel"
        Me.updateLabel.Size = New System.Drawing.Size(417, 31)
        Me.updateLabel.TabIndex = 7
        Me.updateLabel.Text = "update Label"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.uninstallLabel)
        Me.GroupBox1.Controls.Add(Me.uninstallButton)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(15, 140)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(555, 114)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Uninstall"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.updateLabel)
        Me.GroupBox2.Controls.Add(Me.updateButton)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(555, 122)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Update"
        '
        'FormUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(582, 266)
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormUpdate"
        Me.Text = "FormUpdate"
        Me.PanelChild.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents uninstallButton As System.Windows.Forms.Button
    Friend WithEvents updateButton As System.Windows.Forms.Button
    Friend WithEvents uninstallLabel As System.Windows.Forms.Label
    Friend WithEvents updateLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
