''' <summary>
''' Declares temperature range checking and changing from text input, reading the ambient
''' temperature and refreshing test history.
''' </summary>
Public Interface IStandardTestDataController

    ReadOnly Property CurrentAmbientTemp() As Single
    Function ChangeTemperature(ByVal newTemp As String, Optional ByRef errorMessage As String = "") As ChangeResult
    Sub RefreshTestHistory()
    Function IsTemperatureWithinRange(ByVal newTemp As String, ByRef errorMessage As String) As Boolean

End Interface
