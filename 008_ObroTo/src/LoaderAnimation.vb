''' <summary>
''' Centers the form on screen and shows its picture box on load.
''' </summary>
Public Class LoaderAnimation

    Private Sub LoaderAnimation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.PictureBox1.Visible = True
    End Sub
End Class
