Namespace belmemex.util.selection

    ''' <summary>What the Historian chart shows: an asset or a segment.</summary>
    Public Class Historian
        Public AssetSelected As Boolean
        Public AssetUUID As String = ""
        Public AssetName As String = ""
        Public SegmentSelected As Boolean
        Public SegmentUUID As String = ""
        Public SegmentName As String = ""
        Public HistorianTestTypeID As Integer
        Public FromSiteCondition As Boolean
    End Class

    ''' <summary>The PdMAEYE controller (EAC) the user is on.</summary>
    Public Class Eac
        Public UUID As String = ""
    End Class

    ''' <summary>What is being dragged onto a report: the spread, its data and the items.</summary>
    Public Class ReportItemsDragDrop
        Public Spread As Object
        Public SpreadInfo As DataSet
        Public DragItemID As Object
        Public dragitemslist As Object
    End Class

End Namespace
