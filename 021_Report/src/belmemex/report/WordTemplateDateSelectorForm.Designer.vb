Namespace belmemex.report
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WordTemplateDateSelectorForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WordTemplateDateSelectorForm))
        Me.okBT = New System.Windows.Forms.Button()
        Me.cancelBT = New System.Windows.Forms.Button()
        Me.mainPNL = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'okBT
        '
        Me.okBT.Location = New System.Drawing.Point(271, 398)
        Me.okBT.Name = "okBT"
        Me.okBT.Size = New System.Drawing.Size(81, 34)
        Me.okBT.TabIndex = 0
        Me.okBT.Text = "OK"
        Me.okBT.UseVisualStyleBackColor = True
        '
        'cancelBT
        '
        Me.cancelBT.Location = New System.Drawing.Point(358, 398)
        Me.cancelBT.Name = "cancelBT"
        Me.cancelBT.Size = New System.Drawing.Size(81, 34)
        Me.cancelBT.TabIndex = 1
        Me.cancelBT.Text = "Cancel"
        Me.cancelBT.UseVisualStyleBackColor = True
        '
        'mainPNL
        '
        Me.mainPNL.AutoScroll = True
        Me.mainPNL.Location = New System.Drawing.Point(12, 12)
        Me.mainPNL.Name = "mainPNL"
        Me.mainPNL.Size = New System.Drawing.Size(427, 380)
        Me.mainPNL.TabIndex = 2
        '
        'WordTemplateDateSelectorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 444)
        Me.ControlBox = False
        Me.Controls.Add(Me.mainPNL)
        Me.Controls.Add(Me.cancelBT)
        Me.Controls.Add(Me.okBT)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WordTemplateDateSelectorForm"
        Me.Text = "Date Selector"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents okBT As Button
    Friend WithEvents cancelBT As Button
    Friend WithEvents mainPNL As Panel
End Class
End Namespace
