' Turns imported XML asset data into template rows, checks imported numeric values against their
' limits, and builds two XML documents: an alert list and a plant hierarchy. The XML builders
' start from an existing export file in the repository folder when one exists, or else from a
' template file. They place elements in a single namespace and find existing entries with XPath
' through the "msb" prefix, using toXPathLiteral to quote keys. Health indexes are always worked
' out as 100 minus ten times a severity or health level. The single-asset hierarchy update and the
' recursive full-tree build both create asset elements through addPlantHierarchyAssetXMLEntry.
' Progress is shown on a FormImportExportProgress, either directly or through DisplayHandler.
Imports System.Xml
Imports System.IO
Imports belmemex.util

Partial Public Class clsImportExport

    ''' <summary>
    ''' Works in three stages and advances the progress bar once per stage. First it builds one new
    ''' template asset row from the passed identifiers and the first imported asset row. Then it
    ''' copies imported numeric values, and after that character values, onto template rows with the
    ''' same type code. The imported "asset" table must have at least one row, because Rows(0) is
    ''' read without a check.
    ''' </summary>
    Public Sub fillTemplatewithXMLData(ByRef progress_bar_container As FormImportExportProgress, ByRef asset_template_dataset As DataSet, _
                                                  import_xml_dataset As DataSet, _
                                                  segment_site As String, _
                                                  as_db_site As String, _
                                                  as_db_id As String, _
                                                  as_type_code As String, _
                                                  belmemex_as_type_id As String)

        progress_bar_container.ProgressBar.Value += 1
        progress_bar_container.lblMessage.Text = MultiLang.Translate("Transferring Asset Data ...")
        ' DoEvents lets the form repaint the new message before the next block of work runs on the
        ' UI thread.
        Application.DoEvents()

        Dim new_as_chr_row As DataRow
        Dim found_as_chr_data() As DataRow
        Dim found_as_num_data() As DataRow

        ' NewRow gives a row with the template table's schema; the row only becomes part of the
        ' table at the Rows.Add call further down.
        new_as_chr_row = asset_template_dataset.Tables("asset").NewRow
        new_as_chr_row("asset_org_site") = segment_site
        new_as_chr_row("as_db_site") = as_db_site
        new_as_chr_row("as_db_id") = as_db_id
        new_as_chr_row("as_type_code") = as_type_code
        new_as_chr_row("lc_model_created") = 0
        new_as_chr_row("lc_aa_tmp_id") = belmemex_as_type_id
        new_as_chr_row("lc_aa_local_as") = 1
        new_as_chr_row("lc_health_level_id") = 0
        new_as_chr_row("lc_ts_tmp_id") = belmemex_as_type_id
        new_as_chr_row("lc_ts_local_as") = 1
        new_as_chr_row("lc_test_loc_id") = belmemex_as_type_id

        ' The pending flag follows the current UI mode: 1 when the active selection is in
        ' pendingEdit mode, otherwise 0.
        If (_ui.activeSelection.appMode = AppMode.pendingEdit) Then
            new_as_chr_row("lc_ispending") = 1
        Else
            new_as_chr_row("lc_ispending") = 0
        End If

        ' Only the first imported asset row is read; any further rows are ignored.
        With import_xml_dataset.Tables("asset").Rows(0)
            new_as_chr_row("user_tag_ident") = .Item("user_tag_ident")
            new_as_chr_row("model_number") = .Item("model_number")
            new_as_chr_row("revision_number") = .Item("revision_number")
            new_as_chr_row("serial_number") = .Item("serial_number")
            new_as_chr_row("lc_manu_id") = .Item("lc_manu_id")
            new_as_chr_row("lc_criticality") = .Item("lc_criticality")
            new_as_chr_row("lc_user_as_tag") = .Item("lc_user_as_tag")
            new_as_chr_row("lc_circuit") = .Item("lc_circuit")
            new_as_chr_row("lc_gmt_receiving") = .Item("lc_gmt_receiving")
        End With

        ' If a column constraint rejects the row, Add throws, and the numeric and character
        ' transfers below never run.
        asset_template_dataset.Tables("asset").Rows.Add(new_as_chr_row)

        progress_bar_container.ProgressBar.Value += 1
        progress_bar_container.lblMessage.Text = MultiLang.Translate("Transferring Numeric Data ...")
        Application.DoEvents()

        ' Each imported numeric row is matched to the template by an_type_code, and only the first
        ' matching template row gets the value. For example, an imported row with code X and value
        ' 5 sets data_value to 5 on the template row whose an_type_code is X. Codes that have no
        ' template row are skipped without notice.
        For n = 0 To import_xml_dataset.Tables("asset_num_data").Rows.Count - 1

            found_as_num_data = asset_template_dataset.Tables("asset_num_tmp").Select("an_type_code='" & import_xml_dataset.Tables("asset_num_data").Rows(n).Item("an_type_code") & "'")
            If found_as_num_data.Length > 0 Then
                found_as_num_data(0).Item("data_value") = import_xml_dataset.Tables("asset_num_data").Rows(n).Item("data_value")
            End If

        Next

        progress_bar_container.ProgressBar.Value += 1
        progress_bar_container.lblMessage.Text = MultiLang.Translate("Transferring Character Data ...")
        Application.DoEvents()

        ' Character data is matched by ac_type_code in the same way: first match only, and
        ' unmatched codes are dropped.
        For n = 0 To import_xml_dataset.Tables("asset_chr_data").Rows.Count - 1

            found_as_chr_data = asset_template_dataset.Tables("asset_chr_tmp").Select("ac_type_code='" & import_xml_dataset.Tables("asset_chr_data").Rows(n).Item("ac_type_code") & "'")
            If found_as_chr_data.Length > 0 Then
                found_as_chr_data(0).Item("data_value") = import_xml_dataset.Tables("asset_chr_data").Rows(n).Item("data_value")
            End If

        Next

    End Sub

    ''' <summary>
    ''' Stops at the first row that fails and shows a message naming that row's belmemex_point_name.
    ''' It returns True when every non-empty value parses as a Double and lies inclusively between
    ''' its min_value and max_value, which includes the case where no row has a value.
    ''' </summary>
    Public Function allXMLEntriesAreWithinMinMaxLimit(xml_template_dataset As DataSet) As Boolean
        ' Any exception is reported and then falls through to this False.
        allXMLEntriesAreWithinMinMaxLimit = False
        Try

            Dim rows_array As DataRow() = xml_template_dataset.Tables("asset_num_tmp").Select("data_value not is null")

            Dim row As DataRow
            For Each row In rows_array

                ' An empty data_value counts as not entered and is not range-checked.
                If Not row.Item("data_value") = "" Then

                    Dim cell_data As Double
                    ' Double.TryParse without a culture argument reads the text using the current
                    ' culture's number format.
                    If Double.TryParse(row.Item("data_value"), cell_data) Then

                        Dim min_cell_data As Double
                        ' The parse results for the bounds are not checked. A bound whose text
                        ' does not parse is left at 0 by TryParse, so with an unparsable max_value
                        ' any positive value, such as 5, fails the range test.
                        Double.TryParse(row.Item("min_value"), min_cell_data)
                        Dim max_cell_data As Double
                        Double.TryParse(row.Item("max_value"), max_cell_data)

                        ' Both ends are inclusive. With min 0 and max 10, a value of 10 passes and
                        ' 10.5 fails.
                        If Not (cell_data >= min_cell_data And cell_data <= max_cell_data) Then
                            MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("The '{0}' field is not within the required boundaries. Please check your XML entries.", row.Item("belmemex_point_name")), Global.belmemex.util.MultiLang.Translate("Missing XML Entry"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    Else
                        MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("The '{0}' field is not a valid number. Please check your XML entries.", row.Item("belmemex_point_name")), Global.belmemex.util.MultiLang.Translate("Type Mismatch"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If

                End If

            Next

            ' Reached only when the loop finished without returning early.
            Return True

        Catch ex As Exception

            Debug.DisplayError(ex, "XML Entry Check Error")
            MessageBox.Show(MultiLang.Translate("An unexpected problem occurred. Please try again."), MultiLang.Translate("Missing XML Entry"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try
    End Function

    ''' <summary>
    ''' Adds one alert element per fault zone row in the "Abstract" table to an alert-list document,
    ''' keyed by the asset's user_asset_id. It then creates or updates that asset's assetHealth
    ''' entry, using a health index taken from the highest severity_rank seen. The document is
    ''' returned in memory and is not written to disk here. Nothing is returned when the template is
    ''' missing or when any step throws.
    ''' </summary>
    Public Function CreateAlertListServerFaultExportXML(fault_zones_dataset As DataSet, repository_path As String, _
                                                    template_parent_path As String, _
                                                    Optional alert_xml_name As String = "getAlertList.xml") As Xml.XmlDocument

        Dim template_file_path As String = Path.Combine(template_parent_path, "getAlertList_template.xml")
        Dim export_file_path As String = Path.Combine(repository_path, alert_xml_name)
        Dim user_asset_id As String = ""

        Dim namespace_url As String = "http://assetweb.com/2002/04/dataprovider"
        Dim new_asset_tag As XmlElement
        Dim new_asset_tag_child_tag As XmlElement
        Dim asset_alert_lst_comment As XmlComment
        Dim alert_node As XmlNode

        'determine current asset_user_id
        'create data for XML.

        Dim health_list_element As XmlElement

        Dim plant_hierarchy_xml As New Xml.XmlDocument

        ' Starts below every rank the data is expected to carry. If there are no fault rows, or
        ' every rank is negative, it stays below 0, and the health index is written as empty text.
        Dim max_severity_rank As Integer = -3

        Try

            ' Only the first AssetInfo row is read, and its user_asset_id keys both the alerts and
            ' the health entry.
            user_asset_id = fault_zones_dataset.Tables("AssetInfo").Rows(0).Item("user_asset_id")

            ' Reusing the existing export file makes repeated calls build up alerts in one
            ' document. That file must already contain alertList and healthList elements, because
            ' they are taken from it by tag name.
            If File.Exists(export_file_path) Then
                ' load existing XML file
                plant_hierarchy_xml.Load(export_file_path)
                alert_node = plant_hierarchy_xml.GetElementsByTagName("alertList")(0)
                health_list_element = plant_hierarchy_xml.GetElementsByTagName("healthList")(0)
            Else
                If Not File.Exists(template_file_path) Then
                    MessageBox.Show(MultiLang.Translate("Missing Template File."), MultiLang.Translate("XML Faultzone Export"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    plant_hierarchy_xml = Nothing
                    Exit Function
                End If
                ' The template must contain an alertList element. A fresh healthList is created in
                ' the namespace and added as that element's last child.
                plant_hierarchy_xml.Load(template_file_path)
                alert_node = plant_hierarchy_xml.GetElementsByTagName("alertList")(0)
                health_list_element = plant_hierarchy_xml.CreateElement("healthList", namespace_url)
                alert_node.AppendChild(health_list_element)

            End If

            'Load faults into xml file

            For Each fault_rows As DataRow In fault_zones_dataset.Tables("Abstract").Rows

                Dim last_test_report_date As String = ""
                Dim last_test_report_key As String = ""
                Dim iso_date_format As String = "yyyy-MM-ddTHH:mm:ss"
                Dim iso_key_format As String = "MMddyyyyHHmmss"

                ' Picks this fault zone's detail rows by FaultZone_ID, so that the latest test can
                ' be found among them.
                Dim details_rows As DataRow() = fault_zones_dataset.Tables("Details").Select("FaultZone_ID='" & fault_rows.Item("FaultZone_ID") & "'")

                If (details_rows.Length > 0) Then

                    ' Nothing for a DateTime is DateTime.MinValue, so the first real test date
                    ' always replaces it.
                    Dim last_test_date As DateTime = Nothing
                    Dim last_test_rep_type_id As String = ""

                    For x = 0 To details_rows.Length - 1
                        ' The running maximum is saved so that a row whose TestDate cannot be
                        ' converted puts both values back and is skipped, instead of stopping the
                        ' whole export.
                        Dim prev_test_date As DateTime = last_test_date
                        Dim prev_test_rep_type_id As String = last_test_rep_type_id
                        Try
                            If Not details_rows(x).Item("TestDate") = "" Then
                                If last_test_date < CDate(details_rows(x).Item("TestDate")) Then
                                    last_test_date = CDate(details_rows(x).Item("TestDate"))

                                    ' The "d2" format pads only integer values, so 7 becomes "07".
                                    ' If TestTypeId arrives as a string the format has no effect,
                                    ' and the length check below pads a single character, turning
                                    ' "7" into "07".
                                    last_test_rep_type_id = String.Format("{0:d2}", details_rows(x).Item("TestTypeId"))
                                    If last_test_rep_type_id.Length = 1 Then
                                        last_test_rep_type_id = "0" & last_test_rep_type_id
                                    End If

                                End If
                            End If
                        Catch ex As Exception
                            last_test_date = prev_test_date
                            last_test_rep_type_id = prev_test_rep_type_id
                        End Try
                    Next

                    ' MinValue here means no detail row had a usable date, so the alert gets an
                    ' empty key and an empty timestamp.
                    If (last_test_date = Date.MinValue Or last_test_date.ToString = "") Then
                        last_test_report_date = ""
                        last_test_report_key = ""
                    Else
                        ' The T in the format is not a format specifier, so it is copied literally
                        ' and gives an ISO-style local timestamp with no offset.
                        last_test_report_date = last_test_date.ToString(iso_date_format)
                        ' The key is the two-character test type followed by 14 digits of month,
                        ' day, four-digit year, hour, minute and second, for example "07" plus
                        ' those 14 digits.
                        last_test_report_key = last_test_rep_type_id & last_test_date.ToString(iso_key_format)
                    End If

                Else
                    last_test_report_date = ""
                    last_test_report_key = ""
                End If

                ' append a new alert node to the XML file
                new_asset_tag = plant_hierarchy_xml.CreateElement("alert", namespace_url)

                ' add the asset_id entry
                new_asset_tag_child_tag = plant_hierarchy_xml.CreateElement("assetKey", namespace_url)
                new_asset_tag_child_tag.InnerText = user_asset_id
                new_asset_tag.AppendChild(new_asset_tag_child_tag)

                ' add the alertKey entry
                new_asset_tag_child_tag = plant_hierarchy_xml.CreateElement("alertKey", namespace_url)
                new_asset_tag_child_tag.InnerText = last_test_report_key
                new_asset_tag.AppendChild(new_asset_tag_child_tag)

                ' add the severity entry
                new_asset_tag_child_tag = plant_hierarchy_xml.CreateElement("severity", namespace_url)
                new_asset_tag_child_tag.InnerText = fault_rows.Item("Condition")
                new_asset_tag.AppendChild(new_asset_tag_child_tag)

                ' add the timestamp entry
                new_asset_tag_child_tag = plant_hierarchy_xml.CreateElement("timestamp", namespace_url)
                new_asset_tag_child_tag.InnerText = last_test_report_date
                new_asset_tag.AppendChild(new_asset_tag_child_tag)

                ' add the description entry
                new_asset_tag_child_tag = plant_hierarchy_xml.CreateElement("description", namespace_url)
                new_asset_tag_child_tag.InnerText = fault_rows.Item("FaultZone")
                new_asset_tag.AppendChild(new_asset_tag_child_tag)

                ' add the help entry
                new_asset_tag_child_tag = plant_hierarchy_xml.CreateElement("help", namespace_url)
                new_asset_tag_child_tag.InnerText = ""
                new_asset_tag.AppendChild(new_asset_tag_child_tag)

                ' Prepending puts the newest alert first in alertList, ahead of existing alerts
                ' and the healthList. Since the rows are processed in order, the last Abstract row
                ' ends up at the top.
                alert_node.PrependChild(new_asset_tag)

                ' CInt throws on a non-numeric severity_rank, and the outer Catch then discards
                ' the whole document.
                If (CInt(fault_rows.Item("severity_rank")) > max_severity_rank) Then
                    max_severity_rank = CInt(fault_rows.Item("severity_rank"))
                End If

            Next

            ' The elements live in a namespace, so XPath can only match them through a prefix
            ' bound to that namespace; unprefixed steps would match only elements with no
            ' namespace.
            Dim xml_namespace_manager As New System.Xml.XmlNamespaceManager(plant_hierarchy_xml.NameTable)
            xml_namespace_manager.AddNamespace("msb", namespace_url)
            ' Expects GetAlertListResponse and GetAlertListResult as the outer elements and finds
            ' any assetHealth whose assetKey equals this asset's key.
            Dim xmlpath As String = "/msb:GetAlertListResponse/msb:GetAlertListResult/msb:alertList/msb:healthList/msb:assetHealth[msb:assetKey=" & toXPathLiteral(user_asset_id) & "]"
            Dim healthindex_node_list As XmlNodeList = plant_hierarchy_xml.SelectNodes(xmlpath, xml_namespace_manager)

            ' When no health entry exists for the asset, a new assetHealth element holding the key
            ' and the health index is placed first in healthList.
            If healthindex_node_list.Count = 0 Then
                new_asset_tag = plant_hierarchy_xml.CreateElement("assetHealth", namespace_url)

                ' add the asset_id entry
                new_asset_tag_child_tag = plant_hierarchy_xml.CreateElement("assetKey", namespace_url)
                new_asset_tag_child_tag.InnerText = user_asset_id
                new_asset_tag.AppendChild(new_asset_tag_child_tag)

                ' add the healthIndex entry
                new_asset_tag_child_tag = plant_hierarchy_xml.CreateElement("healthIndex", namespace_url)

                If max_severity_rank < 0 Then
                    new_asset_tag_child_tag.InnerText = ""
                Else
                    ' The Integer result becomes the element text. For example, a top rank of 3
                    ' gives "70" and rank 0 gives "100".
                    new_asset_tag_child_tag.InnerText = (100 - (10 * max_severity_rank))
                End If
                new_asset_tag.AppendChild(new_asset_tag_child_tag)

                health_list_element.PrependChild(new_asset_tag)
            Else
                ' Only the first matching assetHealth is updated, and only its first healthIndex
                ' child. If that child is missing, Item(0) returns Nothing, the assignment throws,
                ' and the outer Catch returns Nothing.
                Dim healthindex_node As XmlNodeList = healthindex_node_list(0).SelectNodes("msb:healthIndex", xml_namespace_manager)
                If max_severity_rank < 0 Then
                    healthindex_node.Item(0).InnerXml = ""
                Else
                    healthindex_node.Item(0).InnerXml = (100 - (10 * max_severity_rank))
                End If
            End If

            ' The comment is prepended last, so it sits before the alerts added by this call.
            asset_alert_lst_comment = plant_hierarchy_xml.CreateComment("Active alerts for " & "assetKey=" & user_asset_id)

            alert_node.PrependChild(asset_alert_lst_comment)


        Catch ex As Exception

            Debug.DisplayError(ex, "Faultzone Export Transform Error")
            MessageBox.Show(MultiLang.Translate("An unexpected problem occurred. Please try again."), MultiLang.Translate("XML Faultzone Export"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Any failure drops the partly built document, so callers must handle a Nothing
            ' result.
            plant_hierarchy_xml = Nothing

        End Try

        Return plant_hierarchy_xml

    End Function

    ''' <summary>
    ''' Has two modes. In full mode it rebuilds every qualifying site from the template, with
    ''' folders and assets taken from the data layer. Otherwise it loads the existing export or the
    ''' template, finds or creates the site named site_name, and walks or creates the folder chain
    ''' down to the asset. It then adds the asset or refreshes its healthIndex. The partial mode
    ''' needs new_asset_entry_dataset with at least one row. Nothing is returned after any
    ''' exception.
    ''' </summary>
    Public Function getPlantHierarchy(get_full_hierarchy As Boolean, repository_path As String, _
                                                    template_parent_path As String, _
                                                    Optional site_name As String = "", _
                                                    Optional new_asset_entry_dataset As DataSet = Nothing) As XmlDocument

        Dim template_file_path As String = Path.Combine(template_parent_path, "getPlantHierarchy_template.xml")
        Dim export_file_path As String = Path.Combine(repository_path, "getPlantHierarchy.xml")
        Dim namespace_url As String = "http://assetweb.com/2002/04/dataprovider"

        Dim plant_hierarchy_xml As New Xml.XmlDocument

        Try

            'If get_full_hierarchy is set, then the entire target site hierarchy will be transformed into an XMl file.
            'Otherwise only the site, folders and asset that match the new_asset_entry_dataset will
            'be transformed into an XMl file.

            If Not get_full_hierarchy Then

                ' The asset's lc_user_as_tag becomes its key element and is what later lookups
                ' match on.
                Dim asset_key As String = CStr(new_asset_entry_dataset.Tables(0).Rows(0).Item("lc_user_as_tag"))
                Dim collected_asset_uuid As String = new_asset_entry_dataset.Tables(0).Rows(0).Item("asset_UUID").ToString
                ' The XPath grows by one folder step for each parent matched below, so it always
                ' points at the deepest node found so far.
                Dim xmlpath As String = "/msb:GetPlantHierarchyResponse/msb:GetPlantHierarchyResult/msb:plantHierarchyList/msb:plantHierarchy[@plantName=" & toXPathLiteral(site_name) & "]"
                Dim check_for_existing_folder As Boolean = True
                Dim current_xml_entry_node As XmlNode = Nothing

                Dim asset_folder_dataset As DataSet
                Dim folder_count As Integer

                ' Keeping the existing file preserves entries for other sites and assets. A
                ' missing template throws and ends in the outer Catch.
                If System.IO.File.Exists(export_file_path) Then
                    ' load existing XML file
                    ' if the entry is present in the XML file, modify the existing entry
                    ' if the entry is not present in the XML file, create a new node and add it to the xml file
                    plant_hierarchy_xml.Load(export_file_path)
                Else
                    ' load template XML file
                    plant_hierarchy_xml.Load(template_file_path)
                End If

                Dim plant_node As XmlNode = plant_hierarchy_xml.GetElementsByTagName("plantHierarchyList")(0)
                Dim xml_namespace_manager As New System.Xml.XmlNamespaceManager(plant_hierarchy_xml.NameTable)
                xml_namespace_manager.AddNamespace("msb", namespace_url)

                ' Each returned row is treated as one more folder level below the site, with row 0
                ' as the outermost folder.
                asset_folder_dataset = DirectCast(_pdo.getBelmeMexAssetParentsList(new_asset_entry_dataset.Tables(0).Rows(0).Item("asset_org_site"), collected_asset_uuid), DataSet)

                Dim healthindex_node_list As XmlNodeList = plant_hierarchy_xml.SelectNodes(xmlpath, xml_namespace_manager)

                ' A site with no plantHierarchy element yet gets one, named by the plantName
                ' attribute, as the last child of plantHierarchyList.
                If healthindex_node_list.Count = 0 Then

                    Dim new_plant_hierarchy As XmlNode = plant_hierarchy_xml.CreateElement("plantHierarchy", namespace_url)
                    new_plant_hierarchy.InnerText = ""
                    Dim new_plant_hierarchy_attrib As XmlAttribute = plant_hierarchy_xml.CreateAttribute("plantName")
                    new_plant_hierarchy_attrib.InnerText = site_name
                    new_plant_hierarchy.Attributes.Append(new_plant_hierarchy_attrib)
                    plant_node.AppendChild(new_plant_hierarchy)
                    current_xml_entry_node = new_plant_hierarchy

                Else
                    current_xml_entry_node = healthindex_node_list(0)
                End If

                ' Moves down one existing folder per row and stops at the first level that is
                ' missing. folder_count keeps that index for the creation loop below.
                For folder_count = 0 To asset_folder_dataset.Tables(0).Rows.Count - 1

                    check_for_existing_folder = True

                    ' For example, with parents A then B, the path becomes the site step followed
                    ' by /msb:folder[@name='A'], and then also /msb:folder[@name='B'].
                    xmlpath = xmlpath & "/msb:folder[@name=" & toXPathLiteral(asset_folder_dataset.Tables(0).Rows(folder_count).Item("user_tag_ident").ToString) & "]"
                    healthindex_node_list = plant_hierarchy_xml.SelectNodes(xmlpath, xml_namespace_manager)

                    If healthindex_node_list.Count = 0 Then
                        check_for_existing_folder = False
                        Exit For
                    Else
                        current_xml_entry_node = healthindex_node_list(0)
                    End If

                Next

                If check_for_existing_folder = False Then

                    ' Restarts at the first missing level and nests each new folder inside the
                    ' previous one. For example, if A exists but B does not, with parents A, B and
                    ' C, it creates B under A and C under B.
                    For folder_count = folder_count To asset_folder_dataset.Tables(0).Rows.Count - 1
                        Dim new_plant_hierarchy As XmlNode = plant_hierarchy_xml.CreateElement("folder", namespace_url)
                        new_plant_hierarchy.InnerText = ""
                        Dim new_plant_hierarchy_attrib As XmlAttribute = plant_hierarchy_xml.CreateAttribute("name")
                        new_plant_hierarchy_attrib.InnerText = asset_folder_dataset.Tables(0).Rows(folder_count).Item("user_tag_ident")
                        new_plant_hierarchy.Attributes.Append(new_plant_hierarchy_attrib)
                        current_xml_entry_node.AppendChild(new_plant_hierarchy)
                        current_xml_entry_node = new_plant_hierarchy
                    Next

                End If

                ' When folders were just created, the path ends at the first missing folder. That
                ' folder is new and holds no asset, so the lookup finds nothing and the asset is
                ' added under the deepest new folder.
                xmlpath = xmlpath & "/msb:asset[msb:key=" & toXPathLiteral(asset_key) & "]"
                healthindex_node_list = plant_hierarchy_xml.SelectNodes(xmlpath, xml_namespace_manager)

                With new_asset_entry_dataset.Tables(0).Rows(0)
                    If healthindex_node_list.Count = 0 Then
                        addPlantHierarchyAssetXMLEntry(plant_hierarchy_xml, current_xml_entry_node, asset_key, _
                                                       .Item("user_tag_ident"), _
                                                       .Item("belmemex_as_type_name"), _
                                                       .Item("lc_health_level_id"), _
                                                       .Item("company_name"), namespace_url)
                    Else
                        ' An asset that already exists keeps its name, type and manufacturer; only
                        ' its healthIndex changes. For example, level 4 gives 60, while level 11
                        ' gives -10, which is written as empty.
                        Try
                            Dim healthindex_node As XmlNodeList = healthindex_node_list(0).SelectNodes("msb:healthIndex", xml_namespace_manager)
                            Dim current_severity_rank As Integer = (100 - (10 * CInt(.Item("lc_health_level_id"))))
                            If current_severity_rank < 0 Then
                                healthindex_node.Item(0).InnerXml = ""
                            Else
                                healthindex_node.Item(0).InnerXml = current_severity_rank
                            End If
                        Catch ex As Exception
                            ' ignore this error. it indicates that this part of the health index is not present
                        End Try
                    End If

                End With

            Else

                ' Full mode always starts from the template, so anything already in the export
                ' file is replaced by a fresh build.
                plant_hierarchy_xml.Load(template_file_path)

                Dim plant_node As XmlNode = plant_hierarchy_xml.GetElementsByTagName("plantHierarchyList")(0)

                Dim sites_list_ds As DataSet = DirectCast(_pdo.getSitesList, DataSet)
                ' Only sites that pass this filter on site code, site type and status get a
                ' plantHierarchy element.
                Dim site_rows() As DataRow = sites_list_ds.Tables(0).Select("site_code<>'0000000000000000' and site_code<>'000003F0066FD34F' and st_type_code='2' and rstat_type_code<>'2'")
                Dim collected_site_uuid As String

                For Each site_row As DataRow In site_rows

                    collected_site_uuid = site_row.Item("site_code")

                    ' Each site's assets and segment children are fetched once here and then
                    ' filtered in memory at every level of the recursion.
                    Dim safe_asset_list_ds As DataSet = DirectCast(_pdo.getAssetsOnSegmentList(collected_site_uuid), DataSet)
                    Dim safe_site_children_list_ds As DataSet = DirectCast(_pdo.getSegmentChildrenList(collected_site_uuid), DataSet)

                    Dim new_plant_hierarchy As XmlNode = plant_hierarchy_xml.CreateElement("plantHierarchy", namespace_url)
                    new_plant_hierarchy.InnerText = ""
                    Dim new_plant_hierarchy_attrib As XmlAttribute = plant_hierarchy_xml.CreateAttribute("plantName")
                    new_plant_hierarchy_attrib.InnerText = site_row.Item("user_tag_ident")
                    new_plant_hierarchy.Attributes.Append(new_plant_hierarchy_attrib)
                    plant_node.AppendChild(new_plant_hierarchy)

                    ' Top-level folders are the children whose parent_segment_id is '0'. Deeper
                    ' levels are linked through parent_segment_uuid inside buildSubFolderTree.
                    Dim group_folder_rows() As DataRow = safe_site_children_list_ds.Tables(0).Select("parent_segment_id='0'")

                    For Each group_folder_row As DataRow In group_folder_rows

                        Dim group_folder As XmlNode = plant_hierarchy_xml.CreateElement("folder", namespace_url)
                        group_folder.InnerText = ""
                        Dim group_folder_attrib As XmlAttribute = plant_hierarchy_xml.CreateAttribute("name")
                        group_folder_attrib.InnerText = group_folder_row.Item("user_tag_ident")
                        group_folder.Attributes.Append(group_folder_attrib)
                        new_plant_hierarchy.AppendChild(group_folder)

                        buildSubFolderTree(plant_hierarchy_xml, group_folder, group_folder_row.Item("segment_uuid").ToString, safe_site_children_list_ds, safe_asset_list_ds, namespace_url)

                    Next


                Next

            End If

        Catch ex As Exception

            Debug.DisplayError(ex, "Plant Hierarchy Error")
            MessageBox.Show(MultiLang.Translate("An unexpected problem occurred. Please try again."), MultiLang.Translate("Plant Hierarchy Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            plant_hierarchy_xml = Nothing

        End Try

        Return plant_hierarchy_xml

    End Function

    ''' <summary>
    ''' Builds the tree depth-first. Under current_node it first adds the assets on the segment
    ''' root_folder_id, then one folder element for each child segment, recursing into each child.
    ''' The recursion stops at segments with no children. The parent links must form a tree, because
    ''' nothing limits depth or tracks visited segments. Exceptions are thrown on to the caller,
    ''' whose Catch discards the document.
    ''' </summary>
    Private Sub buildSubFolderTree(ByRef plant_hierarchy_xml As XmlDocument, ByRef current_node As XmlNode, _
                                    root_folder_id As String, segment_list_dataset As DataSet, _
                                    asset_on_seg_list_dataset As DataSet, _
                                   Optional n_space As String = "http://assetweb.com/2002/04/dataprovider")

        Try

            Dim asset_list_rows() As DataRow = asset_on_seg_list_dataset.Tables(0).Select("segment_uuid='" & root_folder_id & "'")
            Dim segment_list_rows() As DataRow = segment_list_dataset.Tables(0).Select("parent_segment_uuid='" & root_folder_id & "'")

            Dim the_row As DataRow
            ' Assets with no lc_user_as_tag value are left out, because the key element needs it.
            For Each the_row In asset_list_rows
                'All of these assets should exist in the IDB. No need to check.
                If Not the_row.Item("lc_user_as_tag") Is DBNull.Value Then
                    addPlantHierarchyAssetXMLEntry(plant_hierarchy_xml, current_node, the_row.Item("lc_user_as_tag"), _
                                       the_row.Item("user_tag_ident"), _
                                       the_row.Item("belmemex_as_type_name"), _
                                       the_row.Item("lc_health_level_id"), _
                                       the_row.Item("man_company_name"), n_space)
                End If
            Next

            Dim folder_row As DataRow
            For Each folder_row In segment_list_rows

                Dim new_plant_hierarchy As XmlNode = plant_hierarchy_xml.CreateElement("folder", n_space)
                new_plant_hierarchy.InnerText = ""
                Dim new_plant_hierarchy_attrib As XmlAttribute = plant_hierarchy_xml.CreateAttribute("name")
                new_plant_hierarchy_attrib.InnerText = folder_row.Item("user_tag_ident")
                new_plant_hierarchy.Attributes.Append(new_plant_hierarchy_attrib)
                current_node.AppendChild(new_plant_hierarchy)

                buildSubFolderTree(plant_hierarchy_xml, new_plant_hierarchy, folder_row.Item("segment_uuid").ToString, segment_list_dataset, asset_on_seg_list_dataset, "http://assetweb.com/2002/04/dataprovider")

            Next

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Appends one asset element as the last child of current_node. Its children are key, name,
    ''' type, healthIndex, an empty description, and a property named manufacturer that holds type
    ''' "String" and the company name as its value.
    ''' </summary>
    Public Sub addPlantHierarchyAssetXMLEntry(ByRef plant_hierarchy_xml As XmlDocument, ByRef current_node As XmlNode, _
                                     user_asset_id As String, _
                                     user_tag_ident As String, _
                                     belmemex_asset_type_name As String, _
                                     severity_rank As String, _
                                     manuf_company_name As String, _
                                    Optional n_space As String = "http://assetweb.com/2002/04/dataprovider")

        Dim asset_node As XmlNode = plant_hierarchy_xml.CreateElement("asset", n_space)

        Dim assetchildtag As XmlNode = plant_hierarchy_xml.CreateElement("key", n_space)
        assetchildtag.InnerText = user_asset_id
        asset_node.AppendChild(assetchildtag)

        assetchildtag = plant_hierarchy_xml.CreateElement("name", n_space)
        assetchildtag.InnerText = user_tag_ident
        asset_node.AppendChild(assetchildtag)

        assetchildtag = plant_hierarchy_xml.CreateElement("type", n_space)
        assetchildtag.InnerText = belmemex_asset_type_name
        asset_node.AppendChild(assetchildtag)

        assetchildtag = plant_hierarchy_xml.CreateElement("healthIndex", n_space)
        ' CInt throws on text that is not numeric, including an empty string, and the exception
        ' goes to the caller. For example, "2" gives 80, "10" gives 0, and "11" gives -10, which
        ' is written as empty.
        Dim current_severity_rank As Integer = (100 - (10 * CInt(severity_rank)))
        If current_severity_rank < 0 Then
            assetchildtag.InnerText = ""
        Else
            assetchildtag.InnerText = current_severity_rank
        End If
        asset_node.AppendChild(assetchildtag)

        assetchildtag = plant_hierarchy_xml.CreateElement("description", n_space)
        assetchildtag.InnerText = ""
        asset_node.AppendChild(assetchildtag)

        Dim assetchildtag2 As XmlNode = plant_hierarchy_xml.CreateElement("property", n_space)
        assetchildtag2.InnerText = ""
        asset_node.AppendChild(assetchildtag2)
        ' The name attribute is created without a namespace, so it stays unqualified even though
        ' its element is namespaced.
        Dim attribchildtag As XmlAttribute = plant_hierarchy_xml.CreateAttribute("name")
        attribchildtag.InnerText = "manufacturer"
        assetchildtag2.Attributes.Append(attribchildtag)
        Dim assetchildtagc As XmlNode = plant_hierarchy_xml.CreateElement("type", n_space)
        assetchildtagc.InnerText = "String"
        assetchildtag2.AppendChild(assetchildtagc)
        assetchildtagc = plant_hierarchy_xml.CreateElement("value", n_space)
        assetchildtagc.InnerText = manuf_company_name
        assetchildtag2.AppendChild(assetchildtagc)

        current_node.AppendChild(asset_node)

    End Sub

    ''' <summary>
    ''' XPath 1.0 string literals cannot escape quotes, so the function picks whichever quote the
    ''' value lacks. When the value holds both kinds, it splits on apostrophes and joins the pieces
    ''' with concat, so a'b"c becomes concat('a',"'",'b"c').
    ''' </summary>
    Private Function toXPathLiteral(value As String) As String
        If Not value.Contains("'") Then Return "'" & value & "'"
        If Not value.Contains("""") Then Return """" & value & """"
        Return "concat('" & value.Replace("'", "',""'"",'") & "')"
    End Function

    ''' <summary>
    ''' Returns a new random GUID in the default hyphenated 36-character form.
    ''' </summary>
    Private Function getNewGuidAsString() As String
        Dim newGuid As Guid = New Guid
        newGuid = Guid.NewGuid()
        getNewGuidAsString = newGuid.ToString()
    End Function

    Partial Private Class DisplayHandler

        ''' <summary>
        ''' The progress form that every member of this class reads and updates.
        ''' </summary>
        Private _bar As FormImportExportProgress

        Public Sub New(ByRef frm_import_export_progress As FormImportExportProgress)
            _bar = frm_import_export_progress
        End Sub

        ''' <summary>
        ''' Adds the step only while the result stays strictly below Maximum, so these steps never
        ''' fill the bar. For example, Value 95 with Maximum 100 and a step of 5 stays at 95, but
        ''' the message is still shown.
        ''' </summary>
        Public Sub IncrementProgressBarAndDisplayMessage(progress_bar_increment_value As Integer, _
                                           Optional incoming_message As String = "")

            If (_bar.ProgressBar.Value + progress_bar_increment_value) < _bar.ProgressBar.Maximum Then
                _bar.ProgressBar.Value += progress_bar_increment_value
            End If


            DisplayMessageToLabel(incoming_message)

        End Sub
        ''' <summary>
        ''' Sets the bar to Maximum, shows the message and calls Pause(1000) before hiding the form,
        ''' unless hide_progess_bar is False.
        ''' </summary>
        Public Sub ProgressCompleted(incoming_message As String, Optional hide_progess_bar As Boolean = True)

            _bar.ProgressBar.Value = _bar.ProgressBar.Maximum
            DisplayMessageToLabel(incoming_message)
            Pause(1000)

            If hide_progess_bar = True Then
                _bar.Hide()
            End If
        End Sub

        ''' <summary>
        ''' Passes through the progress form's own paused flag.
        ''' </summary>
        Public ReadOnly Property isProgressPaused As Boolean
            Get
                isProgressPaused = _bar.isProgressPaused
            End Get
        End Property

    End Class

End Class
