<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ObroTo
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
        Me.bottomPanel = New System.Windows.Forms.Panel()
        Me.closePB = New System.Windows.Forms.Button()
        Me.nextPB = New System.Windows.Forms.Button()
        Me.cancelPB = New System.Windows.Forms.Button()
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.AppPreProcessingWorker = New System.ComponentModel.BackgroundWorker()
        Me.bottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'bottomPanel
        '
        Me.bottomPanel.BackColor = System.Drawing.Color.Orange
        Me.bottomPanel.Controls.Add(Me.closePB)
        Me.bottomPanel.Controls.Add(Me.nextPB)
        Me.bottomPanel.Controls.Add(Me.cancelPB)
        Me.bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bottomPanel.Location = New System.Drawing.Point(0, 281)
        Me.bottomPanel.Name = "bottomPanel"
        Me.bottomPanel.Size = New System.Drawing.Size(574, 37)
        Me.bottomPanel.TabIndex = 0
        '
        'closePB
        '
        Me.closePB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.closePB.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.closePB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.closePB.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.closePB.ForeColor = System.Drawing.Color.Black
        Me.closePB.Location = New System.Drawing.Point(3, 3)
        Me.closePB.Name = "closePB"
        Me.closePB.Size = New System.Drawing.Size(94, 31)
        Me.closePB.TabIndex = 1
        Me.closePB.Text = "Close"
        Me.closePB.UseVisualStyleBackColor = False
        '
        'nextPB
        '
        Me.nextPB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.nextPB.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.nextPB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nextPB.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nextPB.ForeColor = System.Drawing.Color.Black
        Me.nextPB.Location = New System.Drawing.Point(377, 3)
        Me.nextPB.Name = "nextPB"
        Me.nextPB.Size = New System.Drawing.Size(94, 31)
        Me.nextPB.TabIndex = 2
        Me.nextPB.Text = "Next"
        Me.nextPB.UseVisualStyleBackColor = False
        '
        'cancelPB
        '
        Me.cancelPB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cancelPB.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.cancelPB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cancelPB.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cancelPB.ForeColor = System.Drawing.Color.Black
        Me.cancelPB.Location = New System.Drawing.Point(477, 3)
        Me.cancelPB.Name = "cancelPB"
        Me.cancelPB.Size = New System.Drawing.Size(94, 31)
        Me.cancelPB.TabIndex = 10
        Me.cancelPB.Text = "Cancel"
        Me.cancelPB.UseVisualStyleBackColor = False
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(574, 281)
        Me.PanelChild.TabIndex = 0
        '
        'AppPreProcessingWorker
        '
        '
        'ObroTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(574, 318)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelChild)
        Me.Controls.Add(Me.bottomPanel)
        Me.MaximumSize = New System.Drawing.Size(590, 356)
        Me.MinimumSize = New System.Drawing.Size(590, 356)
        Me.Name = "ObroTo"
        Me.Text = "ObroTo - "
        Me.bottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents bottomPanel As System.Windows.Forms.Panel
    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents cancelPB As System.Windows.Forms.Button
    Friend WithEvents closePB As System.Windows.Forms.Button
    Friend WithEvents nextPB As System.Windows.Forms.Button
    Friend WithEvents AppPreProcessingWorker As System.ComponentModel.BackgroundWorker
End Class
