' Holds an asset's identity and a cached copy of its MTAP link, read through
' IMtapAssetSegmentLinkDataStore. The constructor validates its arguments and loads the link, and
' LinkToMtap, RemoveLink and isLinked each re-read it afterward. The properties return the cache
' without re-reading, so they can be stale if the store changes elsewhere.
Namespace mtap
    Public Class AssetMtap
        Private _assetUUID As String
        Private _assetOrgSite As String
        Private _assetName As String
        Private _dataStore As IMtapAssetSegmentLinkDataStore
        Private _mtapId As Integer
        Private _lastUpdatedDate As Date

        Public Sub New(assetUUID As String, assetOrgSite As String, dataStore As IMtapAssetSegmentLinkDataStore)
            ' IsNullOrEmpty also rejects "", which still raises ArgumentNullException.
            If String.IsNullOrEmpty(assetUUID) Then Throw New ArgumentNullException("AssetUUId cannot be null")
            If String.IsNullOrEmpty(assetOrgSite) Then Throw New ArgumentNullException("AssetOrgSite cannot be null")
            If dataStore Is Nothing Then Throw New ArgumentNullException("dataStore cannot be null")

            _assetUUID = assetUUID
            _assetOrgSite = assetOrgSite
            _dataStore = dataStore

            ' This must run after the fields are set, because it queries the store with _assetUUID
            ' and _assetOrgSite.
            RefreshInfo()
        End Sub

        Public Sub LinkToMtap(mtapId As Integer)
            _dataStore.LinkToMtap(mtapId, _assetUUID, _assetOrgSite)
            RefreshInfo()
        End Sub

        Public Function isLinked() As Boolean
            RefreshInfo()
            Return _mtapId > 0
        End Function

        Public Sub RemoveLink()
            _dataStore.RemoveLink(_assetUUID, _assetOrgSite)
            RefreshInfo()
        End Sub

        Private Sub RefreshInfo()
            Dim ds = _dataStore.GetLink(_assetUUID, _assetOrgSite)
            ' Only the first row of the "asset" table is used, and a missing table makes Tables
            ' return Nothing, so Select raises NullReferenceException.
            Dim rows() = ds.Tables("asset").Select()

            If rows.Length > 0 Then
                Dim row = rows(0)

                _assetName = row("user_tag_ident")
                If row("lc_mtap_id") IsNot DBNull.Value Then
                    ' A DBNull MTAP id maps to 0, the same value that isLinked treats as unlinked.
                    _mtapId = row("lc_mtap_id")
                Else
                    _mtapId = 0
                End If

                If row("lc_gmt_mtap_id_last_updated") IsNot DBNull.Value Then
                    _lastUpdatedDate = row("lc_gmt_mtap_id_last_updated")
                Else
                    _lastUpdatedDate = Date.MinValue
                End If
            Else
                ' With no row, every cached field is reset, so an asset absent from the store
                ' reads as unlinked with an empty name.
                _mtapId = 0
                _lastUpdatedDate = Date.MinValue
                _assetName = ""
            End If

        End Sub

        Public ReadOnly Property AssetUUID As String
            Get
                Return _assetUUID
            End Get
        End Property

        Public ReadOnly Property AssetOrgSite As String
            Get
                Return _assetOrgSite
            End Get
        End Property

        Public ReadOnly Property AssetName As String
            Get
                Return _assetName
            End Get
        End Property

        Public ReadOnly Property MtapId As Integer
            Get
                Return _mtapId
            End Get
        End Property


    End Class
End Namespace
