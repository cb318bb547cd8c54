Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormMoveSegment

    ''' <summary>
    ''' Moves the folder under the destination chosen in the site navigator (same site), through the data
    ''' layer's moveSegment, then shows it there. The destination must be set, differ from the current
    ''' parent, lie outside the folder itself and still exist.
    ''' </summary>
    Private Sub MoveSegment()
        If Not _destinationSet OrElse String.IsNullOrEmpty(_toSegmentUUID) Then
            InformUser.Warning(MultiLang.Translate("Please select a destination in the Site Navigator."), _msgHeader)
            Exit Sub
        End If
        If _toSegmentUUID = _fromSegmentUUID OrElse _toSegmentUUID = _segmentUUID Then
            InformUser.Warning(MultiLang.Translate("Please select a different destination."), _msgHeader)
            Exit Sub
        End If
        If CheckForMoveToOwnChild(_segmentSite, _segmentUUID, _segmentSite, _toSegmentUUID) Then
            InformUser.Warning(MultiLang.Translate("You can not move a folder under one of its own folders."), _msgHeader)
            Exit Sub
        End If
        If Not CheckParentInDataBase(_segmentSite, _toSegmentUUID) Then Exit Sub
        Try
            PdO.moveSegment(_segmentSite, _segmentUUID, _segmentSite, _fromSegmentUUID, _segmentSite, _toSegmentUUID)
            If clsFormRef.FormSiteNavigator IsNot Nothing Then
                clsFormRef.FormSiteNavigator.ReloadFolder(_segmentSite, _fromSegmentUUID, False)
                clsFormRef.FormSiteNavigator.ReloadFolderAndDisplaySegment(_segmentSite, _segmentUUID, _toSegmentUUID)
            End If
            Close()
        Catch ex As Exception
            Debug.DisplayError(ex, "Move Folder")
            MessageBox.Show(MultiLang.Translate("The folder could not be moved."), _msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
