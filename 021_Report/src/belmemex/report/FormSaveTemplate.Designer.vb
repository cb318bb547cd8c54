Namespace belmemex.report
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSaveTemplate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents nameBox As System.Windows.Forms.TextBox
    Friend WithEvents defaultCB As System.Windows.Forms.CheckBox
    Friend WithEvents okB As System.Windows.Forms.Button
    Friend WithEvents cancelB As System.Windows.Forms.Button
    Friend WithEvents TextBoxDescription As System.Windows.Forms.TextBox
    Friend WithEvents LabelSaveAs As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
  
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSaveTemplate))
        Me.nameBox = New System.Windows.Forms.TextBox()
        Me.defaultCB = New System.Windows.Forms.CheckBox()
        Me.okB = New System.Windows.Forms.Button()
        Me.cancelB = New System.Windows.Forms.Button()
        Me.TextBoxDescription = New System.Windows.Forms.TextBox()
        Me.LabelSaveAs = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'nameBox
        '
        resources.ApplyResources(Me.nameBox, "nameBox")
        Me.nameBox.Name = "nameBox"
        '
        'defaultCB
        '
        resources.ApplyResources(Me.defaultCB, "defaultCB")
        Me.defaultCB.Name = "defaultCB"
        '
        'okB
        '
        resources.ApplyResources(Me.okB, "okB")
        Me.okB.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okB.Name = "okB"
        '
        'cancelB
        '
        resources.ApplyResources(Me.cancelB, "cancelB")
        Me.cancelB.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelB.Name = "cancelB"
        '
        'TextBoxDescription
        '
        resources.ApplyResources(Me.TextBoxDescription, "TextBoxDescription")
        Me.TextBoxDescription.Name = "TextBoxDescription"
        '
        'LabelSaveAs
        '
        resources.ApplyResources(Me.LabelSaveAs, "LabelSaveAs")
        Me.LabelSaveAs.Name = "LabelSaveAs"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'FormSaveTemplate
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.cancelB)
        Me.Controls.Add(Me.okB)
        Me.Controls.Add(Me.defaultCB)
        Me.Controls.Add(Me.nameBox)
        Me.Controls.Add(Me.TextBoxDescription)
        Me.Controls.Add(Me.LabelSaveAs)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSaveTemplate"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
