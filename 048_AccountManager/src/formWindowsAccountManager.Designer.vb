<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formWindowsAccountManager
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formWindowsAccountManager))
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.accountsCLB = New System.Windows.Forms.CheckedListBox()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.importBtn = New System.Windows.Forms.Button()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel1.SuspendLayout()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainSC
        '
        Me.mainSC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.mainSC.Location = New System.Drawing.Point(0, 0)
        Me.mainSC.Name = "mainSC"
        Me.mainSC.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.Controls.Add(Me.accountsCLB)
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.Controls.Add(Me.statusLabel)
        Me.mainSC.Panel2.Controls.Add(Me.cancelBtn)
        Me.mainSC.Panel2.Controls.Add(Me.importBtn)
        Me.mainSC.Size = New System.Drawing.Size(326, 493)
        Me.mainSC.SplitterDistance = 391
        Me.mainSC.TabIndex = 0
        '
        'accountsCLB
        '
        Me.accountsCLB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.accountsCLB.FormattingEnabled = True
        Me.accountsCLB.Location = New System.Drawing.Point(0, 0)
        Me.accountsCLB.Name = "accountsCLB"
        Me.accountsCLB.Size = New System.Drawing.Size(326, 391)
        Me.accountsCLB.TabIndex = 2
        '
        'statusLabel
        '
        Me.statusLabel.AutoSize = True
        Me.statusLabel.Location = New System.Drawing.Point(11, 9)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(43, 13)
        Me.statusLabel.TabIndex = 3
        Me.statusLabel.Text = "Status :"
        '
        'cancelBtn
        '
        Me.cancelBtn.Location = New System.Drawing.Point(178, 43)
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.Size = New System.Drawing.Size(93, 34)
        Me.cancelBtn.TabIndex = 2
        Me.cancelBtn.Text = "Cancel"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'importBtn
        '
        Me.importBtn.Location = New System.Drawing.Point(39, 43)
        Me.importBtn.Name = "importBtn"
        Me.importBtn.Size = New System.Drawing.Size(93, 34)
        Me.importBtn.TabIndex = 1
        Me.importBtn.Text = "Import Agents"
        Me.importBtn.UseVisualStyleBackColor = True
        '
        'formWindowsAccountManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(326, 493)
        Me.Controls.Add(Me.mainSC)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "formWindowsAccountManager"
        Me.Text = "Windows Import Agents"
        Me.mainSC.Panel1.ResumeLayout(False)
        Me.mainSC.Panel2.ResumeLayout(False)
        Me.mainSC.Panel2.PerformLayout()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents mainSC As SplitContainer
    Friend WithEvents cancelBtn As Button
    Friend WithEvents importBtn As Button
    Friend WithEvents windowsAccountLB As ListBox
    Friend WithEvents accountsCLB As CheckedListBox
    Friend WithEvents statusLabel As Label
End Class
