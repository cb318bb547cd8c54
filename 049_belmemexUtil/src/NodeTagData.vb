Namespace belmemex.util

    ''' <summary>
    ''' The tag of a node of the DataSync tree and of an entry of its sync list: a site, folder or asset, the asset's keys
    ''' (org site, UUID, type keys), its health display and its sync state.
    ''' </summary>
    Public Class NodeTagData
        Public Id As String
        Public name As String
        Public nodeType As String
        Public siteCode As String
        Public currentSite As String
        Public as_db_site As String
        Public as_db_id As String
        Public as_type_code As String
        Public lc_health_level_ID As Integer
        Public lc_color_code As String
        Public belmemex_health_name As String
        Public lc_aa_local_as As Object
        Public lc_aa_tmp_id As Object
        Public isDeleted As Boolean
        Public deletePending As Boolean
        Public errorAsset As Boolean
        Public Placeholder As Boolean
        Public Populated As Boolean

        ''' <summary>The asset's UUID: the node's Id.</summary>
        Public ReadOnly Property asset_id As String
            Get
                Return Id
            End Get
        End Property

        ''' <summary>The asset's org site: the node's siteCode.</summary>
        Public ReadOnly Property asset_org_site As String
            Get
                Return siteCode
            End Get
        End Property
    End Class

End Namespace
