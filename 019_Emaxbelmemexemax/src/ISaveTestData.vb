''' <summary>
''' A single parameterless SaveTestData method that returns a Boolean result.
''' </summary>
Public Interface ISaveTestData
    Function SaveTestData() As Boolean
End Interface
