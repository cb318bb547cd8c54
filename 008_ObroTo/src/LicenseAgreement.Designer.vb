<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseAgreement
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
        Me.disagreeRB = New System.Windows.Forms.RadioButton()
        Me.agreeRB = New System.Windows.Forms.RadioButton()
        Me.licenseTB = New System.Windows.Forms.RichTextBox()
        Me.PanelChild.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.Controls.Add(Me.disagreeRB)
        Me.PanelChild.Controls.Add(Me.agreeRB)
        Me.PanelChild.Controls.Add(Me.licenseTB)
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(582, 285)
        Me.PanelChild.TabIndex = 0
        '
        'disagreeRB
        '
        Me.disagreeRB.AutoSize = True
        Me.disagreeRB.Location = New System.Drawing.Point(344, 256)
        Me.disagreeRB.Name = "disagreeRB"
        Me.disagreeRB.Size = New System.Drawing.Size(102, 17)
        Me.disagreeRB.TabIndex = 2
        Me.disagreeRB.Text = "I Do Not Accept"
        Me.disagreeRB.UseVisualStyleBackColor = True
        '
        'agreeRB
        '
        Me.agreeRB.AutoSize = True
        Me.agreeRB.Location = New System.Drawing.Point(91, 256)
        Me.agreeRB.Name = "agreeRB"
        Me.agreeRB.Size = New System.Drawing.Size(65, 17)
        Me.agreeRB.TabIndex = 1
        Me.agreeRB.Text = "I Accept"
        Me.agreeRB.UseVisualStyleBackColor = True
        '
        'licenseTB
        '
        Me.licenseTB.BackColor = System.Drawing.Color.White
        Me.licenseTB.Location = New System.Drawing.Point(12, 12)
        Me.licenseTB.Name = "licenseTB"
        Me.licenseTB.ReadOnly = True
        Me.licenseTB.Size = New System.Drawing.Size(558, 238)
        Me.licenseTB.TabIndex = 0
        Me.licenseTB.Text = ""
        '
        'LicenseAgreement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(582, 285)
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "LicenseAgreement"
        Me.Text = "LicenseAgreement"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents disagreeRB As System.Windows.Forms.RadioButton
    Friend WithEvents agreeRB As System.Windows.Forms.RadioButton
    Friend WithEvents licenseTB As System.Windows.Forms.RichTextBox
    Public WithEvents PanelChild As System.Windows.Forms.Panel
End Class
