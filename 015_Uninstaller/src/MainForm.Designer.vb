<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.uninstallProgressBar = New System.Windows.Forms.ProgressBar()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'statusLabel
        '
        Me.statusLabel.AutoEllipsis = True
        Me.statusLabel.Location = New System.Drawing.Point(12, 15)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(410, 40)
        Me.statusLabel.TabIndex = 0
        '
        'uninstallProgressBar
        '
        Me.uninstallProgressBar.Location = New System.Drawing.Point(12, 62)
        Me.uninstallProgressBar.Name = "uninstallProgressBar"
        Me.uninstallProgressBar.Size = New System.Drawing.Size(410, 20)
        Me.uninstallProgressBar.TabIndex = 1
        '
        'closeButton
        '
        Me.closeButton.Enabled = False
        Me.closeButton.Location = New System.Drawing.Point(347, 95)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(75, 23)
        Me.closeButton.TabIndex = 2
        Me.closeButton.Text = "Close"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AcceptButton = Me.closeButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 130)
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.uninstallProgressBar)
        Me.Controls.Add(Me.statusLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Uninstaller"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents statusLabel As System.Windows.Forms.Label
    Friend WithEvents uninstallProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents closeButton As System.Windows.Forms.Button
End Class
