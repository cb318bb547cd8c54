' Shows a Yes/No or OK/Cancel message box with a question icon and returns the button pressed as a
' QuestionResponse; an empty caption becomes the translated "Question".
Namespace belmemex.util

    ''' <summary>Questions the program asks the user.</summary>
    Public Class AskUser

        Public Enum QuestionResponse
            Yes
            No
            OkButton
            ''' <summary>
            ''' Ok shares OkButton's value, so callers may compare the result with either name.
            ''' </summary>
            Ok = OkButton
            Cancel
        End Enum

        Public Shared Function Question(ByVal message As String, Optional ByVal caption As String = "") As QuestionResponse
            If caption = "" Then caption = MultiLang.Translate("Question")
            If MessageBox.Show(message, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Return QuestionResponse.Yes
            End If
            ' Any answer other than Yes returns No.
            Return QuestionResponse.No
        End Function

        Public Shared Function OkCancelQuestion(ByVal message As String, Optional ByVal caption As String = "") As QuestionResponse
            If caption = "" Then caption = MultiLang.Translate("Question")
            If MessageBox.Show(message, caption, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                Return QuestionResponse.OkButton
            End If
            ' Any result but OK, such as Escape or closing the box, returns Cancel.
            Return QuestionResponse.Cancel
        End Function

    End Class

End Namespace
