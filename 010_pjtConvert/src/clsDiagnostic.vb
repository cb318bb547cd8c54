Imports System.Data.SqlClient
Public Class clsDiagnostic
    ''' <summary>
    ''' Starts as an unopened connection and is replaced through setdbConn before use.
    ''' </summary>
    Private _dbConn As New SqlConnection
    Public WriteOnly Property setFrmProgress As frmProgress
        Set(ByVal Value As frmProgress)
            _progressFormInstance = Value
        End Set
    End Property
    Public WriteOnly Property setdbConn() As SqlConnection
        Set(ByVal Value As SqlConnection)
            _dbConn = Value
        End Set
    End Property
    Public WriteOnly Property setSiteCode() As String
        Set(ByVal Value As String)
            _siteCode = Value
        End Set
    End Property
    ''' <summary>
    ''' File number for the log written with PrintLine in MeasNumDataCheck.
    ''' </summary>
    Public WriteOnly Property Setfilenum As Short
        Set(ByVal Value As Short)
            _ifilenum = Value
        End Set
    End Property
    ''' <summary>
    ''' Walks the chosen sites and their assets and checks each asset's numeric readings. It returns
    ''' True when finished or when there are no assets. It returns False with message set if any
    ''' step throws.
    ''' </summary>
    Public Function dbDiagnostic(ByVal IsAllSites As Boolean, ByRef message As String) As Boolean
        'This method drives the Diagnostic of the database 
        Dim sqlStmt As String
        Dim SiteDataSet As New DataSet
        Dim AssetDataSet As New DataSet
        Dim AssetCountDS As New DataSet
        Dim meventNumberDataSet As New DataSet
        Dim i As Integer
        Try
            If IsAllSites Then
                sqlStmt = "Select site_code, user_tag_ident FROM Site"
                getData(_dbConn, sqlStmt, SiteDataSet)  'all sites
            Else
                sqlStmt = "Select site_code, user_tag_ident FROM Site Where site_code = @siteCode"
                getData(_dbConn, sqlStmt, SiteDataSet, CreateParameter("@siteCode", _siteCode))  'single site
            End If
            ' Returning here leaves dbDiagnostic unset, so the caller gets False with message
            ' unchanged. Zero assets at 57 returns True instead.
            If SiteDataSet.Tables(0).Rows.Count = 0 Then
                Exit Function 'no valid data in the database
            End If

            'Counts number of assets in the selected sites to use the count in building the progressbar
            If IsAllSites Then
                sqlStmt = "SELECT COUNT(asset_uuid) AS AssetCount FROM asset_on_segment"
                getData(_dbConn, sqlStmt, AssetCountDS)
            Else
                sqlStmt = "SELECT COUNT(asset_uuid) AS AssetCount FROM asset_on_segment WHERE(segment_site = @siteCode)"
                getData(_dbConn, sqlStmt, AssetCountDS, CreateParameter("@siteCode", _siteCode))
            End If
            If AssetCountDS.Tables(0).Rows(0).Item("AssetCount") = 0 Then
                dbDiagnostic = True
                Exit Function
            Else
                i = AssetCountDS.Tables(0).Rows(0).Item("AssetCount")
                ' Value is raised once per asset row in the loop below, so this count must cover
                ' every asset visited. A Value above Maximum throws and ends the run through the
                ' Catch.
                _progressFormInstance.ProgressBar1.Maximum = i
                _progressFormInstance.ProgressBar1.Value = 0
            End If

            'get the list of sites from site dataset
            For Each dr1 As DataRow In SiteDataSet.Tables(0).Rows
                _progressFormInstance.lblKeyVal.Text = "Site : " & dr1.Item("user_tag_ident")
                ' Everything runs on the UI thread. DoEvents lets the progress form repaint
                ' between queries.
                Application.DoEvents()
                'Pull all assets where there is a match on asset_org_site and asset_uuid in the asset_on_segment and the asset table

                sqlStmt = "SELECT asset_on_segment.asset_org_site, asset_on_segment.asset_uuid, asset.user_tag_ident FROM " + "asset_on_segment INNER JOIN asset ON asset_on_segment.asset_org_site = asset.asset_org_site AND asset_on_segment.asset_uuid = " + "asset.UUID WHERE(asset_on_segment.segment_site = @siteCode)"
                ' Fill appends rows to an existing ReturnData table, so the reused DataSet is
                ' emptied first; without this, earlier sites' assets would be processed again.
                AssetDataSet.Clear()
                getData(_dbConn, sqlStmt, AssetDataSet, CreateParameter("@siteCode", dr1.Item("site_code")))

                If AssetDataSet.Tables(0).Rows.Count > 0 Then
                    For Each dr As DataRow In AssetDataSet.Tables(0).Rows
                        _progressFormInstance.lblProgress.Text = "Asset : " & dr.Item("user_tag_ident")
                        Application.DoEvents()

                        With _progressFormInstance.StatusBar1
                            .Visible = True
                            ' Value + 1 gives the one-based position of the asset being worked on,
                            ' for example "Processing 1 out of 40" before the first asset
                            ' finishes.
                            .Text = "Please Wait...Processing " & _progressFormInstance.ProgressBar1.Value + 1 & " out of " & i
                        End With
                        'Pull all numeric event data where there is a match on meas_loc_site and meas_loc_id in the meas_location and mevent_num_data table
                        sqlStmt = "SELECT mevent_num_data.meas_loc_site, mevent_num_data.meas_loc_id, mevent_num_data.gmt_event, mevent_num_data.data_value" + " FROM meas_location INNER JOIN " + "asset ON meas_location.asset_org_site = asset.asset_org_site AND meas_location.asset_uuid = asset.UUID INNER JOIN" + " mevent_num_data ON meas_location.meas_loc_site = mevent_num_data.meas_loc_site AND meas_location.meas_loc_id = mevent_num_data.meas_loc_id WHERE(asset.UUID = @assetUuid)" + " AND (asset.asset_org_site = @assetOrgSite)"

                        ' The same DataSet is reused for every asset. Clearing it stops readings
                        ' from the previous asset being checked again.
                        meventNumberDataSet.Clear()
                        getData(_dbConn, sqlStmt, meventNumberDataSet, CreateParameter("@assetUuid", dr.Item("asset_uuid").ToString), CreateParameter("@assetOrgSite", dr.Item("asset_org_site")))
                        If meventNumberDataSet.Tables(0).Rows.Count > 0 Then
                            'Call Delete routine
                            MeasNumDataCheck(_dbConn, meventNumberDataSet, dr.Item("asset_org_site"), dr.Item("asset_uuid").ToString, dr.Item("user_tag_ident"))
                        End If
                        _progressFormInstance.ProgressBar1.Value += 1
                        Application.DoEvents()
                    Next
                End If
            Next
            _progressFormInstance.lblKeyVal.Text = ""
            dbDiagnostic = True
        Catch ex As Exception
            message = ex.Message
            dbDiagnostic = False
        End Try
    End Function
    ''' <summary>
    ''' For each NaN reading that matches a recorded test event, this deletes the test's meas_event
    ''' and BelmeMex_spa_peak rows, then the test event itself, and logs it. The first exception
    ''' is passed on to the caller and skips the remaining readings for this asset. No transaction is used, so
    ''' deletions already made stay in place.
    ''' </summary>
    Private Function MeasNumDataCheck(ByRef dbConn As SqlConnection, dsMeventNumData As DataSet, AssetOrgSite As String, AssetUUID As String, AssetName As String) As Boolean
        Dim sqlStmt As String = ""
        Dim mevent_num_dataRows As DataRow()
        Dim dsBelmemexTestEvent As New DataSet 'dataset for belmemex_test_event
        Dim dsMeasEvent As New DataSet 'dataset for meas_event
        Dim dsBelmemexSpaPeak As New DataSet 'dataset for belmemex_spa_peak
        Dim isDeleted As Boolean 'catches the results of the delete methods
        Dim LogStmt As String 'variable to hold log entry

        Try

            'retrieve the rows from the event data as an array sorted by data_value so numbers like NaN are at the top
            mevent_num_dataRows = dsMeventNumData.Tables(0).Select("", "data_value")

            Dim DataValue As Double 'used to test if data uploaded as NaN
            Dim MeasLocSite As String 'holds the value of meas_loc_site to use in deleting mevent_num_data
            Dim MeasLocId As Integer 'holds the value of meas_loc_id to use in deleting mevent_num_data
            Dim GmtEvent As String 'holds the value of gmt_event for use in deleting mevent_num_data
            For Each drNumData As DataRow In mevent_num_dataRows
                'a null reading holds no value to test
                If IsDBNull(drNumData.Item("data_value")) Then Continue For
                'get data values from the mevent_num_data dataset-set in the mevent_num_data dataset
                DataValue = drNumData.Item("data_value")
                MeasLocSite = drNumData.Item("meas_loc_site")
                MeasLocId = drNumData.Item("meas_loc_id")
                GmtEvent = drNumData.Item("gmt_event")
                'test to see if have number load
                If Double.IsNaN(DataValue) Then
                    sqlStmt = "SELECT BelmeMex_test_event.test_type_id, BelmeMex_test_event.asset_org_site, BelmeMex_test_event.asset_uuid, BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.gmt_event" +
            " FROM meas_location INNER JOIN " +
            "BelmeMex_test_event ON meas_location.asset_org_site = BelmeMex_test_event.asset_org_site AND meas_location.asset_uuid" +
                  " = BelmeMex_test_event.asset_uuid WHERE (BelmeMex_test_event.asset_uuid = @assetUuid) AND (BelmeMex_test_event.asset_org_site = " +
                    "@assetOrgSite) AND (meas_location.meas_loc_id = @measLocId) AND (meas_location.meas_loc_site = " &
                       "@measLocSite) AND (BelmeMex_test_event.gmt_event = @gmtEvent)"

                    ' The reused DataSet is cleared before each refill so Rows(0) belongs to this
                    ' reading's query.
                    dsBelmemexTestEvent.Clear()
                    getData(dbConn, sqlStmt, dsBelmemexTestEvent, CreateParameter("@assetUuid", AssetUUID), CreateParameter("@assetOrgSite", AssetOrgSite), CreateParameter("@measLocId", MeasLocId), CreateParameter("@measLocSite", MeasLocSite), CreateParameter("@gmtEvent", GmtEvent))

                    'If no records are returned from belmemex_test_event then the file has been loaded and there is telemetry data to display
                    'only perform delete actions on file not loaded to database
                    If dsBelmemexTestEvent.Tables(0).Rows.Count > 0 Then
                        ' Only the first matching test event row is used for the deletes and the
                        ' log entry.
                        Dim TestTypeId As Integer = dsBelmemexTestEvent.Tables(0).Rows(0).Item("test_type_id")
                        Dim BelmemexAssetSection As Integer = dsBelmemexTestEvent.Tables(0).Rows(0).Item("belmemex_as_sect_id")
                        'delete the records from the tables
                        'Delete from meas_event
                        sqlStmt = "SELECT DISTINCT meas_event.meas_loc_site, meas_event.meas_loc_id, meas_event.gmt_event FROM BelmeMex_test_event INNER JOIN " +
    "ref_BelmeMex_test_mloc ON BelmeMex_test_event.belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id AND BelmeMex_test_event.test_type_id = ref_BelmeMex_test_mloc.test_type_id INNER JOIN " +
    "meas_event INNER JOIN " +
    " meas_location ON meas_event.meas_loc_site = meas_location.meas_loc_site AND meas_event.meas_loc_id = meas_location.meas_loc_id ON " +
    " ref_BelmeMex_test_mloc.belmemex_as_sect_id = meas_location.lc_belmemex_as_sect_id AND ref_BelmeMex_test_mloc.belmemex_mloc_id = meas_location.lc_belmemex_mloc_id AND " +
    "BelmeMex_test_event.asset_org_site = meas_location.asset_org_site AND BelmeMex_test_event.asset_uuid = meas_location.asset_uuid And" +
    " BelmeMex_test_event.gmt_event = meas_event.gmt_event" +
    " WHERE(BelmeMex_test_event.test_type_id = @testTypeId) AND (BelmeMex_test_event.belmemex_as_sect_id = @sectionId) AND" +
    " (BelmeMex_test_event.asset_uuid = @assetUuid) AND (BelmeMex_test_event.gmt_event = @gmtEvent) AND " +
    "(BelmeMex_test_event.asset_org_site = @assetOrgSite)"

                        dsMeasEvent.Clear()
                        getData(dbConn, sqlStmt, dsMeasEvent, CreateParameter("@testTypeId", TestTypeId), CreateParameter("@sectionId", BelmemexAssetSection), CreateParameter("@assetUuid", AssetUUID), CreateParameter("@gmtEvent", GmtEvent), CreateParameter("@assetOrgSite", AssetOrgSite))
                        If dsMeasEvent.Tables(0).Rows.Count > 0 Then
                            For Each drMeasEvent As DataRow In dsMeasEvent.Tables(0).Rows
                                sqlStmt = "DELETE FROM meas_event WHERE(meas_loc_site = @measLocSite) AND (meas_loc_id = @measLocId) AND (gmt_event = @gmtEvent)"
                                isDeleted = DeleteData(dbConn, sqlStmt, CreateParameter("@measLocSite", drMeasEvent.Item("meas_loc_site")), CreateParameter("@measLocId", drMeasEvent.Item("meas_loc_id")), CreateParameter("@gmtEvent", drMeasEvent.Item("gmt_event")))
                            Next

                        End If
                        'delete from BelmeMex_spa_peak
                        sqlStmt = "Select DISTINCT BelmeMex_spa_peak.alarm_db_site, BelmeMex_spa_peak.alarm_db_id, BelmeMex_spa_peak.meas_loc_site, BelmeMex_spa_peak.meas_loc_id, " +
                        "BelmeMex_spa_peak.ordering_seq, BelmeMex_spa_peak.gmt_event FROM BelmeMex_test_event INNER JOIN ref_BelmeMex_test_mloc ON BelmeMex_test_event.belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id AND BelmeMex_test_event.test_type_id = ref_BelmeMex_test_mloc.test_type_id INNER JOIN meas_location ON " +
                        "ref_BelmeMex_test_mloc.belmemex_as_sect_id = meas_location.lc_belmemex_as_sect_id" +
                        " AND ref_BelmeMex_test_mloc.belmemex_mloc_id = meas_location.lc_belmemex_mloc_id AND BelmeMex_test_event.asset_org_site = meas_location.asset_org_site AND BelmeMex_test_event.asset_uuid = meas_location.asset_uuid INNER JOIN" +
                    " BelmeMex_spa_peak ON meas_location.meas_loc_site = BelmeMex_spa_peak.meas_loc_site AND meas_location.meas_loc_id = BelmeMex_spa_peak.meas_loc_id AND BelmeMex_test_event.gmt_event = BelmeMex_spa_peak.gmt_event WHERE(BelmeMex_test_event.test_type_id =  @testTypeId) AND (BelmeMex_test_event.belmemex_as_sect_id = @sectionId) AND (BelmeMex_test_event.asset_uuid = @assetUuid) AND (BelmeMex_test_event.gmt_event = @gmtEvent) AND (BelmeMex_test_event.asset_org_site = @assetOrgSite)"

                        dsBelmemexSpaPeak.Clear()
                        getData(dbConn, sqlStmt, dsBelmemexSpaPeak, CreateParameter("@testTypeId", TestTypeId), CreateParameter("@sectionId", BelmemexAssetSection), CreateParameter("@assetUuid", AssetUUID), CreateParameter("@gmtEvent", GmtEvent), CreateParameter("@assetOrgSite", AssetOrgSite))
                        If dsBelmemexSpaPeak.Tables(0).Rows.Count > 0 Then
                            For Each drSpaPeak As DataRow In dsBelmemexSpaPeak.Tables(0).Rows

                                sqlStmt = "DELETE FROM BelmeMex_spa_peak WHERE(alarm_db_site = @alarmDbSite) AND (alarm_db_id = @alarmDbId) " +
                      "AND (meas_loc_site = @measLocSite) AND (meas_loc_id = @measLocId) AND " +
                       "(ordering_seq = @orderingSeq) AND (gmt_event = @gmtEvent)"

                                ' GmtEvent equals the row's gmt_event because the query joins on
                                ' BelmeMex_test_event.gmt_event.
                                isDeleted = DeleteData(dbConn, sqlStmt, CreateParameter("@alarmDbSite", drSpaPeak.Item("alarm_db_site")), CreateParameter("@alarmDbId", drSpaPeak.Item("alarm_db_id")), CreateParameter("@measLocSite", drSpaPeak.Item("meas_loc_site")), CreateParameter("@measLocId", drSpaPeak.Item("meas_loc_id")), CreateParameter("@orderingSeq", drSpaPeak.Item("ordering_seq")), CreateParameter("@gmtEvent", GmtEvent))

                            Next
                        End If

                        'Delete from BelmeMex_test_event
                        sqlStmt = "DELETE FROM BelmeMex_test_event WHERE(test_type_id = @testTypeId) AND (asset_org_site = @assetOrgSite)" +
          " AND (asset_uuid = @assetUuid) AND (belmemex_as_sect_id = @sectionId) AND (gmt_event = @gmtEvent)"
                        isDeleted = DeleteData(dbConn, sqlStmt, CreateParameter("@testTypeId", TestTypeId), CreateParameter("@assetOrgSite", AssetOrgSite), CreateParameter("@assetUuid", AssetUUID), CreateParameter("@sectionId", BelmemexAssetSection), CreateParameter("@gmtEvent", GmtEvent))


                        'Write log entry
                        LogStmt = "Data Diagnostic: " + AssetOrgSite + "   " + AssetUUID + "   " + AssetName + vbCrLf +
    "BelmeMex Section: " & BelmemexAssetSection & vbCrLf & "Test Type: " & TestTypeId & vbCrLf & "GMT Event: " & GmtEvent &
    vbCrLf & "Action: Test Deleted" & vbCrLf
                        ' _ifilenum must refer to a file already opened for output with FileOpen,
                        ' or PrintLine throws.
                        PrintLine(_ifilenum, LogStmt)
                    End If

                End If
            Next

            MeasNumDataCheck = True
        Catch ex As Exception
            MeasNumDataCheck = False
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Fills DS into a table named ReturnData, which callers read as Tables(0). It passes any error
    ''' on to the caller, and callers do not check the result.
    ''' </summary>
    Private Function getData(ByRef dbconn As SqlConnection, sqlStmt As String, ByRef DS As DataSet, ParamArray parameters() As SqlParameter) As Boolean
        'returns requested dataset based on passed sqlstmt

        Dim cmd As New SqlCommand
        Dim sqlDa As New SqlDataAdapter
        Dim sqlConn As New SqlConnection
        Dim sqlstr As String = sqlStmt
        Dim returnValue As Boolean

        Try
            'initialize the sqlcmd object
            cmd.CommandText = sqlstr
            cmd.CommandType = CommandType.Text
            cmd.Connection = dbconn
            cmd.Parameters.AddRange(parameters)
            sqlDa.SelectCommand = cmd
            ' Fill opens and closes the connection itself if it is closed. DeleteData's
            ' ExecuteNonQuery does not, so setdbConn must be given an open connection.
            sqlDa.Fill(DS, "ReturnData")
            Application.DoEvents()
            returnValue = True
        Catch ex As Exception
            returnValue = False
            Throw
        End Try
        Return returnValue
    End Function
    Private _progressFormInstance As frmProgress
    Private _siteCode As String
    Private _ifilenum As Short
    ''' <summary>
    ''' Runs one parameterized statement on dbConn and passes any failure on to the caller.
    ''' </summary>
    Private Function DeleteData(ByRef dbConn As SqlConnection, SQLStmt As String, ParamArray parameters() As SqlParameter) As Boolean
        Try
            Dim mycommand As New SqlCommand
            Dim sqldataadapter As New SqlDataAdapter
            Dim myCommand1 As New SqlCommand
            Dim sqlDataAdapter1 As New SqlDataAdapter

            myCommand1 = New SqlCommand(SQLStmt, dbConn)

            myCommand1.CommandText = SQLStmt
            myCommand1.Parameters.AddRange(parameters)
            ' ExecuteNonQuery requires dbConn to be open already.
            myCommand1.ExecuteNonQuery()
            Application.DoEvents()
            DeleteData = True
        Catch ex As Exception
            DeleteData = False
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Shared helper. Nothing becomes DBNull.Value so the parameter is sent as SQL NULL. The
    ''' parameter type is inferred from the value.
    ''' </summary>
    Private Shared Function CreateParameter(ByVal name As String, ByVal value As Object) As SqlParameter
        'builds a query parameter, sending missing values as NULL
        If value Is Nothing Then
            value = DBNull.Value
        End If
        Return New SqlParameter(name, value)
    End Function
End Class
