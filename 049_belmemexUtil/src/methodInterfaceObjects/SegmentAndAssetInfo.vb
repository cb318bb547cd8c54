Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>
    ''' A segment and an asset in it, as components pass them to the asset manager's
    ''' methodInterface (for example "updateAssetActiveSelections"). updateSelections tells the
    ''' receiver whether to make them the active selection.
    ''' </summary>
    Public Class SegmentAndAssetInfo
        Public Property AssetOrgSite As String = ""
        Public Property AssetUUID As String = ""
        Public Property SegmentSite As String = ""
        Public Property SegmentUUID As String = ""
        Public Property updateSelections As Boolean = True
    End Class

End Namespace
