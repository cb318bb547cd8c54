' Merges one asset into another: formInitialize captures the active asset as the merge target, and
' AssetClick later captures whichever asset becomes active as the merge source. formInitialize
' must run before AssetClick, which compares the source against the stored target fields. OK is
' enabled only for a distinct source whose as_db_id, as_db_site and as_type_code match the
' target's. Confirming packs both identities into a one-row "Merge" table and passes it to the
' DataSync component.
Imports belmemex.util.selection
Imports System.ComponentModel
Imports belmemex.util.dialog.clsFormRef
Imports ZenroLinVB
Imports System.Data.SqlClient
Imports belmemex.util
Imports AssetManager.belmemex.util.base.belmemexFormOutlets

Namespace belmemex.assetmanager
Public Class FormMergeAssets
    Inherits belmemexForm
	''' <summary>
	''' Target ("to") asset identity, set once by formInitialize.
	''' </summary>
	Private _assetUUID As String
	Private _assetOrgSite As String
	Private _asDBID As String
	Private _asDBSite As String
	Private _asTypeCode As String
	Private _segmentSite As String
	Private _segmentUUID As String
	Private _assetDS As DataSet
    Private _toolTipTo As New ToolTip

	''' <summary>
	''' Fields ending in _MR hold the merge source, refreshed on every AssetClick.
	''' </summary>
	Private _assetUUID_MR As String
	Private _assetOrgSite_MR As String
	Private _asDBID_MR As String
	Private _asDBSite_MR As String
	Private _asTypeCode_MR As String
	Private _assetDS_MR As DataSet
	Private _toolTipFrom As New ToolTip

	Public Sub New(ByRef references As ReferenceObjects)
		MyBase.New(references, True)
		Me.InitializeComponent()
	End Sub

	''' <summary>
	''' Column names mirror the target and source fields; only the target side carries segment
	''' columns.
	''' </summary>
	Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
		Dim DSync As Object = UI.getComponentRef("DataSync")
		Dim ds As New DataSet
		ds.Tables.Add("Merge")
		ds.Tables("Merge").Columns.Add("to_asset_org_site")
		ds.Tables("Merge").Columns.Add("to_asset_UUID")
		ds.Tables("Merge").Columns.Add("to_as_db_id")
		ds.Tables("Merge").Columns.Add("to_as_db_site")
		ds.Tables("Merge").Columns.Add("to_as_type_code")
		ds.Tables("Merge").Columns.Add("to_segment_site")
		ds.Tables("Merge").Columns.Add("to_segment_uuid")
		ds.Tables("Merge").Columns.Add("from_asset_org_site")
		ds.Tables("Merge").Columns.Add("from_asset_UUID")
		ds.Tables("Merge").Columns.Add("from_as_db_id")
		ds.Tables("Merge").Columns.Add("from_as_db_site")
		ds.Tables("Merge").Columns.Add("from_as_type_code")
		' Exactly one row is built, so each confirmation merges one source into one target.
		Dim workRow As DataRow = ds.Tables("Merge").NewRow()
		workRow("to_asset_org_site") = _assetOrgSite
        workRow("to_asset_UUID") = _assetUUID
        workRow("to_as_db_site") = _asDBSite
        workRow("to_as_db_id") = _asDBID
        workRow("to_as_type_code") = _asTypeCode
        workRow("to_segment_site") = _segmentSite
		workRow("to_segment_uuid") = _segmentUUID
		workRow("from_asset_org_site") = _assetOrgSite_MR
		workRow("from_asset_UUID") = _assetUUID_MR
		workRow("from_as_db_site") = _asDBSite_MR
		workRow("from_as_db_id") = _asDBID_MR
		workRow("from_as_type_code") = _asTypeCode_MR

		ds.Tables("Merge").Rows.Add(workRow)

		Me.Hide()
		' DSync is typed Object, so this call is late-bound by method name at run time.
		DSync.methodInterface("pdmasingleassetmerge", ds)
		clsFormRef.FormMergeAssets = Nothing
		Me.Close()
	End Sub

	Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
		clsFormRef.FormMergeAssets = Nothing
		Me.Close()
	End Sub

	''' <summary>
	''' Clears the shared form reference on every close path, including the window's close box.
	''' </summary>
	Protected Overrides Sub OnClosing(e As CancelEventArgs)
		clsFormRef.FormMergeAssets = Nothing
	End Sub

    Public Sub formInitialize()
        Dim asset As Asset
        ' Whatever asset is active when this runs becomes the target.
        asset = ActiveAsset
        _assetUUID = asset.asset_UUID
        _assetOrgSite = asset.asset_org_site
        _asDBID = asset.as_db_id
        _asDBSite = asset.as_db_site
        _asTypeCode = asset.as_type_code
        Dim modelStr As String = ""

        _assetDS = PdO.getAssetsList(_assetOrgSite, _assetUUID)
        lblToAssetName.Text = asset.name
        ' Rows(0) requires getAssetsList to return at least one "asset" row; otherwise this
        ' throws.
        lblToAssetType.Text = _assetDS.Tables("asset").Rows(0).Item("belmemex_as_type_name")
		_segmentSite = asset.asset_segmentsite
		_segmentUUID = asset.asset_segment_uuid
		asset = Nothing

        modelStr = General.GetDisplayPathIncludingSegment(PdO, ActiveAsset.asset_segmentsite, ActiveAsset.asset_segment_uuid, "")
		' For a segment path "A\B" and asset name "Pump", Path.Combine gives "A\B\Pump" as the
		' tooltip text.
		modelStr = System.IO.Path.Combine(modelStr, ActiveAsset.name)

		_toolTipTo.RemoveAll()
		_toolTipTo.SetToolTip(lblToAssetName, modelStr)
		' 32767 ms keeps the tooltip visible for about 33 seconds.
		_toolTipTo.AutoPopDelay = Short.MaxValue
	End Sub

    Public Sub AssetClick()
		Dim modelStr As String = ""

		Try
			Dim asset As Asset
			asset = ActiveAsset
			_assetUUID_MR = asset.asset_UUID
			_assetOrgSite_MR = asset.asset_org_site
			_asDBID_MR = asset.as_db_id
			_asDBSite_MR = asset.as_db_site
			_asTypeCode_MR = asset.as_type_code
			asset = Nothing

			_toolTipFrom.RemoveAll()
			_toolTipFrom.AutoPopDelay = Short.MaxValue

			' A source with the same UUID and org site as the target is the target itself, so the
			' labels are blanked and merging is blocked.
			If (_assetUUID = _assetUUID_MR) And (_assetOrgSite = _assetOrgSite_MR) Then	'[merge to] is [merge from]
				btnOK.Enabled = False
				_assetDS_MR = Nothing
				lblFromAssetName.Text = ""
				lblFromAssetType.Text = ""
			ElseIf (_asDBID <> _asDBID_MR) Or (_asDBSite <> _asDBSite_MR) Or (_asTypeCode <> _asTypeCode_MR) Then
				btnOK.Enabled = False
				_assetDS_MR = PdO.getAssetsList(_assetOrgSite_MR, _assetUUID_MR)
				lblFromAssetName.Text = ActiveAsset.name
				lblFromAssetType.Text = _assetDS_MR.Tables("asset").Rows(0).Item("belmemex_as_type_name")
                modelStr = General.GetDisplayPathIncludingSegment(PdO, ActiveAsset.asset_segmentsite, ActiveAsset.asset_segment_uuid, "")
				modelStr = System.IO.Path.Combine(modelStr, ActiveAsset.name)
				_toolTipFrom.SetToolTip(lblFromAssetName, modelStr)
			Else
				btnOK.Enabled = True
				_assetDS_MR = PdO.getAssetsList(_assetOrgSite_MR, _assetUUID_MR)
				lblFromAssetName.Text = ActiveAsset.name
				lblFromAssetType.Text = _assetDS_MR.Tables("asset").Rows(0).Item("belmemex_as_type_name")
                modelStr = General.GetDisplayPathIncludingSegment(PdO, ActiveAsset.asset_segmentsite, ActiveAsset.asset_segment_uuid, "")
				modelStr = System.IO.Path.Combine(modelStr, ActiveAsset.name)
				_toolTipFrom.SetToolTip(lblFromAssetName, modelStr)
			End If
		Catch ex As Exception
			' Any failure, such as an empty asset lookup, disables OK, though the labels may keep
			' partly updated values.
			btnOK.Enabled = False

		End Try

	End Sub
End Class
End Namespace
