' Renders test-history spreads and asset nameplates as images for report designer picture
' controls, and opens the matching screens in the asset manager component. The key-reference
' loaders copy a BelmemexRefType key into a Spread object, work out which test event to show, and
' get an FpSpread either from a UI component or from the asset summary dataset. They then render
' it to an image sized by pixelSize and write HTML captions into the paired rich textbox. The
' batch-designer path starts from an XML element's Source_Type and Source nodes and renders a
' Spread that has only its key set, after first loading NP.png from AssetLocation. Failures inside
' the loaders return False; the two XML entry points rethrow.
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports System.Drawing.Imaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports Report.Match
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Document.Section.Report
Imports GrapeCity.ActiveReports
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports belmemex.util

Namespace belmemex.report
Partial Public Class belmemexDesigner
    Inherits GrapeCity.ActiveReports.Design.Designer


    ''' <summary>
    ''' Returns True only after the spread image is rendered. When no component is found, the Spread
    ''' is stored in the picture's Tag and the function ends without an explicit Return, so it
    ''' yields VB's default False.
    ''' </summary>
    Private Function LoadSpreadFromKeyReference(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture,
                                                ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox,
                                                ByVal belmemex_ref_type_key_obj As methodInterfaceObjects.BelmemexRefType,
                                           Optional ByRef asset_org_site As String = "",
                                           Optional ByRef asset_uuid As String = "") As Boolean


        'clear the textbox

        Try

            Dim test_spread As New Spread

            test_spread.keyObject = belmemex_ref_type_key_obj

            ' The site and UUID overrides apply only when both are non-empty; one supplied alone
            ' is ignored and the key object's values stay. `And` does not short-circuit, so both
            ' lengths are always evaluated, and a Nothing argument throws into the Catch.
            If asset_org_site.Length > 0 And asset_uuid.Length > 0 Then
                test_spread.SiteID = asset_org_site
                test_spread.AssetUUID = asset_uuid
            End If

            ' The event value is compared as text. "0" picks the newest baseline event, "1" asks
            ' for the latest event, and any other value is kept as given.
            Select Case test_spread.GMTEvent.ToString

                Case "0"

                    Dim assetListDS As DataSet = CType(_pdo.getTestEventsByAssetList(test_spread.SiteID, test_spread.AssetUUID, "", "", "", test_spread.TestTypeID), DataSet)
                    ' The filter keeps only rows of this test type that are flagged as baseline,
                    ' sorted newest first, so row 0 is the latest baseline. If no row matches,
                    ' GMTEvent keeps its earlier value.
                    Dim bl_rows() As DataRow = assetListDS.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" & test_spread.TestTypeID & "' AND baseline='True'", "gmt_event DESC")

                    If bl_rows.Length > 0 Then
                        test_spread.GMTEvent = bl_rows(0).Item("gmt_event")
                    End If

                Case "1"

                    test_spread.GMTEvent = _pdo.getlasttesteventstring(test_spread.SiteID, test_spread.AssetUUID, test_spread.TestTypeID)


            End Select

            ' Catches a blank event from any source, such as a blank key value or a blank result
            ' from case "1", and falls back to the latest event. A value left at "0" is not blank,
            ' so it does not reach this fallback.
            If test_spread.GMTEvent.Trim = "" Then

                test_spread.GMTEvent = _pdo.getlasttesteventstring(test_spread.SiteID, test_spread.AssetUUID, test_spread.TestTypeID)

            End If

            Dim user_controls As Object = Nothing
            Dim myReportData As New methodInterfaceObjects.ChartInfoForReport

            myReportData.GraphID = test_spread.SpreadID
            myReportData.AssetOrgSite = test_spread.SiteID
            myReportData.TestTypeID = test_spread.TestTypeID
            myReportData.GMTTestDateTime = test_spread.GMTEvent
            myReportData.min_gmt = test_spread.minGMTEvent
            myReportData.max_gmt = test_spread.maxGMTEvent
            myReportData.belmemex_as_sect_id = test_spread.SectionID
            myReportData.ComponentID = test_spread.ComponentID
            myReportData.Chart_export_type = "spread"
            myReportData.AssetUUID = test_spread.AssetUUID
            ' The panel height sent with the request depends on the picture height. For example, a
            ' picture 1.5 high sends "-11", and one 2 or taller sends "-24".
            If arc_picture.Height < 2 Then
                myReportData.panelHeight = "-11"
            Else
                myReportData.panelHeight = "-24"
            End If


            ' myReportData.ComponentID was copied above before this overwrite. The request
            ' therefore carries the key's component, while the lookup always goes to
            ' "AssetManager".
            test_spread.ComponentID = "AssetManager" 'temp to test multiple asset manager
            user_controls = _ui.getcomponentref(test_spread.ComponentID)

            If user_controls IsNot Nothing Then

                ' Late-bound call dispatched by method name. A Nothing result clears the picture
                ' and returns False.
                Dim myReturn = user_controls.methodinterface("getSpreadForReport", myReportData)

                If myReturn Is Nothing Then

                    arc_picture.Image = Nothing

                    Return False

                Else

                    ' DirectCast throws if the component returns anything other than an FpSpread,
                    ' which ends in the Catch and returns False.
                    test_spread.cz = DirectCast(myReturn, FpSpread)

                    Dim temp_string = belmemex_ref_type_key_obj.TestName
                    Dim temp_section As String = belmemex_ref_type_key_obj.SectionName

                    arc_rich_textbox.Text = ""

                    ' Each caption is built as a translated label plus a value ending in <br/>, so
                    ' the test and section names sit on separate lines.
                    Dim test_string As String = FormatTextWithBoldedHtml(temp_string & "<br/>", MultiLang.Translate("Test: "))
                    Dim asset_string As String
                    Dim temp_section_string As String = FormatTextWithBoldedHtml(temp_section & "<br/>", MultiLang.Translate("Section: "))

                    ' The textbox first gets the test and section lines. For multi-motor reports
                    ' it is rewritten below with the asset name added, rather than appended to.
                    FormatTextboxWithHtmlStrings(arc_rich_textbox,
                                                     New String() {
                                                     test_string,
                                                     temp_section_string})

                    If Not _repDetails.isSingleMotor Then
                        If myReportData.Chart_export_type = "spread" Then
                            ' Here the <br/> follows the label instead of the value, so the asset
                            ' name is placed on the line under "Asset Name: ".
                            asset_string = FormatTextWithBoldedHtml(_currentSelection.s_assetName, MultiLang.Translate("Asset Name: ") & "<br/>")
                            FormatTextboxWithHtmlStrings(arc_rich_textbox,
                                                                 New String() {
                                                                 test_string,
                                                                 temp_section_string,
                                                                 asset_string})
                        End If
                    End If

                    ' The Spread's name is swapped to "Test History Spread" only while the image
                    ' is drawn. It is restored afterwards only if the original name was non-empty.
                    Dim name As String = test_spread.Name
                    test_spread.Name = "Test History Spread"
                    arc_picture.Image = test_spread.getImage(pixelSize(arc_picture),
                                                                 False)
                    If name <> "" Then
                        test_spread.Name = name
                    End If


                    Return True

                End If

            End If


            ' Reached only when no component reference was found.
            arc_picture.Tag = test_spread


        Catch ex As Exception

            Return False

        End Try


    End Function

    ''' <summary>
    ''' loads the namplate from the key reference
    ''' </summary>
    ''' <param name="arc_picture"></param>
    ''' <param name="arc_rich_textbox"></param>
    ''' <param name="belmemex_ref_type_key_obj"></param>
    ''' <param name="asset_org_site"></param>
    ''' <param name="asset_uuid"></param>
    ''' <returns></returns>
    Private Function LoadNamePlateFromKeyReference(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture,
ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox,
belmemex_ref_type_key_obj As methodInterfaceObjects.BelmemexRefType,
Optional ByRef asset_org_site As String = "",
Optional ByRef asset_uuid As String = "") As Boolean


        ' Everything runs only when reloadFromData is set. Otherwise the function falls through
        ' and returns the default False without touching the picture.
        Try

            If reloadFromData Then

                Dim test_spread As New Spread
                test_spread.keyObject = belmemex_ref_type_key_obj

                'uses getBelmeMexAssetSummaryList so that the Last Test Event is added to the Name Plate
                Dim nameplate_list As DataSet = _pdo.getBelmeMexAssetSummaryList(test_spread.SiteID, test_spread.AssetUUID)
                Dim summary_spread As FarPoint.Win.Spread.FpSpread
                ' The nameplate is built from the asset summary dataset, and the panel's first
                ' child control is taken as the spread. Dock Fill lets that spread take the
                ' panel's full size before rendering.
                Dim summary_panel As Panel = Spreads.CreateNamePlatePanelChangeTextColor(_ui, nameplate_list, True, True, True, Nothing)
                summary_spread = summary_panel.Controls(0)
                summary_spread.Dock = DockStyle.Fill

                Dim user_controls As Object = _ui.getcomponentref(test_spread.ComponentID)

                Try

                    test_spread.cz = summary_spread
                    ' Alignment is set to Center both before and after the image is assigned.
                    arc_picture.PictureAlignment = GrapeCity.ActiveReports.SectionReportModel.PictureAlignment.Center
                    arc_picture.Image = test_spread.getImage(pixelSize(arc_picture),
                                                             False)
                    arc_picture.PictureAlignment = GrapeCity.ActiveReports.SectionReportModel.PictureAlignment.Center

                    arc_rich_textbox.Text = ""
                    FormatTextboxWithHtmlString(arc_rich_textbox,
                                                FormatTextWithBoldedHtml(_currentSelection.s_assetName,
                                                                         MultiLang.Translate("Asset Name: ")))
                    ' Shrinks the textbox to a single caption line, in report inches, because the
                    ' nameplate caption is only the asset name.
                    arc_rich_textbox.Height = 0.2

                    ' Unlike the spread loader, Tag gets a marker string here instead of the
                    ' Spread object.
                    arc_picture.Tag = "nameplate information"

                    Return True

                Catch

                    Return False

                End Try


                arc_picture.Tag = test_spread

            End If

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Sends "editNamePlate" to the "AssetManager" component with a two-element string array whose
    ''' entries are left Nothing. If the component lookup returns Nothing, the late-bound call
    ''' throws, the user sees a translated message box, and the function returns False.
    ''' </summary>
    Private Function OpenNamePlate(belmemex_ref_type_key_obj As methodInterfaceObjects.BelmemexRefType,
              Optional ByRef asset_org_site As String = "",
              Optional ByRef asset_uuid As String = "") As Boolean

        'this function will be used to open the name plate

        Try

            Dim retval As Object
            Dim callback_string(1) As String
            retval = _ui.getComponentRef("AssetManager")
            retval.methodInterface("editNamePlate", callback_string)
            Return True

        Catch ex As Exception

            MessageBox.Show(MultiLang.Translate("Not able to load Nameplate"),
                            MultiLang.Translate("Nameplate"),
                            MessageBoxButtons.OK)

            Return False

        End Try

    End Function
    ''' <summary>
    ''' Same rendering as LoadNamePlateFromKeyReference, but it leaves the rich textbox and the
    ''' picture's Tag unchanged. It returns True as soon as the image is set, and returns the
    ''' default False when reloadFromData is off.
    ''' </summary>
    Private Function JustLoadNamePlate(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture,
ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox,
belmemex_ref_type_key_obj As methodInterfaceObjects.BelmemexRefType,
Optional ByRef asset_org_site As String = "",
Optional ByRef asset_uuid As String = "") As Boolean


        Try

            If reloadFromData Then

                Dim test_spread As New Spread
                test_spread.keyObject = belmemex_ref_type_key_obj

                'uses getBelmeMexAssetSummaryList so that the Last Test Event is added to the Name Plate
                Dim nameplate_list As DataSet = _pdo.getBelmeMexAssetSummaryList(test_spread.SiteID, test_spread.AssetUUID)
                Dim summary_spread As FarPoint.Win.Spread.FpSpread
                Dim summary_panel As Panel = Spreads.CreateNamePlatePanelChangeTextColor(_ui, nameplate_list, True, True, True, Nothing)
                summary_spread = summary_panel.Controls(0)
                summary_spread.Dock = DockStyle.Fill

                Dim user_controls As Object = _ui.getcomponentref(test_spread.ComponentID)

                Try

                    test_spread.cz = summary_spread
                    arc_picture.PictureAlignment = GrapeCity.ActiveReports.SectionReportModel.PictureAlignment.Center
                    arc_picture.Image = test_spread.getImage(pixelSize(arc_picture),
                                                         False
                                                         )
                    arc_picture.PictureAlignment = GrapeCity.ActiveReports.SectionReportModel.PictureAlignment.Center
                    Return True

                Catch

                    Return False

                End Try


                arc_picture.Tag = test_spread

            End If

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Asks the "AssetManager" component to show test history for the key's test type and section.
    ''' It returns True only when that component exists; otherwise it falls through to the default
    ''' False.
    ''' </summary>
    Private Function OpenSpread(belmemex_ref_type_key_obj As methodInterfaceObjects.BelmemexRefType,
            Optional ByRef asset_org_site As String = "",
            Optional ByRef asset_uuid As String = "") As Boolean

        'this function will be used to open the belmemex spreadsheet
        Try

            Dim test_spread As New Spread
            Dim user_controls As Object


            Dim test_interface_object As New methodInterfaceObjects.showTestHistoryByTestTypeAndSectionInterface
            Dim test_spread_info As New DataSet

            test_spread.keyObject = belmemex_ref_type_key_obj

            ' As in the spread loader, the overrides apply only when both are non-empty. Here the
            ' latest event for that asset is also looked up at once.
            If asset_org_site.Length > 0 And asset_uuid.Length > 0 Then
                test_spread.SiteID = asset_org_site
                test_spread.AssetUUID = asset_uuid
                test_spread.GMTEvent = _pdo.getlasttesteventstring(asset_org_site, asset_uuid, test_spread.TestTypeID)
            End If

            'asset location
            test_interface_object.AssetOrgSite = _currentSelection.s_assetOrgSite

            'db_site
            test_interface_object.as_db_site = _currentSelection.s_asDBSite
            test_interface_object.as_db_id = _currentSelection.s_asDBID

            test_interface_object.as_Type_Code = _currentSelection.s_asTypeCode

            'asset name
            test_interface_object.AssetName = _currentSelection.s_assetName

            test_interface_object.test_type_id = test_spread.TestTypeID
            test_interface_object.belmemex_as_sect_id = test_spread.SectionID
            test_interface_object.AssetUUID = test_spread.AssetUUID
            user_controls = _ui.getcomponentref("AssetManager")

            If Not user_controls Is Nothing Then
                user_controls.methodinterface("showTestHistoryByTestTypeAndSectionInterface", test_interface_object)
                Return True
            End If

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Both batch loaders run without data lookups. The key is copied into a new Spread and that
    ''' Spread is rendered as-is, without calling any component.
    ''' </summary>
    Private Function LoadSpreadFromKeyRefernence_BatchDesigner(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture,
                                                ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox,
                                                ByVal belmemex_ref_type_key_obj As methodInterfaceObjects.BelmemexRefType) As Boolean

        Dim belmemex_spread As New Spread
        'clear the textbox
        Try



            belmemex_spread.keyObject = belmemex_ref_type_key_obj


            Dim spreadImagefilespec As String = ""

            spreadImagefilespec = IO.Path.Combine(AssetLocation, "NP.png")


            ' The Bitmap constructor throws if NP.png is missing from AssetLocation, so the
            ' function returns False before any spread image is drawn.
            Dim assetImage As New Bitmap(spreadImagefilespec)
            arc_picture.Image = assetImage


            arc_picture.Image = belmemex_spread.getImage(pixelSize(arc_picture), False)
            ' The placeholder is disposed only after the spread image has replaced it, so the
            ' picture never holds a disposed bitmap.
            assetImage.Dispose()
            ' Clip keeps the rendered image at its pixel size instead of scaling it to the
            ' control.
            arc_picture.SizeMode = SectionReportModel.SizeModes.Clip
            arc_picture.Tag = belmemex_spread

            Return True

        Catch ex As Exception


            Return False

            arc_picture.Tag = belmemex_spread
        End Try


    End Function
    ''' <summary>
    ''' Identical to the batch spread loader, including the NP.png placeholder and the Clip size
    ''' mode.
    ''' </summary>
    Private Function LoadNamePlateFromKeyReference_BatchDesigner(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture,
                                                ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox,
                                                ByVal belmemex_ref_type_key_obj As methodInterfaceObjects.BelmemexRefType) As Boolean
        Dim belmemex_spread As New Spread
        'clear the textbox
        Try


            belmemex_spread.keyObject = belmemex_ref_type_key_obj


            Dim spreadImagefilespec As String = ""

            spreadImagefilespec = IO.Path.Combine(AssetLocation, "NP.png")


            Dim assetImage As New Bitmap(spreadImagefilespec)
            arc_picture.Image = assetImage


            arc_picture.Image = belmemex_spread.getImage(pixelSize(arc_picture), False)
            assetImage.Dispose()
            arc_picture.SizeMode = SectionReportModel.SizeModes.Clip
            arc_picture.Tag = belmemex_spread


            Return True

        Catch ex As Exception


            Return False

            arc_picture.Tag = belmemex_spread
        End Try



    End Function
    ''' <summary>
    ''' Source_Type is lower-cased, so "Ref" or "REF" also selects the key-reference path. The
    ''' Source text is parsed into a BelmemexRefType for the loader.
    ''' </summary>
    Protected Function loadNamePlateArcs_BatchDesigner(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture,
                                                ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox,
                                                ByRef xml_element As Xml.XmlElement,
                                                Optional ByRef asset_org_site As String = "",
                                                Optional ByRef asset_uuid As String = "") As Boolean
        Try

            ' A missing Source_Type or Source node makes the (0) index yield Nothing, and the next
            ' member access throws. That exception is rethrown to the caller instead of becoming
            ' False.
            Dim source_type As String = xml_element.GetElementsByTagName("Source_Type")(0).InnerXml.ToLower
            Select Case source_type
                Case "ref"

                    Dim key_ref As String = xml_element.GetElementsByTagName("Source")(0).InnerXml
                    Dim belmemex_ref As New methodInterfaceObjects.BelmemexRefType(key_ref)

                    LoadNamePlateFromKeyReference_BatchDesigner(arc_picture,
                                               arc_rich_textbox,
                                               belmemex_ref)

                Case Else



            End Select

            ' Returns True whatever the loader returned, and also for any unrecognised source
            ' type, which draws nothing.
            Return True

        Catch ex As Exception

            Throw ex

        End Try
    End Function
    ''' <summary>
    ''' Same dispatch as loadNamePlateArcs_BatchDesigner, but "ref" sources go to the batch spread
    ''' loader.
    ''' </summary>
    Protected Function loadSpreadArcs_BatchDesigner(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture,
                                                ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox,
                                                ByRef xml_element As Xml.XmlElement,
                                                Optional ByRef asset_org_site As String = "",
                                                Optional ByRef asset_uuid As String = "") As Boolean
        Try

            Dim source_type As String = xml_element.GetElementsByTagName("Source_Type")(0).InnerXml.ToLower
            Select Case source_type
                Case "ref"

                    Dim key_ref As String = xml_element.GetElementsByTagName("Source")(0).InnerXml
                    Dim belmemex_ref As New methodInterfaceObjects.BelmemexRefType(key_ref)

                    LoadSpreadFromKeyRefernence_BatchDesigner(arc_picture,
                                               arc_rich_textbox,
                                               belmemex_ref)

                Case Else



            End Select

            ' As above, the loader's False result is not passed on, and other source types return
            ' True without drawing.
            Return True

        Catch ex As Exception

            Throw ex

        End Try
    End Function

End Class
End Namespace
