' Yes/no question shown to the user, given a message and title.
Namespace belmemex.datasync
Public Interface IUserPrompt
    Function Prompt(message As String, title As String) As Boolean
End Interface
End Namespace
