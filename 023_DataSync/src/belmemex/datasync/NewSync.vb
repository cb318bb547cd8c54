' Synchronises data between a network server PDO and a local PDO, both held as plain Object
' references and called late-bound, which is why Option Strict is off. Setters and properties
' configure the instance first: the two PDOs, a progress form and a set of preference flags and
' filter lists. The transfer helpers then copy data from a source PDO to a destination PDO. These
' include message rows, message blobs, alarm registrations and whole reference tables compared by
' last update time. downSyncSiteDataTables calls a filtered table transfer for each site-scoped
' table in turn, polling the shared progress form for cancellation between steps.
Option Strict Off
Option Explicit On

Imports belmemex
Imports System.Data.SqlClient

Imports belmemex.util


Namespace belmemex.datasync

    Partial Public Class NewSync

        ' This class implements the download / upload of data to / from a network server.
        ' It compare the data between the two sets of data, and then create SQL statements to modify (create, update, delete ) 
        ' the data in the local belmemex or the network server. 


        Public Const RSTAT_INACTIVE As String = "2"
        Public Const DEL_ASSET_SEGMENT_TYPE As String = "3"
        Public Const NEW_ASSET_SEGMENT_TYPE As String = "4"
        Public Const TEST_TYPE_DEMOD As String = "15"
        Public Const MSG_TYPE_PRETEST As String = "8"
        Public Const MSG_TYPE_SCHEDULE As String = "9"
        Public Const BELMEMEX_SITE As String = "000003F0066FD34F"

        ' BELMEMEX Agent application, and related component must RUN on the same network.
        Private _networkPDO As Object ' Network server PDO
        Private _localPDO As Object ' Local BELMEMEX PDO: to be synched with the Network server PDO
        ''' <summary>
        ''' Progress form polled for isCancelled by downSyncSiteDataTables even when that method is
        ''' handed a different form, so it has to be assigned before a down-sync runs; otherwise the
        ''' poll throws and the down-sync reports False.
        ''' </summary>
        Private _formSyncprogress As FormDataSyncProgress
        ' ======== sync user preference ===========
        ' just down sync the segment of assets that assigned to certain agent
        Private _dataSyncAssetList As System.Collections.Generic.List(Of NodeTagData)

        Private _assemblylocation As String
        Private _xmlErrorFile As String = ""
        Private _referenceDefXMLLocation As String
        ''' <summary>
        ''' Set to downsync at the start of downSyncSiteDataTables and exposed to derived classes
        ''' through the protected Mode property.
        ''' </summary>
        Private _currentSyncMode As syncMode
        Private _networkAssetAndSegmentListDS As DataSet
        Private _localAssetAndSegmentListDS As DataSet
        Private _sitesDS As DataSet

        ' ======== sync user preference ===========
        Private _hiddenSynch As Boolean = False
        Private _refreshLocalAssetOnDownsync As Boolean = False
        Private _getTests As Boolean = False
        Private _getTestEventRawData As Boolean = False
        ''' <summary>
        ''' Defaults to 10; the class changes it through the write-only setMaxNumberTestsPerTest.
        ''' </summary>
        Private _maxTestPerTest As Integer = 10
        ''' <summary>
        ''' Passed as the last argument to createSpaAlarmReg; it stays False unless something in the
        ''' class sets it.
        ''' </summary>
        Private _updateLastGMTUpdated As Boolean = False
        Private _downSyncSchedule As Boolean = False
        Private _clearDeletedAssets As Boolean = False
        Private _isInitialAssetDown As Boolean = False
        Private _syncMessageBlob As Boolean
        Private _downSyncMessage As Boolean = False
        Private _beginMsgGmt As String = ""
        Private _endMsgGmt As String = ""
        Private _agentOrgSite As String
        Private _agentUUID As String
        Private _maxUpsyncTestAttempts As Integer = 2
        '*** support enterprise ***

        Private _downSyncSiteList As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)
        Private _agentFilterList As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)
        Private _agentGroupFilterList As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)

        ' *** add filter support
        Private _siteFilterStr As String = ""
        Private _agentFilter As String = ""
        Private _agentGrpFilter As String = ""
        Private _segmentFilter As String = ""
        ' ********************
        Private _licenseSerialNumber As Integer

        Private _networkAgentGroupDS As DataSet


#Region " Properties and Events "
        '*** support enterprise ***
        Public Property downSyncSiteList() As System.Collections.Generic.List(Of String)
            Get
                Return _downSyncSiteList
            End Get
            Set(ByVal value As System.Collections.Generic.List(Of String))
                _downSyncSiteList = value
            End Set
        End Property

        ''' <summary>
        ''' Its backing field has no initializer, so the getter returns Nothing until a list is
        ''' assigned.
        ''' </summary>
        Public Property dataSyncAssetList() As System.Collections.Generic.List(Of NodeTagData)
            Get
                Return _dataSyncAssetList
            End Get
            Set(ByVal value As System.Collections.Generic.List(Of NodeTagData))
                _dataSyncAssetList = value
            End Set
        End Property

        Public Sub setLicenseSerialNumber(ByVal license_number As Integer)
            _licenseSerialNumber = license_number
        End Sub

        ''' <summary>
        ''' Exposes only the network PDO; the local one cannot be read back.
        ''' </summary>
        Public ReadOnly Property pdo() As Object
            Get
                Return _networkPDO
            End Get
        End Property

        Public Sub setNetworkPDO(ByRef network_pdo As Object)
            _networkPDO = network_pdo
        End Sub
        ''' <summary>
        ''' Besides storing the local PDO, sets setBypassLCPending on it through late binding, so
        ''' the object passed in must have that member or the call fails at run time.
        ''' </summary>
        Public Sub setLocalPDO(ByRef local_pdo As Object)
            _localPDO = local_pdo
            _localPDO.setBypassLCPending = True
        End Sub

        Public Property refreshLocalAssetOnDownsync() As Boolean
            Get
                Return _refreshLocalAssetOnDownsync
            End Get
            Set(ByVal value As Boolean)
                _refreshLocalAssetOnDownsync = value
            End Set
        End Property

        Public Property SyncProgress() As FormDataSyncProgress
            Get
                Return _formSyncprogress
            End Get
            Set(ByVal Value As FormDataSyncProgress)
                _formSyncprogress = Value
            End Set
        End Property

        Public Property isHiddenSynch() As Boolean
            Get
                Return _hiddenSynch
            End Get
            Set(ByVal value As Boolean)
                _hiddenSynch = value
            End Set
        End Property
        Public Property begin_msg_gmt() As String
            Get
                Return _beginMsgGmt
            End Get
            Set(ByVal value As String)
                _beginMsgGmt = value
            End Set
        End Property

        Public Property ReferenceDefinitionFile() As String
            Get
                Return _referenceDefXMLLocation
            End Get
            Set(ByVal Value As String)
                _referenceDefXMLLocation = Value
            End Set
        End Property

        ''' <summary>
        ''' Protected, so only this class and derived classes can read or switch the current sync
        ''' mode.
        ''' </summary>
        Protected Property Mode() As syncMode
            Get
                Return _currentSyncMode
            End Get
            Set(ByVal Value As syncMode)
                _currentSyncMode = Value
            End Set
        End Property

        Public Property assemblyLocation() As String
            Get
                Return Me._assemblylocation
            End Get
            Set(ByVal Value As String)
                Me._assemblylocation = Value
            End Set
        End Property

        ''' <summary>
        ''' Write-only: callers can change the per-test limit but cannot read it back.
        ''' </summary>
        Public WriteOnly Property setMaxNumberTestsPerTest() As Integer
            Set(ByVal Value As Integer)
                _maxTestPerTest = Value
            End Set
        End Property


        Public Property end_msg_gmt() As String
            Get
                Return _endMsgGmt
            End Get
            Set(ByVal value As String)
                _endMsgGmt = value
            End Set
        End Property

        Public Property getTests() As Boolean
            Get
                Return _getTests
            End Get
            Set(ByVal Value As Boolean)
                _getTests = Value
            End Set
        End Property
        Public Property getTestEventRawData() As Boolean
            Get
                Return _getTestEventRawData
            End Get
            Set(ByVal Value As Boolean)
                _getTestEventRawData = Value
            End Set
        End Property
        Public Property clearDeletedAssets() As Boolean
            Get
                Return _clearDeletedAssets
            End Get
            Set(ByVal Value As Boolean)
                _clearDeletedAssets = Value
            End Set
        End Property

        Public Property downSyncMessage() As Boolean
            Get
                Return _downSyncMessage
            End Get
            Set(ByVal value As Boolean)
                _downSyncMessage = value
            End Set
        End Property
        Public Property syncMessageBlob() As Boolean
            Get
                Return _syncMessageBlob
            End Get
            Set(ByVal Value As Boolean)
                _syncMessageBlob = Value
            End Set
        End Property
        Public Property downSyncSchedule() As Boolean
            Get
                Return _downSyncSchedule
            End Get
            Set(ByVal Value As Boolean)
                _downSyncSchedule = Value
            End Set
        End Property
        Public Property AgentOrgSite() As String
            Get
                Return _agentOrgSite
            End Get
            Set(ByVal Value As String)
                _agentOrgSite = Value
            End Set
        End Property
        Public Property AgentID() As String
            Get
                Return _agentUUID
            End Get
            Set(ByVal Value As String)
                _agentUUID = Value
            End Set
        End Property
#End Region
        ' transfer the blob data  of a message between two pdmas
        '      changes: this copy the internal blob object of a given message_uuid from one BELMEMEX to another BELMEMEX
        Private Sub transferMessageBlob(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByVal msg_blob_id As String)
            Dim dsData As New DataSet
            Try
                ' The blob for one message id is fetched from the source as a DataSet and handed
                ' unchanged to the destination; any failure is logged and rethrown so the caller
                ' sees it.
                dsData = src_pdo.getMsgBlobData(msg_blob_id)
                dest_pdo.transferAssetMsgBlobData(dsData)
            Catch exp As System.Exception
                Debug.DisplayError(exp, "EXCEPTION")
                Throw
            End Try

            Return
        End Sub
        Private Function transferMessage(ByRef ds_insert_message As DataSet, ByRef dest_pdo As Object, ByVal is_upload As Boolean, Optional ByRef src_pdo As Object = Nothing) As Boolean

            ' Stays False when the message list table has no rows, so a return of False means
            ' either nothing to send or a failed transfer.
            Dim result As Boolean = False
            Dim source_table_name As String = "q_belmemex_datasync_msg_list"
            Dim data_set_name = "insert_message_without_blob_data"
            ' The DataSet must contain a table with this name; only its row count decides whether
            ' anything is sent.
            If ds_insert_message.Tables(source_table_name).Rows.Count() > 0 Then
                ' The DataSet name travels with the data to transferAssetMsg, so it is set before
                ' the call.
                ds_insert_message.DataSetName = data_set_name
                result = dest_pdo.transferAssetMsg(ds_insert_message)
                ' The source is updated only on an upload whose insert into the destination
                ' succeeded.
                If is_upload And result Then
                    ds_insert_message.DataSetName = "update_message"
                    ' The two arrays are paired by index, so each datasync table is renamed back
                    ' to its source name, e.g. q_belmemex_datasync_msg_num_data_list becomes
                    ' q_belmemex_msg_num_data; tables not present are skipped.
                    Dim src_tables As String() = New String(3) {"q_belmemex_msg", "q_belmemex_asset_msg_list", "q_belmemex_msg_num_data", "q_belmemex_msg_chr_data"}
                    Dim dest_tables As String() = New String(3) {"q_belmemex_datasync_msg_list", "q_belmemex_datasync_asset_msg_list", "q_belmemex_datasync_msg_num_data_list", "q_belmemex_datasync_msg_chr_data_list"}
                    For t As Integer = 0 To src_tables.Length - 1
                        If ds_insert_message.Tables.Contains(dest_tables(t)) Then
                            ds_insert_message.Tables(dest_tables(t)).TableName = src_tables(t)
                        End If
                    Next
                    ' src_pdo is needed on this path; editMsg's result replaces the insert result.
                    ' The caller's DataSet keeps the new name and table names afterwards.
                    result = src_pdo.editMsg(ds_insert_message, , False)
                End If
            End If
            Return result
        End Function


        Private Sub transferSpaAlarmReg(ByRef dest_pdo As Object, ByVal ds_spa_alarm_reg As DataSet)
            ' Only the first table is looked at; an empty one means no call is made to the
            ' destination.
            Dim has_data As Boolean = (ds_spa_alarm_reg.Tables(0).Rows.Count > 0)
            If has_data Then
                ' The first table is renamed before createSpaAlarmReg receives the DataSet.
                ds_spa_alarm_reg.Tables(0).TableName = "q_belmemex_spa_alarm_reg"
                dest_pdo.createSpaAlarmReg(ds_spa_alarm_reg, , _updateLastGMTUpdated)
            End If
        End Sub

        '*** New /////////
        '  add support that can transfer data between remote pdmas
        Public Sub transferTableData(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByVal table_name As String)

            Dim SrcGMTLastUpdated As String
            Dim DestGMTLastUpdated As String
            Dim szAllMsg As String = ""
            Try


                ' Each side reports the last update time it holds for the same table, and the two
                ' values decide whether any copy happens.
                SrcGMTLastUpdated = src_pdo.getTableLastGMTUpdateTime(table_name)
                DestGMTLastUpdated = dest_pdo.getTableLastGMTUpdateTime(table_name)
                szAllMsg = szAllMsg & "sync table = " & table_name & "; sourceGMTLastUpdated=" & SrcGMTLastUpdated & " ; destGMTLastUpdated=" & DestGMTLastUpdated

                ' The times are compared as strings, so their text order must follow time order;
                ' an empty destination time sorts below any non-empty source time, so the table is
                ' copied.
                If (SrcGMTLastUpdated > DestGMTLastUpdated) Then
                    ' time is greather.
                    ' start the sync process for that data table
                    Dim ds As DataSet
                    Dim rv As Boolean

                    Dim where As String = ""
                    ' With no destination time the filter stays empty and the whole source table
                    ' is read; otherwise only rows newer than the destination's time are read,
                    ' with single quotes doubled inside the literal.
                    If (DestGMTLastUpdated.Trim().Length > 0) Then
                        where = "where gmt_last_updated>'" & DestGMTLastUpdated.Replace("'", "''") & "'"
                    End If
                    szAllMsg = szAllMsg & "; where = " & where
                    ds = src_pdo.getTableDataList(table_name, , where)
                    ' Each step of the transfer is appended to one message so a single log line
                    ' describes the whole call.
                    szAllMsg = szAllMsg & "; src count = " & CType(ds.Tables(0).Rows.Count(), String)
                    ' The destination gets the same filter used on the source along with the rows.
                    rv = dest_pdo.insertDataSyncRefTable(ds, where)
                    szAllMsg = szAllMsg & "; after insert rv=" & rv



                End If
                ' Written only when no exception occurs; on failure the catch blocks log the error
                ' instead.
                Debug.Info(szAllMsg)
            Catch e As System.Data.SqlClient.SqlException
                ' Both exception kinds are logged and rethrown, so callers still have to handle
                ' failures.
                Debug.DisplayError(CType(e, System.Exception), "SQLEXCEPTION")
                Throw e
            Catch ee As System.Exception
                Debug.DisplayError(ee, "EXCEPTION")
                Throw ee
            End Try

            Return
        End Sub

        ' 
        '   This function synchornize the data for the other tables that will be shared by all sites
        ' 
        Protected Function downSyncSiteDataTables(ByVal site_list As String, ByVal site_segment_list As String, Optional ByRef form_datasync_progress As FormDataSyncProgress = Nothing) As Boolean
            ' Stays True unless an exception is caught; a cancellation leaves early through Exit
            ' Try with the result still True.
            Dim result As Boolean = True
            _currentSyncMode = syncMode.downsync
            Dim ds_sites As New DataSet
            Dim progress_step As Integer = 1
            ' Allows for six steps although at most five are labelled; the bar is set to its
            ' maximum at the end regardless.
            Dim progress_size As Integer = 6
            Try

                If (Not form_datasync_progress Is Nothing) Then
                    form_datasync_progress.TaskProgressBar.Maximum = progress_size
                    form_datasync_progress.TaskProgressBar.Value = 0
                End If

                ' Each step first advances the progress display with the table name, then copies
                ' that table from the network PDO to the local one.
                increaseProgressbarAndCorrespondingText("enterprise", progress_step, progress_size, form_datasync_progress, True)
                progress_step = progress_step + 1
                ' The enterprise table is copied without a filter; later tables are limited to the
                ' selected sites or segments.
                transferTableDataWithFilter(_networkPDO, _localPDO, "enterprise", "")
                ' Cancellation is polled on the class's own progress form after every table, not
                ' on the form passed in.
                If _formSyncprogress.isCancelled Then
                    Exit Try
                End If
                ' *** support enterprise ***

                increaseProgressbarAndCorrespondingText("site_database", progress_step, progress_size, form_datasync_progress, True)
                progress_step = progress_step + 1

                ' site_list is placed verbatim inside the IN clause, so it must already be a
                ' comma-separated list of quoted SQL values.
                transferTableDataWithFilter(_networkPDO, _localPDO, "site_database", "where db_site in (" & site_list & ")")

                If _formSyncprogress.isCancelled Then
                    Exit Try
                End If

                increaseProgressbarAndCorrespondingText("site", progress_step, progress_size, form_datasync_progress, True)
                progress_step = progress_step + 1

                transferTableDataWithFilter(_networkPDO, _localPDO, "site", "where site_code in (" & site_list & ")")

                If _formSyncprogress.isCancelled Then
                    Exit Try
                End If
                ' Skipped for an empty segment list, which would leave an empty IN clause; segment
                ' and segment_on_site share one progress step and the same filter.
                If (site_segment_list <> "") Then

                    increaseProgressbarAndCorrespondingText("segment", progress_step, progress_size, form_datasync_progress, True)
                    progress_step = progress_step + 1


                    transferTableDataWithFilter(_networkPDO, _localPDO, "segment", "where segment_uuid in (" & site_segment_list & ")")
                    transferTableDataWithFilter(_networkPDO, _localPDO, "segment_on_site", "where segment_uuid in (" & site_segment_list & ")")
                End If
                If _formSyncprogress.isCancelled Then
                    Exit Try
                End If

                increaseProgressbarAndCorrespondingText("belmemex_watch_list", progress_step, progress_size, form_datasync_progress, True)
                progress_step = progress_step + 1
                transferTableDataWithFilter(_networkPDO, _localPDO, "belmemex_watch_list", "where site_code in (" & site_list & ")")

                If _formSyncprogress.isCancelled Then
                    Exit Try
                End If


                ' Fills the bar and pumps the message loop so the finished state is painted before
                ' returning.
                If (Not form_datasync_progress Is Nothing) Then
                    form_datasync_progress.TaskProgressBar.Value = form_datasync_progress.TaskProgressBar.Maximum
                    System.Windows.Forms.Application.DoEvents()
                End If
            Catch exp As System.Exception
                Debug.DisplayError(exp, "Sync error")
                result = False
            Finally

            End Try

            Return result
        End Function

    End Class 'NewSync
End Namespace
