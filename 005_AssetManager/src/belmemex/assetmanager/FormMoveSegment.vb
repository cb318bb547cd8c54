' Drives a dialog that picks a new parent for the segment or folder currently selected in the
' tree. formInitialize has to run first: it snapshots the selected item as the move source,
' records its site and parent, and shows the current path. Each later call to UpdateLocation reads
' the tree's new selection as a candidate destination. It rejects the candidate with a message
' when a rule forbids it, and otherwise stores it and shows its path. OK hands off to MoveSegment,
' and the private helpers query PdO for parents, children, ordering sequences and type codes.
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormMoveSegment
  Inherits BelmemexForm

  Private _segmentUUID As String
  Private _segmentSite As String
  ''' <summary>
  ''' Copy of the source segment taken at initialization, so the move source stays fixed while the
  ''' user changes the tree selection to choose a destination.
  ''' </summary>
  Private _srcSegmentObj As Object
  Private _toolTipToLocation As ToolTip
  Private _segmentType As Integer
  Private _fromSegmentUUID As String
  Private _fromSegmentType As String
  Private _toSegmentUUID As String
  Private _toSegmentType As String
  ''' <summary>
  ''' While True, UpdateLocation returns at once and ignores selection changes.
  ''' </summary>
  Private _updatingTree As Boolean
  ''' <summary>
  ''' Becomes True only after a candidate passes every check in UpdateLocation, and it stays True if
  ''' a later candidate is rejected.
  ''' </summary>
  Private _destinationSet As Boolean
  ''' <summary>
  ''' Caption for every message box, switched to the folder wording when the source is a folder.
  ''' </summary>
  Private _msgHeader As String = MultiLang.Translate("Move Segment")

  Public Sub New(ByRef references As ReferenceObjects)
    MyBase.New(references, True)
    InitializeComponent()
  End Sub

  Public Sub formInitialize()
    _toolTipToLocation = New ToolTip
    _updatingTree = False
    _destinationSet = False
    Try
      ' The snapshot is needed because UpdateLocation reads UI.ActiveSelection as the destination,
      ' so the live selection cannot identify the source later on.
      _srcSegmentObj = UI.activeselection.segment.copy

      If _srcSegmentObj.isFolder Then
        _msgHeader = MultiLang.Translate("Move Folder")
        Me.Text = _msgHeader
        lblName.Text = MultiLang.Translate("Folder Name:")
      End If

      lblAssetName.Text = UI.activeselection.segment.name
      _segmentUUID = UI.activeselection.segment.segment_uuid
      _segmentSite = UI.activeselection.segment.segment_site
      ' The source's current parent, or an empty string if the parents list has no rows.
      _fromSegmentUUID = GetParentSegmentUUID(_segmentSite, _segmentUUID)

      ' Segment type is the sg_type_code ...
      Dim thisToolTip As ToolTip = New ToolTip
      Dim display_string = ""
      Dim toolstring As String

      ' display_string starts empty, and the label shows whatever it holds once the call returns.
      toolstring = General.GetDisplayPathIncludingSegment(PdO, _segmentSite, _fromSegmentUUID, display_string)

      thisToolTip.SetToolTip(lblCurrentPath, toolstring)
      ' 32767 ms is the largest delay the tooltip accepts, so the full path stays visible for
      ' about 32.7 seconds.
      thisToolTip.AutoPopDelay = 32767
      lblCurrentPath.Text = display_string
      ' The Integer type code is stored in a String field, and a parent with no segment row throws
      ' here.
      _fromSegmentType = GetSegmentTypeCode(_fromSegmentUUID)
    Catch exp As Exception
      Debug.DisplayError(exp, "")
      ' Any failure during setup disables OK, so no move can start from a half-initialized form.
      MessageBox.Show(MultiLang.Translate("Error initializing form"), _msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)
      btnOK.Enabled = False
    End Try
  End Sub

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    MoveSegment()
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

  Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
    ' Clears the shared form reference so that the next request builds a new instance.
    clsFormRef.FormMoveSegment = Nothing
  End Sub

  ''' <summary>
  ''' Returns True only when PdO finds a segment row, treats a query error as a missing row, and
  ''' warns the user whenever the result is False.
  ''' </summary>
  Private Function CheckParentInDataBase(ByVal site_id As String, ByVal segment_uuid As String) As Boolean
    Dim seg As DataSet
    Dim exists As Boolean
    Try
      seg = PdO.getSegment(segment_uuid)
      If seg.Tables("segment").Rows.Count < 1 Then
        exists = False
      Else
        exists = True
      End If
    Catch exp As Exception
      Debug.DisplayError(exp, "")
      exists = False
    End Try
    If exists = False Then MessageBox.Show(MultiLang.Translate("The destination location no longer exists."), MultiLang.Translate("Invalid Location"), MessageBoxButtons.OK, MessageBoxIcon.Error)
    Return exists
  End Function

  Public Sub UpdateLocation()
    ' Skips the update while the tree is being refreshed, so that programmatic selection changes
    ' are not treated as user choices.
    If _updatingTree Then Return

    Dim new_segment_uuid As String = ""
    Dim new_segment_site As String = ""
    ' Segment type is the sg_type_code ...
    Dim new_segment_type As String = ""
    Dim new_segment_name As String = ""

    Try
      If UI.activeselection.nodetype = "segment" Then
        With UI.ActiveSelection.segment
          ' A segment destination is refused for a folder source, and also refused when the asset
          ' count reported for it is above zero.
          If .isSegment Then
            If _srcSegmentObj.isFolder Then
              MessageBox.Show(MultiLang.Translate("You can not move a folder under a segment."), _msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)
              Exit Sub
            End If
            ' Starts at "0", so the count check passes unless the call leaves a larger value here.
            Dim nChildren As String = "0"
            PdO.getAssetsOnSegmentList(.segment_site, .segment_uuid, , True, nChildren)
            If CInt(nChildren) > 0 Then
              MessageBox.Show(MultiLang.Translate("You cannot move a segment that already has an asset to a folder."), _msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)
              Exit Sub
            End If
          ElseIf _srcSegmentObj.isSegment() Then
          End If
        End With

        new_segment_type = UI.ActiveSelection.segment.sg_type_code
        new_segment_name = UI.ActiveSelection.segment.name
        new_segment_uuid = UI.ActiveSelection.segment.segment_uuid
        new_segment_site = UI.ActiveSelection.segment.segment_site
      ElseIf UI.activeselection.nodetype = "site" Then
        'Segment in same site as site 0 below is always site then sub-folder or segment.
        new_segment_type = 0
        new_segment_name = UI.ActiveSelection.site.site_name()
        new_segment_uuid = UI.ActiveSelection.site.virtual_segment_uuid()
        new_segment_site = UI.ActiveSelection.site.site_code()
      ElseIf UI.activeselection.nodetype = "asset" Then
        ' An asset node stands for its segment, which is refused when the source is a segment. For
        ' a folder source the asset's segment becomes the destination, and its name stays empty.
        If _srcSegmentObj.isSegment Then
          MessageBox.Show(MultiLang.Translate("You can not move a segment to a location that already has an asset associated with it."), _msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)
          Exit Sub
        End If
        new_segment_uuid = ActiveAsset.asset_segment_uuid
        new_segment_site = ActiveAsset.asset_segmentsite
        new_segment_type = GetSegmentTypeCode(new_segment_uuid)
      End If

      ' This check also rejects a selection that is none of the three node types, because
      ' new_segment_site is then still "" and differs from the source site.
      If _segmentSite <> new_segment_site Then
        MessageBox.Show(MultiLang.Translate("You can not move a folder to another site."), _msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Exit Sub
      End If

      _toSegmentType = new_segment_type
      _toSegmentUUID = new_segment_uuid

      Dim toolstring As String = General.GetDisplayPathIncludingSegment(PdO, _segmentSite, _toSegmentUUID, new_segment_name)

      lblNewPath.Text = new_segment_name
      ' Drops the previous destination's tooltip before the new one is attached.
      _toolTipToLocation.RemoveAll()
      _toolTipToLocation.SetToolTip(lblNewPath, toolstring)
      _toolTipToLocation.AutoPopDelay = 32767
      _destinationSet = True
    Catch exp As Exception
      Debug.DisplayError(exp, "")
      MessageBox.Show(MultiLang.Translate("Error updating destination location"), _msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Takes the segment_uuid of the last row of the parents list as the immediate parent.
  ''' </summary>
  Private Function GetParentSegmentUUID(ByVal SegmentSite As String, ByVal segment_uuid As String) As String
    Dim seg As DataSet
    Dim parent_segment_uuid As String

    parent_segment_uuid = ""
    seg = PdO.getBelmeMexSegmentParentsList(SegmentSite, segment_uuid)
    If seg.Tables("segment").Rows.Count > 0 Then
      parent_segment_uuid = seg.Tables("segment").Rows.Item(seg.Tables("segment").Rows.Count - 1)("segment_uuid").ToString
    End If
    Return parent_segment_uuid
  End Function

  ''' <summary>
  ''' Works out an ordering position among the children of parent_segment_uuid, and returns 1 when
  ''' there are no children or when any error occurs.
  ''' </summary>
  Private Function GetSegmentOrderingSeq(ByVal site_id As String, ByVal parent_segment_uuid As String, Optional ByVal selected_segment_uuid As String = "", Optional ByVal GetRelative As Boolean = False, Optional ByVal segment_uuid As String = "") As Integer
    Dim seg As DataSet
    Dim row_obj As DataRow
    Dim count As Integer
    Try
      seg = PdO.getSegmentChildrenList(site_id, parent_segment_uuid)
      If seg.Tables("segment_children").Rows.Count < 1 Then
        Return 1
      Else
        If selected_segment_uuid = "" Then
          ' Add to the end
          If GetRelative Then
            count = 0
            For Each row_obj In seg.Tables("segment_children").Rows
              If row_obj("segment_uuid").ToString <> _segmentUUID Then
                count = count + 1
              End If
            Next
            Return count + 1
          Else
            ' Takes the largest ordering_seq plus one, skipping segment_uuid, with 1 as the floor.
            ' For example, sequences 1, 2 and 5 give 6 in any row order.
            Dim ordering_seq As Integer
            ordering_seq = 1
            For Each row_obj In seg.Tables("segment_children").Rows
              If row_obj("ordering_seq") >= ordering_seq And row_obj("segment_uuid").ToString <> segment_uuid Then
                ordering_seq = row_obj("ordering_seq") + 1
              End If
            Next
            Return ordering_seq
          End If
        Else
          If GetRelative Then
            Dim seq As Integer = 0
            ' Doubled quotes keep the id literal in the Select filter, and an id that is not found
            ' throws, which makes the result 1.
            row_obj = seg.Tables("segment_children").Select("segment_uuid = '" + selected_segment_uuid.Replace("'", "''") + "'")(0)
            Dim ordering_seq As Integer = row_obj("ordering_seq")

            For Each row_obj In seg.Tables("segment_children").Rows
              ' Counts the children at or before the selected one, excluding segment_uuid. For
              ' example, sequences 1, 2 and 3 with the selected child at 2 give 2.
              If row_obj("ordering_seq") <= ordering_seq And row_obj("segment_uuid").ToString <> segment_uuid Then
                seq = seq + 1
              End If
            Next
            Return seq
          Else
            row_obj = seg.Tables("segment_children").Select("segment_uuid = '" + selected_segment_uuid.Replace("'", "''") + "'")(0)
            ' Returns the selected child's own ordering_seq unchanged.
            Return row_obj("ordering_seq")
          End If
        End If
      End If
    Catch exp As Exception
      Debug.DisplayError(exp, "")
      Return 1
    End Try
  End Function

  ''' <summary>
  ''' Walks all descendants depth-first and returns True as soon as one matches the target site and
  ''' uuid.
  ''' </summary>
  Private Function CheckForMoveToOwnChild(ByVal SegmentSite As String, ByVal segment_uuid As String, ByVal ToSegmentSite As String, ByVal to_segment_uuid As String) As Boolean
    Dim seg As DataSet
    Dim row_obj As DataRow

    Try
      CheckForMoveToOwnChild = False
      seg = PdO.getSegmentChildrenList(SegmentSite, segment_uuid)
      For Each row_obj In seg.Tables("segment_children").Rows
        If row_obj("segment_site") = ToSegmentSite And row_obj("segment_uuid").ToString = to_segment_uuid Then
          CheckForMoveToOwnChild = True
          Exit For
        Else
          ' Recursion uses each child's own site, so the search follows descendants wherever the
          ' child rows place them.
          Dim exists As Boolean = CheckForMoveToOwnChild(row_obj("segment_site"), row_obj("segment_uuid").ToString, ToSegmentSite, to_segment_uuid)
          If exists = True Then
            CheckForMoveToOwnChild = True
            Exit For
          End If
        End If
      Next
    Catch exp As Exception
      Debug.DisplayError(exp, "")
      ' An error reports True, so a failed check blocks the move instead of allowing it.
      CheckForMoveToOwnChild = True
    End Try
  End Function

  Private Function GetSegmentTypeCode(ByVal segment_uuid As String) As Integer
    Dim seg As DataSet

    seg = PdO.getSegment(segment_uuid)
    ' Reads only the first row, so a uuid with no segment row throws to the caller.
    GetSegmentTypeCode = seg.Tables("segment").Rows.Item(0)("sg_type_code")
  End Function

  Private Sub FormMoveSegment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Positions the form relative to the screen that contains its current location.
    Dim ActiveScreen As Screen = Screen.FromPoint(Me.Location)
    ' The left edge goes half the working-area width and the top a third of its height past the
    ' working area's origin. For example, 1920x1040 at the origin gives (960, 347).
    Me.Location = New System.Drawing.Point(ActiveScreen.WorkingArea.Left + CInt(ActiveScreen.WorkingArea.Width / 2), ActiveScreen.WorkingArea.Top + CInt(ActiveScreen.WorkingArea.Height / 3))
  End Sub
End Class
End Namespace
