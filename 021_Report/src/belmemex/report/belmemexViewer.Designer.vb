Namespace belmemex.report
Partial Public Class belmemexViewer

    ''' <summary>
    '''     Required method for Designer support - do not modify
    '''     the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'belmemexViewer
        '
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.Name = "belmemexViewer"
        Me.Sidebar.ParametersPanel.ContextMenu = Nothing
        Me.Sidebar.ParametersPanel.Width = 200
        Me.Sidebar.SearchPanel.ContextMenu = Nothing
        Me.Sidebar.SearchPanel.Width = 200
        Me.Sidebar.ThumbnailsPanel.ContextMenu = Nothing
        Me.Sidebar.ThumbnailsPanel.Width = 200
        Me.Sidebar.TocPanel.ContextMenu = Nothing
        Me.Sidebar.TocPanel.Width = 200
        Me.Sidebar.Width = 200
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
