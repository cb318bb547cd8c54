' Builds and sends requests that delete, edit and list tests, user and agent rows and asset
' schedules, and holds the private helpers that turn parameters and DataSets into request XML and
' turn reply XML back into DataSets, counts or exceptions. The public methods shape a DataSet,
' usually renaming it and its tables to match the interface name, or build a pair of parameter
' name and value arrays. They then hand the result to removeFromDB, updateDB or getList. A request
' is a root element holding a <name>_req element with a header element and a param element, and
' buildDataSetXML can add data and schema elements under it. A reply is read by checking its
' status element first, then reading schema before data into a DataSet. These members share the
' connection token object (connection string, web-services flag, logon token), the AES key, the
' template folder and the main application reference.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports belmemex.util
Imports System.Runtime.CompilerServices

Namespace PDL.belmemex.pdl
''' <summary>
''' Class: PDL Object Model
''' </summary>
Partial Public Class PDL
    Implements ICloneable

#Region "PROPERTIES"
#End Region
    ''' <summary>
    ''' Deletes the user_aa rows whose rstat_type_code is '0' and returns removeFromDB's result. It
    ''' returns False when the input or the filtered copy fails General.isValidDataset. Only the
    ''' first table of the passed DataSet is filtered, and rows with other codes are never sent.
    ''' </summary>
    Public Function removeUserAA(ByRef user_aa_dataset As DataSet) As Boolean
        'note the primary key allowed to be changed in MCEGold. We will delete all user_aa data that has an rstat_type_code of '0' 
        'since the user_aa rows before the edit had a rstat_type_code of 0.  
        'the user_aa row after the edit has an rstat_type_code of '1'. we do not delete the row that has an 
        'rstat_type_code of '1' since it has been updated.
        Dim result As Boolean = False

        If Not General.isValidDataset(user_aa_dataset) Then Return result

        ' Example: rows with codes '0', '0', '1' give a new DataSet named removeUserAA holding the
        ' two '0' rows, which is what the delete request carries.
        Dim user_aa_edits As DataSet = General.copySelectionToNewDataset(user_aa_dataset.Tables(0), "rstat_type_code = '0'", "removeUserAA")

        ' If the filtered copy does not pass the check, for instance because no row has code '0',
        ' nothing is sent and False is returned.
        If Not General.isValidDataset(user_aa_edits) Then Return result

        Try
            result = removeFromDB("removeUserAA", user_aa_edits)

        Catch ex As Exception
            ' A bare Throw passes the exception on with its original stack trace, so callers see
            ' removeFromDB's failure rather than a False result.
            Throw
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Sends the group DataSet unchanged to the removeGroup interface. A thrown error is shown
    ''' through Debug.DisplayError with code 13290, and result then keeps its default of False, so a
    ''' thrown error and an unsuccessful delete both come back as False.
    ''' </summary>
    Public Function removeGroup(group_dataset As DataSet) As Boolean
        Dim result As Boolean
        Try
            result = removeFromDB("removeGroup", group_dataset)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 13290")
            Exit Try
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same pattern as removeGroup for the removeBelmeMexAgentOnGroup interface. A thrown error is
    ''' shown with code 13302 and becomes a False return.
    ''' </summary>
    Public Function removeBelmeMexAgentOnGroup(ByRef agent_on_group_dataset As DataSet) As Boolean
        Dim result As Boolean
        Try
            result = removeFromDB("removeBelmeMexAgentOnGroup", agent_on_group_dataset)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 13302")
            Exit Try
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Sends the DataSet to the removeAgentInfo interface. removeFromDB's result is discarded and
    ''' its exceptions reach the caller.
    ''' </summary>
    Public Sub removeAgentInfo(ByRef incoming_dataset As DataSet)
        removeFromDB("removeAgentInfo", incoming_dataset)
    End Sub

    ''' <summary>
    ''' Sends the DataSet to the removeSpaAlarmReg interface. The result is discarded and exceptions
    ''' propagate to the caller.
    ''' </summary>
    Public Sub removeSpaAlarmReg(ByRef incoming_dataset As DataSet)
        removeFromDB("removeSpaAlarmReg", incoming_dataset)
    End Sub

    ''' <summary>
    ''' Deletes one test event by UUID: it fetches the event through getBelmeMexTestEvent, then
    ''' sends the fetched rows back as the delete request. It returns True when the lookup finds no
    ''' rows, because result starts True and no delete is attempted.
    ''' </summary>
    Public Function removeTest(ByVal test_event_UUID As String) As Boolean
        Dim test_data As DataSet = New DataSet
        Dim result As Boolean = True
        Try
            test_data = getBelmeMexTestEvent(test_event_UUID)
            If test_data.Tables(0).Rows.Count > 0 Then
                ' The DataSet takes the interface name delete_test and its first table is renamed
                ' belmemex_test_event, so the request carries that table name whatever the lookup
                ' called it.
                test_data.DataSetName = "delete_test"
                test_data.Tables(0).TableName = "belmemex_test_event"
                result = removeFromDB("delete_test", test_data)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Deletes a test and its SPA measurement and peak rows for one asset and event time. The
    ''' summary lookup must return tables named q_belmemex_test_event, q_belmemex_meas_event and
    ''' q_belmemex_spa_peak. If one is missing, Tables(name) yields Nothing, the row count check
    ''' throws, and the exception is rethrown.
    ''' </summary>
    Public Function removeTest(ByVal asset_uuid As String, ByVal gmt_event As String) As Boolean
        Dim test_data As DataSet = New DataSet
        Dim delete_test_data As DataSet = New DataSet
        ' result starts True and each delete that runs overwrites it. The return value is
        ' therefore that of the last delete sent, for example the peaks delete when that table has
        ' rows, and it is True when all three tables are empty.
        Dim result As Boolean = True
        Try
            test_data = getBelmeMexTestAndScalarEventSummary(asset_uuid, gmt_event)
            If test_data.Tables("q_belmemex_test_event").Rows.Count > 0 Then
                ' The table is renamed inside test_data first because extractDataTableToNewDataSet
                ' keeps only the table whose name matches. The new name is also the table name
                ' that the delete request carries.
                test_data.Tables("q_belmemex_test_event").TableName = "belmemex_test_event"
                delete_test_data = extractDataTableToNewDataSet(test_data, "belmemex_test_event")
                delete_test_data.DataSetName = "delete_test"
                ' Deletes are sent in a fixed order: the test event first, then measurement
                ' events, then peaks.
                result = removeFromDB("delete_test", delete_test_data)
            End If

            'spa measurements
            If test_data.Tables("q_belmemex_meas_event").Rows.Count > 0 Then
                ' Each block copies the whole summary and trims the copy to one table, so each
                ' request carries just that table. delete_test_data is replaced by a fresh copy
                ' every time.
                test_data.Tables("q_belmemex_meas_event").TableName = "meas_event"
                delete_test_data = extractDataTableToNewDataSet(test_data, "meas_event")
                delete_test_data.DataSetName = "delete_meas_event"
                result = removeFromDB("delete_meas_event", delete_test_data)
            End If

            'spa peaks
            If test_data.Tables("q_belmemex_spa_peak").Rows.Count > 0 Then
                test_data.Tables("q_belmemex_spa_peak").TableName = "belmemex_spa_peak"
                delete_test_data = extractDataTableToNewDataSet(test_data, "belmemex_spa_peak")
                delete_test_data.DataSetName = "delete_spa_peak_by_point"
                result = removeFromDB("delete_spa_peak_by_point", delete_test_data)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns a deep copy of incoming_dataset trimmed to the table named data_table_to_extract. If
    ''' no table has that name, the copy ends up with no tables. The passed DataSet itself is not
    ''' changed.
    ''' </summary>
    Public Function extractDataTableToNewDataSet(ByVal incoming_dataset As DataSet,
                                            ByVal data_table_to_extract As String) As DataSet
        Dim new_data_set As DataSet = New DataSet

        Try
            new_data_set = incoming_dataset.Copy

            ' Walking the indexes downward lets RemoveAt run without shifting tables not yet
            ' visited. Example: with tables A, B, C and B kept, i=2 removes C, i=1 keeps B, and
            ' i=0 removes A, leaving only B.
            For i = new_data_set.Tables.Count - 1 To 0 Step -1
                If new_data_set.Tables(i).TableName <> data_table_to_extract Then
                    new_data_set.Tables.RemoveAt(i)
                End If
            Next
        Catch ex As Exception
            ' Any failure in the copy or a removal returns Nothing instead of a partly trimmed
            ' DataSet. In removeTest, setting DataSetName on that Nothing then throws, and the
            ' exception is rethrown.
            new_data_set = Nothing
        End Try

        Return new_data_set
    End Function

    ''' <summary>
    ''' Marks one test event active: it fetches the event, sets lc_test_status to '1' on its first
    ''' row and sends it to the update_belmemex_test_event interface. It returns True whenever no
    ''' exception occurs, including when the lookup finds no rows, because updateDB's outcome is not
    ''' read.
    ''' </summary>
    Public Function editBelmeMexTestEventAsActive(ByVal test_event_UUID As String) As Boolean
        Dim test_data As DataSet = New DataSet
        Dim result As Boolean = True
        Try
            test_data = getBelmeMexTestEvent(test_event_UUID)
            If test_data.Tables(0).Rows.Count > 0 Then
                test_data.DataSetName = "update_belmemex_test_event"
                test_data.Tables(0).TableName = "belmemex_test_event"
                ' Only row 0 is changed. If the lookup returns several rows, the others keep their
                ' fetched status.
                test_data.Tables(0).Rows(0)("lc_test_status") = "1"
                updateDB("update_belmemex_test_event", test_data)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Deletes one test identified by its key fields without fetching it first. It builds a DataSet
    ''' named delete_test with a single belmemex_test_event row and sends it through removeFromDB.
    ''' </summary>
    Public Function removeTest(ByVal test_type_id As String,
                               ByVal asset_org_site As String,
                               ByVal asset_UUID As String,
                               ByVal belmemex_as_sect_id As String,
                               ByVal gmt_event As String) As Boolean

        Dim test_dataset = New DataSet("delete_test")

        Dim test_datatable = New DataTable("belmemex_test_event")
        ' Columns added by name alone are String typed. This order must match the value order in
        ' Rows.Add below, because values are assigned by position.
        Dim test_data_columns = {"test_type_id", "asset_org_site", "asset_UUID", "belmemex_as_sect_id", "gmt_event"}
        For Each column_name In test_data_columns
            test_datatable.Columns.Add(column_name)
        Next

        ' Rows.Add fills the columns positionally: index 0 goes to test_type_id, index 2 to
        ' asset_UUID, index 3 to belmemex_as_sect_id and index 4 to gmt_event.
        test_datatable.Rows.Add({test_type_id, "", asset_UUID, belmemex_as_sect_id, gmt_event})

        test_dataset.Tables.Add(test_datatable)
        Dim result As Boolean
        Try
            result = removeFromDB("delete_test", test_dataset)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Sends a DataSet built by the caller to the delete_test interface as is. The caller sets its
    ''' DataSet and table names, which the other overloads set to delete_test and
    ''' belmemex_test_event.
    ''' </summary>
    Public Function removeTest(ByRef test_list_dataset As DataSet) As Boolean
        Dim result As Boolean
        Try
            result = removeFromDB("delete_test", test_list_dataset)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Gets the list of Assessment Schedule templates associated with the Site Code based on a filter applied.
    ''' </summary>
    ''' <param name="site_code">(Optional) Site Code to filter the list from</param>
    ''' <param name="gmt_next_scheduled_min">(Optional) Minimum date to filter by, based on the gmt_next_scheduled field from the as_schedule table for asset_UUID values. Must be in yyyyMMdd format</param>
    ''' <param name="gmt_next_scheduled_max">(Optional) Maximum date to filter by, based on the gmt_next_scheduled field from the as_schedule table for asset_UUID values. Must be in yyyyMMdd format</param>
    ''' <param name="count_only">(Optional) Determines if the method will return only the number of rows instead of a DataSet. Value will be set in the row_count argument</param>
    ''' <param name="row_count">(Optional) Reference to get the number of rows from a non-count_only call to the web service sql</param>
    ''' <param name="structure_only"></param>
    ''' <returns>The list of Assessment Schedule Templates</returns>
    Public Function getAsNextSchedBySiteTemplate(Optional ByVal site_code As String = "",
                                            Optional ByVal gmt_next_scheduled_min As String = "",
                                            Optional ByVal gmt_next_scheduled_max As String = "",
                                            Optional ByVal count_only As Boolean = False,
                                            Optional ByRef row_count As String = "",
                                            Optional ByVal structure_only As Boolean = True) As DataSet
        ' The name and value arrays are passed together to getList and line up by position, so any
        ' parameter added to one array must be added at the same index in the other. sConnectToken
        ' carries the current connection string.
        Dim getAsNextSchedBySiteParameterNames = New String() {"sConnectToken", "structure_only", "site_code", "gmt_next_scheduled_min", "gmt_next_scheduled_max", "count_only"}
        ' Booleans are sent as '1' or '0' through convertCountOnly, which also encodes
        ' structure_only. This variant defaults structure_only to True, so it sends '1' unless the
        ' caller passes False.
        Dim getAsNextSchedBySiteParameterValues = New String() {Me._connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(structure_only), site_code, gmt_next_scheduled_min, gmt_next_scheduled_max, convertCountOnly(count_only)}
        Try
            ' row_count is passed on by reference, so whatever getList writes to it reaches the
            ' caller.
            Return getList("getAsNextSchedBySiteTemplate", getAsNextSchedBySiteParameterNames, getAsNextSchedBySiteParameterValues, row_count)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Gets the list of Assessment Schedules associated with the Site Code based on a filter applied.
    ''' </summary>
    ''' <param name="site_code">(Optional) Site Code to filter the list from</param>
    ''' <param name="gmt_next_scheduled_min">(Optional) Minimum date to filter by, based on the gmt_next_scheduled field from the as_schedule table for asset_UUID values. Must be in yyyyMMdd format</param>
    ''' <param name="gmt_next_scheduled_max">(Optional) Maximum date to filter by, based on the gmt_next_scheduled field from the as_schedule table for asset_UUID values. Must be in yyyyMMdd format</param>
    ''' <param name="count_only">(Optional) Determines if the method will return only the number of rows instead of a DataSet. Value will be set in the row_count argument</param>
    ''' <param name="row_count">(Optional) Reference to get the number of rows from a non-count_only call to the web service sql</param>
    ''' <param name="structure_only"></param>
    ''' <returns>The list of Assessment Schedules</returns>
    Public Function getAsNextSchedBySiteList(Optional ByVal site_code As String = "",
                                            Optional ByVal gmt_next_scheduled_min As String = "",
                                            Optional ByVal gmt_next_scheduled_max As String = "",
                                            Optional ByVal count_only As Boolean = False,
                                            Optional ByRef row_count As String = "",
                                            Optional ByVal structure_only As Boolean = False) As DataSet
        ' Takes the same six parameters as getAsNextSchedBySiteTemplate and sends them to the
        ' getAsNextSchedBySiteList interface. Here structure_only defaults to False, so '0' is
        ' sent unless the caller asks otherwise.
        Dim getAsNextSchedBySiteParameterNames = New String() {"sConnectToken", "structure_only", "site_code", "gmt_next_scheduled_min", "gmt_next_scheduled_max", "count_only"}
        Dim getAsNextSchedBySiteParameterValues = New String() {Me._connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(structure_only), site_code, gmt_next_scheduled_min, gmt_next_scheduled_max, convertCountOnly(count_only)}

        Try
            Return getList("getAsNextSchedBySiteList", getAsNextSchedBySiteParameterNames, getAsNextSchedBySiteParameterValues, row_count)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Gets the list of Schedule Groups associated with the Site Code based on a filter applied.
    ''' </summary>
    ''' <param name="site_code">(Optional) Site Code to filter the list from</param>
    ''' <param name="gmt_next_scheduled_min">(Optional) Minimum date to filter by, based on the gmt_next_scheduled field from the sg_schedule table for sg_id values. Must be in yyyyMMdd format</param>
    ''' <param name="gmt_next_scheduled_max">(Optional) Maximum date to filter by, based on the gmt_next_scheduled field from the sg_schedule table for sg_id values. Must be in yyyyMMdd format</param>
    ''' <param name="count_only">(Optional) Determines if the method will return only the number of rows instead of a DataSet. Value will be set in the row_count argument</param>
    ''' <param name="row_count">(Optional) Reference to get the number of rows from a non-count_only call to the web service sql</param>
    ''' <param name="structure_only"></param>
    ''' <returns>The list of Schedule Groups</returns>
    Public Function getSgNextSchedBySiteList(Optional ByVal site_code As String = "",
                                            Optional ByVal gmt_next_scheduled_min As String = "",
                                            Optional ByVal gmt_next_scheduled_max As String = "",
                                            Optional ByVal count_only As Boolean = False,
                                            Optional ByRef row_count As String = "",
                                            Optional ByVal structure_only As Boolean = False) As DataSet
        ' Sends the same six parameters to the getSgNextSchedBySiteList interface, with
        ' structure_only also defaulting to False.
        Dim getSgNextSchedBySiteParameterNames = New String() {"sConnectToken", "structure_only", "site_code", "gmt_next_scheduled_min", "gmt_next_scheduled_max", "count_only"}
        Dim getSgNextSchedBySiteParameterValues = New String() {Me._connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(structure_only), site_code, gmt_next_scheduled_min, gmt_next_scheduled_max, convertCountOnly(count_only)}

        Try
            Return getList("getSgNextSchedBySiteList", getSgNextSchedBySiteParameterNames, getSgNextSchedBySiteParameterValues, row_count)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ' ********************************************************************************************************
    ' Private subs and functions used throughout PDL interface
    ' ********************************************************************************************************
    Private Function buildInterfaceReqXML(ByVal xml_root_name As String, _
                                          ByVal interface_name As String, _
                                          ByRef parameter_names() As String, _
                                          ByRef parameter_values() As String) As XmlDocument

        '<Belmemex><LogOnToken><header session_id="" include_non_active_rows="0" include_all_site0_rows="0" include_row_info_columns="1" include_lc_info_columns="1" /><param xml_buffer="" /></LogOnToken></Belmemex>
        Dim xml_document As New XmlDocument
        ' Starts a document whose root element is named by xml_root_name, which must be a valid
        ' XML element name or LoadXml throws. With root Belmemex and interface getX, the finished
        ' request is <Belmemex><getX_req><header .../><param .../></getX_req></Belmemex>.
        xml_document.LoadXml("<?xml version=" & Chr(34) & "1.0" & Chr(34) & "?><" & xml_root_name & "></" & xml_root_name & ">")

        Dim xml_root As XmlNode = xml_document.DocumentElement

        ' add request node
        Dim request_node As XmlElement = xml_document.CreateElement("", interface_name & "_req", "")
        request_node.InnerText = ""
        xml_root.AppendChild(request_node)

        Dim header_name_array() As String = {"session_id", "include_non_active_rows", "include_all_site0_rows", "include_row_info_columns", "include_lc_info_columns"}
        Dim header_value_array() As String = {"", "", "", "", ""}   'set for later use. these values are set in the connect only one level up the stack

        ' header is appended before param, and both are placed by looking up the tag name
        ' interface_name_req, which is unique in this new document. param gets one attribute per
        ' entry of parameter_names, valued from the same index of parameter_values.
        buildNode(xml_document, interface_name & "_req", "header", header_name_array, header_value_array)

        ' add the param element
        buildNode(xml_document, interface_name & "_req", "param", parameter_names, parameter_values)

        Return xml_document

    End Function

    ''' <summary>
    ''' Adds the DataSet's rows and schema to the request as two child elements, data first and then
    ''' schema, under the element named destination_node_name. GetXml gives the rows without a
    ''' schema, so the schema travels separately. buildReturnDataset reads replies the same way,
    ''' schema before data.
    ''' </summary>
    Private Sub buildDataSetXML(ByRef reference_xml_document As XmlDocument, _
                                ByVal destination_node_name As String, _
                                ByVal incoming_dataset As DataSet)

        buildNode(reference_xml_document, destination_node_name, "data", incoming_dataset.GetXml)
        Dim schema_document As New XmlDocument
        ' The schema text is loaded into its own document so that only the xs:schema element's
        ' markup is embedded. This leaves out the XML declaration that GetXmlSchema puts first,
        ' which InnerXml would reject.
        schema_document.LoadXml(incoming_dataset.GetXmlSchema)
        buildNode(reference_xml_document, destination_node_name, "schema", schema_document.GetElementsByTagName("xs:schema").Item(0).OuterXml)
    End Sub

    ''' <summary>
    ''' Creates an element named incoming_name with one attribute per entry of
    ''' incoming_attributes_array, taking each value from the same index of incoming_values_array.
    ''' The element is then appended under the element named destination_node_name.
    ''' </summary>
    Private Sub buildNode(ByRef reference_xml_document As XmlDocument, _
                          ByVal destination_node_name As String, _
                          ByVal incoming_name As String, _
                          ByVal incoming_attributes_array As Array, _
                          ByVal incoming_values_array As Array)

        Dim incoming_node As XmlNode = reference_xml_document.CreateNode(XmlNodeType.Element, incoming_name, "")

        ' The loop is bounded by the name array. A values array shorter than the name array makes
        ' GetValue throw, and extra values are ignored.
        For i As Integer = 0 To incoming_attributes_array.Length - 1
            Dim new_attribute As String = CStr(incoming_attributes_array.GetValue(i))
            Dim new_value As String = CStr(incoming_values_array.GetValue(i))
            Dim new_node As XmlNode = reference_xml_document.CreateNode(XmlNodeType.Attribute, new_attribute, "")
            new_node.Value = new_value
            incoming_node.Attributes.Append(CType(new_node, XmlAttribute))  'require type conversion
        Next


        Dim x As Integer = 0
        ' AppendChild moves a node that already has a parent, so the single node built above ends
        ' up under the last matching element. Requests from buildInterfaceReqXML have exactly one
        ' element with the _req name, so it is placed once.
        For Each node As XmlNode In reference_xml_document.GetElementsByTagName(destination_node_name)
            Dim new_node As XmlElement = reference_xml_document.GetElementsByTagName(destination_node_name).Item(x)
            new_node.AppendChild(incoming_node)
            x += 1
        Next
    End Sub

    ''' <summary>
    ''' Creates an element named incoming_name whose content is incoming_xml_string parsed as
    ''' markup, and appends it under the element named destination_node_name. buildDataSetXML uses
    ''' it for the data and schema elements.
    ''' </summary>
    Private Sub buildNode(ByRef reference_xml_document As XmlDocument, _
                          ByVal destination_node_name As String, _
                          ByVal incoming_name As String, _
                          Optional ByVal incoming_xml_string As String = "")

        Dim incoming_node As XmlNode = reference_xml_document.CreateNode(XmlNodeType.Element, incoming_name, "")
        ' Setting InnerXml parses the string as XML, so malformed markup throws XmlException here,
        ' before anything is appended.
        incoming_node.InnerXml = incoming_xml_string

        Dim x As Integer = 0
        For Each node As XmlNode In reference_xml_document.GetElementsByTagName(destination_node_name)
            Dim new_node As XmlElement = reference_xml_document.GetElementsByTagName(destination_node_name).Item(x)
            new_node.AppendChild(incoming_node)
            x += 1
        Next
    End Sub

    ''' <summary>
    ''' Throws through throwException when the reply's status reports success 0. The reply must be
    ''' shaped as a root whose first child holds a status element with success, message_code and
    ''' message_text attributes. A different shape raises a runtime exception at the attribute
    ''' lookups instead.
    ''' </summary>
    Private Sub checkReturnStatus(ByVal incoming_xml_string As String)
        Dim return_xml_document As New XmlDocument
        return_xml_document.LoadXml(CType(incoming_xml_string, String))
        Dim status_element As XmlElement = return_xml_document.DocumentElement.FirstChild

        ' A success attribute of '0' raises an exception with message_code as its Source and
        ' message_text as its Message. Any other value lets the method return quietly.
        If status_element("status").Attributes("success").Value = 0 Then throwException(status_element("status").Attributes("message_code").Value, status_element("status").Attributes("message_text").Value)

    End Sub

    ''' <summary>
    ''' Runs only when the token says the connection uses web services, and acts on the first status
    ''' element of the reply. On session expiry or a failed security check it tells the user, flags
    ''' the session timeout on the main application and closes it. On an invalid user it shows the
    ''' server's message. Every exception inside is swallowed, so this method never throws.
    ''' </summary>
    Private Sub checkForWebServicesReturnValues(incoming_xml_string As String)
        Try
            If Me._connectToken.isWebServices Then
                Dim return_xml_document As New XmlDocument
                return_xml_document.LoadXml(CType(incoming_xml_string, String))
                Dim statusList As XmlNodeList = return_xml_document.GetElementsByTagName("status")
                If statusList.Count > 0 Then
                    Try
                        ' Any success value other than '1' counts as a failure. Codes not handled
                        ' below fall through to the token refresh.
                        If statusList.Item(0).Attributes("success").Value <> "1" Then
                            Select Case statusList.Item(0).Attributes("message_code").Value
                                ' Each handled code leaves through Exit Sub, so the token refresh
                                ' below is skipped for it. When _MCEGoldRef is Nothing, only the
                                ' message is shown and the application stays open.
                                Case Is = "-1" ' session expired
                                    MessageBox.Show(MultiLang.Translate("Your session has expired. Please log back in. MCEGold will now close"), MultiLang.Translate("Session Expired"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    If Me._MCEGoldRef IsNot Nothing Then
                                        Me._MCEGoldRef.setPDOSessionTimeOUt = True
                                        Me._MCEGoldRef.CloseMainApp()
                                    End If
                                    Exit Sub
                                Case Is = 0 ' invalid user 
                                    MessageBox.Show(statusList.Item(0).Attributes("message_text").Value, MultiLang.Translate("Invalid User"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                Case Is = "2"
                                    MessageBox.Show(MultiLang.Translate("Your security vaildation has failed. Please log back in. MCEGold will now close"), MultiLang.Translate("Invalid Security"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    If Me._MCEGoldRef IsNot Nothing Then
                                        Me._MCEGoldRef.setPDOSessionTimeOUt = True
                                        Me._MCEGoldRef.CloseMainApp()
                                    End If
                                    Exit Sub
                            End Select
                        End If
                    Catch

                    End Try

                End If

                '   get the new token if it is there
                If Me._connectToken.GetSqlAuthenticationConnectionString = return_xml_document.GetElementsByTagName("param").Item(0).Attributes("sConnectToken").Value Then
                    ' getNewWSTokenFromXMLDoc returns "" when no belmemex_interface element exists
                    ' and "-1" when reading the token fails. Either value is stored as the logon
                    ' token.
                    Dim newTOken As String = Me.getNewWSTokenFromXMLDoc(return_xml_document)
                    Me._connectToken.logOnToken = newTOken
                End If

            End If
        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Reads the markup inside the reply's first data_def element into the passed DataSet, and
    ''' ReadXml adds to whatever the DataSet already holds. A reply without data_def makes Item(0)
    ''' return Nothing, and the InnerXml access then throws.
    ''' </summary>
    Private Sub buildDataDefinition(ByVal incoming_xml_string As String, _
                                    ByRef incoming_dataset As DataSet)
        Dim return_xml_document As New XmlDocument
        return_xml_document.LoadXml(CType(incoming_xml_string, String))
        Dim data_definition_string As String = return_xml_document.GetElementsByTagName("data_def").Item(0).InnerXml
        ' XmlTextReader with XmlNodeType.Document parses the string itself as XML content rather
        ' than treating it as a file path.
        Dim mstream As New XmlTextReader(data_definition_string, XmlNodeType.Document, Nothing)
        incoming_dataset.ReadXml(mstream)
    End Sub

    ''' <summary>
    ''' Turns a reply into a DataSet. It checks the status, optionally copies the status row_count
    ''' into row_count, loads schema and data, and marks all rows unchanged. Any failure, including
    ''' a status of success 0, makes it return Nothing instead of throwing. A reply with no data
    ''' element gives an empty DataSet.
    ''' </summary>
    Private Function buildReturnDataset(ByVal incoming_xml_string As String, Optional ByRef row_count As String = Nothing) As DataSet
        Dim return_dataset As DataSet
        Dim return_xml_document As New XmlDocument

        Try
            checkReturnStatus(incoming_xml_string)

            return_xml_document.LoadXml(CType(incoming_xml_string, String))

            ' The default is Nothing, so row_count is filled only when the caller passes a
            ' variable. A missing row_count attribute leaves the value as passed.
            If row_count IsNot Nothing Then
                Dim row_count_attribute As XmlAttribute = return_xml_document.GetElementsByTagName("status").Item(0).Attributes("row_count")
                If row_count_attribute IsNot Nothing Then
                    ' The Int32 is stored back into the String parameter, so a row_count of 42
                    ' reaches the caller as "42". A non-integer value throws, and the method
                    ' returns Nothing.
                    row_count = XmlConvert.ToInt32(row_count_attribute.Value)
                End If
            End If

            ' build the schema
            return_dataset = New DataSet
            If return_xml_document.GetElementsByTagName("data").Count > 0 Then      'added to check that the data element is present in the xml before getting the inner xml.
                ' The schema is read before the data so that columns get their declared types.
                ' Without a schema element, ReadXml infers the columns from the data, and they
                ' come out as strings.
                If return_xml_document.GetElementsByTagName("schema").Count > 0 Then
                    Dim schema_defniton_string As String = return_xml_document.GetElementsByTagName("schema").Item(0).InnerXml
                    Dim schema_stream As New XmlTextReader(schema_defniton_string, XmlNodeType.Document, Nothing)
                    return_dataset.ReadXmlSchema(schema_stream)
                End If

                ' build the data
                Dim data_definition_string As String = return_xml_document.GetElementsByTagName("data").Item(0).InnerXml
                Dim mstream As New XmlTextReader(data_definition_string, XmlNodeType.Document, Nothing)
                return_dataset.ReadXml(mstream)
            End If
            ' AcceptChanges marks every loaded row Unchanged, so a later
            ' GetChanges(DataRowState.Modified) returns only rows edited after loading.
            return_dataset.AcceptChanges()
        Catch ex As Exception
            return_dataset = Nothing
        End Try

        Return return_dataset
    End Function
    ''' <summary>
    ''' Reads new_token from the first belmemex_interface element and, by default, removes that
    ''' attribute from the passed document, so the caller's XmlDocument is changed.
    ''' </summary>
    Public Function getNewWSTokenFromXMLDoc(ByRef xml_document As XmlDocument, _
                                            Optional ByVal remove_s_connect_token_from_xml As Boolean = True) As String
        Dim new_sConnectToken As String = ""
        Try
            Dim nodelist = xml_document.GetElementsByTagName("belmemex_interface")

            If nodelist.Count > 0 Then
                new_sConnectToken = nodelist.Item(0).Attributes("new_token").Value
                ' The result of decryptWithAES is not assigned. The returned token is
                ' new_sConnectToken as it stands after this call, decrypted with _AESKey and the
                ' token's securityType.
                xmlCompressionAndEncoding.decryptWithAES(new_sConnectToken,
                                                         Me._AESKey,
                                                         Me._connectToken.securityType, "")
                If remove_s_connect_token_from_xml Then
                    ' Removing the attribute changes the document the caller passed in. Passing
                    ' False for the second argument reads the token without altering the document.
                    nodelist.Item(0).Attributes.Remove(nodelist.Item(0).Attributes("new_token"))
                End If
            End If
        Catch ex As Exception
            new_sConnectToken = "-1"
        End Try

        Return new_sConnectToken
    End Function
    ''' <summary>
    ''' Returns the status row_count of a reply as a number. It first runs the web-services check,
    ''' which may close the application or refresh the token, then checkReturnStatus. Unlike in
    ''' buildReturnDataset, an exception thrown by checkReturnStatus on success 0 reaches the
    ''' caller. A missing row_count attribute also throws.
    ''' </summary>
    Private Function buildReturnInteger(ByVal incoming_xml As String) As Integer
        checkForWebServicesReturnValues(incoming_xml)
        checkReturnStatus(incoming_xml)
        Dim xml_document_returned As New XmlDocument
        xml_document_returned.LoadXml(incoming_xml)
        Dim incoming_recount As Integer = XmlConvert.ToInt32(xml_document_returned.GetElementsByTagName("status").Item(0).Attributes("row_count").Value)
        Return incoming_recount
    End Function
    ''' <summary>
    ''' Raises a plain Exception whose Message is error_description and whose Source holds
    ''' error_code, so callers read the server's message code from ex.Source.
    ''' </summary>
    Private Sub throwException(ByVal error_code As String,
                               ByVal error_description As String)
        Dim new_exception As New Exception(error_description)
        new_exception.Source = error_code
        Throw new_exception
    End Sub

    ''' <summary>
    ''' Encodes a flag as "1" or "0" for request parameters. It is used for both count_only and
    ''' structure_only.
    ''' </summary>
    Private Function convertCountOnly(ByVal count_only As Boolean) As String
        If count_only Then
            Return "1"
        Else
            Return "0"
        End If
    End Function
    ''' <summary>
    ''' Loads the file named interface_name plus ".XML" from the _pdoLocation folder into the passed
    ''' DataSet; interface getX reads getX.XML. A missing or malformed file throws to the caller,
    ''' and the Using block closes the reader either way.
    ''' </summary>
    Private Sub loadTemplateFromXML(ByVal interface_name As String,
                                    ByRef incoming_dataset As DataSet)
        Using xmlStreamReader As New XmlTextReader(Path.Combine(Me._pdoLocation, interface_name & ".XML"))
            incoming_dataset.ReadXml(xmlStreamReader)
        End Using
    End Sub

    '*****************************************************************************************************
    '*****************************************************************************************************
    '****************************************** Schedules **********************************************
    '*****************************************************************************************************
    '*****************************************************************************************************
    Public Function editAsScheduleConfig(ByRef schedule_config_dataset As DataSet, _
                                         ByVal selected_site As String) As Boolean
        ' Sends only the modified rows of the schedule configuration to update_as_schedule_config
        ' for selected_site. It returns True when updateDB does not throw. Added or deleted rows
        ' are not sent, because GetChanges asks only for Modified rows.
        Dim result As Boolean = False
        Dim changed_data As DataSet = schedule_config_dataset.GetChanges(DataRowState.Modified)

        Try
            ' GetChanges returns Nothing when no row is modified. With no edits, setting
            ' DataSetName therefore throws, and the method returns False without calling updateDB.
            changed_data.DataSetName = "update_as_schedule_config"
            updateDB("update_as_schedule_config", changed_data, True, True, selected_site)
            result = True
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    Public Function editAsOnAsScheduleConfig(ByRef as_on_as_chedule_config_dataset As DataSet, _
                                          ByVal selected_site As String) As Boolean
        ' Follows the same pattern for update_as_on_as_schedule_config: only modified rows are
        ' sent, True comes back when updateDB completes, and False comes back on any exception,
        ' including having no modified rows.
        Dim result As Boolean = False
        Dim changed_data As DataSet = as_on_as_chedule_config_dataset.GetChanges(DataRowState.Modified)

        Try
            changed_data.DataSetName = "update_as_on_as_schedule_config"
            updateDB("update_as_on_as_schedule_config", changed_data, True, True, selected_site)
            result = True
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    Public Function editAsScheduleConfigItems(ByRef schedule_config_items_dataset As DataSet, _
                                              ByVal selected_site As String) As Boolean
        Dim result As Boolean = False
        ' Modified rows of as_schedule_config_items have their schedule_detail column passed
        ' through asciiEncodeDataColumn before sending. When the changed copy fails the validity
        ' check, encoding is skipped and the steps below decide the result.
        Dim changed_data As DataSet = schedule_config_items_dataset.GetChanges(DataRowState.Modified)
        Try
            If General.isValidDataset(changed_data) Then
                asciiEncodeDataColumn(changed_data, "schedule_detail", "as_schedule_config_items")
            End If
            changed_data.DataSetName = "update_as_schedule_config_items"

            updateDB("update_as_schedule_config_items", changed_data, True, True, selected_site)
            result = True
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    Public Function editAsScheduleConfigItemsOnAsSchedConfig(ByRef as_schedule_config_items_on_as_sched_config As DataSet, _
                                              ByVal selected_site As String) As Boolean
        ' Sends modified rows without encoding and without the two flags and site that the other
        ' schedule config edits pass to updateDB. It returns False on any exception, including
        ' having no modified rows.
        Dim result As Boolean = False
        Dim changed_data As DataSet = as_schedule_config_items_on_as_sched_config.GetChanges(DataRowState.Modified)
        Try
            changed_data.DataSetName = "update_as_schedule_config_items_on_as_sched_config"

            updateDB("editAsScheduleConfigItemsOnAsSchedConfig", changed_data)
            result = True
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    Public Function editAsSchedule(ByRef asset_schedule_dataset As DataSet) As Boolean
        Dim result As Boolean = False
        ' Sends modified as_schedule rows after encoding their schedule_detail column, with no
        ' site passed to updateDB. It returns False when no row is modified or when updateDB
        ' throws.
        Dim changed_data As DataSet = asset_schedule_dataset.GetChanges(DataRowState.Modified)

        Try
            If General.isValidDataset(changed_data) Then
                asciiEncodeDataColumn(changed_data, "schedule_detail", "as_schedule")
            End If

            changed_data.DataSetName = "update_as_schedule"
            updateDB("update_as_schedule", changed_data)
            result = True
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Requests schedule configurations for an asset through getList. data_definition_dataset is
    ''' handed on by reference together with row_count.
    ''' </summary>
    Public Function getAsScheduleConfigByAssetList(Optional ByVal asset_org_site As String = "", _
                                                   Optional ByVal asset_UUID As String = "", _
                                                   Optional ByVal is_template As String = "", _
                                                   Optional ByVal count_only As Boolean = False, _
                                                   Optional ByRef row_count As String = "", _
                                                   Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        ' The five names and five values line up by position, and count_only is sent as "1" or
        ' "0".
        Dim getAsScheduleConfigByAssetListParameterNames = New String() {"sConnectToken", "asset_org_site", "asset_UUID", "is_template", "count_only"}
        Dim getAsScheduleConfigByAssetListParameterValues = New String() {Me._connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID, is_template, convertCountOnly(count_only)}

        Try
            Return getList("getAsScheduleConfigByAssetList", getAsScheduleConfigByAssetListParameterNames, getAsScheduleConfigByAssetListParameterValues, row_count, data_definition_dataset)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Requests schedule audit rows through getList, filtered by site, asset, creation time range
    ''' and audit fields. Both row_count and data_definition_dataset are handed on by reference.
    ''' </summary>
    Public Function getLastAsScheduleAuditList(Optional ByVal site_code As String = "", _
                                               Optional ByVal asset_org_site As String = "", _
                                               Optional ByRef asset_UUID As String = "", _
                                               Optional ByVal min_gmt_created As String = "", _
                                               Optional ByVal max_gmt_created As String = "", _
                                               Optional ByVal as_sched_audit_db_site As String = "", _
                                               Optional ByVal as_sched_audit_db_id As String = "", _
                                               Optional ByVal as_sched_audit_type_code As String = "", _
                                               Optional ByVal count_only As Boolean = False, _
                                               Optional ByRef row_count As String = "", _
                                               Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
        ' The nine names below pair by position with the nine values that follow, with the
        ' connection string first.
        Dim getLastAsScheduleAuditListParameterNames = New String() {"sConnectToken", "site_code", "asset_org_site", "asset_UUID", _
                                                                     "min_gmt_created", "max_gmt_created", "as_sched_audit_db_site", _
                                                                     "as_sched_audit_db_id", "as_sched_audit_type_code"}
        Dim getLastAsScheduleAuditListParameterValues = New String() {Me._connectToken.GetSqlAuthenticationConnectionString, site_code, "", asset_UUID, _
                                                                      min_gmt_created, max_gmt_created, as_sched_audit_db_site, _
                                                                      as_sched_audit_db_id, as_sched_audit_type_code}

        Try
            Return getList("getLastAsScheduleAuditList", getLastAsScheduleAuditListParameterNames, getLastAsScheduleAuditListParameterValues, row_count, data_definition_dataset)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
End Namespace
