<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class oAuthForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(oAuthForm))
        Me.proc1Label = New System.Windows.Forms.Label()
        Me.urlConnectionTestTB = New System.Windows.Forms.TextBox()
        Me.oAuthValidationTB = New System.Windows.Forms.TextBox()
        Me.proc2Label = New System.Windows.Forms.Label()
        Me.statusTB = New System.Windows.Forms.TextBox()
        Me.closeBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'proc1Label
        '
        resources.ApplyResources(Me.proc1Label, "proc1Label")
        Me.proc1Label.Name = "proc1Label"
        '
        'urlConnectionTestTB
        '
        Me.urlConnectionTestTB.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.urlConnectionTestTB, "urlConnectionTestTB")
        Me.urlConnectionTestTB.Name = "urlConnectionTestTB"
        Me.urlConnectionTestTB.ReadOnly = True
        '
        'oAuthValidationTB
        '
        resources.ApplyResources(Me.oAuthValidationTB, "oAuthValidationTB")
        Me.oAuthValidationTB.Name = "oAuthValidationTB"
        Me.oAuthValidationTB.ReadOnly = True
        '
        'proc2Label
        '
        resources.ApplyResources(Me.proc2Label, "proc2Label")
        Me.proc2Label.Name = "proc2Label"
        '
        'statusTB
        '
        resources.ApplyResources(Me.statusTB, "statusTB")
        Me.statusTB.Name = "statusTB"
        Me.statusTB.ReadOnly = True
        '
        'closeBtn
        '
        resources.ApplyResources(Me.closeBtn, "closeBtn")
        Me.closeBtn.Name = "closeBtn"
        Me.closeBtn.UseVisualStyleBackColor = True
        '
        'oAuthForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.proc1Label)
        Me.Controls.Add(Me.urlConnectionTestTB)
        Me.Controls.Add(Me.oAuthValidationTB)
        Me.Controls.Add(Me.closeBtn)
        Me.Controls.Add(Me.statusTB)
        Me.Controls.Add(Me.proc2Label)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "oAuthForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents proc1Label As Label
    Friend WithEvents urlConnectionTestTB As TextBox
    Friend WithEvents oAuthValidationTB As TextBox
    Friend WithEvents proc2Label As Label
    Friend WithEvents statusTB As TextBox
    Friend WithEvents closeBtn As Button
End Class
