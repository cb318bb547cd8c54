Namespace belmemex.assetmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEAMTestProgress
    Inherits Global.belmemex.util.BelmemexForm

    Friend WithEvents progressBarEAMCapture As ProgressBar
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:Do not pass literals as localized parameters", MessageId:="System.Windows.Forms.Control.set_Text(System.String)")>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:Do not pass literals as localized parameters", MessageId:="System.Windows.Forms.Control.set_Text(System.String)")>
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FormEAMTestProgress))
        Me.progressBarEAMCapture = New System.Windows.Forms.ProgressBar()
        Me.lblEAMStatus = New System.Windows.Forms.Label()
        Me.btnDismiss = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'progressBarEAMCapture
        '
        Me.progressBarEAMCapture.Location = New System.Drawing.Point(12, 41)
        Me.progressBarEAMCapture.Name = "progressBarEAMCapture"
        Me.progressBarEAMCapture.Size = New System.Drawing.Size(434, 25)
        Me.progressBarEAMCapture.TabIndex = 0
        '
        'lblEAMStatus
        '
        Me.lblEAMStatus.AutoSize = True
        Me.lblEAMStatus.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEAMStatus.Location = New System.Drawing.Point(12, 6)
        Me.lblEAMStatus.Name = "lblEAMStatus"
        Me.lblEAMStatus.Size = New System.Drawing.Size(187, 25)
        Me.lblEAMStatus.TabIndex = 1
        Me.lblEAMStatus.Text = "Waiting for capture..."
        '
        'btnDismiss
        '
        Me.btnDismiss.Location = New System.Drawing.Point(291, 9)
        Me.btnDismiss.Name = "btnDismiss"
        Me.btnDismiss.Size = New System.Drawing.Size(74, 23)
        Me.btnDismiss.TabIndex = 2
        Me.btnDismiss.Text = "Dismiss"
        Me.btnDismiss.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(371, 9)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FormEAMTestProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 82)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDismiss)
        Me.Controls.Add(Me.lblEAMStatus)
        Me.Controls.Add(Me.progressBarEAMCapture)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEAMTestProgress"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblEAMStatus As Label
    Friend WithEvents btnDismiss As Button
    Friend WithEvents btnCancel As Button
End Class
End Namespace
