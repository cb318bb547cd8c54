Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>
    ''' The key of a chart or table dragged from a result window into the report designer: the asset,
    ''' site, section and test it shows, the component that draws it ("2" for EMAX), its id and kind.
    ''' </summary>
    Public Class BelmemexRefType
        Public Sub New()
        End Sub

        ''' <summary>From its key string "site|asset|event|test type|section|object type|object|component|display event".</summary>
        Public Sub New(ByVal key As String)
            Dim parts() As String = If(key, "").Split("|"c)
            If parts.Length < 9 Then Exit Sub
            SiteID = parts(0) : AssetUUID = parts(1) : GMTEvent = parts(2) : TestTypeID = parts(3) : SectionID = parts(4)
            ObjectType = parts(5) : ObjectID = parts(6) : ComponentID = parts(7) : DisplayEventType = parts(8)
        End Sub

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
        Public Property maxGMTEvent As String = ""
        Public Property Metadata As String = ""
        Public Property StateDataSet As DataSet
    End Class

End Namespace
