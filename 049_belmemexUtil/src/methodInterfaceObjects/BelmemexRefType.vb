Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>
    ''' The key of a chart or table dragged from a result window into the report designer: the asset,
    ''' site, section and test it shows, the component that draws it ("2" for EMAX), its id and kind.
    ''' </summary>
    Public Class BelmemexRefType
        Public Property ObjectID As String = ""
        Public Property ObjectType As String = ""
        Public Property export_type As String = ""
        Public Property SiteID As String = ""
        Public Property AssetUUID As String = ""
        Public Property SectionID As String = ""
        Public Property SectionName As String = ""
        Public Property TestTypeID As String = ""
        Public Property TestName As String = ""
        Public Property GMTEvent As String = ""
        Public Property minGMTEvent As String = ""
        Public Property ComponentID As String = ""
        Public Property DisplayEventType As String = ""
    End Class

End Namespace
