<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFileTransfer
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
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.transferLabel = New System.Windows.Forms.Label()
        Me.fileTransferPB = New System.Windows.Forms.ProgressBar()
        Me.PanelChild.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.headerLabel)
        Me.PanelChild.Controls.Add(Me.transferLabel)
        Me.PanelChild.Controls.Add(Me.fileTransferPB)
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(582, 264)
        Me.PanelChild.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.AutoSize = True
        Me.headerLabel.Location = New System.Drawing.Point(11, 23)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(66, 13)
        Me.headerLabel.TabIndex = 2
        Me.headerLabel.Text = "headerLabel"
        '
        'transferLabel
        '
        Me.transferLabel.Location = New System.Drawing.Point(11, 145)
        Me.transferLabel.Name = "transferLabel"
        Me.transferLabel.Size = New System.Drawing.Size(559, 14)
        Me.transferLabel.TabIndex = 1
        Me.transferLabel.Text = "Status"
        '
        'fileTransferPB
        '
        Me.fileTransferPB.ForeColor = System.Drawing.Color.Green
        Me.fileTransferPB.Location = New System.Drawing.Point(11, 103)
        Me.fileTransferPB.Name = "fileTransferPB"
        Me.fileTransferPB.Size = New System.Drawing.Size(559, 25)
        Me.fileTransferPB.TabIndex = 0
        '
        'FormFileTransfer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(582, 264)
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormFileTransfer"
        Me.Text = "FormFileTransfer"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fileTransferPB As System.Windows.Forms.ProgressBar
    Friend WithEvents transferLabel As System.Windows.Forms.Label
    Friend WithEvents headerLabel As System.Windows.Forms.Label
    Public WithEvents PanelChild As System.Windows.Forms.Panel
End Class
