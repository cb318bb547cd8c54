' Sends agent seat, enterprise, agent, group-membership, raw data, asset and model records to a
' back end and reads lists and templates from it. Reads go through getList with two parallel
' arrays, where each parameter name in listOrder pairs with the value at the same index in
' stringArray. Writes build a request XML with buildInterfaceReqXML and attach the dataset's XML
' (and sometimes its schema) with buildNode. They then send it through _ISOAP when
' _connectToken.isWebServices is True, otherwise through _PDS, and check the reply with
' checkForWebServicesReturnValues and checkReturnStatus. The methods share _connectToken,
' _licensing, _PDS, _ISOAP and bypassLCPending.
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports belmemex.util
Imports System.Xml
Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable

#Region " Agents "

    ''' <summary>
    ''' Creates or extends a seat for the agent/session pair and returns True when every step
    ''' completes. If no row matches, a new seat row is built from the template and inserted. If
    ''' rows match, only the first row's last-updated and expiry times move forward. Any exception
    ''' is swallowed, with no error shown, and reported as False.
    ''' </summary>
    Public Function RenewSeat(ByVal agent_org_site As String, ByVal agent_uuid As String, ByVal session_id As String, ByVal gmt_timeout As Integer, ByVal logon_mode As Integer) As Boolean
        Dim blnReturnValue As Boolean = False
        Dim dsAgentList As New DataSet
        Dim dtmBELMEMEXGmtNow As Date
        Dim dtmBELMEMEXGmtNowPlusSecondsTimeout As String
        Dim strBELMEMEXNow As String
        Dim strSiteCode As String = "0"
        Try
            Dim sReturn As String = ""
            ' The base time comes from the database server's clock rather than the local machine,
            ' so logon, update and expiry times all share one clock.
            dtmBELMEMEXGmtNow = CDate(getDBServerTimeAsString(False, sReturn))
            ' gmt_timeout is in milliseconds and is divided by 1000 to get seconds, e.g. 90000
            ' gives an expiry 90 seconds after the server time.
            dtmBELMEMEXGmtNowPlusSecondsTimeout = CStr(VB.DateAdd(VB.DateInterval.Second, gmt_timeout / 1000, dtmBELMEMEXGmtNow))
            ' Both the expiry and the current time are stored as text in the standard format
            ' produced by convertTestDateTimeStandardFormat, not as Date values.
            dtmBELMEMEXGmtNowPlusSecondsTimeout = Global.belmemex.util.General.convertTestDateTimeStandardFormat(dtmBELMEMEXGmtNowPlusSecondsTimeout, 0)
            strBELMEMEXNow = Global.belmemex.util.General.convertTestDateTimeStandardFormat(CStr(dtmBELMEMEXGmtNow), 0)
            ' The site code stays "0" unless this is a field tester network, where it is derived
            ' from the enterprise id and the license serial number.
            If isFieldTesterNetwork() Then
                strSiteCode = Global.belmemex.util.General.generateSiteCode(Me.EnterpriseId(), _
                    _licensing.SerialNumber)
            End If
            ' The lookup filters on agent_uuid and session_id together, so the same agent in
            ' another session gets a separate seat row.
            dsAgentList = Me.getAgentInfoList("", agent_uuid, session_id, "", False, "")
            If dsAgentList.Tables("q_belmemex_agent_info_list").Rows.Count = 0 Then
                Dim dsAgentTemplate As New DataSet
                dsAgentTemplate = getAgentInfoTemplate(False, "")
                Dim drAgentNewRow As DataRow
                ' The template supplies an empty table with the right columns, so the new row has
                ' the schema that createAgentInfo expects.
                drAgentNewRow = dsAgentTemplate.Tables("q_belmemex_agent_info_tmp").NewRow
                drAgentNewRow.Item("agent_uuid") = agent_uuid
                drAgentNewRow.Item("instance") = session_id
                drAgentNewRow.Item("site_code") = strSiteCode
                drAgentNewRow.Item("logon_mode") = logon_mode
                drAgentNewRow.Item("gmt_logon") = strBELMEMEXNow
                drAgentNewRow.Item("gmt_seat_expire") = dtmBELMEMEXGmtNowPlusSecondsTimeout
                drAgentNewRow.Item("gmt_last_updated") = strBELMEMEXNow
                drAgentNewRow.Item("rstat_type_code") = 1
                dsAgentTemplate.Tables("q_belmemex_agent_info_tmp").Rows.Add(drAgentNewRow)
                ' createAgentInfo renames this table and dataset and stamps the last-update fields
                ' on row 0, which is the row just added.
                Me.createAgentInfo(dsAgentTemplate, "", Nothing)
            Else
                ' gmt_logon is left untouched on renewal, so the original logon time is kept while
                ' only the update and expiry times change.
                dsAgentList.Tables("q_belmemex_agent_info_list").Rows(0).Item("gmt_last_updated") = strBELMEMEXNow
                dsAgentList.Tables("q_belmemex_agent_info_list").Rows(0).Item("gmt_seat_expire") = dtmBELMEMEXGmtNowPlusSecondsTimeout
                ' The site code computed above is passed on as the site for the edit.
                Me.editAgentInfo(dsAgentList, strSiteCode)
            End If
            blnReturnValue = True
        Catch ex As Exception
            blnReturnValue = False
        End Try
        Return blnReturnValue
    End Function
    ''' <summary>
    ''' Asks the back end for a count only ("count_only" = 1). The number arrives in the row-count
    ''' output sReturn, not in a dataset, and is converted to Integer.
    ''' </summary>
    Public Function getLicensedSeatCount() As Integer
        Dim listOrder As String() = {"sConnectToken", "count_only"}
        Dim stringArray As String() = New String() {_connectToken.GetSqlAuthenticationConnectionString, CStr(1)}
        Dim sReturn As String = ""
        Try
            Call getList("getLicensedSeatCount", listOrder, stringArray, sReturn, Nothing, "")
        Catch ex As Exception
            Call Global.belmemex.util.Debug.DisplayError(ex, "Error pdo 11152")
        End Try
        Return CInt(sReturn)
    End Function
#End Region

    ''' <summary>
    ''' Requests structure only ("structure_only" = 1) with no count, giving an empty dataset for
    ''' callers to fill with new logon agent rows. Returns Nothing if the call failed after the
    ''' error was shown.
    ''' </summary>
    Public Function getBelmeMexLogonAgentTemplate() As DataSet
        Dim dsTemplate As DataSet = Nothing
        Dim sReturn As String = ""
        Dim listOrder As String() = {"sConnectToken", "structure_only", "count_only"}
        Dim stringArray As String() = New String() {_connectToken.GetSqlAuthenticationConnectionString, CStr(1), CStr(0)}
        Try
            dsTemplate = getList("getBelmeMexLogonAgentTemplate", listOrder, stringArray, sReturn, Nothing, "")
        Catch ex As Exception
            Call Global.belmemex.util.Debug.DisplayError(ex, "Error pdo 11219")
        End Try
        Return dsTemplate
    End Function

    ''' <summary>
    ''' Prepares an agent info dataset for insertion: it stamps the last-update site and id on the
    ''' first row of the first table, then renames that table and the dataset, which the caller also
    ''' sees. It passes is_assign_update_info = False, so insertIntoDB does no stamping of its own
    ''' and the site given here becomes its site_code.
    ''' </summary>
    Public Sub createAgentInfo(ByRef incoming_dataset As DataSet, Optional ByVal selected_site As String = "", Optional ByRef return_keys_dataset As DataSet = Nothing)
        incoming_dataset.Tables(0).Rows(0).Item("last_upd_db_site") = _BELMEMEX_SITE
        incoming_dataset.Tables(0).Rows(0).Item("last_upd_db_id") = "1" '1 = svr
        incoming_dataset.Tables(0).TableName = "agent_info"
        incoming_dataset.DataSetName = "insert_agent_info"
        Call insertIntoDB("insert_agent_info", incoming_dataset, return_keys_dataset, "", "", False, 1, selected_site)
    End Sub

    ''' <summary>
    ''' Inserts only the rows added to table_dataset. The interface name comes from the first
    ''' table's name in lower case, e.g. a table "Agent_Info" gives "insert_agent_info". If no rows
    ''' were added, GetChanges returns Nothing, nothing is sent and the result is still True.
    ''' Exceptions give False.
    ''' </summary>
    Public Function createTableData(ByRef table_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
        Dim changes_dataset As DataSet = table_dataset.GetChanges(DataRowState.Added)
        Dim is_success As Boolean = False
        Try
            If Not changes_dataset Is Nothing Then
                changes_dataset.DataSetName = "insert_" & table_dataset.Tables(0).TableName.ToLower
                Call insertIntoDB("insert_" & table_dataset.Tables(0).TableName.ToLower, changes_dataset, Nothing, "", "", False, 1, selected_site)
            End If
            is_success = True
        Catch ex As Exception
            is_success = False
        End Try
        Return is_success
    End Function

    ''' <summary>
    ''' count_only is turned into its text form by convertCountOnly, and the row count returned by
    ''' getList is written back through row_count.
    ''' </summary>
    Public Function getBelmeMexEnterpriseInfo(ByVal enterprise_id As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim dsTemp As DataSet = Nothing
        Dim listOrder As String() = {"sConnectToken", "enterprise_id", "count_only"}
        Dim stringArray As String() = New String() {_connectToken.GetSqlAuthenticationConnectionString, enterprise_id, convertCountOnly(count_only)}
        Try
            dsTemp = getList("getBelmeMexEnterpriseInfo", listOrder, stringArray, row_count, Nothing, "")
        Catch ex As Exception
            Call Global.belmemex.util.Debug.DisplayError(ex, "Error pdo 11239")
        End Try
        Return dsTemp
    End Function

    ''' <summary>
    ''' Sends the edited enterprise dataset through updateDB. Returns True on success, or shows the
    ''' error and returns False.
    ''' </summary>
    Public Function editBelmeMexEnterpriseInfo(ByRef enterprise_dataset As DataSet, ByVal selected_site As String) As Boolean
        Dim tf As Boolean = False
        Try
            Call updateDB("editBelmeMexEnterpriseInfo", enterprise_dataset, True, True, selected_site, True)
            tf = True
        Catch ex As Exception
            Call Global.belmemex.util.Debug.DisplayError(ex, "Error pdo 11259")
        End Try
        Return tf
    End Function

    ''' <summary>
    ''' Common insert path for most create methods here. An invalid dataset returns False without
    ''' sending anything. Otherwise the method builds the request header, optionally marks rows
    ''' pending and stamps update info, serializes the data and sends it. Any send or status error
    ''' is thrown to the caller, and success returns True.
    ''' </summary>
    Public Function insertIntoDB(ByVal interface_name As String, ByVal dataset_to_insert As DataSet, Optional ByRef return_keys_dataset As DataSet = Nothing, Optional ByVal ent_id As String = "", Optional ByVal site_id As String = "", Optional ByVal is_assign_update_info As Boolean = True, Optional ByVal r_stat_type_code As Integer = 1, Optional ByVal site_code As String = "") As Boolean
        If Not Global.belmemex.util.General.isValidDataset(dataset_to_insert) Then
            Return False
        Else
            Dim reqXML As XmlDocument
            ' With no ent_id the header has three fields and site_id is ignored; with an ent_id
            ' both EntID and SiteID are added.
            If ent_id = "" Then
                Dim stringArray() As String = {"interface", "sConnectToken", "RstatTypeCode"}
                Dim stringValueArray() As String = {interface_name, _connectToken.GetSqlAuthenticationConnectionString, CStr(r_stat_type_code)}
                reqXML = buildInterfaceReqXML("belmemex_interface", interface_name, stringArray, stringValueArray)
            Else
                Dim stringArray() As String = {"interface", "sConnectToken", "EntID", "SiteID", "RstatTypeCode"}
                Dim stringValueArray() As String = {interface_name, _connectToken.GetSqlAuthenticationConnectionString, ent_id, site_id, CStr(r_stat_type_code)}
                reqXML = buildInterfaceReqXML("belmemex_interface", interface_name, stringArray, stringValueArray)
            End If
            ' Rows get lc_ispending = 1 on a local field tester or on a server, unless
            ' bypassLCPending is set.
            If (isFieldTesterLocal() Or isServer()) And Not bypassLCPending Then
                Call Global.belmemex.util.General.setPending(dataset_to_insert, 1, "lc_ispending")
            End If
            ' An explicit site_code takes precedence. Otherwise a local database or server stamps
            ' with the enterprise id and license serial, and any other client stamps zeros with
            ' the empty site_code.
            If is_assign_update_info = True Then
                If site_code <> "" Then
                    dataset_to_insert = ClsUtil.setLastUpdateSiteAndGMT(dataset_to_insert, 0, 0, site_code)
                Else
                    If HasLocalDB() Or isServer() Then
                        dataset_to_insert = ClsUtil.setLastUpdateSiteAndGMT(dataset_to_insert, Me.EnterpriseId, _licensing.SerialNumber, Nothing)
                    Else
                        dataset_to_insert = ClsUtil.setLastUpdateSiteAndGMT(dataset_to_insert, 0, 0, site_code)
                    End If
                End If
            End If
            ' Boolean columns are converted to integers before serialization, so the XML carries
            ' numbers rather than True/False text.
            Call Global.belmemex.util.General.convertBooleanToInt(dataset_to_insert)
            ' AcceptChanges commits all row states and removes rows marked Deleted, so rows
            ' deleted by callers such as createAgent are not serialized.
            dataset_to_insert.AcceptChanges()
            ' The data node is placed under the element named interface_name & "_req", matching
            ' the header built above.
            Call buildNode(reqXML, interface_name & "_req", "data", dataset_to_insert.GetXml)
            Try
                Dim returnString As String
                If _connectToken.isWebServices = True Then
                    returnString = _ISOAP.runSoapInterface("insertIntoDB", reqXML, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
                Else
                    returnString = _PDS.insertIntoDB(reqXML).InnerXml
                End If
                ' The reply passes both checks before any return keys are read from it.
                checkForWebServicesReturnValues(returnString)
                checkReturnStatus(returnString)
                ' Keys are returned only when the caller passes a non-Nothing dataset, and that
                ' reference is replaced with a new dataset built from the reply rather than filled
                ' in.
                If return_keys_dataset IsNot Nothing Then
                    return_keys_dataset = buildReturnDataset(returnString, Nothing)
                End If
            Catch ex As Exception
                ' Failures from sending or checking go to the caller; the wrapper methods below
                ' decide whether to catch them.
                Throw ex
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sends raw asset data as data only, with no schema node. Display times are stripped and the
    ''' Single values in "raw_data" are encoded to base64 first. Returns True or throws.
    ''' </summary>
    Public Function insertRawAsset(ByRef insert_data_dataset As DataSet) As Boolean
        Dim stringArray() As String = {"interface", "sConnectToken"}
        Dim stringValueArray() As String = {"insertRawAsset", _connectToken.GetSqlAuthenticationConnectionString}
        Call Global.belmemex.util.General.stripDisplayTimes(insert_data_dataset)
        Call Global.belmemex.util.General.convertSinglestoBase64(insert_data_dataset, "raw_data")
        Dim reqXML As XmlDocument = buildInterfaceReqXML("belmemex_interface", "insertRawAsset", stringArray, stringValueArray)
        Call buildNode(reqXML, "insertRawAsset_req", "data", insert_data_dataset.GetXml)
        Try
            Dim returnString As String
            If _connectToken.isWebServices = True Then
                returnString = _ISOAP.runSoapInterface("insertRawAsset", reqXML, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                returnString = _PDS.insertRawAsset(reqXML).InnerXml
            End If
            checkForWebServicesReturnValues(returnString)
            checkReturnStatus(returnString)
        Catch ex As Exception
            Throw ex
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Same steps as insertRawAsset, but the dataset's XML schema is also sent, so the receiver
    ''' gets the column types along with the data.
    ''' </summary>
    Public Function insertRawSegment(ByRef insert_data_dataset As DataSet) As Boolean
        Dim stringArray() As String = {"interface", "sConnectToken"}
        Dim stringValueArray() As String = {"insertRawSegment", _connectToken.GetSqlAuthenticationConnectionString}
        Call Global.belmemex.util.General.stripDisplayTimes(insert_data_dataset)
        Call Global.belmemex.util.General.convertSinglestoBase64(insert_data_dataset, "raw_data")
        Dim reqXML As XmlDocument = buildInterfaceReqXML("belmemex_interface", "insertRawSegment", stringArray, stringValueArray)
        Call buildNode(reqXML, "insertRawSegment_req", "data", insert_data_dataset.GetXml)
        Call buildNode(reqXML, "insertRawSegment_req", "schema", insert_data_dataset.GetXmlSchema)
        Try
            Dim returnString As String
            If _connectToken.isWebServices = True Then
                returnString = _ISOAP.runSoapInterface("insertRawSegment", reqXML, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                returnString = _PDS.insertRawSegment(reqXML).InnerXml
            End If
            checkForWebServicesReturnValues(returnString)
            checkReturnStatus(returnString)
        Catch ex As Exception
            Throw ex
        End Try
        Return True
    End Function

    ''' <summary>
    ''' For imported agents, the first row whose agent_uuid is the empty GUID is marked Deleted, so
    ''' insertIntoDB's AcceptChanges drops it before sending. Only one such row is removed. A
    ''' missing q_belmemex_agent_list table or any insert failure is reported as False without
    ''' showing an error.
    ''' </summary>
    Public Function createAgent(ByRef incoming_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal is_imported_agent As Boolean = False, Optional ByVal selected_site As String = "", Optional ByVal r_stat_type_code As Integer = 1) As Boolean
        Dim is_success As Boolean = False
        Try
            If is_imported_agent = True Then
                Dim qryTempAgentList As DataTable = incoming_dataset.Tables("q_belmemex_agent_list")
                ' The filter compares agent_uuid as text against the GUID string of Guid.Empty.
                Dim arrAgent() As DataRow = qryTempAgentList.Select("agent_uuid='" & Guid.Empty.ToString & "'")
                If arrAgent.Length > 0 Then
                    arrAgent(0).Delete()
                End If
            End If
            is_success = Me.insertIntoDB("createAgent", incoming_dataset, return_dataset, "", "", True, r_stat_type_code, selected_site)
        Catch ex As Exception
            is_success = False
        End Try
        Return is_success
    End Function
    ''' <summary>
    ''' is_success starts as False by default, so after an error is shown the method returns False.
    ''' </summary>
    Public Function createBelmeMexLogonAgent(ByRef belmemex_logon_agent_dataset As DataSet, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal selected_site As String = "") As Boolean
        Dim is_success As Boolean
        Try
            is_success = Me.insertIntoDB("createBelmeMexLogonAgent", belmemex_logon_agent_dataset, return_dataset, "", "", True, 1, selected_site)
        Catch ex As Exception
            Call Global.belmemex.util.Debug.DisplayError(ex, "Error pdo 11526")
        End Try
        Return is_success
    End Function

#Region " Agent on Group "

    ''' <summary>
    ''' changes_dataset refers to the caller's dataset, not a copy, so renaming it changes the
    ''' caller's DataSetName too. Errors are shown and give False.
    ''' </summary>
    Public Function createAgentOnGroup(ByRef agent_on_group_dataset As DataSet, Optional ByVal selected_site As String = "") As Boolean
        Dim is_success As Boolean = False
        Dim changes_dataset As DataSet
        changes_dataset = agent_on_group_dataset
        changes_dataset.DataSetName = "createAgentOnGroup"
        Try
            is_success = Me.insertIntoDB("createAgentOnGroup", changes_dataset, Nothing, "", "", True, 1, selected_site)
        Catch ex As Exception
            Call Global.belmemex.util.Debug.DisplayError(ex, "Error pdo 11544")
            Return False
        End Try
        Return is_success
    End Function

    ''' <summary>
    ''' Removal goes through removeFromDB. An exception is shown and reported as False.
    ''' </summary>
    Public Function removeAgentOnGroup(ByRef agent_on_group_dataset As DataSet) As Boolean
        Dim is_success As Boolean = False
        Try
            is_success = Me.removeFromDB("removeAgentOnGroup", agent_on_group_dataset)
        Catch ex As Exception
            Call Global.belmemex.util.Debug.DisplayError(ex, "Error pdo 11561")
            is_success = False
        End Try
        Return is_success
    End Function

#End Region

#Region "MeasLocation"

    ''' <summary>
    ''' Sends an asset with both data and schema, with meas_loc_site carried in the request header.
    ''' Unlike insertIntoDB, it stamps with the enterprise id and serial only when HasLocalDB is
    ''' True, and marks rows pending only on a local field tester, with no bypassLCPending check.
    ''' Results come back through return_dataset, and errors propagate.
    ''' </summary>
    Public Sub createAsset(ByRef asset_dataset As DataSet, ByVal meas_loc_site As String, ByVal site_code As String, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal assign_update_info As Boolean = True)
        Dim stringArray() As String = {"interface", "meas_loc_site", "sConnectToken"}
        Dim stringValueArray() As String = {"createAsset", meas_loc_site, _connectToken.GetSqlAuthenticationConnectionString}
        Call Global.belmemex.util.General.stripDisplayTimes(asset_dataset)

        If assign_update_info = True Then
            If Me.HasLocalDB = True Then
                asset_dataset = ClsUtil.setLastUpdateSiteAndGMT(asset_dataset, Me.EnterpriseId, _licensing.SerialNumber, Nothing)
            Else
                asset_dataset = ClsUtil.setLastUpdateSiteAndGMT(asset_dataset, 0, 0, site_code)
            End If
        End If

        If isFieldTesterLocal() = True Then
            Call Global.belmemex.util.General.setPending(asset_dataset, 1, "lc_ispending")
        End If

        Dim reqXML As XmlDocument = buildInterfaceReqXML("belmemex_interface", "createAsset", stringArray, stringValueArray)
        Call buildNode(reqXML, "createAsset_req", "data", asset_dataset.GetXml)
        Call buildNode(reqXML, "createAsset_req", "schema", asset_dataset.GetXmlSchema)
        Try
            Dim returnString As String
            If _connectToken.isWebServices = True Then
                returnString = _ISOAP.runSoapInterface("createAsset", reqXML, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                returnString = _PDS.createAsset(reqXML).InnerXml
            End If
            checkForWebServicesReturnValues(returnString)
            checkReturnStatus(returnString)
            If return_dataset IsNot Nothing Then
                return_dataset = buildReturnDataset(returnString, Nothing)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Works like createAsset, but the header also names the source model by model_db_site,
    ''' model_db_id and model_id, so the asset is created from that model.
    ''' </summary>
    Public Sub createAssetByModel(ByRef model_dataset As DataSet, ByVal meas_loc_site As String, ByVal model_db_site As String, ByVal model_db_id As String, ByVal model_id As String, ByVal site_code As String, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal assign_update_info As Boolean = True)
        Dim stringArray() As String = {"interface", "sConnectToken", "meas_loc_site", "model_db_site", "model_db_id", "model_id"}
        Dim stringValueArray() As String = {"createAssetByModel", _connectToken.GetSqlAuthenticationConnectionString, meas_loc_site, model_db_site, model_db_id, model_id}
        Call Global.belmemex.util.General.stripDisplayTimes(model_dataset)
        If assign_update_info = True Then
            If Me.HasLocalDB = True Then
                model_dataset = ClsUtil.setLastUpdateSiteAndGMT(model_dataset, Me.EnterpriseId, _licensing.SerialNumber, Nothing)
            Else
                model_dataset = ClsUtil.setLastUpdateSiteAndGMT(model_dataset, 0, 0, site_code)
            End If
        End If
        If isFieldTesterLocal() = True Then
            Call Global.belmemex.util.General.setPending(model_dataset, 1, "lc_ispending")
        End If
        Dim reqXML As XmlDocument = buildInterfaceReqXML("belmemex_interface", "createAssetByModel", stringArray, stringValueArray)
        Call buildNode(reqXML, "createAssetByModel_req", "data", model_dataset.GetXml)
        Call buildNode(reqXML, "createAssetByModel_req", "schema", model_dataset.GetXmlSchema)
        Try
            Dim returnString As String
            If _connectToken.isWebServices = True Then
                returnString = _ISOAP.runSoapInterface("createAssetByModel", reqXML, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                returnString = _PDS.createAssetByModel(reqXML).InnerXml
            End If
            checkForWebServicesReturnValues(returnString)
            checkReturnStatus(returnString)
            If return_dataset IsNot Nothing Then
                return_dataset = buildReturnDataset(returnString, Nothing)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Embeds a second dataset inside the model dataset before sending: the whole XML of
    ''' model_aa_data_value_dataset is stored as one string in the single data_value column of the
    ''' model_aa_data_value table. Stamping, pending marking and sending then follow the same
    ''' pattern as createAsset.
    ''' </summary>
    Public Sub createModel(ByRef model_dataset As DataSet, ByRef model_aa_data_value_dataset As DataSet, ByVal site_code As String, Optional ByRef return_dataset As DataSet = Nothing, Optional ByVal assign_update_info As Boolean = True)
        Dim stringArray() As String = {"interface", "sConnectToken"}
        Dim stringValueArray() As String = {"createModel", _connectToken.GetSqlAuthenticationConnectionString}
        ' The holding table is created only on the first call and reused afterwards, since it
        ' stays in model_dataset.
        If model_dataset.Tables.Contains("model_aa_data_value") = False Then
            Dim table_model_aa_data_value As New DataTable
            table_model_aa_data_value.TableName = "model_aa_data_value"
            Dim column_data_value As New DataColumn
            column_data_value.ColumnName = "data_value"
            table_model_aa_data_value.Columns.Add(column_data_value)
            model_dataset.Tables.Add(table_model_aa_data_value)
            model_dataset.AcceptChanges()
        End If
        ' Clearing first leaves exactly one data_value row per call, even when the method is
        ' called again with the same model dataset.
        model_dataset.Tables("model_aa_data_value").Clear()
        Dim model_aa_row As DataRow = model_dataset.Tables("model_aa_data_value").NewRow
        model_aa_row.Item("data_value") = model_aa_data_value_dataset.GetXml
        model_dataset.Tables("model_aa_data_value").Rows.Add(model_aa_row)
        ' AcceptChanges leaves the new row Unchanged, so the embedded XML is serialized as current
        ' data like the rest of the model.
        model_dataset.AcceptChanges()
        Call Global.belmemex.util.General.stripDisplayTimes(model_dataset)
        If assign_update_info = True Then
            If Me.HasLocalDB = True Then
                model_dataset = ClsUtil.setLastUpdateSiteAndGMT(model_dataset, Me.EnterpriseId, _licensing.SerialNumber, Nothing)
            Else
                model_dataset = ClsUtil.setLastUpdateSiteAndGMT(model_dataset, 0, 0, site_code)
            End If
        End If
        If isFieldTesterLocal() = True Then
            Call Global.belmemex.util.General.setPending(model_dataset, 1, "lc_ispending")
        End If
        Dim reqXML As XmlDocument = buildInterfaceReqXML("belmemex_interface", "createModel", stringArray, stringValueArray)
        Call buildNode(reqXML, "createModel_req", "data", model_dataset.GetXml)
        Call buildNode(reqXML, "createModel_req", "schema", model_dataset.GetXmlSchema)
        Try
            Dim returnString As String
            If _connectToken.isWebServices = True Then
                returnString = _ISOAP.runSoapInterface("createModel", reqXML, "", _connectToken.GetSqlAuthenticationConnectionString).InnerXml
            Else
                returnString = _PDS.createModel(reqXML).InnerXml
            End If
            checkForWebServicesReturnValues(returnString)
            checkReturnStatus(returnString)
            If return_dataset IsNot Nothing Then
                return_dataset = buildReturnDataset(returnString, Nothing)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

End Class
End Namespace
