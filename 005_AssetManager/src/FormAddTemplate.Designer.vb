<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAddTemplate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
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
    Friend WithEvents LabelAssetType As Label
    Friend WithEvents ComboBoxAssetType As ComboBox
    Friend WithEvents LabelTemplateName As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBoxTemplateName As TextBox
    Friend WithEvents TextBoxCreatedBy As TextBox
    Friend WithEvents TextBoxDateCreated As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents ButtonApply As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonOk As Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAddTemplate))
        Me.LabelAssetType = New System.Windows.Forms.Label()
        Me.ComboBoxAssetType = New System.Windows.Forms.ComboBox()
        Me.LabelTemplateName = New System.Windows.Forms.Label()
        Me.TextBoxTemplateName = New System.Windows.Forms.TextBox()
        Me.TextBoxCreatedBy = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxDateCreated = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelAssetType
        '
        resources.ApplyResources(Me.LabelAssetType, "LabelAssetType")
        Me.LabelAssetType.Name = "LabelAssetType"
        '
        'ComboBoxAssetType
        '
        Me.ComboBoxAssetType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxAssetType, "ComboBoxAssetType")
        Me.ComboBoxAssetType.Name = "ComboBoxAssetType"
        '
        'LabelTemplateName
        '
        resources.ApplyResources(Me.LabelTemplateName, "LabelTemplateName")
        Me.LabelTemplateName.Name = "LabelTemplateName"
        '
        'TextBoxTemplateName
        '
        resources.ApplyResources(Me.TextBoxTemplateName, "TextBoxTemplateName")
        Me.TextBoxTemplateName.Name = "TextBoxTemplateName"
        '
        'TextBoxCreatedBy
        '
        resources.ApplyResources(Me.TextBoxCreatedBy, "TextBoxCreatedBy")
        Me.TextBoxCreatedBy.Name = "TextBoxCreatedBy"
        Me.TextBoxCreatedBy.ReadOnly = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gray
        Me.Panel1.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TextBoxDateCreated
        '
        resources.ApplyResources(Me.TextBoxDateCreated, "TextBoxDateCreated")
        Me.TextBoxDateCreated.Name = "TextBoxDateCreated"
        Me.TextBoxDateCreated.ReadOnly = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ButtonApply
        '
        resources.ApplyResources(Me.ButtonApply, "ButtonApply")
        Me.ButtonApply.Name = "ButtonApply"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'ButtonOk
        '
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.Name = "ButtonOk"
        '
        'FormAddTemplate
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonApply)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxDateCreated)
        Me.Controls.Add(Me.TextBoxCreatedBy)
        Me.Controls.Add(Me.TextBoxTemplateName)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelTemplateName)
        Me.Controls.Add(Me.LabelAssetType)
        Me.Controls.Add(Me.ComboBoxAssetType)
        Me.Name = "FormAddTemplate"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
