' Runs tester initialization for stationary tester mode and then warns non-practice, non-internal
' users when no tester was found. Unlike the field tester initializer, it raises no key-mismatch
' warning, and its message does not stop startup.
Imports belmemex.util
Namespace belmemex.ui
Public Class StationaryTesterModeInitializer
    Implements IModeInitializer

    Private ui As IUI
    Private _techIniter As ITechnologyInitializer
    Public Sub New(ByRef ui_ref As IUI, ByVal tech_initializer As ITechnologyInitializer)
        If ui_ref IsNot Nothing Then
            Me.ui = ui_ref
        Else
            Throw New ArgumentNullException("UI cannot be null")
        End If

        If tech_initializer IsNot Nothing Then
            _techIniter = tech_initializer
        Else
            Throw New ArgumentNullException("TechInitializer cannot be null")
        End If

    End Sub
    Public Sub RunModeSpecificTesterInitialization(ByVal reg_memory_stream As System.IO.MemoryStream) Implements belmemex.ui.IModeInitializer.RunModeSpecificTesterInitialization
        ' This must run first, because the check below reads ui.TesterFound once tech
        ' initialization has run.
        _techIniter.RunTesterInitialization(reg_memory_stream)

        ' Give them a warning if they can't run test
        If Not ui.IsPractice And Not ui.IsInternal Then
            If Not ui.TesterFound Then
                MessageBox.Show(MultiLang.Translate("A tester was not found. Therefore you will not be able to run tests."), MultiLang.Translate("No Tester Found"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

End Class
End Namespace
