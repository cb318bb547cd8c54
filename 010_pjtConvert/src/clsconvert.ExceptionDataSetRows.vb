' Builds a pair of exception measurement rows and queues them in two in-memory DataSets, without
' writing to any database. dsInsertException adds one row to the first table of dsInsMeasEvent. It
' adds a matching row to the first table of dsInsMeasEventData, keyed by the same measurement
' location and event time, with the exception code as its data value. The location comes either
' from an Access lookup by section id or from the caller's measurement location arguments. Errors
' are written to the open log file instead of being thrown to the caller.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Util
Imports Microsoft.VisualBasic.FileIO.FileSystem


Partial Public Class clsconvert

	''' <summary>
	''' Returns True once both rows are added. On any exception the Catch block logs and the
	''' function ends without a Return, so Visual Basic yields the default False. Engineering unit
	''' fields are copied from MeasEventDataRow in both branches, so if it is Nothing the call fails
	''' and returns False.
	''' </summary>
	Public Function dsInsertException(ByRef MeasEventDataRow As DataRow, ByRef MeasLocsRow As DataRow, ByRef dsInsMeasEvent As DataSet, ByRef iTechType As Short, ByRef iTechClass As Short, ByRef AccessOleConnection As OleDbConnection, ByRef strMeasEventTime As String, ByRef strTime As String, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef sException As Short, ByVal MeasLocSite As String, ByVal MeasLocId As Integer, ByRef dsInsMeasEventData As DataSet, ByVal ifilenum As Short, Optional ByRef insAvInd As Short = 0) As Boolean
		Try
			'
			' if insAvInd is provided here as > 0 then it contains the Average Inductance section_id for 
			' the current asset.  This value is located in the measurment data record for the average 
			' inductance measurement record.  It gets generated as a catastrophic failure to represent
			' the possibility of a blown fuse in the traction system.  It is attached to the AvInd 
			' measurement even however.
			Dim sSQL As String
			' Zero or a negative value selects the Else branch, which uses the caller's location
			' arguments instead of a lookup.
			If insAvInd > 0 Then
				' Get info for measurment loc that would have been average inductance had it not been for 
				' a catastrophic ladle car failure.
				Dim dsAv As New DataSet
				' insAvInd is a Short, so concatenating it puts a plain numeric literal into the
				' WHERE clause.
				sSQL = "SELECT ref_BelmeMex_meas_loc.belmemex_ml_name, ref_BelmeMex_meas_loc.belmemex_mloc_id, conv_ref_mlocs.section_id, conv_ref_mlocs.meas_loc_site, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code FROM conv_ref_mlocs INNER JOIN ref_BelmeMex_meas_loc ON conv_ref_mlocs.belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id WHERE  (((ref_BelmeMex_meas_loc.belmemex_ml_name)='Average Inductance') AND ((ref_BelmeMex_meas_loc.belmemex_as_sect_id)=" & insAvInd & "))"
				Dim odadAv As New OleDbDataAdapter(sSQL, AccessOleConnection)
				' Only the first returned row is read below. If the join finds no match, Rows(0)
				' throws, the error is logged and False is returned.
				odadAv.Fill(dsAv, "AvInd")
				' NewRow takes the table's schema, so every column named here must exist in
				' dsInsMeasEvent's first table, or the assignment throws.
				Dim MeasEventFakeRow As DataRow = dsInsMeasEvent.Tables(0).NewRow
				MeasEventFakeRow.Item("Meas_Loc_Site") = dsAv.Tables(0).Rows(0).Item("Meas_Loc_Site")
				MeasEventFakeRow.Item("Meas_Loc_Id") = dsAv.Tables(0).Rows(0).Item("Meas_Loc_Id")
				MeasEventFakeRow.Item("gmt_event") = strMeasEventTime
				MeasEventFakeRow.Item("ml_db_site") = dsAv.Tables(0).Rows(0).Item("ml_db_site")
				MeasEventFakeRow.Item("ml_db_id") = dsAv.Tables(0).Rows(0).Item("ml_db_id")
				MeasEventFakeRow.Item("ml_type_code") = dsAv.Tables(0).Rows(0).Item("ml_type_code")
				MeasEventFakeRow.Item("gmt_last_updated") = strTime
				' The audit columns take the shared mGlobal_iSiteCode and mGlobal_iDbId values,
				' the same ones written on the data row.
				MeasEventFakeRow.Item("last_upd_db_site") = mGlobal_iSiteCode
				MeasEventFakeRow.Item("last_upd_db_id") = mGlobal_iDbId
				MeasEventFakeRow.Item("rstat_type_code") = 1

				' The event row is added before the data row is built. Both rows share
				' Meas_Loc_Site, Meas_Loc_Id and gmt_event, so they can be paired later.
				dsInsMeasEvent.Tables(0).Rows.Add(MeasEventFakeRow)

				Dim MeasEventDataFakeRow As DataRow = dsInsMeasEventData.Tables(0).NewRow
				MeasEventDataFakeRow.Item("Meas_Loc_Site") = dsAv.Tables(0).Rows(0).Item("Meas_Loc_Site")
				MeasEventDataFakeRow.Item("Meas_Loc_Id") = dsAv.Tables(0).Rows(0).Item("Meas_Loc_Id")
				MeasEventDataFakeRow.Item("gmt_event") = strMeasEventTime
				MeasEventDataFakeRow.Item("eu_db_site") = MeasEventDataRow.Item("eu_db_site")
				MeasEventDataFakeRow.Item("eu_db_id") = MeasEventDataRow.Item("eu_db_id")
				MeasEventDataFakeRow.Item("eu_type_code") = MeasEventDataRow.Item("eu_type_code")
				MeasEventDataFakeRow.Item("lc_status") = 1
				' The exception code is stored as the measured value, with lc_status fixed at 1.
				MeasEventDataFakeRow.Item("data_value") = sException
				MeasEventDataFakeRow.Item("gmt_last_updated") = strTime
				MeasEventDataFakeRow.Item("last_upd_db_site") = mGlobal_iSiteCode
				MeasEventDataFakeRow.Item("last_upd_db_id") = mGlobal_iDbId
				MeasEventDataFakeRow.Item("rstat_type_code") = 1
				' The tech class and tech type are set on the data row only; the event row carries
				' neither.
				MeasEventDataFakeRow.Item("lc_belmemex_class_type_id") = iTechClass
				MeasEventDataFakeRow.Item("lc_belmemex_tech_type_id") = iTechType

				dsInsMeasEventData.Tables(0).Rows.Add(MeasEventDataFakeRow)
			Else
				' Builds the same pair of rows as above, but the location identity comes from
				' MeasLocSite and MeasLocId, and the ml_* type fields come from MeasLocsRow.
				Dim MeasEventFakeRow As DataRow = dsInsMeasEvent.Tables(0).NewRow
				MeasEventFakeRow.Item("Meas_Loc_Site") = MeasLocSite
				MeasEventFakeRow.Item("Meas_Loc_Id") = MeasLocId
				MeasEventFakeRow.Item("gmt_event") = strMeasEventTime
				MeasEventFakeRow.Item("ml_db_site") = MeasLocsRow.Item("ml_db_site")
				MeasEventFakeRow.Item("ml_db_id") = MeasLocsRow.Item("ml_db_id")
				MeasEventFakeRow.Item("ml_type_code") = MeasLocsRow.Item("ml_type_code")
				MeasEventFakeRow.Item("gmt_last_updated") = strTime
				MeasEventFakeRow.Item("last_upd_db_site") = mGlobal_iSiteCode
				MeasEventFakeRow.Item("last_upd_db_id") = mGlobal_iDbId
				MeasEventFakeRow.Item("rstat_type_code") = 1

				dsInsMeasEvent.Tables(0).Rows.Add(MeasEventFakeRow)

				Dim MeasEventDataFakeRow As DataRow = dsInsMeasEventData.Tables(0).NewRow
				MeasEventDataFakeRow.Item("Meas_Loc_Site") = MeasLocSite
				MeasEventDataFakeRow.Item("Meas_Loc_Id") = MeasLocId
				MeasEventDataFakeRow.Item("gmt_event") = strMeasEventTime
				MeasEventDataFakeRow.Item("eu_db_site") = MeasEventDataRow.Item("eu_db_site")
				MeasEventDataFakeRow.Item("eu_db_id") = MeasEventDataRow.Item("eu_db_id")
				MeasEventDataFakeRow.Item("eu_type_code") = MeasEventDataRow.Item("eu_type_code")
				MeasEventDataFakeRow.Item("lc_status") = 1
				MeasEventDataFakeRow.Item("data_value") = sException
				MeasEventDataFakeRow.Item("gmt_last_updated") = strTime
				MeasEventDataFakeRow.Item("last_upd_db_site") = mGlobal_iSiteCode
				MeasEventDataFakeRow.Item("last_upd_db_id") = mGlobal_iDbId
				MeasEventDataFakeRow.Item("rstat_type_code") = 1
				MeasEventDataFakeRow.Item("lc_belmemex_class_type_id") = iTechClass
				MeasEventDataFakeRow.Item("lc_belmemex_tech_type_id") = iTechType

				dsInsMeasEventData.Tables(0).Rows.Add(MeasEventDataFakeRow)
			End If
			Return True
		Catch ex As Exception
			' The log entry includes the asset site and id so the failing asset can be found, and
			' nothing is rethrown.
			PrintLine(ifilenum, Now() & vbCrLf & _
			   "Error Occurred In Function InsertException: " & Err.Description & vbCrLf & _
			   "Number: " & (Err.Number) & vbCrLf & _
			   "Source: " & Err.Source & vbCrLf _
			   & "AssetOrgSite: " & AssetOrgSite & " AssetUUId:" & AssetUUId & vbCrLf)

		End Try
	End Function

End Class
