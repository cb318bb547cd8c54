Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEditSegment

    ''' <summary>A PdMAEYE unit offered in the link list: its controller, its id, its name and its multi mode.</summary>
    Public Class eamCBItem
        Public _eacUUID As String
        Public _eamName As String
        Public _eamUUID As String
        Public _multiMode As String

        Public Sub New(ByVal eac_UUID As String, ByVal eam_UUID As String, ByVal eam_name As String, ByVal multi_mode As String)
            _eacUUID = eac_UUID
            _eamName = eam_name
            _eamUUID = eam_UUID
            _multiMode = multi_mode
        End Sub

        Public Overrides Function ToString() As String
            Return _eamName
        End Function
    End Class

    ''' <summary>An item of the drive lists: what it shows and what it stands for.</summary>
    Public Class dynamicCBItem
        Public _itemName As String
        Public _itemTag As Object

        Public Sub New(ByVal item_name As String, ByVal item_tag As Object)
            _itemName = item_name
            _itemTag = item_tag
        End Sub

        Public Overrides Function ToString() As String
            Return _itemName
        End Function
    End Class

    ''' <summary>An asset type offered for the segment's drive: its name and belmemex_as_type_id.</summary>
    Public Class assetTypeCBItem
        Public _itemName As String
        Public _belmemexAsTypeID As String

        Public Sub New(ByVal item_name As String, ByVal belmemex_as_type_id As String)
            _itemName = item_name
            _belmemexAsTypeID = belmemex_as_type_id
        End Sub

        Public Overrides Function ToString() As String
            Return _itemName
        End Function
    End Class

    ''' <summary>The direct parent of a segment: the last row of its parents list; "" without one.</summary>
    Private Function GetParentSegmentUUID(ByVal segment_site As String, ByVal segment_uuid As String) As String
        Dim parents As DataSet = PdO.getBelmeMexSegmentParentsList(segment_site, segment_uuid)
        If parents.Tables("segment").Rows.Count > 0 Then
            Return parents.Tables("segment").Rows(parents.Tables("segment").Rows.Count - 1)("segment_uuid").ToString
        End If
        Return ""
    End Function

    ''' <summary>A segment's name; "" when it cannot be read.</summary>
    Private Function GetSegmentName(ByVal segment_site As String, ByVal segment_uuid As String) As String
        Try
            Return PdO.getSegment(segment_uuid).Tables("segment").Rows(0).Item("user_tag_ident").ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>False (after telling the user and showing the tab) when a required box of the tabs is empty.</summary>
    Private Function CheckRequired() As Boolean
        Try
            For Each page As TabPage In TabControl1.Controls
                For Each control As Object In page.Controls
                    If TypeOf control Is TextBox OrElse TypeOf control Is ComboBox Then
                        If control.Tag Is Nothing Then Continue For
                        Dim is_empty As Boolean = If(TypeOf control Is ComboBox, control.SelectedItem Is Nothing AndAlso control.Text = "", control.Text = "")
                        If control.Tag.required = True AndAlso is_empty Then
                            TabControl1.SelectedTab = page
                            MessageBox.Show(MultiLang.Translate("Please fill out all required fields."), MultiLang.Translate("Required Field"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            control.Focus()
                            Return False
                        End If
                    End If
                Next
            Next
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The segment's real-time connection values (table segment_rt_dv: rt_ip, rt_port, gateway_ip,
    ''' gateway_port): read from the encoded data_value of its real-time configuration, or one empty row.
    ''' </summary>
    Private Function getSegmentRTDVDataset() As DataSet
        Dim result As New DataSet
        Try
            If _dsSegment.Tables.Contains("segment_rt_configs") AndAlso _dsSegment.Tables("segment_rt_configs").Rows.Count > 0 AndAlso
               _dsSegment.Tables("segment_rt_configs").Columns.Contains("data_value") AndAlso Not IsDBNull(_dsSegment.Tables("segment_rt_configs").Rows(0)("data_value")) Then
                Dim xml As String = ""
                If General.getEncodedXMLFile(CType(_dsSegment.Tables("segment_rt_configs").Rows(0)("data_value"), Byte()), xml) Then
                    result.ReadXml(New IO.StringReader(xml))
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "getSegmentRTDVDataset")
        End Try
        If Not result.Tables.Contains("segment_rt_dv") Then
            Dim table = result.Tables.Add("segment_rt_dv")
            For Each c In {"rt_ip", "rt_port", "gateway_ip", "gateway_port"}
                table.Columns.Add(c)
            Next
            table.Rows.Add(table.NewRow())
        End If
        Return result
    End Function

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
