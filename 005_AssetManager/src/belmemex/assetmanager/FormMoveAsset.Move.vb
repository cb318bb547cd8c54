Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormMoveAsset

    ''' <summary>
    ''' Moves the asset to the folder chosen in the site navigator: the destination must be set and
    ''' still there; the asset's M-TAP link is offered for unlinking (CheckForMtap); the data layer's
    ''' moveAsset ends its place on the old folder and installs it on the
    ''' new one (same session, placed by GetRelativeOrderingSeq). The move goes into both folders'
    ''' histories, PdMAEYE folders get their controller tasks, and the navigator shows the asset at its
    ''' new place.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        If Not _destinationSet OrElse String.IsNullOrEmpty(_toSegmentUUID) Then
            InformUser.Warning(MultiLang.Translate("Please select a destination folder in the Site Navigator."), MultiLang.Translate("Move Asset"))
            Exit Sub
        End If
        If _toSegmentUUID = _fromSegmentUUID Then
            InformUser.Warning(MultiLang.Translate("The asset is already in this folder."), MultiLang.Translate("Move Asset"))
            Exit Sub
        End If
        If Not CheckParentInDataBase(_toSiteCode, _toSegmentUUID) Then Exit Sub

        CheckForMtap()
        Cursor = Cursors.WaitCursor
        Try
            Dim relative_seq As Integer = GetRelativeOrderingSeq(_toSegmentUUID, _toSiteCode)
            PdO.moveAsset(_originalSite, _assetUUID, _fromSiteCode, _fromSegmentUUID, _gmtInstalled, _lcSessionID,
                          _toSiteCode, _toSegmentUUID, General.GetNowGMT(), _installedByAgentSite, _installedByAgentUUID,
                          False, relative_seq.ToString, False)
            addToAssetSegmentHistory(_fromSiteCode, _fromSegmentUUID, _assetUUID, _toSiteCode, _toSegmentUUID)
            If PdO.getEAMOnSegment(_fromSegmentUUID).Tables(0).Rows.Count > 0 Then addToEACTaskQueue(_fromSiteCode, _fromSegmentUUID, _assetUUID, 0, True)
            If PdO.getEAMOnSegment(_toSegmentUUID).Tables(0).Rows.Count > 0 Then addToEACTaskQueue(_toSiteCode, _toSegmentUUID, _assetUUID, 1, True)

            If clsFormRef.FormSiteNavigator IsNot Nothing Then
                clsFormRef.FormSiteNavigator.ReloadFolder(_fromSiteCode, _fromSegmentUUID, False)
                clsFormRef.FormSiteNavigator.ReloadFolderAndDisplayAsset(_originalSite, _assetUUID, _toSiteCode, _toSegmentUUID)
            End If
            Close()
        Catch ex As Exception
            Debug.DisplayError(ex, "Move Asset")
            MessageBox.Show(MultiLang.Translate("The asset could not be moved."), MultiLang.Translate("Move Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

End Class
End Namespace
