<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAddAssetFromModelSimplified
    Inherits Global.belmemex.util.BelmemexForm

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAddAssetFromModelSimplified))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelLocation = New System.Windows.Forms.Label()
        Me.TextBoxLocation = New System.Windows.Forms.TextBox()
        Me.LabelModel = New System.Windows.Forms.Label()
        Me.cBoxModels = New System.Windows.Forms.ComboBox()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxDateCreated = New System.Windows.Forms.TextBox()
        Me.TextBoxCreatedBy = New System.Windows.Forms.TextBox()
        Me.TextBoxTemplateName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabeAssetName = New System.Windows.Forms.Label()
        Me.LabelAssetType = New System.Windows.Forms.Label()
        Me.cBoxAssetTypes = New System.Windows.Forms.ComboBox()
        Me.btnViewModelInformation = New System.Windows.Forms.Button()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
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
        'LabelModel
        '
        resources.ApplyResources(Me.LabelModel, "LabelModel")
        Me.LabelModel.Name = "LabelModel"
        '
        'cBoxModels
        '
        Me.cBoxModels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cBoxModels, "cBoxModels")
        Me.cBoxModels.Name = "cBoxModels"
        '
        'ButtonOk
        '
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.Name = "ButtonOk"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TextBoxDateCreated
        '
        resources.ApplyResources(Me.TextBoxDateCreated, "TextBoxDateCreated")
        Me.TextBoxDateCreated.Name = "TextBoxDateCreated"
        Me.TextBoxDateCreated.ReadOnly = True
        '
        'TextBoxCreatedBy
        '
        resources.ApplyResources(Me.TextBoxCreatedBy, "TextBoxCreatedBy")
        Me.TextBoxCreatedBy.Name = "TextBoxCreatedBy"
        Me.TextBoxCreatedBy.ReadOnly = True
        '
        'TextBoxTemplateName
        '
        Me.TextBoxTemplateName.BackColor = System.Drawing.Color.Salmon
        resources.ApplyResources(Me.TextBoxTemplateName, "TextBoxTemplateName")
        Me.TextBoxTemplateName.ForeColor = System.Drawing.Color.White
        Me.TextBoxTemplateName.Name = "TextBoxTemplateName"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'LabeAssetName
        '
        resources.ApplyResources(Me.LabeAssetName, "LabeAssetName")
        Me.LabeAssetName.Name = "LabeAssetName"
        '
        'LabelAssetType
        '
        resources.ApplyResources(Me.LabelAssetType, "LabelAssetType")
        Me.LabelAssetType.Name = "LabelAssetType"
        '
        'cBoxAssetTypes
        '
        Me.cBoxAssetTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cBoxAssetTypes, "cBoxAssetTypes")
        Me.cBoxAssetTypes.Name = "cBoxAssetTypes"
        '
        'btnViewModelInformation
        '
        resources.ApplyResources(Me.btnViewModelInformation, "btnViewModelInformation")
        Me.btnViewModelInformation.Name = "btnViewModelInformation"
        Me.btnViewModelInformation.UseVisualStyleBackColor = True
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ButtonImageList.Images.SetKeyName(0, "model.ico")
        '
        'FormAddAssetFromModelSimplified
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnViewModelInformation)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelLocation)
        Me.Controls.Add(Me.TextBoxLocation)
        Me.Controls.Add(Me.LabelModel)
        Me.Controls.Add(Me.cBoxModels)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxDateCreated)
        Me.Controls.Add(Me.TextBoxCreatedBy)
        Me.Controls.Add(Me.TextBoxTemplateName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabeAssetName)
        Me.Controls.Add(Me.LabelAssetType)
        Me.Controls.Add(Me.cBoxAssetTypes)
        Me.Name = "FormAddAssetFromModelSimplified"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label2 As Label
    Friend WithEvents LabelLocation As Label
    Friend WithEvents TextBoxLocation As TextBox
    Friend WithEvents LabelModel As Label
    Friend WithEvents cBoxModels As ComboBox
    Friend WithEvents ButtonOk As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBoxDateCreated As TextBox
    Friend WithEvents TextBoxCreatedBy As TextBox
    Friend WithEvents TextBoxTemplateName As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents LabeAssetName As Label
    Friend WithEvents LabelAssetType As Label
    Friend WithEvents cBoxAssetTypes As ComboBox
    Friend WithEvents btnViewModelInformation As Button
    Friend WithEvents ButtonImageList As ImageList
End Class
