' Runs tester initialization for field tester mode and then warns the user when tests will be
' unavailable. The constructor requires both the UI and the technology initializer. The warning
' step reads the UI's tester flags after that initializer has run, and it does so only for
' sessions that are neither practice nor internal. The warnings are informational only, so startup
' carries on either way.
Imports belmemex.util

Namespace belmemex.ui
Public Class FieldTesterModeInitializer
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

    Public Sub RunModeSpecificTesterInitialization(ByVal reg_memory_stream As System.IO.MemoryStream) Implements IModeInitializer.RunModeSpecificTesterInitialization
        _techIniter.RunTesterInitialization(reg_memory_stream)
        ' Give them a warning if they can't run tests
        If Not ui.IsPractice And Not ui.IsInternal Then
            If Not ui.TesterFound Then
                MessageBox.Show(MultiLang.Translate("A tester was not found.  Therefore you will not be able to run tests."), MultiLang.Translate("No Tester Found"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' This warning cannot show together with the one above, because it needs TesterFound
            ' to be True.
            If ui.TesterFound And Not ui.TesterMatch Then
                MessageBox.Show(MultiLang.Translate("A tester was found, but the current key is not valid for this tester. Therefore, you will not be allowed to run tests."), MultiLang.Translate("Key Mismatch"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub
End Class
End Namespace
