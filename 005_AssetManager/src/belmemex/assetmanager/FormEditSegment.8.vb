Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEditSegment

    ''' <summary>
    ''' Whether the asset on the segment may sit under the segment's drive: the drive is made for one asset
    ''' type (segment_drive_as_type), and the asset on the segment (getAssetTypeIdOnSegment) must be of that
    ''' type. The user is told when it is not.
    ''' </summary>
    Private Function checkIfSegmentDriveFieldsAreCompatibleWithAssetFields(ByVal pdo As Object, ByVal segment_drive_as_type As String, ByVal asset_uuid As String,
                                                                           ByVal segment_uuid As String, ByVal segment_dataset As DataSet) As Boolean
        Try
            If String.IsNullOrEmpty(segment_drive_as_type) Then Return True
            Dim types As DataSet = pdo.getAssetTypeIdOnSegment(segment_uuid)
            For Each row As DataRow In types.Tables(0).Rows
                If row.Table.Columns.Contains("asset_UUID") AndAlso Not String.Equals(row("asset_UUID").ToString, asset_uuid, StringComparison.OrdinalIgnoreCase) Then Continue For
                If row("belmemex_as_type_id").ToString <> segment_drive_as_type Then
                    MessageBox.Show(MultiLang.TranslateFormat("The drive of this segment is for another asset type than the asset on it.{0}Please change the drive's asset type.", Environment.NewLine),
                                    MultiLang.Translate("Drive Mismatch"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try
    End Function

End Class
End Namespace
