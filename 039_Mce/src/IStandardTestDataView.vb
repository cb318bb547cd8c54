''' <summary>
''' Declares a view that shows message boxes and opens itself as a modal dialog.
''' </summary>
Public Interface IStandardTestDataView

    Sub DisplayMessage(ByVal message As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
    Sub ShowAsDialog()

End Interface
