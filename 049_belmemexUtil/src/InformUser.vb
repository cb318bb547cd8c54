' Shows modal message boxes with MessageBox.Show, translating captions and texts through
' MultiLang.Translate. Info, Warning and ProgramError fill in a translated default caption when
' the caller gives none. Exception and the NoAssetSelected overloads build on these, and
' CheckTesterConnection hands back the user's button choice.
Namespace belmemex.util

    ''' <summary>Message boxes the program shows the user, with translated captions.</summary>
    Public Class InformUser

        Public Shared Sub Info(ByVal message As String, Optional ByVal caption As String = "")
            ' Only an empty caption, the default, is replaced by the translated word. A caption
            ' the caller passes is shown as given, untranslated.
            If caption = "" Then caption = MultiLang.Translate("Information")
            MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Public Shared Sub Warning(ByVal message As String, Optional ByVal caption As String = "")
            If caption = "" Then caption = MultiLang.Translate("Warning")
            MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        Public Shared Sub ProgramError(ByVal message As String, Optional ByVal caption As String = "")
            If caption = "" Then caption = MultiLang.Translate("Error")
            MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        ''' <summary>An error message; the exception, when given, goes to the debug output.</summary>
        Public Shared Sub Exception(ByVal message As String, Optional ByVal ex As Exception = Nothing, Optional ByVal caption As String = "")
            ' The exception goes to Debug.DisplayError with the same message before the box opens,
            ' so a missing exception still shows the box.
            If ex IsNot Nothing Then Debug.DisplayError(ex, message)
            ProgramError(message, caption)
        End Sub

        Public Shared Sub NoAssetSelected()
            Info(MultiLang.Translate("Please select an asset first."), MultiLang.Translate("No Asset Selected"))
        End Sub

        ''' <summary>The notice with the caller's caption.</summary>
        Public Shared Sub NoAssetSelected(ByVal caption As String)
            ' Unlike Info's own parameter, this caption is translated here, so callers pass the
            ' untranslated source text.
            Info(MultiLang.Translate("Please select an asset first."), MultiLang.Translate(caption))
        End Sub

        ''' <summary>The same notice with the caller's caption and text.</summary>
        Public Shared Sub NoAssetSelected(ByVal caption As String, ByVal message As String)
            ' Both texts are translated here, so callers pass untranslated source texts.
            Info(MultiLang.Translate(message), MultiLang.Translate(caption))
        End Sub

        ''' <summary>
        ''' The caller chooses the buttons and gets back the button the user clicked.
        ''' </summary>
        Public Shared Function CheckTesterConnection(ByVal buttons As MessageBoxButtons) As DialogResult
            Return MessageBox.Show(MultiLang.Translate("The tester is not responding. Please check the tester connection."),
                                   MultiLang.Translate("Check Tester Connection"), buttons, MessageBoxIcon.Warning)
        End Function

    End Class

End Namespace
