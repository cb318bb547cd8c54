<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCancelPage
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
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.PanelChild.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.statusLabel)
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(582, 285)
        Me.PanelChild.TabIndex = 0
        '
        'statusLabel
        '
        Me.statusLabel.Location = New System.Drawing.Point(12, 28)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(558, 224)
        Me.statusLabel.TabIndex = 0
        Me.statusLabel.Text = "Status"
        '
        'FormCancelPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(582, 285)
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormCancelPage"
        Me.Text = "FormCancelPage"
        Me.PanelChild.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents statusLabel As System.Windows.Forms.Label
End Class
