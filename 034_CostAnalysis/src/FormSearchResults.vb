''' <summary>
''' Windows Forms dialog whose constructor only builds its designer-made controls.
''' </summary>
Friend Class FormSearchResults
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
