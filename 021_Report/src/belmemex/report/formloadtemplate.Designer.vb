Namespace belmemex.report
Partial Class FormLoadTemplate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents typeSpecificPage As System.Windows.Forms.TabPage
    Friend WithEvents genericPage As System.Windows.Forms.TabPage
    Friend WithEvents typesLB As System.Windows.Forms.ListBox
    Friend WithEvents genericLB As System.Windows.Forms.ListBox
    Friend WithEvents okB As System.Windows.Forms.Button
    Friend WithEvents cancelB As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.typeSpecificPage = New System.Windows.Forms.TabPage
        Me.typesLB = New System.Windows.Forms.ListBox
        Me.genericPage = New System.Windows.Forms.TabPage
        Me.genericLB = New System.Windows.Forms.ListBox
        Me.okB = New System.Windows.Forms.Button
        Me.cancelB = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.typeSpecificPage.SuspendLayout()
        Me.genericPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.typeSpecificPage)
        Me.TabControl1.Controls.Add(Me.genericPage)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(200, 100)
        Me.TabControl1.TabIndex = 2
        '
        'typeSpecificPage
        '
        Me.typeSpecificPage.Controls.Add(Me.typesLB)
        Me.typeSpecificPage.Location = New System.Drawing.Point(4, 22)
        Me.typeSpecificPage.Name = "typeSpecificPage"
        Me.typeSpecificPage.Size = New System.Drawing.Size(192, 74)
        Me.typeSpecificPage.TabIndex = 0
        '
        'typesLB
        '
        Me.typesLB.Location = New System.Drawing.Point(0, 0)
        Me.typesLB.Name = "typesLB"
        Me.typesLB.Size = New System.Drawing.Size(120, 95)
        Me.typesLB.TabIndex = 0
        '
        'genericPage
        '
        Me.genericPage.Controls.Add(Me.genericLB)
        Me.genericPage.Location = New System.Drawing.Point(4, 22)
        Me.genericPage.Name = "genericPage"
        Me.genericPage.Size = New System.Drawing.Size(192, 74)
        Me.genericPage.TabIndex = 1
        '
        'genericLB
        '
        Me.genericLB.Location = New System.Drawing.Point(0, 0)
        Me.genericLB.Name = "genericLB"
        Me.genericLB.Size = New System.Drawing.Size(120, 95)
        Me.genericLB.TabIndex = 0
        '
        'okB
        '
        Me.okB.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okB.Location = New System.Drawing.Point(116, 229)
        Me.okB.Name = "okB"
        Me.okB.Size = New System.Drawing.Size(75, 23)
        Me.okB.TabIndex = 1
        '
        'cancelB
        '
        Me.cancelB.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelB.Location = New System.Drawing.Point(197, 229)
        Me.cancelB.Name = "cancelB"
        Me.cancelB.Size = New System.Drawing.Size(75, 23)
        Me.cancelB.TabIndex = 0
        '
        'FormLoadTemplate
        '
        Me.ClientSize = New System.Drawing.Size(284, 264)
        Me.Controls.Add(Me.cancelB)
        Me.Controls.Add(Me.okB)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "FormLoadTemplate"
        Me.TabControl1.ResumeLayout(False)
        Me.typeSpecificPage.ResumeLayout(False)
        Me.genericPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
