''' <summary>
''' Declares checking temperature text into a Single with an error message out, applying it to an
''' asset section, and reading it.
''' </summary>
Public Interface ITestTemperatureManager

    Sub ChangeTemperature(newTemp As Single, belmemexAssetSectionId As Int32)
    Function VerifyTemperature(ByVal newTemp As String, ByRef errorMessage As String) As Single
    Function GetCurrentTemperature() As Single

End Interface
