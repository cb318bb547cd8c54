Imports System.Drawing
''' <summary>
''' The Word template loader's other half: the images (charts and grids from the technology components)
''' and the text fields (nameplate, test values, last message) that fill a template's content controls.
''' </summary>
Partial Public Class ReportImageLoader

    ''' <summary>Asks the tag's technology component for the chart and draws it at the tag's size.</summary>
    Private Function loadChartFromBelmeMexWordImageTag(ByRef template_image As Image, ByVal tag As BelmeMexWordImageTag, ByVal asset_org_site As String, ByVal asset_uuid As String) As Boolean
        Dim chart As C1.Win.C1Chart.C1Chart = Nothing
        Dim data As DataSet = Nothing
        Dim spread As Object = Nothing
        If Not getReportObject(tag, chart, data, spread) OrElse chart Is Nothing Then Return False
        If _reloadfromdata Then setChartLineType(chart)
        template_image = chart.GetImage(pixelSize(CInt(Val(tag.image_width)), CInt(Val(tag.image_height))))
        Return template_image IsNot Nothing
    End Function

    ''' <summary>Asks the tag's technology component for the grid and draws it at the tag's size.</summary>
    Private Function LoadSpreadFromBelmeMexWordImageTag(ByRef template_image As Image, ByVal tag As BelmeMexWordImageTag, ByVal asset_org_site As String, ByVal asset_uuid As String) As Boolean
        Dim chart As C1.Win.C1Chart.C1Chart = Nothing
        Dim data As DataSet = Nothing
        Dim spread As Object = Nothing
        If Not getReportObject(tag, chart, data, spread) OrElse spread Is Nothing Then Return False
        Spreads.clearSelection(spread)
        template_image = Spreads.getImage(spread, pixelSize(CInt(Val(tag.image_width)), CInt(Val(tag.image_height))), True)
        Return template_image IsNot Nothing
    End Function

    Private Function getReportObject(ByVal tag As BelmeMexWordImageTag, ByRef chart As C1.Win.C1Chart.C1Chart, ByRef data As DataSet, ByRef spread As Object) As Boolean
        Dim component As Object = _refObjects.UI.getComponentRef(CStr(CInt(tag.component_id)))
        If component Is Nothing Then Return False
        ' A tag without a date picked by the user shows the asset's last test of its type, as the designer's areas do.
        If String.IsNullOrEmpty(tag.gmt_event) Then tag.gmt_event = _refObjects.Pdo.getLastTestEventString(tag.asset_org_site, tag.asset_UUID, tag.belmemex_as_test_type, tag.belmemex_as_sect_id)
        Dim info As New methodInterfaceObjects.ChartInfoForReport With {
            .AssetOrgSite = tag.asset_org_site, .AssetUUID = tag.asset_UUID, .TestTypeID = tag.belmemex_as_test_type,
            .GMTTestDateTime = tag.gmt_event, .belmemex_as_sect_id = tag.belmemex_as_sect_id, .GraphID = tag.object_id,
            .ComponentID = CStr(CInt(tag.component_id))}
        Integer.TryParse(tag.image_scale_index, info.image_scale_index)
        Dim result As Object = component.methodinterface("getchartforreport", info)
        ' The technology components answer with a ChartReportReturnObject (as the designer reads it): its chart and header data.
        Dim returned As methodInterfaceObjects.ChartReportReturnObject = TryCast(result, methodInterfaceObjects.ChartReportReturnObject)
        If returned IsNot Nothing Then result = If(TypeOf returned.ReturnObject Is C1.Win.C1Chart.C1Chart, New Object() {returned.ReturnObject, returned.ReturnDataSet}, returned.ReturnObject)
        If result Is Nothing Then Return False
        Dim has_message, message_flag As Boolean
        Dim message As String = ""
        breakDownReportChartObject(result, chart, data, spread, has_message, message_flag, message)
        Return chart IsNot Nothing OrElse spread IsNot Nothing
    End Function

    ''' <summary>The nameplate value named by the tag (the add-in's an_type_code where num_or_char is 0, ac_type_code where 1, the asset's column where 2), from the asset's nameplate data or its row.</summary>
    Private Sub getNameplateFieldValue(ByRef word_text As String, ByVal word_text_object As MicrosoftWordTextBoxObject)
        Try
            Dim summary As DataSet = Nothing
            Select Case word_text_object.num_or_char
                Case "0" : summary = _refObjects.Pdo.getAssetNumData(word_text_object.asset_org_site, word_text_object.asset_UUID, word_text_object.tag)
                Case "1" : summary = _refObjects.Pdo.getAssetChrData(word_text_object.asset_org_site, word_text_object.asset_UUID, word_text_object.tag)
                Case "2" : summary = _refObjects.Pdo.getAssetsListbySite("", word_text_object.asset_UUID)
            End Select
            word_text = firstValue(summary, If(word_text_object.num_or_char = "2", word_text_object.tag.Split("|"c)(0), "data_value"), "")
        Catch ex As Exception
            Debug.DisplayError(ex, "getNameplateFieldValue in Report Image Loader Failed")
            word_text = "Failed To get nameplate info"
        End Try
    End Sub

    ''' <summary>The test value named by the tag (the measurement type), from the test's scalar data.</summary>
    Private Sub getTestFieldValue(ByRef word_text As String, ByVal word_text_object As MicrosoftWordTextBoxObject)
        ' A value the test does not hold fills empty (as a nameplate value).
        word_text = ""
        Try
            Dim scalar As DataSet = _refObjects.Pdo.getBelmeMexTestScalarDataDataSet(word_text_object.asset_org_site, word_text_object.asset_UUID,
                word_text_object.belmemex_as_sect_id, CStr(word_text_object.test_type_id), word_text_object.gmt_event, word_text_object.gmt_event, source_filter:="0")
            If General.isValidDataset(scalar) Then
                For Each table As DataTable In scalar.Tables
                    If table.Columns.Contains("belmemex_mloc_type_id") AndAlso table.Columns.Contains("data_value") Then
                        For Each row As DataRow In table.Select("belmemex_mloc_type_id = '" & word_text_object.tag.Replace("'", "''") & "'")
                            word_text = row("data_value").ToString
                            Exit Sub
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "getTestFieldValue in Report Image Loader Failed")
            word_text = "Failed To get test info"
        End Try
    End Sub

    ''' <summary>The asset's last message (its subject and text).</summary>
    Private Sub getMessageFieldValue(ByRef word_text As String, ByVal word_text_object As MicrosoftWordTextBoxObject)
        Try
            ' The single-asset form fills the asset into the dataset it is handed (asset_org_site, asset_UUID).
            Dim one_asset As New DataSet
            one_asset.Tables.Add().Columns.AddRange({New DataColumn("asset_org_site"), New DataColumn("asset_UUID")})
            Dim messages As DataSet = _refObjects.Pdo.getAssetLastMsgListByAsList(False, word_text_object.asset_org_site, word_text_object.asset_UUID, Nothing, "", "", "", True, one_asset)
            Dim text As String = firstValue(messages, word_text_object.tag, Nothing)
            If text Is Nothing Then text = firstValue(messages, "data_value", firstValue(messages, "title", word_text))
            word_text = text
        Catch ex As Exception
            Debug.DisplayError(ex, "getMessageFieldValue in Report Image Loader Failed")
            word_text = "Failed To get message"
        End Try
    End Sub

    Private Shared Function firstValue(ByVal ds As DataSet, ByVal column_name As String, ByVal default_value As String) As String
        If Not General.isValidDataset(ds) OrElse String.IsNullOrEmpty(column_name) Then Return default_value
        For Each table As DataTable In ds.Tables
            If table.Columns.Contains(column_name) AndAlso table.Rows.Count > 0 AndAlso Not IsDBNull(table.Rows(0)(column_name)) Then
                Return table.Rows(0)(column_name).ToString
            End If
        Next
        Return default_value
    End Function
End Class
