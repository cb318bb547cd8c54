Namespace belmemex.assetmanager.models
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAddAssetFromModel
    Inherits Global.belmemex.util.BelmemexForm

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

    Friend WithEvents LabelAssetType As System.Windows.Forms.Label
    Friend WithEvents ComboBoxAssetType As System.Windows.Forms.ComboBox
    Friend WithEvents LabeAssetName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTemplateName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCreatedBy As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDateCreated As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonOk As Button
    Friend WithEvents LabelModel As Label
    Friend WithEvents ComboBoxModel As ComboBox
    Friend WithEvents LabelLocation As Label
    Friend WithEvents TextBoxLocation As TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAddAssetFromModel))
        Me.LabelAssetType = New System.Windows.Forms.Label()
        Me.ComboBoxAssetType = New System.Windows.Forms.ComboBox()
        Me.LabeAssetName = New System.Windows.Forms.Label()
        Me.TextBoxTemplateName = New System.Windows.Forms.TextBox()
        Me.TextBoxCreatedBy = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxDateCreated = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.LabelModel = New System.Windows.Forms.Label()
        Me.ComboBoxModel = New System.Windows.Forms.ComboBox()
        Me.LabelLocation = New System.Windows.Forms.Label()
        Me.TextBoxLocation = New System.Windows.Forms.TextBox()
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
        'LabeAssetName
        '
        resources.ApplyResources(Me.LabeAssetName, "LabeAssetName")
        Me.LabeAssetName.Name = "LabeAssetName"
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
        'LabelModel
        '
        resources.ApplyResources(Me.LabelModel, "LabelModel")
        Me.LabelModel.Name = "LabelModel"
        '
        'ComboBoxModel
        '
        Me.ComboBoxModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxModel, "ComboBoxModel")
        Me.ComboBoxModel.Name = "ComboBoxModel"
        '
        'LabelLocation
        '
        resources.ApplyResources(Me.LabelLocation, "LabelLocation")
        Me.LabelLocation.Name = "LabelLocation"
        '
        'TextBoxLocation
        '
        resources.ApplyResources(Me.TextBoxLocation, "TextBoxLocation")
        Me.TextBoxLocation.Name = "TextBoxLocation"
        Me.TextBoxLocation.ReadOnly = True
        '
        'FormAddAssetFromModel
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelLocation)
        Me.Controls.Add(Me.TextBoxLocation)
        Me.Controls.Add(Me.LabelModel)
        Me.Controls.Add(Me.ComboBoxModel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxDateCreated)
        Me.Controls.Add(Me.TextBoxCreatedBy)
        Me.Controls.Add(Me.TextBoxTemplateName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabeAssetName)
        Me.Controls.Add(Me.LabelAssetType)
        Me.Controls.Add(Me.ComboBoxAssetType)
        Me.Name = "FormAddAssetFromModel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
End Namespace
