' Maps both MTAP-side and asset-side link operations onto the Pdo object held by ReferenceObjects.
' Each interface's GetLink and RemoveLink are separate overloads told apart by their parameters,
' and both LinkToType and LinkToMtap end in LinkMtapToAsset, which calls setAssetMTapID. The
' outcome of each link or unlink goes only to Debug output, and nothing is returned or thrown when
' Pdo reports failure.
Namespace mtap
    Public Class MtapLinkDbInterface
        Implements IMtapLinkDataStore
        Implements IMtapAssetSegmentLinkDataStore

        Private _refs As ReferenceObjects

        Public Sub New(ByRef references As ReferenceObjects)
            ' Rejecting Nothing here lets the later members use _refs.Pdo without a null check on
            ' _refs.
            If references Is Nothing Then Throw New ArgumentNullException("RefObjecsts cant be null!")
            _refs = references
        End Sub


        Public Function GetLink(mtapId As Integer) As DataSet Implements IMtapLinkDataStore.GetLink
            Debug.WriteLine($"Attempting to retrieve the asset list info for MTAP: {mtapId}")
            Return _refs.Pdo.getAssetListByMTapID(mtapId)
        End Function

        Public Sub LinkToType(mtapId As Integer, assetUUID As String, assetOrgSite As String) Implements IMtapLinkDataStore.LinkToType
            LinkMtapToAsset(mtapId, assetUUID, assetOrgSite)
        End Sub

        Public Sub RemoveLink(mtapId As Integer) Implements IMtapLinkDataStore.RemoveLink

            If _refs.Pdo.ReSetAssetMTapIDByMTapID(mtapId, True) Then
                Debug.WriteLine($"SUCCESS removed link from MTAP: {mtapId}")
            Else
                Debug.WriteLine($"FAILURE did not remove link from MTAP: {mtapId}")
            End If
        End Sub

        ''' <summary>
        ''' Pdo takes the org site before the id, the reverse of this method's parameter order.
        ''' </summary>
        Public Function GetLink(typeId As String, typeOrgSite As String) As DataSet Implements IMtapAssetSegmentLinkDataStore.GetLink
            Return _refs.Pdo.getAssetsList(typeOrgSite, typeId)
        End Function

        Public Sub LinkToMtap(mtapId As Integer, typeId As String, typeOrgSite As String) Implements IMtapAssetSegmentLinkDataStore.LinkToMtap
            LinkMtapToAsset(mtapId, typeId, typeOrgSite)
        End Sub

        Public Sub RemoveLink(typeId As String, typeOrgSite As String) Implements IMtapAssetSegmentLinkDataStore.RemoveLink
            If _refs.Pdo.ReSetAssetMTapIDByAsset(typeOrgSite, typeId, True) Then
                Debug.WriteLine($"SUCCESS removed link from Asset: {typeId}")
            Else
                Debug.WriteLine($"FAILURE did not remove link from Asset: {typeId}")
            End If
        End Sub


#Region "Helpers"

        ''' <summary>
        ''' mtapId is declared String, so the Integer passed by both callers is converted to text,
        ''' e.g. 1234 becomes "1234", before it reaches setAssetMTapID.
        ''' </summary>
        Private Sub LinkMtapToAsset(mtapId As String, typeId As String, typeOrgSite As String)
            ' The arguments go in org site, id, MTAP order, and the fourth argument is omitted, so
            ' its default applies.
            If _refs.Pdo.setAssetMTapID(typeOrgSite, typeId, mtapId, , True) Then
                Debug.WriteLine($"SUCCESS linked Asset {typeId} on {typeOrgSite} to MTAP: {mtapId}")
            Else
                Debug.WriteLine($"FAILURE did not link Asset {typeId} on {typeOrgSite} to MTAP: {mtapId}")
            End If

        End Sub

#End Region

    End Class

End Namespace
