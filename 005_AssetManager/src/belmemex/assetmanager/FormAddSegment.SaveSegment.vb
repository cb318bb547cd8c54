Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormAddSegment

    ''' <summary>
    ''' Saves the new segment or folder under the chosen parent: the checks first (required fields, the
    ''' parent still there, a duplicate name confirmed, a PdMAEYE picked when linking is on), then the
    ''' segment, its child link, its site row and its drive through the data layer's createSegment. The
    ''' new segment is shown in the site navigator and becomes the selection. False when a check refuses or the save fails.
    ''' </summary>
    Private Function AddSegment() As Boolean
        If Not CheckRequired() Then Return False
        If Not CheckParentInDataBase(_siteCode, _parentSegmentUUID) Then Return False
        If Not CheckForSameName() Then Return False
        If Not CheckForEAMSelection() Then Return False
        Try
            FillOutSegment()
            FillOutSegmentChild()
            FillOutSegmentOnSite()
            FillOutDriveOnSegment()

            Dim result_ds As New DataSet
            If Not PdO.createSegment(_dsNewSegment, result_ds, _siteCode) Then
                InformUser.Warning(MultiLang.Translate("The folder could not be added."), MultiLang.Translate("Add Folder"))
                Return False
            End If
            Dim new_segment_uuid As String = result_ds.Tables("keys").Rows(0)("value").ToString

            If _eamCheckBox IsNot Nothing AndAlso _eamCheckBox.Checked AndAlso _eamCBL IsNot Nothing AndAlso _eamCBL.SelectedItem IsNot Nothing Then
                addEAMonFolder(_siteCode, new_segment_uuid, CType(_eamCBL.SelectedItem, eamCBItem)._eamUUID)
            End If

            If clsFormRef.FormSiteNavigator IsNot Nothing Then
                clsFormRef.FormSiteNavigator.ReloadFolderAndDisplaySegment(_siteCode, new_segment_uuid, _parentSegmentUUID)
                ' The navigator shows the new folder selected without handing it on (its right-click menu acts on the selection): it becomes the selection.
                AssetInterface.GetInstance().updateSegmentActiveSelections(_siteCode, new_segment_uuid)
            End If
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "AddSegment")
            InformUser.Warning(MultiLang.Translate("The folder could not be added."), MultiLang.Translate("Add Folder"))
            Return False
        End Try
    End Function

End Class
End Namespace
