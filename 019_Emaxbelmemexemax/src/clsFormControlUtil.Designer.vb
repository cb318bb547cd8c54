Partial Class ClsFormControlUtil
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ClsFormControlUtil))
        Me.SuspendLayout()
        '
        'ClsFormControlUtil
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "ClsFormControlUtil"
        Me.ResumeLayout(False)

    End Sub

End Class
