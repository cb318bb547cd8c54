' Shows the resistance-to-ground low-limit stop notice as a program error, optionally with the
' elapsed seconds appended.
Option Explicit On

Imports belmemex.util

Friend Module LowLimitErrorMessage

    ''' <summary>
    ''' Translated once, when the module is first used.
    ''' </summary>
    Private _baseMessage As String = MultiLang.Translate("The Resistance to Ground (RTG) test has stopped due to excessive leakage current.")

    Public Sub Display(ByVal voltage As Single)

        InformUser.ProgramError(_baseMessage, MultiLang.Translate("Low Limit Reached"))

    End Sub

    Public Sub Display(ByVal voltage As Single, ByVal seconds As Integer)

        ' For example, 12 seconds appends the translated "terminated at 12 seconds" sentence after
        ' a space.
        Dim message As String = _baseMessage & " " & MultiLang.TranslateFormat("The test has been terminated at {0} seconds.", seconds)

        InformUser.ProgramError(message, MultiLang.Translate("Low Limit Reached"))

    End Sub

End Module
