''' <summary>
''' Sealed splash form whose status label ModStart updates during startup.
''' </summary>
Public NotInheritable Class SplashScreen
End Class
