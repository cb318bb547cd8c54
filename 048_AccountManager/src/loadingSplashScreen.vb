''' <summary>
''' A sealed form class whose Load, Shown and FormClosing handlers are attached but have empty
''' bodies, so showing or closing it runs no code of its own here.
''' </summary>
Public NotInheritable Class loadingSplashScreen
#Region "General Functions"

    Private Sub loadingSplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub loadingSplashScreen_shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub

    Private Sub loadingSplashScreen_FormClosing(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.FormClosing

    End Sub
#End Region
End Class
