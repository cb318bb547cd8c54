Namespace mtap
    ''' <summary>
    ''' The MTAP side of the link. Asset details are fetched in the constructor and again after each
    ''' link or unlink.
    ''' </summary>
    Public Class Mtap

        Private _mtapId As Integer
        Private _dataStore As IMtapLinkDataStore

        Private _linkedId As String = ""
        Private _linkedOrgSiteId As String = ""
        Private _linkedName As String = ""
        Private _lastUpdatedDate As DateTime


        Public Sub New(mtapId As Integer, dataInterface As IMtapLinkDataStore)
            If dataInterface Is Nothing Then Throw New ArgumentNullException("MtapLinkDataStore was null")
            _mtapId = mtapId
            _dataStore = dataInterface

            GetLinkedAssetInfo()
        End Sub

        ''' <summary>
        ''' Any exception from the store or the refresh is logged and swallowed. The caller must
        ''' check isLinked to learn whether the link was made. typeId is passed on as its decimal
        ''' text.
        ''' </summary>
        Public Sub LinkTo(ByVal typeId As Int32, ByVal typeOrgSite As String)
            Try
                _dataStore.LinkToType(_mtapId, typeId, typeOrgSite)
                GetLinkedAssetInfo()
                Debug.WriteLine($"Established LINK between Mtap {_mtapId} to asset {typeId} on org site {typeOrgSite}")
            Catch ex As Exception
                Debug.WriteLine($"Did NOT link Mtap {_mtapId} to asset {typeId} on org site {typeOrgSite}")
            End Try
        End Sub

        Public Sub RemoveLink()
            _dataStore.RemoveLink(_mtapId)
            GetLinkedAssetInfo()
        End Sub

        Public Function isLinked() As Boolean
            GetLinkedAssetInfo()
            ' Refreshes first, so each call makes a store query when the id is non-zero.
            Return Not String.IsNullOrEmpty(_linkedId)
        End Function

        Private Sub GetLinkedAssetInfo()
            'this is crazy hacky, getting the source of truth in the MTap object so we can correctly jump into the DB query
            'otherwise, an mTap that is part in but the data store was never asked about whether a link exists, a query for link information
            'will not be ran.  Since mtap Id information as not been pushed into the DB for this object yet, we will constantly get
            'incorrect information as the link info has not been fetched.
            '
            'if the constructor of this method would always look for the link info then this "hack" would not be needed.
            If (MtapId = 0) Then
                ' An id of 0 is what ReadHardwareMtapId returns when no MTAP was read, so no query
                ' is made and the link fields are cleared.
                SetDefaultValues()
                Return
            End If

            Dim ds = _dataStore.GetLink(_mtapId)
            ' Only the first asset row is used. With no rows, all link fields are reset.
            Dim rows() = ds.Tables("q_belmemex_asset_list_by_mtap_id").Select()

            If rows.Length > 0 Then
                Dim row = rows(0)

                ' DBNull.ToString gives an empty string, so a NULL asset_UUID makes isLinked
                ' report False.
                _linkedId = row("asset_UUID").ToString()
                _linkedOrgSiteId = row("asset_org_site")
                _linkedName = row("user_tag_ident")

                If row("lc_gmt_mtap_id_last_updated") IsNot DBNull.Value Then
                    _lastUpdatedDate = row("lc_gmt_mtap_id_last_updated")
                Else
                    _lastUpdatedDate = Date.MinValue
                End If

            Else
                SetDefaultValues()
            End If

        End Sub

        Private Sub SetDefaultValues()
            _linkedId = ""
            _linkedOrgSiteId = ""
            _linkedName = ""
            _lastUpdatedDate = Date.MinValue
        End Sub

        Public ReadOnly Property LinkedId As String
            Get
                Return _linkedId
            End Get
        End Property

        Public ReadOnly Property LinkedOrgSiteId As String
            Get
                Return _linkedOrgSiteId
            End Get
        End Property

        Public ReadOnly Property LinkedName As String
            Get
                Return _linkedName
            End Get
        End Property

        Public ReadOnly Property MtapId As Integer
            Get
                Return _mtapId
            End Get
        End Property

    End Class
End Namespace
