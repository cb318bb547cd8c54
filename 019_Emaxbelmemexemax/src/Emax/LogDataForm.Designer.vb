Imports Emax.belmemex.emax
Namespace Global.Emax
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogDataForm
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
        Me.LogDataProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.LogDataBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.ProgressLabel = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'LogDataProgressBar
        '
        Me.LogDataProgressBar.Location = New System.Drawing.Point(10, 78)
        Me.LogDataProgressBar.Margin = New System.Windows.Forms.Padding(10)
        Me.LogDataProgressBar.Maximum = 200
        Me.LogDataProgressBar.Name = "LogDataProgressBar"
        Me.LogDataProgressBar.Size = New System.Drawing.Size(290, 44)
        Me.LogDataProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.LogDataProgressBar.TabIndex = 4
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(313, 78)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(130, 44)
        Me.Cancel.TabIndex = 3
        Me.Cancel.Text = "&Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'LogDataBackgroundWorker
        '
        Me.LogDataBackgroundWorker.WorkerReportsProgress = True
        Me.LogDataBackgroundWorker.WorkerSupportsCancellation = True
        '
        'ProgressLabel
        '
        Me.ProgressLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ProgressLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProgressLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgressLabel.Location = New System.Drawing.Point(10, 24)
        Me.ProgressLabel.Multiline = True
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.ReadOnly = True
        Me.ProgressLabel.Size = New System.Drawing.Size(436, 41)
        Me.ProgressLabel.TabIndex = 6
        '
        'LogDataForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(455, 141)
        Me.ControlBox = False
        Me.Controls.Add(Me.ProgressLabel)
        Me.Controls.Add(Me.LogDataProgressBar)
        Me.Controls.Add(Me.Cancel)
        Me.Name = "LogDataForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Log Data"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents LogDataProgressBar As ProgressBar
    Private WithEvents Cancel As Button
    Friend WithEvents LogDataBackgroundWorker As System.ComponentModel.BackgroundWorker
    Private WithEvents ProgressLabel As TextBox
End Class
End Namespace
