''' <summary>
''' Declares saving test data and reading its test type, asset and section identifiers.
''' </summary>
Public Interface IStandardTestDataHandler

    Function SaveTestData() As ChangeResult
    Function GetTestTypeId() As Int32
    Function GetAssetUUID() As String
    Function GetBelmemexAssetSectionId() As Int32

End Interface
