Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>
    ''' What the asset manager's "showTestHistoryByTestTypeAndSectionInterface" opens: the test
    ''' history of an asset, on a tech class, test type and section.
    ''' </summary>
    Public Class showTestHistoryByTestTypeAndSectionInterface
        Public Property AssetOrgSite As String = ""
        Public Property AssetUUID As String = ""
        Public Property AssetName As String = ""
        Public Property as_db_site As String = ""
        Public Property as_db_id As String = ""
        Public Property as_Type_Code As String = ""
        Public Property techTypeId As String = ""
        Public Property test_type_id As String = ""
        Public Property belmemex_as_sect_id As String = ""
    End Class

End Namespace
