' Handles moving a segment (a folder) to a new parent in the segment tree. UpdateLocation takes
' the destination from the current UI selection, rejects a destination on another site, and stores
' the destination type and id in fields. The private helpers query the Pdo datasets for four
' tasks: confirming the destination still exists, finding a segment's parent, computing an
' ordering position among siblings, and detecting a move into the segment's own descendant. The
' fields holding the moving segment's id and site are shared state that the helpers compare
' against.
Imports System.Data
Imports belmemex
Imports belmemex.util

Namespace belmemex.assetmanager
Public Class MoveSegment
	''' <summary>
	''' Shared references: Pdo supplies the segment datasets, and UI supplies the active selection
	''' and preferences.
	''' </summary>
	Private _refs As ReferenceObjects
	Private toSegmentType As String
	Private toSegmentSite As String
	Private _toSegmentUUID As String
	''' <summary>
	''' Id of the segment being moved; GetSegmentOrderingSeq leaves it out of its relative count.
	''' </summary>
	Private _segmentUUID As String
	Private segmentSite As String
	Private _fromSegmentUUID As String
	Public Sub New(ByRef refs As ReferenceObjects)
		_refs = refs
	End Sub
	''' <summary>
	''' Returns True only when getSegment yields at least one "segment" row, and any exception
	''' counts as missing. On False it shows the error dialog itself before returning.
	''' </summary>
	Private Function CheckParentInDataBase(site_id As String, segment_uuid As String) As Boolean
		Dim ds As System.Data.DataSet
		Dim result As Boolean
		Try
			ds = _refs.Pdo.getSegment(site_id, segment_uuid)
			If ds.Tables("segment").Rows.Count > 0 Then
				result = True
			Else
				result = False
			End If
		Catch ex As Exception
			result = False
		End Try
		If Not (result) Then
			MessageBox.Show(MultiLang.Translate("The destination location no longer exists."),
			MultiLang.Translate("Invalid Location"), MessageBoxButtons.OK, MessageBoxIcon.Error)
		End If
		Return (result)
	End Function
	''' <summary>
	''' For a site, the site's virtual segment serves as the parent with type 0. For an asset, the
	''' asset's containing segment becomes the parent and its type is read from the database. Other
	''' node types leave every parent value empty.
	''' </summary>
	Public Sub UpdateLocation()
		Dim parentSegmentType As String = ""
		Dim parentSegmentUUID As String = ""
		Dim parentSite As String = ""
		Dim parentName As String = ""
		Dim result As String = ""
		Dim activeNodeType As String
		Try
			activeNodeType = _refs.UI.activeselection.nodetype.ToString
			Select Case activeNodeType
				Case "segment"
					parentSegmentType = _refs.ui.ActiveSelection.segment.sg_type_code
					parentName = _refs.ui.ActiveSelection.segment.name
					parentSegmentUUID = _refs.ui.ActiveSelection.segment.segment_uuid
					parentSite = _refs.ui.ActiveSelection.segment.segment_site
				Case "site"
					parentSegmentType = 0
					parentName = _refs.ui.ActiveSelection.site.site_name
					parentSegmentUUID = _refs.ui.ActiveSelection.site.virtual_segment_uuid
					parentSite = _refs.ui.ActiveSelection.site.site_code
				Case "asset"
					parentSegmentUUID = _refs.ui.ActiveSelection.Asset.asset_segment_uuid
					parentSite = _refs.ui.ActiveSelection.Asset.asset_segmentsite
					parentSegmentType = GetSegmentTypeCode(parentSegmentUUID)
			End Select
			' The check runs before any destination field changes, so a rejected selection keeps
			' the previous destination.
			If Not segmentSite = parentSite Then
				MessageBox.Show(MultiLang.Translate("You can not move a folder to another site."),
			MultiLang.Translate("Move Folder"), MessageBoxButtons.OK, MessageBoxIcon.Error)
				Exit Sub
			End If
			' These fields are set before the display-path lookup, so they keep the new values
			' even if that lookup throws.
			toSegmentType = parentSegmentType
			_toSegmentUUID = parentSegmentUUID
			result = Global.belmemex.util.General.GetDisplayPathIncludingSegment(_refs.Pdo, segmentSite, _toSegmentUUID,
															  parentName)

		Catch ex As Exception
			MessageBox.Show(MultiLang.Translate("Error updating destination location"),
			   MultiLang.Translate("Move Folder"), MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub
	''' <summary>
	''' Takes the second-to-last row of the parents list as the direct parent; for example, with 3
	''' rows it returns row 1. With fewer than 2 rows, the Integer 0 is converted and "0" is
	''' returned.
	''' </summary>
	Private Function GetParentSegmentUUID(SegmentSite As String, segment_uuid As String) As String
		Dim ds As System.Data.DataSet = _refs.Pdo.getBelmeMexSegmentParentsList(SegmentSite, segment_uuid)
		Dim ParentTable As System.Data.DataTable = ds.Tables("segment")
		Dim Parents As System.Data.DataRow() = ParentTable.Select
		Dim ParentCount As Integer = Parents.Length
		Dim result As String
		If ParentCount < 2 Then
			Dim ds1 As System.Data.DataSet = _refs.Pdo.getSegmentChildrenList(SegmentSite, 0)
			Dim segment_uuids As System.Data.DataRow() = ds1.Tables("segment_children").Select("segment_uuid = '" + segment_uuid + "'")
			result = 0

		Else
			result = Parents(ParentCount - 2)("segment_uuid").ToString
		End If
		Return result

	End Function
	''' <summary>
	''' With no children the result is 1. When relative with no selection, it counts children other
	''' than _segmentUUID and adds 1. Otherwise it returns one past the highest other sequence, so
	''' 1, 2, 5 gives 6. With a selection it returns either that row's sequence or, when relative,
	''' the count of other rows at or before it; for 1, 2, 3 with 2 selected, that is 2. A missing
	''' selected row throws and yields 1.
	''' </summary>
	Private Function GetSegmentOrderingSeq(site_id As String, parent_segment_uuid As String, Optional selected_segment_uuid As String = "",
	   Optional GetRelative As Boolean = False, Optional segment_uuid As String = "") As Integer

		Dim ds As DataSet
		Dim dr As DataRow
		Dim seq As Integer
		Try
			ds = _refs.Pdo.getSegmentChildrenList(site_id, parent_segment_uuid)
			If ds.Tables("segment_children").Rows.Count < 1 Then
				seq = 1
			ElseIf selected_segment_uuid = "" Then
				If GetRelative Then
					Dim count As Integer = 0
					For Each dr In ds.Tables("segment_children").Rows
						If dr("segment_uuid").ToString <> _segmentUUID Then
							count += 1
						End If
					Next
					seq = count + 1
				Else
					Dim numb As Integer = ds.Tables("segment_children").Rows.Item(0).Item("ordering_seq")
					For Each dr In ds.Tables("segment_children").Rows
						If dr("ordering_seq") >= numb And dr("segment_uuid").ToString <> segment_uuid Then
							numb = dr("ordering_seq") + 1
						End If
					Next
					seq = numb
				End If
			Else
				If GetRelative Then
					seq = 0
					Dim rowSelected As DataRow = ds.Tables("segment_children").Select("segment_uuid = '" + selected_segment_uuid + "'")(0)
					Dim selectedOrder As Integer = rowSelected("ordering_seq")
					For Each dr In ds.Tables("segment_children").Rows
						If dr("ordering_seq") <= selectedOrder And dr("segment_uuid") <> segment_uuid Then
							seq += 1
						End If
					Next
				Else
					dr = ds.Tables("segment_children").Select("segment_uuid = '" + selected_segment_uuid + "'")(0)
					seq = dr("ordering_seq")
				End If
			End If
		Catch ex As Exception
			seq = 1
		End Try
		Return seq
	End Function
	''' <summary>
	''' Walks the child tree depth first and stops at the first child whose site and id match the
	''' destination. An exception at any depth returns True, so a failure counts the same as a move
	''' into a descendant.
	''' </summary>
	Private Function CheckForMoveToOwnChild(SegmentSite As String, segment_uuid As String, ToSegmentSite As String, to_segment_uuid As String) As Boolean
		Dim result As Boolean
		Try
			result = False
			Dim ds As DataSet = _refs.Pdo.getSegmentChildrenList(SegmentSite, segment_uuid)
			Dim dr As DataRow
			For Each dr In ds.Tables("segment_children").Rows
				If dr("segment_site") = ToSegmentSite And dr("segment_uuid").ToString = to_segment_uuid Then
					result = True
					Exit For
				Else
					Dim check As Boolean = CheckForMoveToOwnChild(dr("segment_site"), dr("segment_uuid"), ToSegmentSite, to_segment_uuid)
					If check Then
						result = True
						Exit For
					End If
				End If
			Next
		Catch ex As Exception
			result = True
		End Try
		Return result
	End Function
	''' <summary>
	''' An empty result throws on Rows(0), and the exception is passed to the caller.
	''' </summary>
	Private Function GetSegmentTypeCode(segment_uuid As String) As Integer
		Dim result As Integer
		Try
			Dim ds As System.Data.DataSet = _refs.Pdo.getSegment(segment_uuid)
			result = ds.Tables("segment").Rows(0)("sg_type_code")
		Catch ex As Exception
			Throw ex
		End Try
		Return result
	End Function
End Class
End Namespace
