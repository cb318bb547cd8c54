' Mode initializer for desktop use: it runs no tester detection and simply marks the UI as having
' no tester and no matching key.
Namespace belmemex.ui
Public Class DesktopModeInitializer
    Implements IModeInitializer

    Private ui As IUI
    Public Sub New(ByRef ui_ref As IUI)
        If ui_ref IsNot Nothing Then
            Me.ui = ui_ref
        Else
            Throw New ArgumentNullException("UI cannot be null")
        End If

    End Sub
    Public Sub RunModeSpecificTesterInitialization(ByVal reg_memory_stream As System.IO.MemoryStream) Implements IModeInitializer.RunModeSpecificTesterInitialization
        ui.TesterFound = False
        ui.TesterMatch = False
    End Sub
End Class
End Namespace
