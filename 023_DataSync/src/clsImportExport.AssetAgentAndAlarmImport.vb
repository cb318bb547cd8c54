Imports belmemex.util
Partial Public Class clsImportExport

    Public Sub ImportAsset(ByVal asset_UUID As String,
                           ByRef meas_loc_datatable As DataTable,
                           ByRef progress_bar_container As FormImportExportProgress,
                           ByVal test_loc_ref_dataset As DataSet,
                           Optional ByVal show_messages As Boolean = True,
                           Optional ByRef import_logging As clsLogging = Nothing)

        ' One timestamp for the whole import, so every step's audit info and inserted rows carry
        ' the same event time. Nine zeros are appended after the converted value.
        Dim gmt_event As String = General.convertTestDateTime(Now.ToUniversalTime(), 0) & ".000000000"
        Dim import_belmemex_ds As New DataSet()

        ' The schema is loaded first so ReadXml uses its tables and column types rather than
        ' inferring them.
        import_belmemex_ds.ReadXmlSchema(BuildTempPath("Export_Asset.pdd"))
        import_belmemex_ds.ReadXml(BuildTempPath("Export_Asset.pdx"))

        addSpecialCasePDPRequiredFields(import_belmemex_ds, asset_UUID)
        updateImportAssetDatasetTableWithHealthLevelID(import_belmemex_ds)
        fillImportDatasetWithAssetUUID(import_belmemex_ds, asset_UUID)
        fillImportAssetDatasetWithMeasLocUUID(import_belmemex_ds)

        'duplicate meas_loc data table for agent / asset link
        meas_loc_datatable = New DataTable
        ' The copy is taken after the asset and meas_location UUIDs are filled. ImportAlarmReg
        ' later reads it, so ImportAsset must run first in the same import. Later edits to
        ' import_belmemex_ds do not reach the copy.
        meas_loc_datatable = import_belmemex_ds.Tables("meas_location").Copy()

        SetUpdateAuditInfo(_ui.activeselection.site.site_code, gmt_event, import_belmemex_ds)

        progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Value + 2
        progress_bar_container.lblMessage.Text = MultiLang.Translate("Importing Enterprise Data...")
        ' DoEvents lets the progress window repaint during this synchronous import, but it also
        ' lets other UI events run between steps.
        Application.DoEvents()
        If Not import_logging Is Nothing Then
            import_logging.Add("Importing Enterprise Data...")
        End If
        insertEnterprise(BuildTempPath("Export_Enterprise.pdd"), gmt_event)

        progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Value + 2
        progress_bar_container.lblMessage.Text = MultiLang.Translate("Importing Site Data...")
        Application.DoEvents()
        If Not import_logging Is Nothing Then
            import_logging.Add("Importing Site Data...")
        End If
        insertSite(BuildTempPath("Export_site.pdd"), gmt_event)

        insertEAC(BuildTempPath("Export_eac.pdd"), gmt_event)
        insertEACAgent(BuildTempPath("Export_eac_agent.pdd"), gmt_event)

        progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Value + 2
        progress_bar_container.lblMessage.Text = MultiLang.Translate("Importing Asset Data...")
        Application.DoEvents()

        ' Filtering happens before test locations are consolidated and the asset is inserted, so
        ' removed rows are never imported.
        filterImportDatasetBasedOnSiteVersion(import_belmemex_ds)
        If Not import_logging Is Nothing Then
            import_logging.Add("Consolidating Test Locations...")
        End If

        consolidateOldTestLocItemIDWithNewTestLocItemID(import_belmemex_ds, test_loc_ref_dataset, "ts_test_location", import_logging)

        ' Only the first asset row is examined. dcMotAndGenBaseSpeedCatchUp reads Rows(0)
        ' unconditionally, so it must stay inside this count check.
        If import_belmemex_ds.Tables("asset").Rows.Count > 0 Then
            ' The DBNull check comes first so the string comparison never sees a null. An
            ' lc_manu_id of 39 is stored as 38, and any other value passes unchanged.
            If Not import_belmemex_ds.Tables("asset").Rows(0)("lc_manu_id") Is DBNull.Value Then
                If import_belmemex_ds.Tables("asset").Rows(0)("lc_manu_id") = "39" Then
                    import_belmemex_ds.Tables("asset").Rows(0)("lc_manu_id") = "38"
                End If
            End If

            dcMotAndGenBaseSpeedCatchUp(import_belmemex_ds)
        End If

        If Not import_logging Is Nothing Then
            import_logging.Add("Importing Asset Data...")
        End If
        updateDriveOnAssetTable(import_belmemex_ds)
        insertAsset(import_belmemex_ds)

        progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Value + 2
        progress_bar_container.lblMessage.Text = MultiLang.Translate("Importing Probe...")
        Application.DoEvents()
        If Not import_logging Is Nothing Then
            import_logging.Add("Importing Probe Data...")
        End If
        insertProbe(BuildTempPath("Export_Probe.pdd"), gmt_event)

        ' Messages are read before agents are imported because importAgent takes this dataset.
        ' Messages themselves are inserted only after agents exist.
        Dim import_message_ds As New DataSet()
        import_message_ds.ReadXmlSchema(BuildTempPath("Export_Message.pdd"))
        import_message_ds.ReadXml(BuildTempPath("Export_Message.pdx"))

        progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Value + 4
        progress_bar_container.lblMessage.Text = MultiLang.Translate("Importing Agent Data...")
        Application.DoEvents()

        If Not import_logging Is Nothing Then
            import_logging.Add("Importing Agent Data...")
        End If
        importAgent(BuildTempPath("Export_Agent.pdd"), import_message_ds, gmt_event)

        progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Value + 2
        progress_bar_container.lblMessage.Text = MultiLang.Translate("Importing Message...")
        Application.DoEvents()

        importMesssages(import_message_ds, asset_UUID, gmt_event, import_logging)

        ' Across the method the bar advances by 16 in total.
        progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Value + 2
        Application.DoEvents()

    End Sub

    Private Sub importMesssages(ByVal import_messages_dataset As DataSet, ByVal asset_uuid As String,
                                ByVal gmt_event As String, Optional ByRef import_logging As clsLogging = Nothing)

        ' Message rows get the same site and event time as the asset data.
        SetUpdateAuditInfo(_ui.activeselection.site.site_code, gmt_event, import_messages_dataset)

        Dim import_message_link_dataset As New DataSet
        ' A msg_UUID column marks the newer export. Existing messages are looked up by UUID, and a
        ' newly generated bridge is used only for the older format.
        If import_messages_dataset.Tables("messages").Columns.Contains("msg_UUID") Then
            'this is a new guid message dataset created in the new version of DataSync
            'check to see if any message already exist
            Dim old_msg_uuids As String = ""
            For c = 0 To import_messages_dataset.Tables("messages").Rows.Count - 1
                ' Each UUID is followed by ";", including the last, e.g. "a;b;". An empty messages
                ' table sends "".
                old_msg_uuids &= import_messages_dataset.Tables("messages").Rows(c)("msg_UUID").ToString & ";"
            Next
            import_message_link_dataset = _pdo.getExistingMsgListWithReplacementMsgIds(old_msg_uuids)
        Else
            updateOldMessagesTablesForNewUUID(import_messages_dataset)
            ' The bridge may come back Nothing if building it fails, and it is passed on as is.
            import_message_link_dataset = createAssetRefTableForOldPDPUsingMsgID(import_messages_dataset)
        End If

        If Not import_logging Is Nothing Then
            import_logging.Add("Importing Message Data...")
        End If
        insertMessage(import_messages_dataset, import_message_link_dataset, asset_uuid)

    End Sub

    ''' <summary>
    ''' For as_type_code 509 or 483, the first an_type_code 123 record is carried over to
    ''' an_type_code 5. A missing 5 record is created from it. An existing one is filled only when
    ''' its data_value is DBNull, so a non-null value is never overwritten. Precondition: the asset
    ''' table has at least one row.
    ''' </summary>
    Public Sub dcMotAndGenBaseSpeedCatchUp(ByRef asset_dataset As DataSet)

        If asset_dataset.Tables("asset").Rows(0)("as_type_code") = "509" Or asset_dataset.Tables("asset").Rows(0)("as_type_code") = "483" Then
            'motor / generator find old record with (123) base speed 
            Dim old_motor_base_speed() As DataRow = asset_dataset.Tables("asset_num_data").Select("an_type_code=123")
            If old_motor_base_speed.Length > 0 Then
                'found one. confirm that a new one does not exist
                Dim new_motor_base_speed() As DataRow = asset_dataset.Tables("asset_num_data").Select("an_type_code=5")
                If new_motor_base_speed.Length = 0 Then
                    'not found. add it in
                    Dim add_new_motor_base_speed As DataRow = asset_dataset.Tables("asset_num_data").NewRow()
                    ' Every column is copied from the first 123 record except the fixed site, id
                    ' and type code. uuid is left at its column default.
                    For Each col As DataColumn In asset_dataset.Tables("asset_num_data").Columns
                        Select Case col.ColumnName.ToLower
                            Case "an_db_site"
                                add_new_motor_base_speed(col.ColumnName) = "000003F0066FD34F"
                            Case "an_db_id"
                                add_new_motor_base_speed(col.ColumnName) = "0"
                            Case "an_type_code"
                                add_new_motor_base_speed(col.ColumnName) = "5"
                            Case "uuid"
                                'skip
                            Case Else
                                'take the value of the old base time
                                add_new_motor_base_speed(col.ColumnName) = old_motor_base_speed(0)(col.ColumnName)
                        End Select
                    Next

                    asset_dataset.Tables("asset_num_data").Rows.Add(add_new_motor_base_speed)
                Else
                    'found. update the only if the new one is empty
                    If new_motor_base_speed(0)("data_value") Is DBNull.Value Then
                        new_motor_base_speed(0)("data_value") = old_motor_base_speed(0)("data_value")
                    End If
                End If
            End If
        End If

    End Sub

    Public Sub updateOldMessagesTablesForNewUUID(ByRef message_dataset As DataSet)

        For sc = 0 To message_dataset.Tables.Count - 1
            If message_dataset.Tables(sc).Columns.Contains("msg_id") Then
                'for the old style PDP add the uuid column next to msg_id
                Dim col_name As String = "msg_UUID"
                ' The messages table gets a "UUID" column and every other table with msg_id gets
                ' "msg_UUID". Existing rows hold DBNull in it. Columns.Add throws if the name
                ' already exists, so run this once per dataset.
                Select Case message_dataset.Tables(sc).TableName.ToLower
                    Case "messages"
                        col_name = "UUID"
                End Select
                message_dataset.Tables(sc).Columns.Add(col_name, GetType(System.Guid))

            End If
        Next
        message_dataset.AcceptChanges()

    End Sub

    Public Function createAssetRefTableForOldPDPUsingMsgID(ByVal message_dataset As DataSet) As DataSet
        '////////////////////////////////////////////////////////////////////////
        'INPUT:
        '   message_dataset - the PDP message data from the import PDX.  the return looks like this
        '                     msg_id: messages.msg_id
        '                     new_uu_id: new guid
        '////////////////////////////////////////////////////////////////////////
        createAssetRefTableForOldPDPUsingMsgID = New DataSet()

        Dim assetuuid_msgid_bridge As DataTable = New DataTable()
        Try
            assetuuid_msgid_bridge.Columns.Add("msg_id")
            assetuuid_msgid_bridge.Columns.Add("new_uu_id", GetType(System.Guid))
            assetuuid_msgid_bridge.AcceptChanges()

            ' Each row gets its own Guid.NewGuid(), so a msg_id that appears twice receives two
            ' different UUIDs.
            For c = 0 To message_dataset.Tables("messages").Rows.Count - 1
                Dim nr As DataRow = assetuuid_msgid_bridge.NewRow()
                Dim new_uuid As Guid = Guid.NewGuid()

                nr("msg_id") = message_dataset.Tables("messages").Rows(c)("msg_id")
                nr("new_uu_id") = new_uuid

                assetuuid_msgid_bridge.Rows.Add(nr)
                assetuuid_msgid_bridge.AcceptChanges()
                ' DoEvents per row keeps the window responsive for large message sets.
                Application.DoEvents()
            Next
            createAssetRefTableForOldPDPUsingMsgID.Tables.Add(assetuuid_msgid_bridge)
            createAssetRefTableForOldPDPUsingMsgID.AcceptChanges()
        Catch ex As Exception
            ' Any failure returns Nothing instead of a partial bridge.
            createAssetRefTableForOldPDPUsingMsgID = Nothing
        End Try
    End Function

    Public Sub updateAgentUUIDOnAgentTable(ByRef import_agent_dataset As DataSet)
        '///////////////////////////////////////////////////////////////////
        'this is used to ensure that the BELMEMEX_Agent datatable uses the same
        'AgentUUIDs that are used on the new PDM format for Agent Table
        '///////////////////////////////////////////////////////////////////
        Try
            'get the correct agent table name
            Dim agent_table_name As String = "agent"
            ' "agent" wins when both tables exist. "q_belmemex_belmemex_agent" is used only when
            ' "agent" is absent.
            If import_agent_dataset.Tables.Contains("q_belmemex_belmemex_agent") And Not import_agent_dataset.Tables.Contains("agent") Then
                agent_table_name = "q_belmemex_belmemex_agent"
            End If

            ' Only datasets lacking agent_uuid are changed. One that already has the column is
            ' left exactly as is.
            If Not import_agent_dataset.Tables(agent_table_name).Columns.Contains("agent_uuid") Then
                'the version of the PDM save is using the old non-UUID Agent Table
                'to be consitent with version control need to add an agent_uuid and populate
                'from the GlobalAgentDS
                import_agent_dataset.Tables(agent_table_name).Columns.Add("agent_uuid")
                If import_agent_dataset.Tables.Contains("belmemex_agent") Then
                    If Not import_agent_dataset.Tables("belmemex_agent").Columns.Contains("agent_uuid") Then
                        import_agent_dataset.Tables("belmemex_agent").Columns.Add("agent_uuid")
                    End If
                End If
                For Each ng As DataRow In import_agent_dataset.Tables(agent_table_name).Rows
                    Dim gmtluph() As DataRow
                    'get the agent UUID based on the agent_id
                    Dim agentuuid = getAgentUUIDFromGlobalAgentDataSet(ng("agent_id").ToString)
                    ng("agent_uuid") = agentuuid
                    If import_agent_dataset.Tables.Contains("belmemex_agent") Then
                        gmtluph = import_agent_dataset.Tables("belmemex_agent").Select("agent_id='" & Replace(ng("agent_id").ToString, "'", "''") & "'")
                        ' Only the first matching belmemex_agent row is updated. With no match, a
                        ' row is built from the agent name, copied into every name field.
                        If gmtluph.Length > 0 Then
                            gmtluph(0)("agent_uuid") = agentuuid
                        Else
                            Dim nr As DataRow = import_agent_dataset.Tables("belmemex_agent").NewRow
                            nr = import_agent_dataset.Tables("belmemex_agent").NewRow
                            nr("agent_uuid") = agentuuid
                            nr("first_name") = ng("name").ToString
                            nr("last_name") = ng("name").ToString
                            nr("logon") = ng("name").ToString
                            nr("alias") = ng("name").ToString
                            nr("status") = "1"
                            nr("default_ag_role_db_site") = "107991887"
                            nr("default_ag_role_db_id") = "0"
                            nr("default_ag_role_type_code") = "1"
                            nr("gmt_last_updated") = ng("gmt_last_updated")
                            nr("last_upd_db_site") = ng("last_upd_db_site")
                            nr("last_upd_db_id") = "1"
                            nr("rstat_type_code") = "1"
                            import_agent_dataset.Tables("belmemex_agent").Rows.Add(nr)

                        End If
                    End If

                    ' AcceptChanges leaves the updated and added rows Unchanged, so anything that
                    ' later looks for Added or Modified rows will not see them.
                    import_agent_dataset.AcceptChanges()
                Next

            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Public Sub updateBELMEMEXTestEventWithAgentUUID(ByRef import_test_dataset As DataSet)

        Try
            ' Runs only when belmemex_test_event lacks agent_uuid. A missing table throws, and the
            ' exception is ignored with nothing changed.
            If Not import_test_dataset.Tables("belmemex_test_event").Columns.Contains("agent_uuid") Then
                import_test_dataset.Tables("belmemex_test_event").Columns.Add("agent_uuid")

                For Each nr As DataRow In import_test_dataset.Tables("belmemex_test_event").Rows
                    Dim agentuuid As String = getAgentUUIDFromGlobalAgentDataSet(nr("agent_id").ToString)
                    nr("agent_uuid") = agentuuid
                Next

                import_test_dataset.AcceptChanges()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lookup order: the in-memory cache, then the agent table in the database, then a new Guid.
    ''' Every result is cached by agent_id alone, so repeated calls return the same UUID for the
    ''' life of this instance. The return is "" if an exception occurs.
    ''' </summary>
    Public Function getAgentUUIDFromGlobalAgentDataSet(ByVal agent_id As String) As String
        '/////////////////////////////////////////////////////////////////////////////////////////
        'this key of this function is to maintain a cache of a single agent_id and associated
        'UUID.  Since for agents created outside of the PDMProgram there is not a 1 to 1 link
        'any longer between an agent_id(old) and a uuid(new).  Rather than create hard coded
        'defaults to handle things like administrator this will create archtectual flexibility
        'to support the future if things change. 
        '/////////////////////////////////////////////////////////////////////////////////////////

        getAgentUUIDFromGlobalAgentDataSet = ""
        Try

            initGlobalAgentDS()
            Dim lcdsr() As DataRow = _agentGUIDDS.Tables(0).Select("agent_id='" & Replace(agent_id, "'", "''") & "'")
            If lcdsr.Length > 0 Then
                'found the one to return
                getAgentUUIDFromGlobalAgentDataSet = lcdsr(0)("agent_uuid").ToString

            Else
                '///////////////////////////////////////////////////////////////////////////////////////////////////
                'not found so lets first ask the DB to see if this is a valid ID that somehow is not in the system
                '///////////////////////////////////////////////////////////////////////////////////////////////////
                Dim dbds As New DataSet
                ' Single quotes in agent_id are doubled so the where clause stays a single string
                ' literal.
                dbds = _pdo.getTableDataList("agent", False, "where agent_id ='" & Replace(agent_id, "'", "''") & "'")
                If dbds.Tables(0).Rows.Count > 0 Then
                    getAgentUUIDFromGlobalAgentDataSet = dbds.Tables(0).Rows(0)("agent_uuid").ToString
                Else
                    'not there at all.  means that this is a record that WAS created via BELMEMEX but not the PDM
                    'create a new GUID and store locally
                    getAgentUUIDFromGlobalAgentDataSet = getNewGuidAsString()
                End If
                Dim lcnr As DataRow = _agentGUIDDS.Tables(0).NewRow
                ' org_agent_site is always stored empty, so cache entries are matched by agent_id
                ' only.
                lcnr("org_agent_site") = ""
                lcnr("agent_id") = agent_id
                lcnr("agent_uuid") = getAgentUUIDFromGlobalAgentDataSet

                _agentGUIDDS.Tables(0).Rows.Add(lcnr)
                _agentGUIDDS.AcceptChanges()
            End If

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Null, empty or badly formatted input makes the Guid constructor throw, which returns False.
    ''' </summary>
    Public Function isStringAGuid(ByVal incoming_value As String) As Boolean
        isStringAGuid = False
        Try
            Dim newGuid As System.Guid

            newGuid = Nothing
            newGuid = New System.Guid(incoming_value)
            isStringAGuid = True
        Catch ex As Exception
            isStringAGuid = False
        End Try
    End Function

    Public Sub initGlobalAgentDS()
        ' Creates the cache only once; later calls keep every entry already added. All three
        ' columns are strings.
        If _agentGUIDDS Is Nothing Then
            _agentGUIDDS = New DataSet
            Dim lcdt As New DataTable("agent")
            lcdt.Columns.Add("org_agent_site")
            lcdt.Columns.Add("agent_id")
            lcdt.Columns.Add("agent_uuid")
            _agentGUIDDS.Tables.Add(lcdt)
        End If
    End Sub

    Public Sub consolidateAgentsAndMessageAgentTables(ByRef import_agent_dataset As DataSet,
                                           ByVal message_dataset As DataSet, ByVal gmt_event As String)
        '//////////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE:  consolidate the agents coming in from the new Export Objects for Master Asset PDP
        'and the remaining agents in the message dataset (non eac or message agents) to create a
        'single Agent table.  This single table will be used to create new
        '//////////////////////////////////////////////////////////////////////////////////////////////////

        Try
            '//////////////////////////////////////////////////////////////////////////////////////////////////
            'setup belmemex_agent records if user is using a new Agent table
            'when we merge the old PDP agent infor into the belmemex_agent the fields will match.  what will not
            'match that is needed will be added at that time
            '//////////////////////////////////////////////////////////////////////////////////////////////////
            Dim filter As String = ""
            Dim agentuuid As String
            ' agent_id stays "Administrator" in both formats, so every agent created below gets
            ' that text as name, logon and alias, and ADMINISTRATOR as its agent name.
            Dim agent_id As String = "Administrator" : Dim in_colname As String = "agent_id" '//initial settings in case this is the old agent style

            If message_dataset.Tables("messages").Columns.Contains("agent_uuid") Then
                '//////////////////////////////////////////////////////////////////////////////////////////////////
                'have a new system message (new format PDP) on the new format PDP with a new Agent_Table
                '//////////////////////////////////////////////////////////////////////////////////////////////////

                in_colname = "agent_uuid"
            Else
                '//////////////////////////////////////////////////////////////////////////////////////////////////
                'have the older PDP with an older format PDM on a Save.  Have to put the agent_uuid into the 
                '//////////////////////////////////////////////////////////////////////////////////////////////////
                'must add an agent_uuid column into the message dataset.  Also the value must be the uuid value
                'of record from the Agents exported from the PDM.  these should be on the import_agent_dataset
                message_dataset.Tables("messages").Columns.Add("agent_uuid")
                ' Old-format messages get agent_uuid only where an import agent has the same
                ' agent_id. Messages with no match stay null until the blank-UUID pass at the end.
                For i = 0 To import_agent_dataset.Tables("agent").Rows.Count - 1
                    Dim mra As DataRow() = message_dataset.Tables("messages").Select("agent_id='" &
                                                                                      Replace(import_agent_dataset.Tables("agent").Rows(i)("agent_id").ToString, "'", "''") & "'")
                    For Each mrl In mra
                        mrl("agent_uuid") = import_agent_dataset.Tables("agent").Rows(i)("agent_uuid").ToString
                    Next
                Next

            End If

            '//////////////////////////////////////////////////////////////////////////////////////////////////
            'Get all the messages form agents not in the import agent dataset
            'the Administrator agent will be included.  any agent attached to a manual message
            'or system message should be included
            '//////////////////////////////////////////////////////////////////////////////////////////////////
            For c = 0 To import_agent_dataset.Tables("agent").Rows.Count - 1
                Dim lcstr As String = ""
                With import_agent_dataset.Tables("agent").Rows(c)
                    lcstr = .Item(in_colname).ToString
                End With
                ' Builds one exclusion term per import agent joined by "and". For agents A and B
                ' it gives "not (agent_id='A')  and not (agent_id='B') ". With no agent rows the
                ' filter stays "" and Select returns every message.
                filter = filter & "not (" & in_colname & "='" & Replace(lcstr, "'", "''") & "') "
                If c < import_agent_dataset.Tables("agent").Rows.Count - 1 Then
                    filter = filter & " and "
                End If
            Next

            Dim mra_new As DataRow() = message_dataset.Tables("messages").Select(filter)
            If mra_new.Length > 0 Then
                For i = 0 To mra_new.Length - 1
                    ' A new agent pair is created only when no agent row has the message's key
                    ' value.
                    Dim got_mr As DataRow() = import_agent_dataset.Tables("agent").Select(in_colname &
                                                                                           "='" & Replace(mra_new(i)(in_colname).ToString, "'", "''") & "' ")
                    If got_mr.Length = 0 Then
                        '//create a new agent
                        'create a new UUID key for this agent
                        Dim uuid = getNewGuidAsString()
                        If in_colname = "agent_uuid" AndAlso mra_new(i)(in_colname).ToString <> "" Then
                            uuid = mra_new(i)(in_colname).ToString
                        End If

                        Dim nr As DataRow = import_agent_dataset.Tables("agent").NewRow

                        nr("org_agent_site") = mra_new(i)("org_agent_site")

                        nr("agent_uuid") = uuid
                        If in_colname <> "agent_uuid" Then nr(in_colname) = mra_new(i)(in_colname)
                        If mra_new(i)(in_colname).ToString <> "" Then mra_new(i)("agent_uuid") = uuid
                        nr("agent_db_site") = "0000000000000000"
                        nr("agent_db_id") = "1"
                        ' agent_type_code 3 is what the fallback at the end selects, so a created
                        ' agent can become the UUID given to messages that still have none.
                        nr("agent_type_code") = "3"
                        nr("name") = agent_id.ToUpper
                        nr("gmt_last_updated") = gmt_event
                        nr("last_upd_db_site") = mra_new(i)("org_agent_site")
                        nr("last_upd_db_id") = "1"
                        nr("rstat_type_code") = "1"
                        nr("lc_status") = "1"

                        import_agent_dataset.Tables("agent").Rows.Add(nr)

                        'add it to the BELMEMEX_Users
                        nr = import_agent_dataset.Tables("belmemex_agent").NewRow

                        nr("agent_uuid") = uuid
                        nr("first_name") = agent_id
                        nr("last_name") = agent_id
                        nr("logon") = agent_id
                        nr("wv_id") = agent_id
                        nr("alias") = agent_id
                        nr("status") = "1"
                        nr("default_ag_role_db_site") = "107991887"       'administrator
                        nr("default_ag_role_db_id") = "0"
                        nr("default_ag_role_type_code") = "1"
                        nr("gmt_last_updated") = gmt_event
                        nr("last_upd_db_site") = mra_new(i)("org_agent_site")
                        nr("last_upd_db_id") = "1"
                        nr("rstat_type_code") = "1"

                        import_agent_dataset.Tables("belmemex_agent").Rows.Add(nr)

                        import_agent_dataset.AcceptChanges()

                    ElseIf mra_new(i)("agent_uuid").ToString = "" Then
                        mra_new(i)("agent_uuid") = got_mr(0)("agent_uuid")
                    End If

                Next
            End If

            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
            'update all message records for agents with agent_uuid if they came in without a uuid.  This would happen for any 
            'new PDP that has NOT been saved in the new data format.
            'first since they are having to fake a uuid (and could be going into an older PDM) use the first record uuid and use the
            'administrator agent record if one exists.
            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
            agentuuid = ""
            If import_agent_dataset.Tables(0).Rows.Count > 0 Then agentuuid = import_agent_dataset.Tables(0).Rows(0)("agent_uuid").ToString
            Dim got_admin_agent() As DataRow = import_agent_dataset.Tables(0).Select("agent_type_code=3")
            If got_admin_agent.Length > 0 Then
                agentuuid = got_admin_agent(0)("agent_uuid").ToString
            End If
            Dim got_blank_uuid() = message_dataset.Tables("messages").Select("agent_uuid is null or agent_uuid=''")
            If got_blank_uuid.Length > 0 Then
                For Each br As DataRow In got_blank_uuid
                    br("agent_uuid") = agentuuid
                Next
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Public Sub ImportAlarmReg(ByVal asset_org_site As String,
                              ByVal asset_UUID As String,
                              ByVal gmt_event As String,
                              ByVal meas_loc_datatable As DataTable,
                              ByRef progress_bar_container As FormImportExportProgress,
                              Optional ByRef import_logging As clsLogging = Nothing)

        If Not import_logging Is Nothing Then
            import_logging.Add("Importing Alarm Region...")
        End If

        progress_bar_container.lblMessage.Text = MultiLang.Translate("Importing Alarm Region...")
        Application.DoEvents()

        Dim new_data_format As String = "-1"
        ' new_data_format starts at "-1", and alarm regions are read only when it comes back as 0.
        ' A non-numeric value makes CDbl throw.
        _pdo.getSpaAlarmReg(asset_org_site, asset_UUID,,, True, new_data_format)
        '///////////////////////////////////////////////////////////////////////////////////////////////
        'alarm_regs only in the older formats
        '///////////////////////////////////////////////////////////////////////////////////////////////
        If CDbl(new_data_format) = 0 Then

            Dim import_belmemex_ds As New DataSet()

            import_belmemex_ds.ReadXmlSchema(BuildTempPath("Export_Alarm_Reg.pdd"))
            import_belmemex_ds.ReadXml(BuildTempPath("Export_Alarm_Reg.pdx"))

            SetUpdateAuditInfo(_ui.activeselection.site.site_code, gmt_event, import_belmemex_ds)

            ' Needs the meas_location copy from ImportAsset to map the alarm regions to the new
            ' meas_location UUIDs.
            fillImportDatasetWithMeasLocUUID(import_belmemex_ds, meas_loc_datatable, import_logging)

            If import_belmemex_ds.Tables("spa_alarm_reg").Rows.Count > 0 Then
                If Not import_logging Is Nothing Then
                    import_logging.Add("Creating Alarm Region...")
                End If
                ' The table is renamed before createSpaAlarmReg is called with it.
                import_belmemex_ds.Tables("spa_alarm_reg").TableName = "q_belmemex_spa_alarm_reg"
                _pdo.createSpaAlarmReg(import_belmemex_ds, , , _ui.activeSelection.site.site_code)
            End If

        End If
        ' Progress advances by 2 even when no alarm region is imported.
        progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Value + 2
        Application.DoEvents()

    End Sub


End Class
