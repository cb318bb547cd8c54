Imports System.IO
Namespace belmemex.report
    Partial Public Class belmemexDesigner

        ''' <summary>The data layer, as the tag fields' code names it.</summary>
        Private ReadOnly Property pdo As Object
            Get
                Return _pdo
            End Get
        End Property

        ''' <summary>
        ''' Fills a grid slot of a template from its saved element, as loadChart does for a chart: a picture
        ''' file, an inline picture, or a reference to the grid that the technology component gives.
        ''' </summary>
        Protected Function loadSpread(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture, ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox, ByRef xml_element As Xml.XmlElement, Optional ByRef asset_org_site As String = "", Optional ByRef asset_uuid As String = "") As Boolean
            Select Case xml_element.GetElementsByTagName("Source_Type").Item(0).InnerXml.ToLower
                Case "file"
                    arc_picture.Image = New System.Drawing.Bitmap(xml_element.GetElementsByTagName("Source").Item(0).InnerXml)
                    Using stream As New MemoryStream
                        arc_picture.Image.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
                        arc_picture.Tag = stream.ToArray
                    End Using
                    Return True
                Case "inline"
                    arc_picture.Tag = Convert.FromBase64String(xml_element.GetElementsByTagName("Source").Item(0).InnerXml)
                    Using stream As New MemoryStream(CType(arc_picture.Tag, Byte()))
                        arc_picture.Image = System.Drawing.Image.FromStream(stream)
                    End Using
                    Return True
                Case "ref"
                    Dim key As New methodInterfaceObjects.BelmemexRefType(xml_element.GetElementsByTagName("Source").Item(0).InnerXml)
                    Return LoadSpreadFromKeyReference(arc_picture, arc_rich_textbox, key, asset_org_site, asset_uuid)
                Case Else
                    Throw New IOException("Error loading spread " & arc_picture.Name)
            End Select
        End Function

        ''' <summary>
        ''' Writes the asset's last message (date, subject and text) into the template's text box; the asset is
        ''' the one given, else the designer's own.
        ''' </summary>
        Private Function LoadMessageFromKeyReference(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture, ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox, ByVal key_obj As methodInterfaceObjects.BelmemexRefType, Optional ByRef asset_org_site As String = "", Optional ByRef asset_uuid As String = "") As Boolean
            Dim site As String = If(String.IsNullOrEmpty(asset_org_site), If(String.IsNullOrEmpty(key_obj.SiteID), _assetOrgSite, key_obj.SiteID), asset_org_site)
            Dim uuid As String = If(String.IsNullOrEmpty(asset_uuid), If(String.IsNullOrEmpty(key_obj.AssetUUID), _assetUUID, key_obj.AssetUUID), asset_uuid)
            If arc_rich_textbox Is Nothing OrElse String.IsNullOrEmpty(uuid) Then Return False
            ' The single-asset form fills the asset into the dataset it is handed (asset_org_site, asset_UUID).
            Dim one_asset As New DataSet
            one_asset.Tables.Add().Columns.AddRange({New DataColumn("asset_org_site"), New DataColumn("asset_UUID")})
            Dim messages As DataSet = _pdo.getAssetLastMsgListByAsList(False, site, uuid, Nothing, "", "", "", True, one_asset)
            Dim text As New System.Text.StringBuilder
            If General.isValidDataset(messages) AndAlso messages.Tables(0).Rows.Count > 0 Then
                Dim row As DataRow = messages.Tables(0).Rows(0)
                For Each column As String In New String() {"gmt_created", "title", "data_value"}
                    If row.Table.Columns.Contains(column) AndAlso Not IsDBNull(row(column)) Then text.AppendLine(row(column).ToString)
                Next
            End If
            arc_rich_textbox.Text = text.ToString
            Return text.Length > 0
        End Function
    End Class
End Namespace
