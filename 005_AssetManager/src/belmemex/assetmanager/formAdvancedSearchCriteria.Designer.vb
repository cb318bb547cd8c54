Namespace belmemex.assetmanager
Partial Class formAdvancedSearchCriteria
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formAdvancedSearchCriteria))
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.Paneltextbox = New System.Windows.Forms.Panel()
        Me.textBoxCriteria = New System.Windows.Forms.TextBox()
        Me.PanelBottom.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.Paneltextbox.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.ButtonClose)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'ButtonClose
        '
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'PanelMain
        '
        Me.PanelMain.Controls.Add(Me.Paneltextbox)
        resources.ApplyResources(Me.PanelMain, "PanelMain")
        Me.PanelMain.Name = "PanelMain"
        '
        'Paneltextbox
        '
        Me.Paneltextbox.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Paneltextbox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Paneltextbox.Controls.Add(Me.textBoxCriteria)
        resources.ApplyResources(Me.Paneltextbox, "Paneltextbox")
        Me.Paneltextbox.Name = "Paneltextbox"
        '
        'textBoxCriteria
        '
        Me.textBoxCriteria.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.textBoxCriteria, "textBoxCriteria")
        Me.textBoxCriteria.Name = "textBoxCriteria"
        '
        'formAdvancedSearchCriteria
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.PanelBottom)
        Me.Name = "formAdvancedSearchCriteria"
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.Paneltextbox.ResumeLayout(False)
        Me.Paneltextbox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelBottom As Panel
    Friend WithEvents ButtonClose As Button
    Friend WithEvents PanelMain As Panel
    Friend WithEvents Paneltextbox As Panel
    Friend WithEvents textBoxCriteria As TextBox
End Class
End Namespace
