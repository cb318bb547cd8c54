' Renders report charts and spreads into ActiveReports Picture controls from a reference key, and
' fills each picture's companion RichTextBox. LoadChartFromKeyReference builds a Chart from the
' key object and chooses which test event to show. It then asks the component returned by
' _ui.getcomponentref to render through the late-bound "getchartforreport" call and stores the
' rendered object in the picture's Tag. The two loadChartArcs entry points read Source_Type and
' Source from a saved XML element: one only tags the existing image with the key string, the other
' shows a placeholder graphic. OpenData later dispatches on the stored key's object type to open
' an interactive form. The methods share the designer's _ui, _pdo, _repDetails and reloadFromData
' state.
Imports System.Xml
Imports GrapeCity.ActiveReports.SectionReportModel
Imports belmemex.util

Namespace belmemex.report
Partial Public Class belmemexDesigner
    Inherits GrapeCity.ActiveReports.Design.Designer


#Region "Load ARC Pictures"

    ''' <summary>
    ''' Returns False when an exception occurs or graph 1314 has no room; otherwise it returns the
    ''' value set while rendering. The picture and text box are passed ByRef and are changed in
    ''' place.
    ''' </summary>
    Private Function LoadChartFromKeyReference(ByRef arc_picture As Picture, ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox, ByVal belmemex_ref_type_key_obj As methodInterfaceObjects.BelmemexRefType, Optional ByRef asset_org_site As String = "", Optional ByRef asset_uuid As String = "") As Boolean

        ' Set only when a spread was rendered, so that the Tag and the text box update use
        ' tmp_spread instead of tmp_chart.
        Dim primary As Boolean = False
        Dim tmp_spread As Spread = New Spread

        Try
            Dim tmp_chart As Chart = New Chart()

            tmp_chart.keyObject = belmemex_ref_type_key_obj

            If _ui.activeSelection.isSingleSelectMode() Then
                If tmp_chart.DisplayEventType = "2" Then
                    If asset_uuid <> "" And tmp_chart.AssetUUID <> asset_uuid Then
                        tmp_chart.DisplayEventType = 1
                    End If
                End If
            ElseIf _ui.activeselection.isMultiSelectMode() Then
                tmp_chart.DisplayEventType = 1
            End If

            ' Both overrides must be non-empty; otherwise the site and asset from the key are used
            ' unchanged.
            If asset_org_site.Length > 0 And asset_uuid.Length > 0 Then
                tmp_chart.SiteID = asset_org_site
                tmp_chart.AssetUUID = asset_uuid
            End If

            If tmp_chart.DisplayEventType = "0" Then
                ' Find the most recent baseline test
                Dim df As DataSet
                Dim dg() As DataRow
                df = _pdo.getTestEventsByAssetList(tmp_chart.SiteID, tmp_chart.AssetUUID, "", "", "", tmp_chart.TestTypeID)
                ' Rows are filtered to this test type with baseline='True' and sorted newest
                ' first, so dg(0) is the most recent baseline.
                dg = df.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" & tmp_chart.TestTypeID & "' AND baseline='True'", "gmt_event DESC")
                If dg.Length > 0 Then
                    tmp_chart.GMTEvent = dg(0)("gmt_event")
                Else
                    tmp_chart.DisplayEventType = 1
                End If
            End If

            If tmp_chart.DisplayEventType = "1" Then
                tmp_chart.GMTEvent = _pdo.getlasttesteventstring(tmp_chart.SiteID, tmp_chart.AssetUUID, tmp_chart.TestTypeID, tmp_chart.SectionID)
            End If

            Dim tmp_info As New methodInterfaceObjects.ChartInfoForReport
            tmp_info.GraphID = tmp_chart.ChartID
            tmp_info.AssetOrgSite = tmp_chart.SiteID
            tmp_info.AssetUUID = tmp_chart.AssetUUID
            tmp_info.TestTypeID = tmp_chart.TestTypeID
            tmp_info.GMTTestDateTime = tmp_chart.GMTEvent
            tmp_info.belmemex_as_sect_id = tmp_chart.SectionID
            tmp_info.ComponentID = tmp_chart.ComponentID
            tmp_info.Chart_export_type = "chart"
            tmp_info.DisplayEventType = tmp_chart.DisplayEventType

            ' Graph 1314 needs a picture height of at least 3. When the panel is smaller, the user
            ' is told and False is returned without changing the picture.
            If tmp_info.GraphID = "1314" And arc_picture.Height < 3 Then
                MessageBox.Show(MultiLang.TranslateFormat("This panel is too small for Power Results.{0}Please select another panel or template.", Environment.NewLine), MultiLang.Translate("Panel Size"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Dim chg_plant As Object
            ' Late-bound component reference; methodinterface is called by name, and the result is
            ' Nothing when no component matches ComponentID.
            chg_plant = _ui.getcomponentref(tmp_chart.ComponentID)

            If reloadFromData Then
                '   Refresh Chart from Current DataSource
                If Not (chg_plant Is Nothing) Then
                    Dim chart_obj As methodInterfaceObjects.ChartReportReturnObject = chg_plant.methodinterface("getchartforreport", tmp_info)
                    ' When the chosen event yields nothing, the call is retried once with the
                    ' latest test event.
                    If chart_obj Is Nothing Then
                        tmp_info.GMTTestDateTime = _pdo.getlasttesteventstring(tmp_chart.SiteID, tmp_chart.AssetUUID, tmp_chart.TestTypeID, tmp_chart.SectionID)
                        chart_obj = chg_plant.methodinterface("getchartforreport", tmp_info)
                    End If

                    If chart_obj Is Nothing Then
                        arc_picture.Image = Nothing
                        LoadChartFromKeyReference = False
                    Else
                        ' TechClassID "1" is drawn directly as a chart. "2" is examined further by
                        ' return object ID. Any other value leaves the result False and the
                        ' picture untouched.
                        Select Case chart_obj.TechClassID
                            Case Is = "1"
                                tmp_chart.cy = chart_obj.ReturnObject
                                tmp_chart.StateDataSet = chart_obj.ReturnDataSet
                                arc_picture.Image = tmp_chart.GetImage(pixelSize(arc_picture))
                                LoadChartFromKeyReference = True
                            Case Is = "2"
                                If Not chart_obj.HasReturnMessage Then
                                    If tmp_chart.ChartID = "1101" Then
                                        '   Set Marker lines off if Power options isn't used
                                        Dim tmp_c1_chart As C1.Win.C1Chart.C1Chart = chart_obj.ReturnObject
                                        Dim tmp_divisions As C1.Win.C1Chart.ChartDataSeriesCollection = tmp_c1_chart.ChartGroups(0).ChartData.SeriesList
                                        tmp_divisions.Item(1).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hidden
                                        tmp_divisions.Item(2).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hidden
                                        tmp_divisions.Item(1).LegendEntry = False
                                        tmp_divisions.Item(2).LegendEntry = False

                                    End If
                                End If
                                If chart_obj.ReturnObject Is Nothing Then
                                    arc_picture.Image = Nothing
                                    LoadChartFromKeyReference = False
                                Else
                                    ' Return object ID "0" and any unknown ID are drawn as a
                                    ' chart, and "1" as a spread.
                                    Select Case chart_obj.getReturnObjectID
                                        Case Is = "0"  '   Chart
                                            tmp_chart.cy = chart_obj.ReturnObject
                                            tmp_chart.StateDataSet = chart_obj.ReturnDataSet
                                            arc_picture.Image = tmp_chart.GetImage(pixelSize(arc_picture))
                                            LoadChartFromKeyReference = True

                                        Case Is = "1"  '   There is a Spread Object returned

                                            ' A spread needs a picture height of at least 2;
                                            ' smaller panels are cleared and reported as failed.
                                            If arc_picture.Size.Height < 2 Then
                                                arc_picture.Image = Nothing
                                                LoadChartFromKeyReference = False
                                            Else
                                                ' The spread is trimmed before imaging. The text box
                                                ' is then cleared and refilled with the bolded test
                                                ' and section names, and primary routes the Tag to
                                                ' the spread.
                                                tmp_spread.cz = TrimPowerResultsSpreadForARC(chart_obj.ReturnObject)
                                                tmp_spread.StateDataSet = chart_obj.ReturnDataSet
                                                arc_picture.Image = tmp_spread.getImage(pixelSize(arc_picture), True)
                                                arc_picture.PictureAlignment = PictureAlignment.Center
                                                tmp_spread.keyObject = belmemex_ref_type_key_obj
                                                LoadChartFromKeyReference = True
                                                primary = True
                                                arc_rich_textbox.Text = ""
                                                Dim test As String = FormatTextWithBoldedHtml(tmp_chart.TestName, MultiLang.Translate("Test: "), 0)
                                                Dim sect As String = FormatTextWithBoldedHtml(tmp_chart.SectionName, MultiLang.Translate("Section: "), 0)
                                                FormatTextboxWithHtmlStrings(arc_rich_textbox, New String() {test, sect})
                                            End If
                                        Case Else
                                            tmp_chart.cy = chart_obj.ReturnObject
                                            tmp_chart.StateDataSet = chart_obj.ReturnDataSet
                                            arc_picture.Image = tmp_chart.GetImage(pixelSize(arc_picture))
                                            LoadChartFromKeyReference = True

                                    End Select

                                End If
                        End Select
                    End If
                End If

                ' The Tag always receives whichever object was drawn. UpdateRichTextBox gets that
                ' object's StateDataSet and the success flag, so a failed render is reported to
                ' the text box too.
                If primary Then
                    arc_picture.Tag = tmp_spread
                    UpdateRichTextBox(arc_rich_textbox, tmp_spread.StateDataSet, LoadChartFromKeyReference)
                    primary = False
                Else
                    arc_picture.Tag = tmp_chart
                    UpdateRichTextBox(arc_rich_textbox, tmp_chart.StateDataSet, LoadChartFromKeyReference)
                End If

                ' Only batch runs not opened in either Designer action mode resize the text box
                ' and picture together.
                If _repDetails.isBatch And Not (_repDetails.rptActionTaken = clsReportDetails.rptActionType.Designer Or _repDetails.rptActionTaken = clsReportDetails.rptActionType.Designer_wNewData) Then
                    setRTFandPIC_Height(arc_rich_textbox, arc_picture, 0.2)
                End If
            Else
                arc_picture.Tag = tmp_chart
            End If

        Catch ex As Exception
            ' Any exception yields False; the picture may already have been partly updated.
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Handles only "ref" sources. Any other Source_Type returns True with the controls unchanged,
    ''' and a missing element raises an exception that is rethrown to the caller.
    ''' </summary>
    Protected Function loadChartArcs_NoDataRefresh(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture, ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox, ByRef xml_element As XmlElement, Optional ByRef asset_org_site As String = "", Optional ByRef asset_uuid As String = "") As Boolean
        Dim source_type As String
        Try


            source_type = xml_element.GetElementsByTagName("Source_Type")(0).InnerXml.ToLower()

            If source_type = "ref" Then

                '   This function will set the arc_picture Tag property to a Chart object with only the KeyString
                '   and no other properties. Open picture will recall Chart.KeyString to load from the keyString
                Dim tmp_chart As Chart = New Chart()
                ' Wrapping the picture's current image keeps the saved rendering on screen while
                ' the Tag carries only the key string.
                tmp_chart = New Chart(arc_picture.Image)
                tmp_chart.KeyString = xml_element.GetElementsByTagName("Source")(0).InnerXml
                arc_picture.Tag = tmp_chart

            End If

            Return True

        Catch ex As Exception
            loadChartArcs_NoDataRefresh = False
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Decodes the saved key string into a key object through Chart.KeyString and shows a
    ''' placeholder. The placeholder loader's result is ignored, so this returns True unless reading
    ''' the XML throws.
    ''' </summary>
    Protected Function loadChartArcs_BatchDesigner(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture, ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox, ByRef xml_element As XmlElement, Optional ByRef asset_org_site As String = "", Optional ByRef asset_uuid As String = "") As Boolean
        Dim source_type As String
        Try


            source_type = xml_element.GetElementsByTagName("Source_Type")(0).InnerXml.ToLower()

            If source_type = "ref" Then
                Dim tmp_key_string As String = xml_element.GetElementsByTagName("Source")(0).InnerXml
                Dim tmp_key_chart As Chart = New Chart()
                tmp_key_chart.KeyString = tmp_key_string
                ' keyObject is read back after KeyString is assigned, so the key object comes from
                ' the parsed string.
                Dim tmp_keyObject As methodInterfaceObjects.BelmemexRefType = tmp_key_chart.keyObject
                LoadChartFromKeyRefernence_BatchDesigner(arc_picture, arc_rich_textbox, tmp_keyObject)
            End If

            Return True

        Catch ex As Exception
            loadChartArcs_BatchDesigner = False
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Shows a fixed placeholder graphic instead of querying data; test_naming stays False for the
    ''' text box update. A missing image file throws in the Bitmap constructor and yields False.
    ''' </summary>
    Private Function LoadChartFromKeyRefernence_BatchDesigner(ByRef arc_picture As Picture, ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox, ByVal belmemex_ref_type_key_obj As methodInterfaceObjects.BelmemexRefType) As Boolean

        Dim test_naming As Boolean = False

        Try
            Dim tmp_chart As New Chart()
            tmp_chart.keyObject = belmemex_ref_type_key_obj
            Dim graphic As String
            ' ComponentID 1 selects MCE.png and every other component selects EMAX.png, both under
            ' AssetLocation\Req.
            If tmp_chart.ComponentID = 1 Then
                graphic = IO.Path.Combine(AssetLocation, "Req", "MCE.png")
            Else
                graphic = IO.Path.Combine(AssetLocation, "Req", "EMAX.png")
            End If
            Dim bmp As New Bitmap(graphic)
            ' A new Chart is built around the bitmap, so the key object must be assigned again on
            ' this new instance.
            tmp_chart = New Chart(bmp)
            tmp_chart.keyObject = belmemex_ref_type_key_obj
            arc_picture.Image = tmp_chart.PictureImage
            ' Clip shows the placeholder at its own size instead of scaling it to the panel.
            arc_picture.SizeMode = SizeModes.Clip

            arc_picture.Tag = tmp_chart
            UpdateRichTextBox(arc_rich_textbox, tmp_chart.StateDataSet, test_naming)

        Catch ex As Exception
            Return False
        End Try

    End Function

    Friend Function OpenData(ByVal belmemex_ref_type_key_obj As methodInterfaceObjects.BelmemexRefType) As Boolean
        '   Saved Chart holds info for the KeyString Object
        '   We just call to re-initialize the chart

        Try
            ' ObjectType is matched case-insensitively. Unknown types and any exception fall
            ' through and return the default False.
            Select Case belmemex_ref_type_key_obj.ObjectType.ToLower
                Case Is = "chart"
                    Return OpenChart(belmemex_ref_type_key_obj)
                Case Is = "spread"
                    Return OpenSpread(belmemex_ref_type_key_obj)
                Case Is = "nameplate information"
                    Return OpenNamePlate(belmemex_ref_type_key_obj)
                Case Else

            End Select
        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' Opens the component's interactive chart form through the late-bound "openChartForm" call.
    ''' Returns False when no component matches ComponentID or an exception occurs.
    ''' </summary>
    Private Function OpenChart(ByVal belmemex_ref_type_key_obj As methodInterfaceObjects.BelmemexRefType, Optional ByRef asset_org_site As String = "", Optional ByRef asset_uuid As String = "") As Boolean

        Try

            Dim tmp_chart As Chart = New Chart()
            tmp_chart.keyObject = belmemex_ref_type_key_obj

            ' Only when both overrides are given do they replace the key's asset and switch the
            ' event to that asset's latest test; OpenData passes neither, so the stored event is
            ' used.
            If asset_org_site.Length > 0 And asset_uuid.Length > 0 Then
                tmp_chart.SiteID = asset_org_site
                tmp_chart.AssetUUID = asset_uuid
                tmp_chart.GMTEvent = _pdo.getlasttesteventstring(asset_org_site, asset_uuid, tmp_chart.TestTypeID)
            End If

            Dim tmp_info As New methodInterfaceObjects.ChartInfoForReport
            tmp_info.GraphID = tmp_chart.ChartID
            tmp_info.AssetOrgSite = tmp_chart.SiteID
            tmp_info.AssetUUID = tmp_chart.AssetUUID
            tmp_info.TestTypeID = tmp_chart.TestTypeID
            tmp_info.GMTTestDateTime = tmp_chart.GMTEvent
            tmp_info.belmemex_as_sect_id = tmp_chart.SectionID
            tmp_info.ComponentID = tmp_chart.ComponentID
            tmp_info.Chart_export_type = "chart"


            Dim chg_plant As Object
            chg_plant = _ui.getcomponentref(tmp_chart.ComponentID)

            If Not (chg_plant Is Nothing) Then
                chg_plant.methodinterface("openChartForm", tmp_info)
                Return True
            End If


        Catch ex As Exception
            Return False
        End Try

    End Function


#End Region '   Load ARC Pictures

End Class
End Namespace
