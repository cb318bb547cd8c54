' Migrates per-asset test setup and pre-test notes from an Access database into SQL Server tables,
' one asset per call. InsertProbe and InsertTestLocation build rows from the reference join of
' asset-type sections and test types. InsertTestLocation also reads the Access Test Setup rows for
' the machine number, and InsertPreTestNotes reads Access Notes joined to Machine. Each
' row-building method first fills an empty table through a "where 0 = 1" select to get its
' columns, adds new rows, then lets a SqlCommandBuilder derive the INSERT for a single Update. All
' of them share _sqlConnection and the site and database id globals, and they log failures to the
' open file number ifilenum instead of rethrowing.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class clsconvert

    ''' <summary>
    ''' Adds one ts_probe row for each section/test-type pair of technology class 2 that the
    ''' reference tables link to the given asset type. Every row carries the same probe id, asset
    ''' keys and timestamp. Example: if asset type 5 has three class-2 pairs, three rows with
    ''' probe_id iProbe go out in one Update call. If the type has no such pairs, Update runs with
    ''' nothing added and no row is written.
    ''' </summary>
    Public Function InsertProbe(ByRef lAssetOrgSite As String, ByRef lAssetUUID As String, ByRef iAssetType As Short, ByRef iProbe As Short, ByRef gmt As String, ByVal ifilenum As Short) As Boolean
        '*** Insert a Row in the TS_Probe Table ***

        Try
            Dim sSelString As String
            Dim SelCmd As SqlDataAdapter
            Dim TSProbe_DataSet As DataSet
            Dim TSProbe_DataRow As DataRow

            'SELECT COMMAND
            sSelString = "select * from ts_probe where 0 = 1"
            ' The always-false filter returns no rows, but it gives the DataSet table the ts_probe
            ' columns. NewRow below then has every column, and the command builder can derive an
            ' INSERT from this same select.
            SelCmd = New SqlDataAdapter(sSelString, _sqlConnection)

            TSProbe_DataSet = New DataSet
            SelCmd.Fill(TSProbe_DataSet, "ProbeSettings")

            Dim sTestType As String
            Dim TestType As SqlDataAdapter
            'SELECT COMMAND
            sTestType = "SELECT ref_BelmeMex_sect_test_type.test_type_id, ref_BelmeMex_sect_test_type.belmemex_as_sect_id, ref_BelmeMex_sect_test_type.belmemex_tech_class_id " & "FROM ref_BelmeMex_sect_test_type INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_sect_test_type.belmemex_as_sect_id = ref_BelmeMex_as_sect_type.belmemex_as_sect_id " & "Where belmemex_tech_class_id = 2 " & "And ref_BelmeMex_as_sect_type.belmemex_as_type_id = " & iAssetType
            ' iAssetType is a Short concatenated into the SQL text, so the text stays numeric. The
            ' class-2 filter here matches the constant written to belmemex_tech_class_id below.
            TestType = New SqlDataAdapter(sTestType, _sqlConnection)
            Dim TSTestType_DataSet As New DataSet

            TestType.Fill(TSTestType_DataSet, "TestTypes")

            Dim drTT As DataRow

            ' Each reference row becomes one new probe row, which stays in the DataSet as Added
            ' until the single Update call.
            For Each drTT In TSTestType_DataSet.Tables(0).Rows
                'loop for no of test points for that test type
                TSProbe_DataRow = TSProbe_DataSet.Tables(0).NewRow
                TSProbe_DataRow.Item("probe_id") = iProbe
                TSProbe_DataRow.Item("asset_org_site") = lAssetOrgSite
                TSProbe_DataRow.Item("asset_uuid") = lAssetUUID
                TSProbe_DataRow.Item("test_type_id") = drTT.Item("test_type_id") 'Test Type???
                TSProbe_DataRow.Item("belmemex_as_sect_id") = drTT.Item("belmemex_as_sect_id") 'Power Transformer Windings
                TSProbe_DataRow.Item("belmemex_tech_class_id") = 2 'Electrical
                TSProbe_DataRow.Item("gmt_last_updated") = gmt
                TSProbe_DataRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                TSProbe_DataRow.Item("last_upd_db_id") = mGlobal_iDbId
                TSProbe_DataRow.Item("rstat_type_code") = 1
                TSProbe_DataSet.Tables(0).Rows.Add(TSProbe_DataRow)
            Next drTT
            'Call the constructor to handle updates
            Dim ActionCmdBuilder As New SqlCommandBuilder(SelCmd)

            'Update the table and dispose
            SelCmd.Update(TSProbe_DataSet, "ProbeSettings")
            ' The builder must exist before Update so the adapter has an INSERT command. Disposal
            ' follows only after Update has written the rows.
            TSProbe_DataSet.Dispose()
            SelCmd.Dispose()
            TSTestType_DataSet.Dispose()
            TestType.Dispose()
            ActionCmdBuilder.Dispose()

        Catch ex As Exception
            ' Err reflects the caught exception here. The entry names the asset keys so the
            ' failing asset can be found, and the function returns without rethrowing.
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred InFunction InsertProbe: " & Err.Description & vbCrLf & "Number: " & CStr(Err.Number) & vbCrLf & "Source: " & Err.Source & vbCrLf & "AssetOrgSite:" & lAssetOrgSite & " AssetUUId:" & lAssetUUID & vbCrLf)
        End Try
    End Function
    '**** QUERY ACCESS DATABASE ONCE SO THAT WE DON'T HAVE THE OVERHEAD AND GET ALL THE TEST LOCATIONS ******

    Public Function InsertTestLocation(ByRef iAssetOrgSite As String, ByRef iAssetUUID As String, ByRef sAssetType As String, ByRef MachineNumber As String, ByRef AccessOleConnection As OleDbConnection, ByVal ifilenum As Short) As Boolean

        ' Reads the Access Test Setup rows for MachineNumber. For each of them, it inserts one
        ' ts_test_location row per section/test-type pair of the asset type whose technology class
        ' equals that row's position in the Access result. Example: with two Access rows, the
        ' first uses class 1 and the second class 2. If asset type 3 has four class-1 pairs and
        ' two class-2 pairs, six rows are made, each with a fresh UUID. All rows go out in one
        ' Update at the end, so an exception before that call writes none.
        Try
            Dim dsTestSection As New DataSet
            Dim Location As Short
            Dim TestType As SqlDataAdapter
            Dim AssetType As Short
            Dim strAccessQuery As String


            ' CShort throws when sAssetType is not numeric text, which lands in the catch block
            ' before anything is queried.
            AssetType = CShort(sAssetType)

            Dim sSelString As String
            Dim SelCmd As SqlDataAdapter
            Dim TestLocations_DataSet As DataSet
            Dim TestLocations_DataRow As DataRow
            'SELECT COMMAND
            sSelString = "select * from ts_test_location where 0 = 1"
            ' Same empty-schema select as in InsertProbe, this time for ts_test_location.
            SelCmd = New SqlDataAdapter(sSelString, _sqlConnection)

            TestLocations_DataSet = New DataSet
            SelCmd.Fill(TestLocations_DataSet, "TSTestLocs")

            ' mGlobal_sOrigDB is bracketed in front of the Access table name. The machine number
            ' is bound through the ? placeholder, and OleDb matches parameters by position, so the
            ' "@KeyVal" name is only a label.
            strAccessQuery = "SELECT [Test Setup].[Def TestLoc], [Test Setup].KeyVal, [Test Setup].MtrSection " & "From [" & mGlobal_sOrigDB & "].[Test Setup] " & "Where ([Test Setup].KeyVal = ?)"

            Dim TestSection_AccessDataAdapter As New OleDbDataAdapter(strAccessQuery, AccessOleConnection)
            ' A Nothing machine number is sent as an empty string, which is bound as the KeyVal to
            ' match.
            TestSection_AccessDataAdapter.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, ""))
            TestSection_AccessDataAdapter.Fill(dsTestSection, "TestSections")
            Dim gmt As String
            ' One GMT timestamp, computed and formatted once, is shared by every row this call
            ' inserts.
            gmt = clsUtil.GetNowGMT()
            gmt = clsUtil.FormatDate(gmt, False)

            Dim drTT As DataRow

            Dim ets_id As Short
            Dim test_type_id As Short
            Dim tech_id As Short
            Dim i As Short
            Dim drTS As DataRow
            ' i counts Access rows from 1 and doubles as the technology class id, both in the
            ' query and in each row.
            i = 1
            For Each drTS In dsTestSection.Tables(0).Rows
                ' getTestLoc turns this row's Def TestLoc value and the asset type into the
                ' location id. That id is stored in test_loc_item_id for every row made from this
                ' Access row.
                Location = getTestLoc(drTS.Item("Def TestLoc"), AssetType, AccessOleConnection)
                sSelString = "SELECT ref_BelmeMex_as_sect_type.belmemex_as_type_id, ref_BelmeMex_sect_test_type.test_type_id,ref_BelmeMex_sect_test_type.belmemex_as_sect_id " & "FROM ref_BelmeMex_sect_test_type INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_sect_test_type.belmemex_as_sect_id = ref_BelmeMex_as_sect_type.belmemex_as_sect_id " & "Where (ref_BelmeMex_as_sect_type.belmemex_as_type_id = " & AssetType & " and  ref_BelmeMex_sect_test_type.belmemex_tech_class_id = " & i & ")"
                TestType = New SqlDataAdapter(sSelString, _sqlConnection)
                Dim TSTestType_DataSet As New DataSet

                TestType.Fill(TSTestType_DataSet, "TestLoc")

                For Each drTT In TSTestType_DataSet.Tables(0).Rows
                    TestLocations_DataRow = TestLocations_DataSet.Tables(0).NewRow

                    ets_id = drTT.Item("belmemex_as_sect_id")
                    test_type_id = drTT.Item("test_type_id")
                    tech_id = i
                    ' Each location row gets its own new Guid as its UUID.
                    TestLocations_DataRow.Item("UUID") = Guid.NewGuid
                    TestLocations_DataRow.Item("asset_org_site") = iAssetOrgSite
                    TestLocations_DataRow.Item("asset_uuid") = iAssetUUID
                    TestLocations_DataRow.Item("test_type_id") = test_type_id 'Test Type???
                    TestLocations_DataRow.Item("belmemex_as_sect_id") = ets_id
                    ' tech_id is the position i, so the stored class changes from one Access row
                    ' to the next rather than being fixed.
                    TestLocations_DataRow.Item("belmemex_tech_class_id") = tech_id 'Electrical
                    TestLocations_DataRow.Item("test_loc_item_id") = Location 'Power transformer windings
                    TestLocations_DataRow.Item("gmt_last_updated") = gmt
                    TestLocations_DataRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                    TestLocations_DataRow.Item("last_upd_db_id") = mGlobal_iDbId
                    TestLocations_DataRow.Item("rstat_type_code") = 1
                    TestLocations_DataSet.Tables(0).Rows.Add(TestLocations_DataRow)

                Next drTT
                ' A new reference adapter and DataSet are created for every Access row, so both
                ' are disposed on each pass.
                TSTestType_DataSet.Dispose()
                TestType.Dispose()
                ' Incremented after the inner loop, so the next Access row queries the next
                ' technology class.
                i = i + 1
            Next drTS
            'Call the constructor to handle updates
            Dim ActionCmdBuilder As New SqlCommandBuilder(SelCmd)

            'Update the table and dispose
            SelCmd.Update(TestLocations_DataSet, "TSTestLocs")
            TestLocations_DataSet.Dispose()
            SelCmd.Dispose()
            ActionCmdBuilder.Dispose()
        Catch ex As Exception
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertTestLocation: " & Err.Description & vbCrLf & "Number: " & CStr(Err.Number) & vbCrLf & "Source: " & Err.Source & vbCrLf & "AssetOrgSite: " & iAssetOrgSite & " iAssetUUID:" & iAssetUUID & vbCrLf)
        End Try

    End Function

    Public Function InsertTSCatchUpValues(ByRef AccessOleConnection As OleDbConnection, ByVal MachineNumber As String, ByVal AssetUUId As String, ByVal ifilenum As Short, AssetType As String) As Boolean

        ' The adapters, builder and DataSets are declared before Try so the Finally block can
        ' dispose them on every path. The function adds ts_asset_num_data rows for each setup item
        ' the asset does not yet have. It returns True on success, even when nothing was missing,
        ' and False after logging an exception.
        Dim TSValue_DataAdapter As New SqlDataAdapter
        Dim TSSettings_DataAdapter As New SqlDataAdapter
        Dim TSNameClass_DataAdapter As New SqlDataAdapter
        Dim TSValue_CmdBuilder As New SqlCommandBuilder
        Dim test_type_id As Integer
        Dim I As Short
        Dim sNCWhereQry As String = ""
        Dim sSQLString As String = ""
        Dim sgmt As String = ""
        Dim TSSettings_DataSet As New DataSet
        Dim TSValue_DataSet As New DataSet
        Dim TSNameClass_DataSet As New DataSet
        Try
            ' DoEvents lets the window process pending messages during the long migration. It is
            ' repeated inside the loop and around Update.
            Call Application.DoEvents()
            sgmt = clsUtil.GetNowGMT()

            ' Empty-schema select, so the builder can later derive the INSERT for
            ' ts_asset_num_data.
            sSQLString = "select * from ts_asset_num_data where 0 = 1"
            TSValue_DataAdapter = New SqlDataAdapter(sSQLString, _sqlConnection)
            TSValue_DataAdapter.Fill(TSValue_DataSet, "TSValues")

            ''test_type_id 'Test Type???  505-Electrical Transformer 12?
            If AssetType = "509" Then
                ' Asset type "509" selects test type 22 with name class 27. Every other asset type
                ' takes test type 12 with name classes 7, 26, 8, 12 and 21. The chosen filter is
                ' appended in two places in the query below.
                test_type_id = 22  '' Transformer - Legacy
                sNCWhereQry = " and ref_BelmeMex_ts_setup.ts_nc_id='27'"
            Else
                test_type_id = 12  '' Transformer - Legacy
                sNCWhereQry = " and (ref_BelmeMex_ts_setup.ts_nc_id='7' or ref_BelmeMex_ts_setup.ts_nc_id='26' or ref_BelmeMex_ts_setup.ts_nc_id='8' or ref_BelmeMex_ts_setup.ts_nc_id='12' or ref_BelmeMex_ts_setup.ts_nc_id='21') "
            End If

            sSQLString = "select *,1 as 'data_value' from ref_BelmeMex_ts_setup where test_type_id=" & test_type_id & " and ts_id not in (select ts_id from ts_asset_num_data  where asset_org_site=@SiteCode and  asset_uuid=@AssetUUId) " & sNCWhereQry & " and belmemex_as_sect_id in  ( Select ref_BelmeMex_as_sect_type.belmemex_as_sect_id  from asset  left join ref_BelmeMex_asset_type on ref_BelmeMex_asset_type.as_type_code= asset.as_type_code left join ref_BelmeMex_as_sect_type on ref_BelmeMex_as_sect_type.belmemex_as_type_id=ref_BelmeMex_asset_type.belmemex_as_type_id where  asset_uuid=@AssetUUId ) "

            ' Selects setup items of the chosen test type or of test type 13 that the asset has no
            ' value for yet, limited to sections of the asset's own type. Rows already present are
            ' excluded, so a rerun adds only what is still missing. data_value is copied from the
            ' asset's existing test-type-13 value with the same ts_nc_id, or is '1' when there is
            ' none. Example: for type "509" with an existing test-13 value of 4 for ts_nc_id 27,
            ' missing items with ts_nc_id 27 get 4.
            sSQLString = "select ref_BelmeMex_ts_setup.ts_id,isnull(temp.data_value,'1') as data_value from ref_BelmeMex_ts_setup left join" &
                "(select data_value,ts_nc_id from ts_asset_num_data join ref_BelmeMex_ts_setup on ref_BelmeMex_ts_setup.ts_id=ts_asset_num_data.ts_id where asset_uuid=@AssetUUId " & sNCWhereQry & "and test_type_id='13') as temp" &
                " on temp.ts_nc_id=ref_BelmeMex_ts_setup.ts_nc_id where (ref_BelmeMex_ts_setup.test_type_id='" & test_type_id & "' or ref_BelmeMex_ts_setup.test_type_id='13') and ref_BelmeMex_ts_setup.ts_id not in (select ts_id from ts_asset_num_data  where asset_org_site=@SiteCode and  asset_uuid=@AssetUUId) " & sNCWhereQry & " and belmemex_as_sect_id in  ( Select ref_BelmeMex_as_sect_type.belmemex_as_sect_id  from asset  left join ref_BelmeMex_asset_type on ref_BelmeMex_asset_type.as_type_code= asset.as_type_code left join ref_BelmeMex_as_sect_type on ref_BelmeMex_as_sect_type.belmemex_as_type_id=ref_BelmeMex_asset_type.belmemex_as_type_id where  uuid=@AssetUUId ) "
            TSSettings_DataAdapter = New SqlDataAdapter(sSQLString, _sqlConnection)
            ' SqlClient binds these by name. @AssetUUId appears three times in the text and is
            ' supplied once.
            TSSettings_DataAdapter.SelectCommand.Parameters.AddWithValue("@SiteCode", If(mGlobal_iSiteCode, ""))
            TSSettings_DataAdapter.SelectCommand.Parameters.AddWithValue("@AssetUUId", If(AssetUUId, ""))
            Call TSSettings_DataAdapter.Fill(TSSettings_DataSet, "ref_BelmeMex_ts_setup")
            'after fill the dataset
            Dim drSettings As DataRow
            Dim drTSValue As DataRow

            ' New rows are built and Update is called only when the query returns rows. With zero
            ' rows nothing is written, and the function still returns True.
            If TSSettings_DataSet Is Nothing = False Then
                If TSSettings_DataSet.Tables(0).Rows.Count > 0 Then
                    For I = 0 To CShort(TSSettings_DataSet.Tables(0).Rows.Count - 1)
                        drSettings = TSSettings_DataSet.Tables(0).Rows(I)
                        drTSValue = TSValue_DataSet.Tables(0).NewRow
                        ' Each value row gets a new Guid. Site and asset come from the global site
                        ' code and the argument, the same values used to exclude existing rows.
                        drTSValue("UUID") = Guid.NewGuid
                        drTSValue("asset_org_site") = mGlobal_iSiteCode
                        drTSValue("asset_uuid") = AssetUUId
                        drTSValue("ts_id") = drSettings.Item("ts_id")
                        drTSValue("data_value") = drSettings.Item("data_value")
                        drTSValue("gmt_last_updated") = sgmt
                        drTSValue("last_upd_db_site") = mGlobal_iSiteCode
                        drTSValue("last_upd_db_id") = mGlobal_iDbId
                        drTSValue("rstat_type_code") = 1
                        TSValue_DataSet.Tables(0).Rows.Add(drTSValue)


                        drSettings = Nothing
                        Call Application.DoEvents()
                    Next
                    Call Application.DoEvents()

                    'Call the constructor to handle updates
                    TSValue_CmdBuilder = New SqlCommandBuilder(TSValue_DataAdapter)

                    'Update the table and dispose
                    Call TSValue_DataAdapter.Update(TSValue_DataSet, "TSValues")
                    Call Application.DoEvents()
                End If
            End If
            ' Reached both when rows were inserted and when nothing was missing.
            InsertTSCatchUpValues = True
        Catch ex As Exception
            InsertTSCatchUpValues = False
            ' test_type_id is still 0 in this entry if the failure happened before the asset-type
            ' branch.
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertTSValues: " & Err.Description & vbCrLf & "Number: " & CStr(Err.Number) & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf & "Test type: " & test_type_id)
        Finally
            ' Finally disposes the adapters, the value DataSet and the builder on both paths.
            ' TSValue_CmdBuilder was created empty at the top, so it can be disposed even when no
            ' rows were found.
            TSValue_DataAdapter.Dispose()
            TSSettings_DataAdapter.Dispose()
            TSValue_DataSet.Dispose()
            TSValue_CmdBuilder.Dispose()
        End Try

    End Function


    Public Function InsertPreTestNotes(ByVal MachineNumber As String, ByVal asset_uuid As String, ByVal asset_org_site As String, ByRef AccessOleConnection As OleDbConnection, ByVal ifilenum As Short) As Boolean
        '**** GET VALUES FROM Access ****
        Dim msg_id As String = ""
        ' Copies the machine's Access notes into messages. Each message is written by
        ' InsertTbl_Messages, InsertTbl_msg_chr_data and InsertTbl_asset_msgs under one msg_id
        ' from CreateMsgId. Before the first note that passes the filters, two heading messages
        ' are written, plus four more fixed ones for motor type 4. After that, each kept note
        ' becomes its own message, typed by its corrected test type. msg_id is declared outside
        ' Try so the catch can log the last id in use.
        Try
            Dim strAccessQuery As String
            Dim NotesDataSet As New DataSet
            Dim drNotes As DataRow
            Dim gmt As String
            Dim sObjGUID As String
            Dim AssetId As String
            Dim TestType As String = ""
            Dim bIsDupRecTmp As Boolean = False 'Default
            Dim bIsPumpPremTestNote As Boolean = False 'Default
            Dim strMsg As String
            Dim objGUID As Guid

            ' Notes and Machine are joined on KeyVal so each note row carries the motor type the
            ' filters below depend on. The machine number is bound to the positional ? parameter.
            strAccessQuery = "SELECT [Notes].[Notes], [Notes].[Test Type], [Machine].[MtrType] " & "From [" & mGlobal_sOrigDB & "].[Notes] INNER JOIN [" & mGlobal_sOrigDB & "].[Machine] ON Notes.KeyVal = Machine.KeyVal " & "Where ([Notes].KeyVal = ?)"

            Dim AccessDataAdapter As New OleDbDataAdapter(strAccessQuery, AccessOleConnection)
            AccessDataAdapter.SelectCommand.Parameters.AddWithValue("@KeyVal", If(MachineNumber, ""))
            AccessDataAdapter.Fill(NotesDataSet, "PreTestNotes")

            ' This fixed asset id and the empty Guid's text are passed into every message this
            ' method writes.
            AssetId = "000003F0066FD34F"

            objGUID = Guid.Empty
            sObjGUID = objGUID.ToString
            ' Notes with test type 3 or 5 are skipped. So are motor type 4 notes with test type
            ' 11, 13, 15, 16, 17 or 18; for example, a type-4 note with test type 12 is kept. The
            ' comparisons are late-bound on the DataRow values, which Option Strict Off allows.
            For Each drNotes In NotesDataSet.Tables("PreTestNotes").Rows

                'Let's take care of the non-Primary Ckt Pre-Test Notes
                If (drNotes.Item("Test Type") = 3 Or drNotes.Item("Test Type") = 5) Then
                    'Not to import anything
                Else
                    If ((drNotes.Item("MtrType") = 4 And drNotes.Item("Test Type") = 11) Or (drNotes.Item("MtrType") = 4 And drNotes.Item("Test Type") = 13) Or (drNotes.Item("MtrType") = 4 And drNotes.Item("Test Type") = 15) Or (drNotes.Item("MtrType") = 4 And drNotes.Item("Test Type") = 16) Or (drNotes.Item("MtrType") = 4 And drNotes.Item("Test Type") = 17) Or (drNotes.Item("MtrType") = 4 And drNotes.Item("Test Type") = 18)) Then
                        'Not needed
                    Else
                        'Grab msg_id for tbl_messages
                        gmt = clsUtil.GetNowGMT()
                        ' bIsDupRecTmp makes the two heading messages appear once per call, on the
                        ' first kept note, not once per note. Example: three kept notes for a
                        ' type-2 motor give 2 headings plus 3 note messages.
                        If (bIsDupRecTmp = False) Then
                            msg_id = CreateMsgId()
                            'Insert into tbl_messages, tbl_msg_chr_data, tbl_asset_msgs
                            'Use Pretest Supportive Note that goes along with 1-2 but only for Test Type 6-11 & 20-22
                            strMsg = GetReconPreTestMsg(drNotes.Item("MtrType"), 17, ifilenum)
                            ' Heading number 17: GetReconPreTestMsg supplies the text for the
                            ' motor type. Every message in this method passes 1 and 8, the label
                            ' "Pretest Note", and gmt as both timestamps.
                            Call InsertTbl_Messages(msg_id, 1, 8, AssetId, sObjGUID, "Pretest Note", gmt, strMsg, gmt, ifilenum)
                            Call InsertTbl_msg_chr_data(msg_id, 2, 17, gmt, ifilenum)
                            Call InsertTbl_asset_msgs(msg_id, asset_uuid, asset_org_site, gmt, ifilenum)

                            'Initial Pre-Test Note
                            msg_id = CreateMsgId()
                            ' Motor type 4 uses heading number 18 and every other type uses 16.
                            ' The same number goes into the message text lookup and its
                            ' characteristic row, so the two stay matched.
                            If (drNotes.Item("MtrType") = 4) Then
                                strMsg = GetReconPreTestMsg(drNotes.Item("MtrType"), 18, ifilenum)
                            Else
                                strMsg = GetReconPreTestMsg(drNotes.Item("MtrType"), 16, ifilenum)
                            End If
                            Call InsertTbl_Messages(msg_id, 1, 8, AssetId, sObjGUID, "Pretest Note", gmt, strMsg, gmt, ifilenum)
                            If (drNotes.Item("MtrType") = 4) Then
                                Call InsertTbl_msg_chr_data(msg_id, 2, 18, gmt, ifilenum) 'Initial Pre-Test Note
                            Else
                                Call InsertTbl_msg_chr_data(msg_id, 2, 16, gmt, ifilenum) 'Initial Pre-Test Note
                            End If
                            Call InsertTbl_asset_msgs(msg_id, asset_uuid, asset_org_site, gmt, ifilenum)
                            'Continue to enter in specific pretest notes
                            bIsDupRecTmp = True
                        End If

                        ' bIsPumpPremTestNote adds headings 19 through 22 once per call, on the
                        ' first kept note whose motor type is 4. Example: a type-4 motor with two
                        ' kept notes gives 2 + 4 + 2 = 8 messages.
                        If (bIsPumpPremTestNote = False And drNotes.Item("MtrType") = 4) Then
                            'Use Pretest Supportive Note that goes along with 1-2 but only for Test Type 6-11 & 20-22
                            'New mm/pump premob inspection import of non-electrical tt's from pm
                            msg_id = CreateMsgId()
                            strMsg = GetReconPreTestMsg(drNotes.Item("MtrType"), 19, ifilenum)
                            Call InsertTbl_Messages(msg_id, 1, 8, AssetId, sObjGUID, "Pretest Note", gmt, strMsg, gmt, ifilenum)
                            Call InsertTbl_msg_chr_data(msg_id, 2, 19, gmt, ifilenum)
                            Call InsertTbl_asset_msgs(msg_id, asset_uuid, asset_org_site, gmt, ifilenum)
                            'Use Pretest Supportive Note that goes along with 1-2 but only for Test Type 6-11 & 20-22
                            msg_id = CreateMsgId()
                            strMsg = GetReconPreTestMsg(drNotes.Item("MtrType"), 20, ifilenum)
                            Call InsertTbl_Messages(msg_id, 1, 8, AssetId, sObjGUID, "Pretest Note", gmt, strMsg, gmt, ifilenum)
                            Call InsertTbl_msg_chr_data(msg_id, 2, 20, gmt, ifilenum)
                            Call InsertTbl_asset_msgs(msg_id, asset_uuid, asset_org_site, gmt, ifilenum)
                            'Use Pretest Supportive Note that goes along with 1-2 but only for Test Type 6-11 & 20-22
                            msg_id = CreateMsgId()
                            strMsg = GetReconPreTestMsg(drNotes.Item("MtrType"), 21, ifilenum)
                            Call InsertTbl_Messages(msg_id, 1, 8, AssetId, sObjGUID, "Pretest Note", gmt, strMsg, gmt, ifilenum)
                            Call InsertTbl_msg_chr_data(msg_id, 2, 21, gmt, ifilenum)
                            Call InsertTbl_asset_msgs(msg_id, asset_uuid, asset_org_site, gmt, ifilenum)
                            'Use Pretest Supportive Note that goes along with 1-2 but only for Test Type 6-11 & 20-22
                            msg_id = CreateMsgId()
                            strMsg = GetReconPreTestMsg(drNotes.Item("MtrType"), 22, ifilenum)
                            Call InsertTbl_Messages(msg_id, 1, 8, AssetId, sObjGUID, "Pretest Note", gmt, strMsg, gmt, ifilenum)
                            Call InsertTbl_msg_chr_data(msg_id, 2, 22, gmt, ifilenum)
                            Call InsertTbl_asset_msgs(msg_id, asset_uuid, asset_org_site, gmt, ifilenum)
                            'Continue to enter in specific pretest notes
                            bIsPumpPremTestNote = True
                        End If

                        ' TestType starts empty and is passed to GetCorrectedTestType together
                        ' with the note's test and motor types. Whatever it holds afterwards is
                        ' written as the note's characteristic, so the message is typed by that
                        ' value rather than by the Access column directly.
                        Call GetCorrectedTestType(AccessOleConnection, drNotes.Item("Test Type"), drNotes.Item("MtrType"), TestType, ifilenum)
                        'Need to make sure that we only insert Pre-Test equip notes for test types that we have for XL
                        'Need to make sure we are using the correct test type
                        msg_id = CreateMsgId()
                        ' An empty id skips only this note by jumping to the label before Next.
                        ' Headings already written in this pass stay in place.
                        If (msg_id = "") Then
                            GoTo NextPreTestNote
                        Else
                            ' The note's own Access text becomes the message body.
                            Call InsertTbl_Messages(msg_id, 1, 8, AssetId, sObjGUID, "Pretest Note", gmt, drNotes.Item("Notes"), gmt, ifilenum)
                            Call InsertTbl_msg_chr_data(msg_id, 2, TestType, gmt, ifilenum)
                            Call InsertTbl_asset_msgs(msg_id, asset_uuid, asset_org_site, gmt, ifilenum)
                        End If
                    End If
                End If
NextPreTestNote:
            Next drNotes
            ' Disposal of the Access adapter runs only on the success path.
            AccessDataAdapter.Dispose()

        Catch ex As Exception
            ' Logs the last msg_id so a partly written note set can be traced. The three inserts
            ' for a message are separate calls, so messages written before the failure remain.
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertPreTestNotes: " & Err.Description & vbCrLf & "Number: " & CStr(Err.Number) & vbCrLf & "Source: " & Err.Source & vbCrLf & "AssetOrgSite: " & asset_org_site & " asset_uuid:" & asset_uuid & " msg_id:" & msg_id & vbCrLf)
            InsertPreTestNotes = False
        End Try

    End Function

End Class
