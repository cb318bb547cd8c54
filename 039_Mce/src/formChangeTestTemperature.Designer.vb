<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormChangeTestTemperature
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormChangeTestTemperature))
        Me.lblCurrentTemp = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tboxTemp = New System.Windows.Forms.TextBox()
        Me.btnChangeTemp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblCurrentTemp
        '
        Me.lblCurrentTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.lblCurrentTemp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCurrentTemp.Location = New System.Drawing.Point(277, 9)
        Me.lblCurrentTemp.Name = "lblCurrentTemp"
        Me.lblCurrentTemp.Size = New System.Drawing.Size(53, 30)
        Me.lblCurrentTemp.TabIndex = 9
        Me.lblCurrentTemp.Text = "[1]"
        Me.lblCurrentTemp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(259, 30)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Current Temperature:"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(12, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(259, 35)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "New Temperature:"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(228, 84)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(102, 30)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'tboxTemp
        '
        Me.tboxTemp.Location = New System.Drawing.Point(277, 42)
        Me.tboxTemp.Name = "tboxTemp"
        Me.tboxTemp.Size = New System.Drawing.Size(53, 20)
        Me.tboxTemp.TabIndex = 7
        Me.tboxTemp.Text = "0"
        Me.tboxTemp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnChangeTemp
        '
        Me.btnChangeTemp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnChangeTemp.Location = New System.Drawing.Point(16, 84)
        Me.btnChangeTemp.Name = "btnChangeTemp"
        Me.btnChangeTemp.Size = New System.Drawing.Size(206, 30)
        Me.btnChangeTemp.TabIndex = 6
        Me.btnChangeTemp.Text = "Change Temperature"
        Me.btnChangeTemp.UseVisualStyleBackColor = True
        '
        'FormChangeTestTemperature
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(342, 126)
        Me.Controls.Add(Me.lblCurrentTemp)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.tboxTemp)
        Me.Controls.Add(Me.btnChangeTemp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormChangeTestTemperature"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Test Temperature"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCurrentTemp As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tboxTemp As System.Windows.Forms.TextBox
    Friend WithEvents btnChangeTemp As System.Windows.Forms.Button
End Class
