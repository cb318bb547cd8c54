' Shows the step voltage test's low-limit stop notice as a program error in three forms: the base
' text, the base text with elapsed seconds, or a single sentence with the seconds built in.
Option Explicit On

Imports belmemex.util

Friend Module StepVoltageLowLimitErrorMessage

    ''' <summary>
    ''' Translated once, when the module is first used.
    ''' </summary>
    Private _baseMessage As String = MultiLang.Translate("The MCE Step Voltage test has stopped due to excessive leakage current.")

    Public Sub Display(ByVal voltage As Single)

        InformUser.ProgramError(_baseMessage, MultiLang.Translate("Low Limit Reached"))

    End Sub

    Public Sub Display(ByVal voltage As Single, ByVal seconds As Integer)

        Dim message As String = _baseMessage & " " & MultiLang.TranslateFormat("The test has been terminated at {0} seconds.", seconds)

        InformUser.ProgramError(message, MultiLang.Translate("Low Limit Reached"))

    End Sub

    Public Sub DisplayStepVoltageTest(ByVal seconds As Integer)

        ' The whole sentence is one translation key, so it is translated apart from `_baseMessage`
        ' and ends without a period.
        Dim message As String = MultiLang.TranslateFormat("The MCE Step Voltage test has stopped due to excessive leakage current. The test has been terminated at {0} seconds", seconds)

        InformUser.ProgramError(message, MultiLang.Translate("Low Limit Reached"))

    End Sub

End Module
