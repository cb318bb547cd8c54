<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCreateBackup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCreateBackup))
        Me.infoLabel = New System.Windows.Forms.Label()
        Me.closeBtn = New System.Windows.Forms.Button()
        Me.backupBtn = New System.Windows.Forms.Button()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.sizePB = New System.Windows.Forms.ProgressBar()
        Me.filePB = New System.Windows.Forms.ProgressBar()
        Me.fileTransferLabel = New System.Windows.Forms.Label()
        Me.sizeTransferLabel = New System.Windows.Forms.Label()
        Me.openLocationBtn = New System.Windows.Forms.Button()
        Me.transferGB = New System.Windows.Forms.GroupBox()
        Me.destinationTB = New System.Windows.Forms.TextBox()
        Me.destBtn = New System.Windows.Forms.Button()
        Me.destinationLabel = New System.Windows.Forms.Label()
        Me.backupLocationGB = New System.Windows.Forms.GroupBox()
        Me.transferGB.SuspendLayout()
        Me.backupLocationGB.SuspendLayout()
        Me.SuspendLayout()
        '
        'infoLabel
        '
        Me.infoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.infoLabel, "infoLabel")
        Me.infoLabel.Name = "infoLabel"
        '
        'closeBtn
        '
        Me.closeBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.closeBtn, "closeBtn")
        Me.closeBtn.Name = "closeBtn"
        Me.closeBtn.UseVisualStyleBackColor = False
        '
        'backupBtn
        '
        Me.backupBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.backupBtn, "backupBtn")
        Me.backupBtn.Name = "backupBtn"
        Me.backupBtn.UseVisualStyleBackColor = False
        '
        'cancelBtn
        '
        Me.cancelBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.cancelBtn, "cancelBtn")
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.UseVisualStyleBackColor = False
        '
        'sizePB
        '
        Me.sizePB.ForeColor = System.Drawing.Color.Green
        resources.ApplyResources(Me.sizePB, "sizePB")
        Me.sizePB.Name = "sizePB"
        '
        'filePB
        '
        Me.filePB.ForeColor = System.Drawing.Color.Green
        resources.ApplyResources(Me.filePB, "filePB")
        Me.filePB.Name = "filePB"
        '
        'fileTransferLabel
        '
        resources.ApplyResources(Me.fileTransferLabel, "fileTransferLabel")
        Me.fileTransferLabel.Name = "fileTransferLabel"
        '
        'sizeTransferLabel
        '
        resources.ApplyResources(Me.sizeTransferLabel, "sizeTransferLabel")
        Me.sizeTransferLabel.Name = "sizeTransferLabel"
        '
        'openLocationBtn
        '
        Me.openLocationBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.openLocationBtn, "openLocationBtn")
        Me.openLocationBtn.Name = "openLocationBtn"
        Me.openLocationBtn.UseVisualStyleBackColor = False
        '
        'transferGB
        '
        Me.transferGB.Controls.Add(Me.fileTransferLabel)
        Me.transferGB.Controls.Add(Me.sizePB)
        Me.transferGB.Controls.Add(Me.sizeTransferLabel)
        Me.transferGB.Controls.Add(Me.filePB)
        resources.ApplyResources(Me.transferGB, "transferGB")
        Me.transferGB.Name = "transferGB"
        Me.transferGB.TabStop = False
        '
        'destinationTB
        '
        resources.ApplyResources(Me.destinationTB, "destinationTB")
        Me.destinationTB.Name = "destinationTB"
        Me.destinationTB.ReadOnly = True
        '
        'destBtn
        '
        resources.ApplyResources(Me.destBtn, "destBtn")
        Me.destBtn.FlatAppearance.BorderSize = 0
        Me.destBtn.Name = "destBtn"
        Me.destBtn.UseVisualStyleBackColor = True
        '
        'destinationLabel
        '
        resources.ApplyResources(Me.destinationLabel, "destinationLabel")
        Me.destinationLabel.Name = "destinationLabel"
        '
        'backupLocationGB
        '
        Me.backupLocationGB.Controls.Add(Me.destinationLabel)
        Me.backupLocationGB.Controls.Add(Me.destinationTB)
        Me.backupLocationGB.Controls.Add(Me.destBtn)
        resources.ApplyResources(Me.backupLocationGB, "backupLocationGB")
        Me.backupLocationGB.Name = "backupLocationGB"
        Me.backupLocationGB.TabStop = False
        '
        'FormCreateBackup
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ControlBox = False
        Me.Controls.Add(Me.backupLocationGB)
        Me.Controls.Add(Me.transferGB)
        Me.Controls.Add(Me.openLocationBtn)
        Me.Controls.Add(Me.cancelBtn)
        Me.Controls.Add(Me.backupBtn)
        Me.Controls.Add(Me.closeBtn)
        Me.Controls.Add(Me.infoLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FormCreateBackup"
        Me.transferGB.ResumeLayout(False)
        Me.transferGB.PerformLayout()
        Me.backupLocationGB.ResumeLayout(False)
        Me.backupLocationGB.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents infoLabel As Label
    Friend WithEvents closeBtn As Button
    Friend WithEvents backupBtn As Button
    Friend WithEvents cancelBtn As Button
    Friend WithEvents sizePB As ProgressBar
    Friend WithEvents filePB As ProgressBar
    Friend WithEvents fileTransferLabel As Label
    Friend WithEvents sizeTransferLabel As Label
    Friend WithEvents openLocationBtn As Button
    Friend WithEvents transferGB As GroupBox
    Friend WithEvents destinationTB As TextBox
    Friend WithEvents destBtn As Button
    Friend WithEvents destinationLabel As Label
    Friend WithEvents backupLocationGB As GroupBox
End Class
