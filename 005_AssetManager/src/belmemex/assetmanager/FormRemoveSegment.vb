' Runs the dialog that deletes one segment or folder picked in the site navigator. The caller sets
' Pdo and ui, then calls formInitialize, which reads the active selection, finds the parent and
' the type codes, and fills the labels. On OK the dialog asks for confirmation and refuses to
' delete while children or assets remain. It then removes any schedule, the parent link and the
' segment row, and optionally the real-time configs. Finally it moves the active selection to the
' parent, reloads the navigator and closes.
Imports belmemex.util

Namespace belmemex.assetmanager
Public Class FormRemoveSegment
    Public Pdo
    Public ui
    Private _segmentUUID As String
    Private _segmentSite As String
    Private ToolTip1 As ToolTip
    Private _segmentType As Integer
    Private _parentSegmentUUID As String
    Private _parentSegmentTypeCode As Integer
    Private _parentSegmentIsVirtual As Boolean
    Private _allowJCCRTCode As Boolean = False

    ''' <summary>
    ''' Any exception during removal sets retval to False. Even then, the selection is still moved
    ''' to the parent and a failure message is shown before closing.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim tmpDataSet As DataSet, tmpDataSetRT As DataSet
        Dim retval As Boolean
        Dim s As String = ""

        Try
            Dim questionStr As String = MultiLang.Translate("Do you want to Delete this Folder?")
            Dim questionTitle As String = MultiLang.Translate("Delete Folder")
            ' The Integer type code is compared to "0" through VB conversion. Code 0 switches the
            ' wording from folder to segment.
            If _segmentType = "0" Then
                questionStr = MultiLang.Translate("Do you want to Delete this Segment?")
                questionTitle = MultiLang.Translate("Delete Segment")
            End If

            Dim response = MessageBox.Show(questionStr, questionTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If response = DialogResult.No Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        'get all children int he of the segment being deleted
        'do we have children?
        Try
            ' CheckForChildren shows its own message and returns True on error as well, so an
            ' unreadable segment is never deleted.
            Dim hasChildren As Boolean = CheckForChildren(_segmentSite, _segmentUUID)
            If hasChildren Then
                Exit Sub
            Else
                deleteEAMScheduleOnSegment()
                tmpDataSet = New DataSet
                ' Picks the segment_child rows where this segment is the child, which are its link
                ' to the parent. Single quotes are doubled so the UUID stays inside the SQL
                ' literal.
                tmpDataSet = Pdo.getTableDataList("segment_child", , "where child_segment_UUID='" + If(_segmentUUID, "").Replace("'", "''") + "'")
                ' The segment row is merged into the same DataSet, so removeSegment gets both the
                ' links and the segment together.
                tmpDataSet.Merge(Pdo.getSegment(_segmentUUID))
                retval = Pdo.removeSegment(tmpDataSet)

                If _allowJCCRTCode Then
                    tmpDataSetRT = Pdo.getSegmentRTConfigs(_segmentSite, _segmentUUID)
                    ' When real-time configs are handled, success depends on both the segment
                    ' removal and their removal.
                    retval = Pdo.removeSegmentRTConfigs(tmpDataSetRT) And retval

                End If

            End If
        Catch ex As Exception
            retval = False
        End Try
       
        'Everythign deleted, now lets try to navigate. 
        'we will set up the active tree node and hit the navigate button.
        'Otherwise the site navigator will just show the select parent level view
        s = ""
        Try
            ' s is read back after the call, so it carries the parent's display name into the
            ' active selection.
            Dim newName As String = General.GetDisplayPathIncludingSegment(Pdo, _segmentSite, _parentSegmentUUID, s)
            ui.ActiveSelection.segment.name = s
            ui.ActiveSelection.segment.segment_uuid = _parentSegmentUUID
            ui.ActiveSelection.segment.segment_site = _segmentSite
        Catch ex As Exception

        End Try

        'get out!
        If retval Then
            ' The reload runs only when a navigator form is currently registered.
            If clsFormRef.FormSiteNavigator IsNot Nothing Then
                clsFormRef.FormSiteNavigator.ReloadFolder(_segmentSite, _parentSegmentUUID, _parentSegmentIsVirtual)
            End If
        Else

            MessageBox.Show(MultiLang.Translate("Delete was unsuccessful."),
                               MultiLang.Translate("Delete Unsuccessful"),
                               MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the first matching schedule row's sched_config_UUID is used. Returns True when there is
    ''' no schedule and False on any exception.
    ''' </summary>
    Private Function deleteEAMScheduleOnSegment() As Boolean
        Dim retval As Boolean = False
        Dim tmpDataSet As DataSet
        Dim tmpSchedDataset As DataSet

        Try
            tmpDataSet = New DataSet
            tmpDataSet = Pdo.getEAMScheduleOnSegment(, _segmentUUID)

            If tmpDataSet.Tables(0).Rows.Count > 0 Then
                Dim configID As String = tmpDataSet.Tables(0).Rows(0).Item("sched_config_UUID").ToString
                tmpSchedDataset = Pdo.getEAMSchedule(configID)

                Pdo.removeEAMSchedule(tmpSchedDataset)
            End If
            retval = True

        Catch ex As Exception
            retval = False
        End Try

        Return retval

    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the shared reference in clsFormRef so it no longer points at this closing dialog.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        clsFormRef.FormRemoveSegment = Nothing
    End Sub

    ''' <summary>
    ''' Must run after Pdo and ui are set and before OK is pressed, because every field used by
    ''' btnOK_Click is filled here.
    ''' </summary>
    Public Sub formInitialize()
        Dim returnedPath As String
        Dim s As String = ""
        ToolTip1 = New ToolTip


        Try
           
            lblAssetName.Text = ui.activeselection.segment.name
            _segmentUUID = ui.activeselection.segment.segment_uuid
            _segmentSite = ui.activeselection.segment.segment_site
            _parentSegmentUUID = GetParentSegmentUUID(_segmentSite, _segmentUUID, _parentSegmentIsVirtual)
            ' returnedPath becomes the tooltip and s becomes the label text.
            returnedPath = General.GetDisplayPathIncludingSegment(Pdo, _segmentSite, _parentSegmentUUID, s)
            lblCurrentPath.Text = s
            lblCurrentPath.Enabled = False
            ToolTip1.SetToolTip(lblCurrentPath, returnedPath)
            ' 32767 ms is the largest delay the property accepts, so the tooltip shows for about
            ' 33 seconds.
            ToolTip1.AutoPopDelay = 32767
            _parentSegmentTypeCode = GetSegmentTypeCode(_parentSegmentUUID)
            _segmentType = GetSegmentTypeCode(_segmentUUID)


            If _segmentType = "0" Then
                Me.Text = MultiLang.Translate("Delete Segment")
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error initializing form"),
                               MultiLang.Translate("Delete Folder"),
                               MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Disabling OK prevents a delete based on half-loaded fields.
            btnOK.Enabled = False
        End Try
        End Sub

    ''' <summary>
    ''' Reads sg_type_code from the first row of the "segment" table. It throws if no row comes
    ''' back, which formInitialize catches.
    ''' </summary>
    Private Function GetSegmentTypeCode(ByVal segment_uuid As String) As Integer
        Dim tmpDataset As DataSet

        tmpDataset = Pdo.getSegment(segment_uuid)
        GetSegmentTypeCode = tmpDataset.Tables("segment").Rows(0).Item("sg_type_code")

    End Function

    'With a segment_uuid, get the parent's segment_uuid
    Private Function GetParentSegmentUUID(ByVal SegmentSite As String, ByVal segment_uuid As String, ByRef return_is_parent_virtual As Boolean) As String
        Dim tmpDataset As DataSet
        Dim dR() As DataRow
        Dim dRLen As Integer

        return_is_parent_virtual = False

        ' The list is treated as root-first and ending with the segment itself, so the parent is
        ' the second-to-last row. For example, rows [root, A, B] for segment B give dRLen 3, and
        ' index 1 is A.
        tmpDataset = Pdo.getBelmeMexSegmentParentsList(SegmentSite, segment_uuid)
        dR = tmpDataset.Tables("segment").Select()
        dRLen = dR.Length

        'if the segment is one deep in the tree, then re-run the query using the SegmentSite.
        If dRLen < 2 Then
            tmpDataset = Pdo.getSegmentChildrenList(SegmentSite, 0)
            Dim damn As DataRow() = tmpDataset.Tables("segment_children").Select("segment_uuid = '" & segment_uuid & "'")

            ' When fewer than two rows come back, the result is "0" and the virtual flag stays
            ' False.
            Return 0
        End If

        Dim strParent As String = dR((dRLen - 2))("segment_uuid").ToString
        ' The parent counts as virtual only if its row in the same table has is_virtual = 1.
        dR = tmpDataset.Tables("segment").Select("segment_uuid = '" & strParent & "' and is_virtual=1")
        If dR.Length > 0 Then
            return_is_parent_virtual = True
        End If

        Return strParent
    End Function

    'Return true if the Segment has children segments or assets attached to it.
    Private Function CheckForChildren(ByVal SegmentSite As String, ByVal segment_uuid As String, Optional MotorsOnly As Boolean = False) As Boolean
        Dim tmpDataSet As DataSet
        Dim tmpDataset2 As DataSet
        Dim SegmentChildrenCnt As Integer
        Dim AssetsCnt As Integer

        Try
            tmpDataSet = Pdo.getSegmentChildrenList(SegmentSite, segment_uuid)
            tmpDataset2 = Pdo.getAssetsOnSegmentList(SegmentSite, segment_uuid)
            SegmentChildrenCnt = tmpDataSet.Tables("segment_children").Rows.Count
            AssetsCnt = tmpDataset2.Tables(0).Rows.Count

            If (SegmentChildrenCnt > 0) Or (AssetsCnt > 0) Then

                MessageBox.Show(MultiLang.TranslateFormat("This folder contains either Assets or other Folders.{0}You must delete them first.", Environment.NewLine),
                    MultiLang.Translate("Delete Cancelled"),
                     MessageBoxButtons.OK, MessageBoxIcon.Error)

                Return True
            Else
                Return False
            End If
        Catch ex As Exception

            MessageBox.Show(MultiLang.Translate("Error in checking for children of Folder."),
                               MultiLang.Translate("Delete Folder"),
                               MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Error path: OK is disabled and True is returned, so the caller stops as if children
            ' were found.
            btnOK.Enabled = False
            Return True
        End Try

    End Function

End Class
End Namespace
