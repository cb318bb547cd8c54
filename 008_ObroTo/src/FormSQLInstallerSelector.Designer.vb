<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSQLInstallerSelector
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
        Me.infoLabel = New System.Windows.Forms.Label()
        Me.sql2005Btn = New System.Windows.Forms.Button()
        Me.sql2008Btn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'infoLabel
        '
        Me.infoLabel.Location = New System.Drawing.Point(22, 20)
        Me.infoLabel.Name = "infoLabel"
        Me.infoLabel.Size = New System.Drawing.Size(308, 136)
        Me.infoLabel.TabIndex = 0
        Me.infoLabel.Text = "Label1"
        '
        'sql2005Btn
        '
        Me.sql2005Btn.Location = New System.Drawing.Point(56, 179)
        Me.sql2005Btn.Name = "sql2005Btn"
        Me.sql2005Btn.Size = New System.Drawing.Size(94, 40)
        Me.sql2005Btn.TabIndex = 1
        Me.sql2005Btn.Text = "Button1"
        Me.sql2005Btn.UseVisualStyleBackColor = True
        '
        'sql2008Btn
        '
        Me.sql2008Btn.Location = New System.Drawing.Point(201, 179)
        Me.sql2008Btn.Name = "sql2008Btn"
        Me.sql2008Btn.Size = New System.Drawing.Size(94, 40)
        Me.sql2008Btn.TabIndex = 2
        Me.sql2008Btn.Text = "Button2"
        Me.sql2008Btn.UseVisualStyleBackColor = True
        '
        'FormSQLInstallerSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 235)
        Me.ControlBox = False
        Me.Controls.Add(Me.sql2008Btn)
        Me.Controls.Add(Me.sql2005Btn)
        Me.Controls.Add(Me.infoLabel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSQLInstallerSelector"
        Me.Text = "FormSQLInstallerSelector"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents infoLabel As System.Windows.Forms.Label
    Friend WithEvents sql2005Btn As System.Windows.Forms.Button
    Friend WithEvents sql2008Btn As System.Windows.Forms.Button
End Class
