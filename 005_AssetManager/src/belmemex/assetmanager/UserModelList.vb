' Plain data holder for one model record. All fields are public Strings, and Text reads and writes
' the same value as TextVal.
Namespace belmemex.assetmanager
Class UserModelList
	''' <summary>
	''' Public backing field of Text, so writing here and writing through Text are interchangeable.
	''' </summary>
	Public TextVal As String
	Public Property Text() As String
		Get
			Return TextVal
		End Get
		Set(ByVal value As String)
			TextVal = value
		End Set

	End Property
    Public belmemex_asset_type As String
    Public belmemex_asset_type_name As String
    Public agent_name As String
    Public agent_uuid As String
    Public date_created As String
    Public gmt_last_updated As String
    Public rstat_type_code As String
    Public model_name As String
    Public model_db_site As String
    Public model_db_id As String
    Public model_id As String
    Public model_type_code As String
    Public lc_aa_tmp_id As String


End Class
End Namespace
