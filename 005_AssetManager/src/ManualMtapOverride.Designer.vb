<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManualMtapOverride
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
        Me.btnReadMtap = New System.Windows.Forms.Button()
        Me.lblCurrentMtapId = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnAssign = New System.Windows.Forms.Button()
        Me.tboxMtapIdInput = New System.Windows.Forms.TextBox()
        Me.btnSetUndetected = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnOpenConfigWindow = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnReadMtap
        '
        Me.btnReadMtap.Location = New System.Drawing.Point(282, 102)
        Me.btnReadMtap.Name = "btnReadMtap"
        Me.btnReadMtap.Size = New System.Drawing.Size(129, 40)
        Me.btnReadMtap.TabIndex = 9
        Me.btnReadMtap.Text = "Read MTAP"
        Me.btnReadMtap.UseVisualStyleBackColor = True
        '
        'lblCurrentMtapId
        '
        Me.lblCurrentMtapId.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCurrentMtapId.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentMtapId.Location = New System.Drawing.Point(3, 16)
        Me.lblCurrentMtapId.Name = "lblCurrentMtapId"
        Me.lblCurrentMtapId.Size = New System.Drawing.Size(258, 119)
        Me.lblCurrentMtapId.TabIndex = 0
        Me.lblCurrentMtapId.Text = "- mtap id  -"
        Me.lblCurrentMtapId.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblCurrentMtapId)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 50)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(264, 138)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "MTAP is set as:"
        '
        'btnAssign
        '
        Me.btnAssign.Location = New System.Drawing.Point(282, 10)
        Me.btnAssign.Name = "btnAssign"
        Me.btnAssign.Size = New System.Drawing.Size(129, 40)
        Me.btnAssign.TabIndex = 7
        Me.btnAssign.Text = "Assign"
        Me.btnAssign.UseVisualStyleBackColor = True
        '
        'tboxMtapIdInput
        '
        Me.tboxMtapIdInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxMtapIdInput.Location = New System.Drawing.Point(12, 12)
        Me.tboxMtapIdInput.Name = "tboxMtapIdInput"
        Me.tboxMtapIdInput.Size = New System.Drawing.Size(264, 32)
        Me.tboxMtapIdInput.TabIndex = 6
        Me.tboxMtapIdInput.Text = "1"
        Me.tboxMtapIdInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnSetUndetected
        '
        Me.btnSetUndetected.Location = New System.Drawing.Point(282, 56)
        Me.btnSetUndetected.Name = "btnSetUndetected"
        Me.btnSetUndetected.Size = New System.Drawing.Size(129, 40)
        Me.btnSetUndetected.TabIndex = 5
        Me.btnSetUndetected.Text = "Set as Undetected"
        Me.btnSetUndetected.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(282, 148)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(129, 40)
        Me.btnRefresh.TabIndex = 10
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnOpenConfigWindow
        '
        Me.btnOpenConfigWindow.Location = New System.Drawing.Point(282, 196)
        Me.btnOpenConfigWindow.Name = "btnOpenConfigWindow"
        Me.btnOpenConfigWindow.Size = New System.Drawing.Size(129, 23)
        Me.btnOpenConfigWindow.TabIndex = 11
        Me.btnOpenConfigWindow.Text = "Open Config Window"
        Me.btnOpenConfigWindow.UseVisualStyleBackColor = True
        '
        'ManualMtapOverride
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 231)
        Me.Controls.Add(Me.btnOpenConfigWindow)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnReadMtap)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnAssign)
        Me.Controls.Add(Me.tboxMtapIdInput)
        Me.Controls.Add(Me.btnSetUndetected)
        Me.Name = "ManualMtapOverride"
        Me.Text = "ManualMtapOverride"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnReadMtap As Button
    Friend WithEvents lblCurrentMtapId As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnAssign As Button
    Friend WithEvents tboxMtapIdInput As TextBox
    Friend WithEvents btnSetUndetected As Button
    Friend WithEvents btnRefresh As Button
    Friend WithEvents btnOpenConfigWindow As Button
End Class
