Namespace belmemex.accountmanager
Partial Class formChangeStatusPrompt
    Inherits clsAccountManagerUtil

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
    Friend WithEvents buttonClose As System.Windows.Forms.Button
    Friend WithEvents labelTopMessage As System.Windows.Forms.Label
    Friend WithEvents CheckBoxActive As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelTopDescription As System.Windows.Forms.Panel
    Friend WithEvents LabelTopDescription As System.Windows.Forms.Label
    Friend WithEvents PanelLabel As System.Windows.Forms.Panel
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formChangeStatusPrompt))
        Me.buttonClose = New System.Windows.Forms.Button()
        Me.labelTopMessage = New System.Windows.Forms.Label()
        Me.CheckBoxActive = New System.Windows.Forms.CheckBox()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelTopDescription = New System.Windows.Forms.Panel()
        Me.LabelTopDescription = New System.Windows.Forms.Label()
        Me.PanelLabel = New System.Windows.Forms.Panel()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.PanelTop.SuspendLayout()
        Me.PanelTopDescription.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonClose
        '
        resources.ApplyResources(Me.buttonClose, "buttonClose")
        Me.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonClose.Name = "buttonClose"
        '
        'labelTopMessage
        '
        resources.ApplyResources(Me.labelTopMessage, "labelTopMessage")
        Me.labelTopMessage.Name = "labelTopMessage"
        '
        'CheckBoxActive
        '
        resources.ApplyResources(Me.CheckBoxActive, "CheckBoxActive")
        Me.CheckBoxActive.Name = "CheckBoxActive"
        '
        'ButtonApply
        '
        resources.ApplyResources(Me.ButtonApply, "ButtonApply")
        Me.ButtonApply.Name = "ButtonApply"
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonOK.Name = "ButtonOK"
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.PanelTopDescription)
        Me.PanelTop.Controls.Add(Me.PanelLabel)
        resources.ApplyResources(Me.PanelTop, "PanelTop")
        Me.PanelTop.Name = "PanelTop"
        '
        'PanelTopDescription
        '
        Me.PanelTopDescription.Controls.Add(Me.LabelTopDescription)
        resources.ApplyResources(Me.PanelTopDescription, "PanelTopDescription")
        Me.PanelTopDescription.Name = "PanelTopDescription"
        '
        'LabelTopDescription
        '
        resources.ApplyResources(Me.LabelTopDescription, "LabelTopDescription")
        Me.LabelTopDescription.Name = "LabelTopDescription"
        '
        'PanelLabel
        '
        resources.ApplyResources(Me.PanelLabel, "PanelLabel")
        Me.PanelLabel.Name = "PanelLabel"
        '
        'PanelMain
        '
        Me.PanelMain.Controls.Add(Me.ButtonOK)
        Me.PanelMain.Controls.Add(Me.ButtonApply)
        Me.PanelMain.Controls.Add(Me.CheckBoxActive)
        Me.PanelMain.Controls.Add(Me.labelTopMessage)
        Me.PanelMain.Controls.Add(Me.buttonClose)
        resources.ApplyResources(Me.PanelMain, "PanelMain")
        Me.PanelMain.Name = "PanelMain"
        '
        'formChangeStatusPrompt
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.PanelTop)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formChangeStatusPrompt"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTopDescription.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.PanelMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
