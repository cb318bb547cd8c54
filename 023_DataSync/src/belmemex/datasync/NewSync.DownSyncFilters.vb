Imports System.Data.Common
Imports System.Runtime.InteropServices
Imports MbxLib.TimeIt
Imports belmemex.user.verifier
Imports belmemex.util

Imports belmemex.util.TimeIt

Namespace belmemex.datasync
    Partial Public Class NewSync



        'special down sync function
        Protected Sub createDownSyncFilters(Optional ByRef form_datasync_progress As FormDataSyncProgress = Nothing)

            Dim ds As DataSet

            Dim sitefilterUpdated As Boolean = False
            Dim processedSiteList As New List(Of String)


            Try

                Do
                    sitefilterUpdated = False
                    _siteFilterStr = ""
                    _segmentFilter = ""
                    _agentFilter = ""
                    processedSiteList = New List(Of String)
                    For iIndex As Integer = 0 To _downSyncSiteList.Count - 1

                        If _formSyncprogress.isCancelled Then
                            Exit Sub
                        End If

                        Dim siteNum As String = _downSyncSiteList(iIndex)


                        If Not processedSiteList.Contains(siteNum) Then
                            processedSiteList.Add(siteNum)

                            appendToStringWithComma(_siteFilterStr, "'" & siteNum & "'")

                        End If

                        Application.DoEvents()

                    Next

                    'get segments from segment_on_site table using the site list

                    ds = New DataSet()

                    _segmentFilter = ""

                    ds = _networkPDO.getSegmentOnSiteViaSiteList(_siteFilterStr, "1")
                    For iIndex2 As Integer = 0 To ds.Tables(0).Rows.Count - 1

                        If _formSyncprogress.isCancelled Then
                            Exit Sub
                        End If

                        appendToStringWithComma(_segmentFilter, "'" & ds.Tables(0).Rows(iIndex2)("segment_uuid").ToString & "'")

                        Application.DoEvents()

                    Next


                    _agentFilter = ""

                    For iIndex As Integer = 0 To _agentFilterList.Count - 1

                        appendToStringWithComma(_agentFilter, _agentfilterList(iIndex))

                        Application.DoEvents()

                    Next


                    ds = New DataSet()


                    If form_datasync_progress IsNot Nothing Then
                        form_datasync_progress.LabelTask.Text = MultiLang.Translate("Gathering Agent Data...")
                        Application.DoEvents()
                    End If

                    'get agents from agent_on_site table
                    ds = _networkPDO.getTableDataList("agent_on_site", , "where site_code in (" & _siteFilterStr & ")")
                    For iIndex As Integer = 0 To ds.Tables(0).Rows.Count - 1

                        If _formSyncprogress.isCancelled Then
                            Exit Sub
                        End If

                        If Not _downSyncSiteList.Contains(ds.Tables(0).Rows(iIndex)("org_agent_site").ToString.Trim) Then
                            _downSyncSiteList.Add(ds.Tables(0).Rows(iIndex)("org_agent_site").ToString.Trim)
                            sitefilterUpdated = True
                        End If

                        If Not _downSyncSiteList.Contains(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim) Then
                            _downSyncSiteList.Add(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim)
                            sitefilterUpdated = True
                        End If

                        Dim agentUuid As String = ds.Tables(0).Rows(iIndex)("agent_uuid").ToString.Trim

                        If Not _agentFilterList.Contains(agentUuid) Then

                            _agentFilterList.Add(agentUuid)
                            appendToStringWithComma(_agentFilter, agentUuid)

                        End If

                        Application.DoEvents()

                    Next

                    ''need to then add the system agent code
                    If Not _agentFilterList.Contains(System.Guid.Empty.ToString) Then
                        Me.appendToStringWithComma(_agentFilter, System.Guid.Empty.ToString)
                    End If



                    'get sites from aa_user_global
                    ds = _networkPDO.getTableDataList("aa_user_global", , "where by_agent_site in (" & _siteFilterStr & ")")
                    For iIndex As Integer = 0 To ds.Tables(0).Rows.Count - 1

                        If _formSyncprogress.isCancelled Then
                            Exit Sub
                        End If

                        If Not _downSyncSiteList.Contains(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim) Then
                            _downSyncSiteList.Add(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim)
                            sitefilterUpdated = True
                        End If

                        Application.DoEvents()

                    Next

                    ''now get agent groups
                    ds = New DataSet()

                    'rebuild agent group filter
                    _agentGrpFilter = ""

                    ds = _networkPDO.getTableDataList("agent_on_group", , "where agent_uuid in (" & _agentFilter & ")")
                    For iIndex As Integer = 0 To ds.Tables(0).Rows.Count - 1

                        If _formSyncprogress.isCancelled Then
                            Exit Sub
                        End If

                        If Not _downSyncSiteList.Contains(ds.Tables(0).Rows(iIndex)("org_agent_site").ToString.Trim) Then
                            _downSyncSiteList.Add(ds.Tables(0).Rows(iIndex)("org_agent_site").ToString.Trim)
                            sitefilterUpdated = True
                        End If

                        If Not _downSyncSiteList.Contains(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim) Then
                            _downSyncSiteList.Add(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim)
                            sitefilterUpdated = True
                        End If

                        If Not _agentGroupFilterList.Contains(ds.Tables(0).Rows(iIndex)("agent_group_id").ToString.Trim) Then

                            _agentGroupFilterList.Add(ds.Tables(0).Rows(iIndex)("agent_group_id").ToString.Trim)

                        End If

                        Application.DoEvents()

                    Next

                    'collect agent groups for all ids coming in from both here and the start of the sync
                    _networkAgentGroupDS = New DataSet()
                    _agentGrpFilter = buildAgentGroupFilterStringFromList()
                    _networkAgentGroupDS = _networkPDO.getAgentGroupListByList(_agentGrpFilter)


                    For iIndex As Integer = 0 To _networkAgentGroupDS.Tables(0).Rows.Count - 1

                        If _formSyncprogress.isCancelled Then
                            Exit Sub
                        End If

                        If Not _downSyncSiteList.Contains(_networkAgentGroupDS.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim) Then
                            _downSyncSiteList.Add(_networkAgentGroupDS.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim)
                            sitefilterUpdated = True
                        End If

                        Application.DoEvents()

                    Next


                    ds = New DataSet()

                    ''get agent groups on sites
                    ds = _networkPDO.getTableDataList("agent_group_on_site", , "where agent_group_id in (" & _agentGrpFilter & ")")
                    For iIndex As Integer = 0 To ds.Tables(0).Rows.Count - 1

                        If _formSyncprogress.isCancelled Then
                            Exit Sub
                        End If

                        If Not _downSyncSiteList.Contains(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim) Then
                            _downSyncSiteList.Add(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim)
                            sitefilterUpdated = True
                        End If

                        If Not _downSyncSiteList.Contains(ds.Tables(0).Rows(iIndex)("site_code").ToString.Trim) Then
                            _downSyncSiteList.Add(ds.Tables(0).Rows(iIndex)("site_code").ToString.Trim)
                            sitefilterUpdated = True
                        End If

                        Application.DoEvents()

                    Next

                    ds = New DataSet()

                    'get sites from agent
                    ds = _networkPDO.getTableDataList("agent", , "where agent_uuid in (" & _agentFilter & ")")
                    For iIndex As Integer = 0 To ds.Tables(0).Rows.Count - 1

                        If _formSyncprogress.isCancelled Then
                            Exit Sub
                        End If

                        If Not _downSyncSiteList.Contains(ds.Tables(0).Rows(iIndex)("org_agent_site").ToString.Trim) Then
                            _downSyncSiteList.Add(ds.Tables(0).Rows(iIndex)("org_agent_site").ToString.Trim)
                            sitefilterUpdated = True
                        End If

                        If Not _downSyncSiteList.Contains(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim) Then
                            _downSyncSiteList.Add(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim)
                            sitefilterUpdated = True
                        End If

                        Application.DoEvents()

                    Next


                    ds = New DataSet()

                    _segmentFilter = ""

                    'build segmentFilter and sitefilter together 
                    ds = _networkPDO.getTableDataList("segment_on_site", , "where site_code in (" & _siteFilterStr & ")")
                    For iIndex As Integer = 0 To ds.Tables(0).Rows.Count - 1

                        If _formSyncprogress.isCancelled Then
                            Exit Sub
                        End If

                        If Not _downSyncSiteList.Contains(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim) Then
                            _downSyncSiteList.Add(ds.Tables(0).Rows(iIndex)("last_upd_db_site").ToString.Trim)
                            sitefilterUpdated = True
                        End If

                        appendToStringWithComma(_segmentFilter, "'" & ds.Tables(0).Rows(iIndex)("segment_uuid").ToString.Trim() & "'")

                        Application.DoEvents()

                    Next

                Loop While sitefilterUpdated

                addLicenseSiteToSiteFilter(processedSiteList, _siteFilterStr)
                createSegmentDownSyncFilterByAssetsList()


            Catch ex As Exception
                Throw
            End Try

        End Sub

        Private Function buildAgentGroupFilterStringFromList() As String

            Dim filterstr As String = ""

            Try

                For x = 0 To _agentGroupFilterList.Count - 1
                    appendToStringWithComma(filterstr, "'" & _agentGroupFilterList(x) & "'")
                Next

            Catch ex As Exception
                filterstr = ""
            End Try

            Return filterstr
        End Function

        Private Function buildAgentGroupDownloadFilter(incoming_agent_filter_list As String) As String

            Dim agent_group_filter_str As String = ""

            Try
                Dim local_ds As New DataSet

                local_ds = _localPDO.getTableDataList("agent_group")

                If local_ds.Tables(0).Rows.Count > 0 Then

                    For x As Integer = 0 To _networkAgentGroupDS.Tables(0).Rows.Count - 1

                        Dim dataNeedsToBeDownloadedFlag As Boolean = False

                        Dim filteredSet() As System.Data.DataRow

                        filteredSet = local_ds.Tables(0).Select("agent_group_id='" & _networkAgentGroupDS.Tables(0).Rows(x)("agent_group_id").ToString & "'")

                        If filteredSet.Length > 0 Then
                            If Not (filteredSet(0)("gmt_last_updated") = _networkAgentGroupDS.Tables(0).Rows(x)("gmt_last_updated").ToString) Then
                                dataNeedsToBeDownloadedFlag = True
                            End If

                        Else
                            dataNeedsToBeDownloadedFlag = True
                        End If

                        If dataNeedsToBeDownloadedFlag Then
                            appendToStringWithComma(agent_group_filter_str, _networkAgentGroupDS.Tables(0).Rows(x)("agent_group_id").ToString)
                        End If

                    Next


                Else
                    agent_group_filter_str = incoming_agent_filter_list
                End If

                agent_group_filter_str = removeLastComma(agent_group_filter_str)

            Catch ex As Exception
                agent_group_filter_str = incoming_agent_filter_list
            End Try


            Return agent_group_filter_str

        End Function

        Protected Sub addLicenseSiteToSiteFilter(site_code_list As List(Of String), ByRef site_code_filter As String)
            Try
                Dim ds As New DataSet
                ds = _networkPDO.getTableDataList("site", , "where site_id='" & _licenseSerialNumber & "'")
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim sitecode As String = ds.Tables(0).Rows(0).Item("site_code")
                    If Not site_code_list.Contains(sitecode) Then
                        appendToStringWithComma(site_code_filter, "'" & sitecode & "'")
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        Protected Sub createSegmentDownSyncFilterByAssetsList()

            Dim ds As DataSet
            Dim siteCodeFilterStr As String = ""
            Dim assetFilterStr As String = ""
            Dim downSyncSegmentSiteList As List(Of String)

            Try

                For iIndex As Integer = 0 To _dataSyncAssetList.Count - 1

                    If _formSyncprogress.isCancelled Then
                        Exit Sub
                    End If

                    Application.DoEvents()

                    appendToStringWithComma(siteCodeFilterStr, _dataSyncAssetList(iIndex).siteCode)
                    appendToStringWithComma(assetFilterStr, _dataSyncAssetList(iIndex).Id)

                    Application.DoEvents()
                Next

                ds = _networkPDO.getBelmeMexAssetParentsByAssetList(siteCodeFilterStr, assetFilterStr)

                downSyncSegmentSiteList = New List(Of String)
                If ds.Tables(0).Rows.Count > 0 Then

                    For iIndex As Integer = 0 To ds.Tables(0).Rows.Count - 1

                        If _formSyncprogress.isCancelled Then
                            Exit Sub
                        End If

                        Application.DoEvents()

                        Try

                            Dim uuidsplit() As String

                            uuidsplit = ds.Tables(0).Rows(iIndex)("segment_uuid_path").ToString.Split("\")

                            For iIndex2 As Integer = 0 To uuidsplit.Length - 1
                                Application.DoEvents()
                                appendToStringWithComma(_segmentFilter, "'" & uuidsplit(iIndex2).ToString.Trim & "' ")

                                Application.DoEvents()
                            Next

                        Catch ex As Exception
                        End Try

                        Application.DoEvents()

                    Next

                    _segmentFilter = removeLastComma(_segmentFilter)

                End If

                If _segmentFilter <> "" Then

                    Dim segment_ds As DataSet

                    segment_ds = _networkPDO.getTableDataList("segment",, "where segment_uuid in (" & _segmentFilter & ")")

                    'gather sites based on segment
                    For Each siterow As DataRow In segment_ds.Tables(0).Rows
                        If _formSyncprogress.isCancelled Then
                            Exit Sub
                        End If

                        If Not _downSyncSiteList.Contains(siterow("last_upd_db_site").ToString.Trim) Then
                            _downSyncSiteList.Add(siterow("last_upd_db_site").ToString.Trim)
                            appendToStringWithComma(_siteFilterStr, "'" & siterow("last_upd_db_site").ToString.Trim & "'")
                        End If
                    Next

                    _siteFilterStr = removeLastComma(_siteFilterStr)

                End If


            Catch ex As Exception
                Throw
            End Try

        End Sub

        Protected Function downSyncUserDataTables(Optional ByRef form_datasync_progress As FormDataSyncProgress = Nothing) As Boolean

            Dim returnBool As Boolean = True
            _currentSyncMode = syncMode.downsync

            Dim iCurrentTask As Integer = 1
            Dim iTaskCount As Integer = 13 'hard coded for speed

            Try

                _agentFilter = removeLastComma(_agentFilter)
                _agentGrpFilter = removeLastComma(_agentGrpFilter)
                _siteFilterStr = removeLastComma(_siteFilterStr)

                If form_datasync_progress IsNot Nothing Then
                    form_datasync_progress.TaskProgressBar.Maximum = iTaskCount
                    form_datasync_progress.TaskProgressBar.Value = 0
                End If


                'get user info
                increaseProgressbarAndCorrespondingText("belmemex_agent", iCurrentTask, iTaskCount, form_datasync_progress)
                iCurrentTask += 1
                transferTableDataWithFilter(_networkPDO, _localPDO, "belmemex_agent", "where agent_uuid in (" & _agentFilter & ")")
                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If

                increaseProgressbarAndCorrespondingText("agent", iCurrentTask, iTaskCount, form_datasync_progress)
                iCurrentTask += 1
                transferTableDataWithFilter(_networkPDO, _localPDO, "agent", "where agent_uuid in (" & _agentFilter & ")")
                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If

                increaseProgressbarAndCorrespondingText("agent_role", iCurrentTask, iTaskCount, form_datasync_progress)
                iCurrentTask += 1
                transferTableDataWithFilter(_networkPDO, _localPDO, "agent_role", "where agent_uuid in (" & _agentFilter & ")")
                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If

                'down sync the agent groups
                Dim agent_group_filter_str As String = ""

                agent_group_filter_str = buildAgentGroupDownloadFilter(_agentGrpFilter)

                increaseProgressbarAndCorrespondingText("agent_group", iCurrentTask, iTaskCount, form_datasync_progress)
                iCurrentTask += 1

                If agent_group_filter_str <> "" Then transferTableDataWithFilter(_networkPDO, _localPDO, "agent_group", "where agent_group_id in (" & agent_group_filter_str & ")")

                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If

                Dim siteFilterStr() As String = _siteFilterStr.Split(",")

                increaseProgressbarAndCorrespondingText("agent_on_site", iCurrentTask, iTaskCount, form_datasync_progress)
                For iIndex As Integer = 0 To siteFilterStr.Length - 1
                    increaseProgressbarAndCorrespondingText("agent_on_site [ " & iIndex + 1 & "/" & siteFilterStr.Length & " ]", iCurrentTask, iTaskCount, form_datasync_progress, False)
                    transferTableDataWithFilter(_networkPDO, _localPDO, "agent_on_site", "where site_code in (" & siteFilterStr(iIndex) & ") and agent_uuid in (" & _agentFilter & ")")
                Next
                iCurrentTask += 1
                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If


                Dim agentGrpFilterStr() As String

                agentGrpFilterStr = _agentGrpFilter.Split(",")

                increaseProgressbarAndCorrespondingText("agent_on_group", iCurrentTask, iTaskCount, form_datasync_progress)
                For iIndex As Integer = 0 To agentGrpFilterStr.Length - 1
                    increaseProgressbarAndCorrespondingText("agent_on_group [ " & iIndex + 1 & "/" & agentGrpFilterStr.Length & " ]", iCurrentTask, iTaskCount, form_datasync_progress, False)
                    transferTableDataWithFilter(_networkPDO, _localPDO, "agent_on_group", "where agent_uuid in (" & _agentFilter & ") and agent_group_id in (" & agentGrpFilterStr(iIndex) & ")")
                Next
                iCurrentTask += 1
                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If

                increaseProgressbarAndCorrespondingText("agent_group_on_site", iCurrentTask, iTaskCount, form_datasync_progress)
                iCurrentTask += 1
                transferTableDataWithFilter(_networkPDO, _localPDO, "agent_group_on_site", "where agent_group_id in (" & _agentGrpFilter & ")")
                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If

                increaseProgressbarAndCorrespondingText("agent_profile", iCurrentTask, iTaskCount, form_datasync_progress)
                iCurrentTask += 1
                transferTableDataWithFilter(_networkPDO, _localPDO, "agent_profile", "where agent_uuid in (" & _agentFilter & ")")
                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If

                increaseProgressbarAndCorrespondingText("aa_user_global", iCurrentTask, iTaskCount, form_datasync_progress)
                iCurrentTask += 1
                transferTableDataWithFilter(_networkPDO, _localPDO, "aa_user_global", "where by_agent_uuid in (" & _agentFilter & ")")
                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If

                increaseProgressbarAndCorrespondingText("user_faultzone_desc", iCurrentTask, iTaskCount, form_datasync_progress)
                iCurrentTask += 1
                transferTableDataWithFilter(_networkPDO, _localPDO, "user_faultzone_desc", "where agent_uuid in (" & _agentFilter & ")")
                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If

                increaseProgressbarAndCorrespondingText("user_faultzone_rec", iCurrentTask, iTaskCount, form_datasync_progress)
                iCurrentTask += 1
                transferTableDataWithFilter(_networkPDO, _localPDO, "user_faultzone_rec", "where agent_uuid in (" & _agentFilter & ")")
                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If

                increaseProgressbarAndCorrespondingText("user_mloc_base_type_desc", iCurrentTask, iTaskCount, form_datasync_progress)
                iCurrentTask += 1
                transferTableDataWithFilter(_networkPDO, _localPDO, "user_mloc_base_type_desc", "where agent_uuid in (" & _agentFilter & ")")
                If _formSyncprogress.isCancelled Then
                    Exit Function
                End If

                If form_datasync_progress IsNot Nothing Then
                    form_datasync_progress.TaskProgressBar.Value = form_datasync_progress.TaskProgressBar.Maximum
                    Application.DoEvents()
                End If

            Catch ex As Exception
                displayError(ex, "Sync error")
                returnBool = False
            Finally
            End Try

            Return returnBool

        End Function


        Protected Function appendTestEventMissingUsers(Optional ByRef form_dataSync_progress As FormDataSyncProgress = Nothing) As Boolean

            Dim returnBool As Boolean = True

            Dim ds As New DataSet

            Try
                'retrieve missing users from down sync procedure
                ds = _localPDO.getMissingTestEventAgents()

                If ds.Tables.Count > 0 Then
                    If ds.Tables(0).Rows.Count > 0 Then
                        For x As Integer = 0 To ds.Tables(0).Rows.Count - 1
                            Dim agentUuid As String = ds.Tables(0).Rows(x)("agent_uuid").ToString.Trim

                            If Not _agentFilterList.Contains(agentUuid) Then _agentfilterList.Add(agentUuid)
                            Me.appendToStringWithComma(_agentFilter, agentUuid)

                        Next
                        downSyncMissingSitesFromTable(ds, "org_agent_site", form_dataSync_progress)

                    End If
                End If

            Catch ex As Exception
                displayError(ex, "appendTestEventMissingUsers error")
                returnBool = False
            Finally

            End Try

            Return returnBool
        End Function

    End Class
End Namespace
