' Copies one machine's test setup values from a legacy database, read over an OLE DB connection,
' into rows of the SQL Server table ts_asset_num_data. SQL Server supplies the section and
' test-type pairs for the asset type, and each pair is mapped to a legacy MtrSection number. For
' each pair, the reference tables give an ordered list of test points, their wv_ts_name values
' become the column list of a query on the legacy Test Setup table, and points and fetched columns
' are then walked in step by index. Values are normalised or replaced by fixed ones, some pairs
' get extra fixed rows, and each pair's rows are inserted through a command builder before the
' next pair starts.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Object

Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports pjtConvert.mGlobal
Imports pjtConvert.clsUtil
Imports pjtConvert.clsProgress
Imports pjtConvert.clsSNLText

Partial Public Class clsconvert
    ''' <summary>
    ''' Returns True after every section/type pair for the asset type has been written, and False
    ''' after any exception, which is logged to the already open file number ifilenum. Each pair's
    ''' rows are sent by their own Update call, so pairs finished before a failure stay inserted.
    ''' AssetType is a string but is also compared with the number 4, which works because Option
    ''' Strict is Off.
    ''' </summary>
    Public Function InsertTSValues(ByRef AccessOleConnection As OleDb.OleDbConnection, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByVal MachineNumber As String, ByVal ifilenum As Short, Optional ByVal AssetType As String = "") As Boolean
        Dim SNLText As String = ""
        ' When True, the row for the current point takes DataDs instead of the fetched column
        ' value; it is reset after each general-branch row.
        Dim ConvertVal As Boolean
        ' Loop counter for the three phase-configuration rows: 0 is the A code, 1 the B code and 2
        ' the C/residual code.
        Dim TermTSCnt As Short
        ' Legacy MtrSection number used in the Test Setup query's WHERE clause; it keeps its last
        ' value when a section id has no mapping.
        Dim ConverTestSectID As Short
        Dim TSValueOleDbAdapter As OleDb.OleDbDataAdapter
        Dim TSValuesDs As New DataSet
        'DataSet containing the TestSetup data 
        Dim TSPointsDs As New DataSet
        'DataSet containing the test points
        Dim FlaDs As New DataSet
        'DataSet containing the FLA
        Dim AccessConvertRow As DataRow
        Dim TSPointOleDbAdapter As OleDb.OleDbDataAdapter
        ' Holds a value computed from the fetched column (Def LowLimit, Def LowLimitUsed) that
        ' replaces it when ConvertVal is set.
        Dim DataDs As Single
        ' One timestamp for the whole call, so every inserted row carries the same
        ' gmt_last_updated.
        Dim ProcessNowMilitaryHour As String = ""
        Dim BelmeMexSectID As Short
        Dim BelmeMexTypeID As Short
        ' Used as a flag even where 0 or 1 is assigned: False allows the next DefPreTriggerFact
        ' column to be aliased as 'TriggerFactor'. It is not reset per section, only by the 0/-1
        ' case below.
        Dim TriggerFactor As Boolean
        ' Set after the first FLA-branch row and never cleared in the call, so the type-12
        ' 'TriggerFactor' condition can only match before that row.
        Dim ElecNZTFactor As Boolean
        ' Limits phase-configuration rows to one set per section; it is cleared at the end of each
        ' section.
        Dim PhaseConfigDone As Boolean
        ' These three hold the ts_id values for the A, B and C phase rows, chosen by test type and
        ' section.
        Dim TSValueACondCodeCnt As Short
        Dim TSValueBCondCodeCnt As Short
        Dim TSValueCCondCodeCnt As Short
        ' These three hold the data values written with those ids, chosen from the legacy phase
        ' configuration value.
        Dim TSValueANCondCode As Single
        Dim TSValueBNCondCode As Single
        Dim TSValueResidualCondCode As Single

        Try

            ' The three flags below are declared outside the section loop, so each fixed SCADA row
            ' set is added at most once per call, not once per section.
            ConvertVal = False
            Dim slipMultCnt As Boolean = False
            Dim FrequencyCnt As Boolean = False
            Dim maxTorqueCnt As Boolean = False


            If MachineNumber.Trim = "031012002022:052897104341".Trim Then
                Dim stop1 As Boolean = False
            End If

            If MachineNumber.Trim = "030231000209:031299143819".Trim Then
                Dim stop3 As Boolean = False
            End If

            ' DoEvents lets the progress label repaint, because the conversion runs on the UI
            ' thread.
            _progressFormInstance.lblProgress.Text = "Inserting Test Setup Values"
            System.Windows.Forms.Application.DoEvents()

            'Processing Now converted times to insert in asset data for the test setup sections and test types
            ProcessNowMilitaryHour = clsUtil.GetNowGMT()
            'Get the data rows into our dataset and dataadapter
            SNLText = "SELECT distinct ref_BelmeMex_ts_setup.test_type_id, ref_BelmeMex_ts_setup.belmemex_as_sect_id, ref_BelmeMex_asset_type.belmemex_as_type_id FROM ref_BelmeMex_as_sect_type INNER JOIN ref_BelmeMex_asset_type ON ref_BelmeMex_as_sect_type.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id INNER JOIN ref_BelmeMex_ts_setup ON ref_BelmeMex_as_sect_type.belmemex_as_sect_id = ref_BelmeMex_ts_setup.belmemex_as_sect_id Where ref_BelmeMex_asset_type.belmemex_as_type_id = @AssetType and ref_BelmeMex_ts_setup.test_type_id <> 4"
            ' DISTINCT gives each section/type pair once, and test type 4 is excluded; the asset
            ' type is passed as a parameter.
            Dim sectAdap As New SqlDataAdapter(SNLText, _sqlConnection)
            sectAdap.SelectCommand.Parameters.AddWithValue("@AssetType", AssetType)
            Dim sectDS As New DataSet
            sectAdap.Fill(sectDS, "TestSections")

            For Each row As DataRow In sectDS.Tables(0).Rows
                Dim SectionGroup As Integer
                BelmeMexSectID = row.Item("belmemex_as_sect_id")
                BelmeMexTypeID = row.Item("test_type_id")

                ' Test types 11 to 16 always read legacy section 51. For other types, section ids
                ' map in pairs, e.g. 1 or 17 gives 11 and 5 or 21 gives 44. Ids outside 1 to 8 and
                ' 17 to 24 leave ConverTestSectID as it was, which is 0 on the first pair.
                Select Case BelmeMexTypeID
                    Case 11, 12, 13, 14, 15, 16
                        SectionGroup = 2
                        ConverTestSectID = 51
                    Case Else
                        SectionGroup = 1
                        Select Case BelmeMexSectID
                            Case Is = 1, 17
                                ConverTestSectID = 11
                            Case Is = 2, 18
                                ConverTestSectID = 21
                            Case Is = 3, 19
                                ConverTestSectID = 22
                            Case Is = 4, 20
                                ConverTestSectID = 45
                            Case Is = 5, 21
                                ConverTestSectID = 44
                            Case Is = 6, 22
                                ConverTestSectID = 32
                            Case Is = 7, 23
                                ConverTestSectID = 33
                            Case Is = 8, 24
                                ConverTestSectID = 31
                        End Select
                End Select

                'Get the new table values table "Row" data
                SNLText = "select * from ts_asset_num_data where 0 = 1"
                ' The 0 = 1 filter returns no rows but fills the table with the columns of
                ' ts_asset_num_data. The same adapter's select later lets the command builder
                ' produce the INSERT.
                Dim tableDOleDbAdapter As New SqlDataAdapter(SNLText, _sqlConnection)
                Dim convertTSValuesDs As New DataSet
                tableDOleDbAdapter.Fill(convertTSValuesDs, "TSValues")
                ' Each new row gets its own UUID (the table's key), as the other inserts give theirs.
                AddHandler convertTSValuesDs.Tables(0).TableNewRow, Sub(sender, e) e.Row("UUID") = Guid.NewGuid

                ' For type 15 on an asset type other than 4, one extra row with value 1 is written
                ' for the first point, by ts_list_id, that has no wv_ts_name. If no such point
                ' exists, Rows(0) throws and the method returns False.
                If BelmeMexTypeID = 15 And Not AssetType = 4 Then ' 4 = Nema_Generator
                    SNLText = "SELECT ref_BelmeMex_ts_setup.belmemex_as_type_id, ref_BelmeMex_ts_setup.belmemex_as_sect_id, ref_BelmeMex_ts_setup.ts_nc_id,ref_BelmeMex_ts_nc_type.wv_ts_name, ref_BelmeMex_ts_setup.test_type_id, ref_BelmeMex_ts_setup.ts_list_id, " & _
                               " ref_BelmeMex_ts_setup.ts_id, ref_BelmeMex_ts_nc_type.ts_point_name, ref_BelmeMex_ts_nc_type.ts_point_name_abbr FROM " & _
                        "ref_BelmeMex_ts_nc_type INNER JOIN ref_BelmeMex_ts_setup ON ref_BelmeMex_ts_nc_type.ts_nc_id = ref_BelmeMex_ts_setup.ts_nc_id Where (((ref_BelmeMex_ts_setup.belmemex_as_sect_id) = " & BelmeMexSectID & ") And ((ref_BelmeMex_ts_setup.test_type_id) = " & BelmeMexTypeID & ")) and ref_BelmeMex_ts_nc_type.rstat_type_code = 1 and wv_ts_name is null order by ts_list_id"

                    ''Get The test points
                    'Creating DataAdapter for the table
                    TSPointOleDbAdapter = New OleDb.OleDbDataAdapter(SNLText, AccessOleConnection)
                    'Fill the DataSet with the values from the table
                    TSPointOleDbAdapter.Fill(TSPointsDs, "TSPoints")

                    Dim AccessConvertRow12 As DataRow

                    AccessConvertRow12 = convertTSValuesDs.Tables(0).NewRow()
                    AccessConvertRow12.Item("asset_org_site") = AssetOrgSite
                    AccessConvertRow12.Item("asset_uuid") = AssetUUId
                    AccessConvertRow12.Item("ts_id") = TSPointsDs.Tables(0).Rows(0).Item("ts_id")
                    AccessConvertRow12.Item("data_value") = 1
                    AccessConvertRow12.Item("gmt_last_updated") = ProcessNowMilitaryHour
                    AccessConvertRow12.Item("last_upd_db_site") = mGlobal_iSiteCode
                    AccessConvertRow12.Item("last_upd_db_id") = mGlobal_iDbId
                    AccessConvertRow12.Item("rstat_type_code") = 1
                    convertTSValuesDs.Tables(0).Rows.Add(AccessConvertRow12)
                    ' Fill appends to an existing table, so the dataset is replaced to keep these
                    ' rows out of the point list loaded next.
                    TSPointsDs = New DataSet
                End If

                ' Only points with a wv_ts_name are loaded, ordered by ts_list_id. That order
                ' fixes the column order of the legacy query built below, and rowCount relies on
                ' it.
                SNLText = "SELECT ref_BelmeMex_ts_setup.belmemex_as_type_id, ref_BelmeMex_ts_setup.belmemex_as_sect_id, ref_BelmeMex_ts_setup.ts_nc_id, ref_BelmeMex_ts_nc_type.wv_ts_name, ref_BelmeMex_ts_setup.test_type_id, ref_BelmeMex_ts_setup.ts_list_id, " & _
                           " ref_BelmeMex_ts_setup.ts_id, ref_BelmeMex_ts_nc_type.ts_point_name, ref_BelmeMex_ts_nc_type.ts_point_name_abbr FROM " & _
                    "ref_BelmeMex_ts_nc_type INNER JOIN ref_BelmeMex_ts_setup ON ref_BelmeMex_ts_nc_type.ts_nc_id = ref_BelmeMex_ts_setup.ts_nc_id Where (((ref_BelmeMex_ts_setup.belmemex_as_sect_id) = " & BelmeMexSectID & ") And ((ref_BelmeMex_ts_setup.test_type_id) = " & BelmeMexTypeID & ")) and ref_BelmeMex_ts_nc_type.rstat_type_code = 1  and wv_ts_name is not null order by ts_list_id"

                ''Get The test points
                'Creating DataAdapter for the table
                TSPointOleDbAdapter = New OleDb.OleDbDataAdapter(SNLText, AccessOleConnection)
                'Fill the DataSet with the values from the table
                TSPointOleDbAdapter.Fill(TSPointsDs, "TSPoints")


                ' The column list is built from the points, e.g. DefRotation and Def LowLimit give
                ' "Select [DefRotation], [Def LowLimit] from [db].[Test Setup] where Keyval = ?
                ' and MtrSection = 11".
                SNLText = "Select "

                For Each AccessConvertRow In TSPointsDs.Tables(0).Rows
                    ' Only the first DefPreTriggerFact while the flag is False is aliased. The
                    ' alias renames the result column but keeps its position, so rowCount indexing
                    ' still lines up.
                    If AccessConvertRow.Item("wv_ts_name") = "DefPreTriggerFact" And TriggerFactor = 0 Then
                        SNLText = SNLText & "[" & "DefPreTriggerFact] as 'TriggerFactor', "
                        TriggerFactor = True
                    Else
                        SNLText = SNLText & "[" & AccessConvertRow.Item("wv_ts_name") & "], "
                    End If
                Next

                ' Left removes the trailing ", ". The point list must hold at least one row, or
                ' the statement is malformed and Fill throws into the Catch.
                SNLText = Left(SNLText, Len(SNLText) - 2) & _
                            " from [" & mGlobal.mGlobal_sOrigDB & "].[Test Setup]" & _
                            " where Keyval = ? and MtrSection = " & ConverTestSectID

                TSValueOleDbAdapter = New OleDb.OleDbDataAdapter(SNLText, AccessOleConnection)
                ' OLE DB placeholders are positional, so the value binds to the single ? by order;
                ' the parameter name does not matter.
                TSValueOleDbAdapter.SelectCommand.Parameters.AddWithValue("@Keyval", MachineNumber)

                'Fill the DataSet with the values from the table
                TSValueOleDbAdapter.Fill(TSValuesDs, "TSValues")

                ' Column index into the fetched row for the current point. It advances after every
                ' point, whatever branch runs, so the point and its column stay paired.
                Dim rowCount As Integer = 0

                For Each AccessConvertRow In TSPointsDs.Tables(0).Rows
                    ' The fixed rows below are extra: the current point is still handled by the
                    ' branches that follow. Type 21 section 4 gets the
                    ' DefRotationSCADA/RotationSCADAInvert pair, and type 22 sections 4 and 5 each
                    ' get one row.
                    If BelmeMexTypeID = 21 And BelmeMexSectID = 4 And Not slipMultCnt Then
                        Dim SCADAValueRow As DataRow
                        'Insert a 1 into DefRotationSCADA
                        SCADAValueRow = convertTSValuesDs.Tables(0).NewRow()
                        SCADAValueRow.Item("asset_org_site") = AssetOrgSite
                        SCADAValueRow.Item("asset_uuid") = AssetUUId
                        SCADAValueRow.Item("ts_id") = 593
                        SCADAValueRow.Item("data_value") = 1
                        SCADAValueRow.Item("gmt_last_updated") = ProcessNowMilitaryHour
                        SCADAValueRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                        SCADAValueRow.Item("last_upd_db_id") = mGlobal_iDbId
                        SCADAValueRow.Item("rstat_type_code") = 1
                        convertTSValuesDs.Tables(0).Rows.Add(SCADAValueRow)

                        'Insert a 0 into RotationSCADAInvert
                        SCADAValueRow = convertTSValuesDs.Tables(0).NewRow()
                        SCADAValueRow.Item("asset_org_site") = AssetOrgSite
                        SCADAValueRow.Item("asset_uuid") = AssetUUId
                        SCADAValueRow.Item("ts_id") = 595
                        SCADAValueRow.Item("data_value") = 0
                        SCADAValueRow.Item("gmt_last_updated") = ProcessNowMilitaryHour
                        SCADAValueRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                        SCADAValueRow.Item("last_upd_db_id") = mGlobal_iDbId
                        SCADAValueRow.Item("rstat_type_code") = 1
                        convertTSValuesDs.Tables(0).Rows.Add(SCADAValueRow)
                        slipMultCnt = True
                    ElseIf BelmeMexTypeID = 22 And BelmeMexSectID = 4 And Not FrequencyCnt Then
                        Dim SCADAValueRow As DataRow

                        'Insert 0 into AC_Frequ_Sensor
                        SCADAValueRow = convertTSValuesDs.Tables(0).NewRow()
                        SCADAValueRow.Item("asset_org_site") = AssetOrgSite
                        SCADAValueRow.Item("asset_uuid") = AssetUUId
                        SCADAValueRow.Item("ts_id") = 578
                        SCADAValueRow.Item("data_value") = 0
                        SCADAValueRow.Item("gmt_last_updated") = ProcessNowMilitaryHour
                        SCADAValueRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                        SCADAValueRow.Item("last_upd_db_id") = mGlobal_iDbId
                        SCADAValueRow.Item("rstat_type_code") = 1
                        convertTSValuesDs.Tables(0).Rows.Add(SCADAValueRow)
                        FrequencyCnt = True

                    ElseIf BelmeMexTypeID = 22 And BelmeMexSectID = 5 And Not maxTorqueCnt Then
                        Dim SCADAValueRow As DataRow

                        'Insert 0 into rms_torque
                        SCADAValueRow = convertTSValuesDs.Tables(0).NewRow()
                        SCADAValueRow.Item("asset_org_site") = AssetOrgSite
                        SCADAValueRow.Item("asset_uuid") = AssetUUId
                        SCADAValueRow.Item("ts_id") = 585
                        SCADAValueRow.Item("data_value") = 0
                        SCADAValueRow.Item("gmt_last_updated") = ProcessNowMilitaryHour
                        SCADAValueRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                        SCADAValueRow.Item("last_upd_db_id") = mGlobal_iDbId
                        SCADAValueRow.Item("rstat_type_code") = 1
                        convertTSValuesDs.Tables(0).Rows.Add(SCADAValueRow)
                        maxTorqueCnt = True
                    End If

                    ' The first DefPhaseConfiguration point of a type-13 or type-16 section is
                    ' written as three rows with ids chosen here, not as its own ts_id. Sections 9
                    ' to 11 and unlisted ones keep the previous ids, which are 0 if none were set
                    ' yet.
                    If (BelmeMexTypeID = 13 Or BelmeMexTypeID = 16) And Not PhaseConfigDone And AccessConvertRow.Item("wv_ts_name") = "DefPhaseConfiguration" Then
                        If BelmeMexTypeID = 13 Then
                            Select Case BelmeMexSectID
                                Case Is = 1
                                    'get a,b,c condition codes
                                    TSValueACondCodeCnt = 643
                                    TSValueBCondCodeCnt = 644
                                    TSValueCCondCodeCnt = 657
                                Case Is = 2
                                    TSValueACondCodeCnt = 672
                                    TSValueBCondCodeCnt = 673
                                    TSValueCCondCodeCnt = 675
                                Case Is = 8
                                    TSValueACondCodeCnt = 679
                                    TSValueBCondCodeCnt = 680
                                    TSValueCCondCodeCnt = 693
                                Case Is = 12
                                    TSValueACondCodeCnt = 181
                                    TSValueBCondCodeCnt = 182
                                    TSValueCCondCodeCnt = 213
                                Case Is = 13
                                    TSValueACondCodeCnt = 334
                                    TSValueBCondCodeCnt = 335
                                    TSValueCCondCodeCnt = 348
                                Case Is = 14
                                    TSValueACondCodeCnt = 373
                                    TSValueBCondCodeCnt = 374
                                    TSValueCCondCodeCnt = 376
                                Case Is = 15
                                    TSValueACondCodeCnt = 390
                                    TSValueBCondCodeCnt = 391
                                    TSValueCCondCodeCnt = 404
                                Case Is = 16
                                    TSValueACondCodeCnt = 417
                                    TSValueBCondCodeCnt = 418
                                    TSValueCCondCodeCnt = 428
                                Case Is = 9
                                Case Is = 10
                                Case Is = 11
                            End Select
                        ElseIf BelmeMexTypeID = 16 Then
                            'get residual, b-n and a-n condition codes
                            Select Case BelmeMexSectID
                                Case Is = 1
                                    TSValueACondCodeCnt = 761
                                    TSValueBCondCodeCnt = 760
                                    TSValueCCondCodeCnt = 759
                                Case Is = 2
                                    TSValueACondCodeCnt = 768
                                    TSValueBCondCodeCnt = 767
                                    TSValueCCondCodeCnt = 766
                                Case Is = 8
                                    TSValueACondCodeCnt = 775
                                    TSValueBCondCodeCnt = 774
                                    TSValueCCondCodeCnt = 773
                                Case Is = 12
                                    TSValueACondCodeCnt = 270
                                    TSValueBCondCodeCnt = 267
                                    TSValueCCondCodeCnt = 271
                                Case Is = 13
                                    TSValueACondCodeCnt = 352
                                    TSValueBCondCodeCnt = 353
                                    TSValueCCondCodeCnt = 355
                                Case Is = 14
                                    TSValueACondCodeCnt = 381
                                    TSValueBCondCodeCnt = 382
                                    TSValueCCondCodeCnt = 377
                                Case Is = 15
                                    TSValueACondCodeCnt = 408
                                    TSValueBCondCodeCnt = 409
                                    TSValueCCondCodeCnt = 411
                                Case Is = 16
                                    TSValueACondCodeCnt = 432
                                    TSValueBCondCodeCnt = 433
                                    TSValueCCondCodeCnt = 429
                                Case Is = 9
                                Case Is = 10
                                Case Is = 11
                            End Select
                        End If

                        ' The legacy value selects the three data values, e.g. 3 gives A=2, B=100,
                        ' C=1, and 100 gives 1, 100, 0. For 0 the choice depends on whether
                        ' voltage exceeds 600. A null or unlisted value keeps the values from the
                        ' last phase row set, or 0.
                        If Not IsDBNull(TSValuesDs.Tables(0).Rows(0).Item(rowCount)) Then
                        Select Case TSValuesDs.Tables(0).Rows(0).Item(rowCount)
                            Case 1
                                TSValueANCondCode = 1
                                TSValueBNCondCode = 1
                                TSValueResidualCondCode = 0
                            Case 2
                                TSValueANCondCode = 2
                                TSValueBNCondCode = 100
                                TSValueResidualCondCode = 0
                            Case 3
                                TSValueANCondCode = 2
                                TSValueBNCondCode = 100
                                TSValueResidualCondCode = 1
                            Case 4
                                TSValueANCondCode = 2
                                TSValueBNCondCode = 100
                                TSValueResidualCondCode = 2
                            Case 5
                                TSValueANCondCode = 2
                                TSValueBNCondCode = 100
                                TSValueResidualCondCode = 3
                            Case 100
                                TSValueANCondCode = 1
                                TSValueBNCondCode = 100
                                TSValueResidualCondCode = 0
                            Case 0
                                If voltage > 600 Then
                                    TSValueANCondCode = 2
                                    TSValueBNCondCode = 100
                                    TSValueResidualCondCode = 0
                                Else
                                    TSValueANCondCode = 1
                                    TSValueBNCondCode = 1
                                    TSValueResidualCondCode = 0
                                End If
                        End Select
                        End If

                        ' Writes A, B, then C: each id is paired with the value of the same
                        ' position.
                        For TermTSCnt = 0 To 2
                            Dim SCADAValueRow As DataRow
                            SCADAValueRow = convertTSValuesDs.Tables(0).NewRow()
                            SCADAValueRow.Item("asset_org_site") = AssetOrgSite
                            SCADAValueRow.Item("asset_uuid") = AssetUUId
                            If TermTSCnt = 0 Then
                                SCADAValueRow.Item("ts_id") = TSValueACondCodeCnt
                                SCADAValueRow.Item("data_value") = TSValueANCondCode
                            ElseIf TermTSCnt = 1 Then
                                SCADAValueRow.Item("ts_id") = TSValueBCondCodeCnt
                                SCADAValueRow.Item("data_value") = TSValueBNCondCode
                            Else
                                SCADAValueRow.Item("ts_id") = TSValueCCondCodeCnt
                                SCADAValueRow.Item("data_value") = TSValueResidualCondCode
                            End If
                            SCADAValueRow.Item("gmt_last_updated") = ProcessNowMilitaryHour
                            SCADAValueRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                            SCADAValueRow.Item("last_upd_db_id") = mGlobal_iDbId
                            SCADAValueRow.Item("rstat_type_code") = 1
                            convertTSValuesDs.Tables(0).Rows.Add(SCADAValueRow)
                        Next
                        ' A later DefPhaseConfiguration point in the same section falls through to
                        ' the branches below instead.
                        PhaseConfigDone = True

                    ElseIf (BelmeMexTypeID = 12 And Not ElecNZTFactor And AccessConvertRow.Item("wv_ts_name") = "'TriggerFactor'") Or
                            AccessConvertRow.Item("wv_ts_name") = "DefPreTriggerFact" Or AccessConvertRow.Item("wv_ts_name") = "DefStartUpChan" _
                        Or AccessConvertRow.Item("wv_ts_name") = "DefStartUpLen" Then
                        ' This branch covers DefPreTriggerFact, DefStartUpChan and DefStartUpLen,
                        ' plus a point literally named 'TriggerFactor' in type 12 before
                        ' ElecNZTFactor is set. It reads FLA from the legacy Machine table for the
                        ' proportional trigger factor.
                        SNLText = "SELECT FLA From [" & mGlobal.mGlobal_sOrigDB & "].Machine WHERE KeyVal=?"
                        Dim OleDbAdapter As New OleDb.OleDbDataAdapter(SNLText, AccessOleConnection)
                        OleDbAdapter.SelectCommand.Parameters.AddWithValue("@KeyVal", MachineNumber)
                        'DataSet containing the FLA
                        OleDbAdapter.Fill(FlaDs, "FLA")
                        Dim AccessConvertRow2 As DataRow

                        Select Case AccessConvertRow.Item("wv_ts_name")
                            'Fix DefPreTriggerfact value if 0 or -1 set it to 1, else calculate it using the FLA
                            ' put value into the defpretriggerfact if it is 0 or -1
                            Case "DefPreTriggerFact"
                                ' Null becomes 1, and 0 or -1 becomes 1 and clears TriggerFactor.
                                ' Any other value becomes value/FLA: 0.5 is kept if it rounds to
                                ' 0.5, else the whole number is kept if it is 1 to 5, else 1. E.g.
                                ' 50/100 gives 0.5, 300/100 gives 3, 900/100 gives 9 and so 1.
                                If Not IsDBNull(TSValuesDs.Tables(0).Rows(0).Item(rowCount)) Then
                                    'reassigned pre trigger fact value to 1 if it is 0 in the tblTestSetup table
                                    If TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 0 Or TSValuesDs.Tables(0).Rows(0).Item(rowCount) = -1 Then
                                        TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                        TriggerFactor = 0
                                    Else 'Make a Proportional Trigger Fact Value
                                        Dim nan As Object

                                        nan = CDec(Math.Round(TSValuesDs.Tables(0).Rows(0).Item(rowCount) / FlaDs.Tables(0).Rows(0).Item("FLA"), 1))
                                        If nan = 0.5 Then
                                            TSValuesDs.Tables(0).Rows(0).Item(rowCount) = nan
                                        Else
                                            ' Math.Round rounds halves to even, so 250/100 = 2.5
                                            ' gives 2 and 350/100 = 3.5 gives 4.
                                            nan = Math.Round(TSValuesDs.Tables(0).Rows(0).Item(rowCount) / FlaDs.Tables(0).Rows(0).Item("FLA"))
                                            If nan = 1 Or nan = 2 Or nan = 3 Or nan = 4 Or nan = 5 Then
                                                TSValuesDs.Tables(0).Rows(0).Item(rowCount) = nan
                                            Else
                                                TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                            End If
                                        End If

                                        TriggerFactor = 1
                                        nan = Nothing

                                    End If
                                Else
                                    TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                End If
                            ' A null start-up channel becomes 0; any other value is kept.
                            Case "DefStartUpChan"
                                If IsDBNull(TSValuesDs.Tables(0).Rows(0).Item(rowCount)) Then
                                    TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 0
                                End If
                            ' Exactly 900, 1800, 2700 or 3600 become 15, 30, 45 or 60. Other
                            ' values from 900 to 3600 are kept as they are, and null or anything
                            ' outside the range becomes 15.
                            Case "DefStartUpLen"
                                If Not IsDBNull(TSValuesDs.Tables(0).Rows(0).Item(rowCount)) Then
                                    If TSValuesDs.Tables(0).Rows(0).Item(rowCount) >= 900 And TSValuesDs.Tables(0).Rows(0).Item(rowCount) <= 3600 Then
                                        If TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 900 Or TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1800 Or
                                            TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 2700 Or TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 3600 Then
                                            TSValuesDs.Tables(0).Rows(0).Item(rowCount) = TSValuesDs.Tables(0).Rows(0).Item(rowCount) / 60
                                        End If
                                    Else
                                        TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 15
                                    End If
                                Else
                                    TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 15
                                End If

                            ' Null becomes 2, 0 or -1 becomes 1, and anything else becomes 2.
                            Case "'TriggerFactor'"
                                If IsDBNull(TSValuesDs.Tables(0).Rows(0).Item(rowCount)) Then
                                    TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 2
                                Else
                                    If TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 0 Or TSValuesDs.Tables(0).Rows(0).Item(rowCount) = -1 Then
                                        TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                    Else
                                        TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 2
                                    End If
                                End If
                        End Select

                        'Insert the applicable test setup value into the new belmemex tables
                        AccessConvertRow2 = convertTSValuesDs.Tables(0).NewRow()
                        ' The row takes the point's ts_id and the fetched value as changed above.
                        AccessConvertRow2.Item("asset_org_site") = AssetOrgSite
                        AccessConvertRow2.Item("asset_uuid") = AssetUUId
                        AccessConvertRow2.Item("ts_id") = AccessConvertRow.Item("ts_id")
                        AccessConvertRow2.Item("data_value") = TSValuesDs.Tables(0).Rows(0).Item(rowCount)
                        AccessConvertRow2.Item("gmt_last_updated") = ProcessNowMilitaryHour
                        AccessConvertRow2.Item("last_upd_db_site") = mGlobal_iSiteCode
                        AccessConvertRow2.Item("last_upd_db_id") = mGlobal_iDbId
                        AccessConvertRow2.Item("rstat_type_code") = 1
                        convertTSValuesDs.Tables(0).Rows.Add(AccessConvertRow2)

                        ' A fresh dataset for each such point stops the FLA table gaining one row
                        ' per point, so Rows(0) keeps reading this machine's value.
                        FlaDs = New DataSet
                        ElecNZTFactor = 1
                    ElseIf BelmeMexTypeID = 19 And AccessConvertRow.Item("wv_ts_name") = "Def Freq" Then
                        Dim SCADAValueRow As DataRow
                        SCADAValueRow = convertTSValuesDs.Tables(0).NewRow()
                        SCADAValueRow.Item("asset_org_site") = AssetOrgSite
                        SCADAValueRow.Item("asset_uuid") = AssetUUId
                        If BelmeMexSectID = 4 Then
                            SCADAValueRow.Item("ts_id") = 603
                            SCADAValueRow.Item("data_value") = 60
                        Else
                            SCADAValueRow.Item("ts_id") = 596
                            SCADAValueRow.Item("data_value") = 60
                        End If
                        SCADAValueRow.Item("gmt_last_updated") = ProcessNowMilitaryHour
                        SCADAValueRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                        SCADAValueRow.Item("last_upd_db_id") = mGlobal_iDbId
                        SCADAValueRow.Item("rstat_type_code") = 1
                        convertTSValuesDs.Tables(0).Rows.Add(SCADAValueRow)
                    Else
                        ' The general branch fixes a few known columns and leaves the rest
                        ' unchanged. In each case here, a null becomes a default.
                        Select Case AccessConvertRow.Item("wv_ts_name")
                            Case "DefCurrentXfmr"
                                ' Null, 0 or -1 become 1; other current-transformer values are
                                ' kept.
                                If (IsDBNull(TSValuesDs.Tables(0).Rows(0).Item(rowCount))) Then
                                    TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                Else
                                    If AccessConvertRow.Item("wv_ts_name") = "DefCurrentXfmr" Then
                                        If TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 0 Or TSValuesDs.Tables(0).Rows(0).Item(rowCount) = -1 Then
                                            TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                        End If
                                    End If
                                End If
                            Case "DefPotentialXFMR"
                                'defPotentialXfmr
                                If TSValuesDs.Tables(0).Rows(0).Item(rowCount) Is System.DBNull.Value Then
                                    TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                Else
                                    If TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 0 Then
                                        TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                    Else
                                        TSValuesDs.Tables(0).Rows(0).Item(rowCount) = TSValuesDs.Tables(0).Rows(0).Item(rowCount) 'voltage
                                    End If
                                End If
                            Case "Def LowLimit"
                                ' The value is divided by 1000 and rounded to one decimal into
                                ' DataDs, e.g. 2345 gives 2.3; null gives 0.5. ConvertVal makes
                                ' the row use DataDs.
                                If TSValuesDs.Tables(0).Rows(0).Item(rowCount) Is System.DBNull.Value Then
                                    DataDs = 0.5
                                Else
                                    DataDs = CDec(Math.Round(TSValuesDs.Tables(0).Rows(0).Item(rowCount) / 1000, 1))
                                End If
                                ConvertVal = 1
                            Case "DefRotation"
                                ' Null and every value except -1 become 1, so only 1 and -1 are
                                ' written.
                                If TSValuesDs.Tables(0).Rows(0).Item(rowCount) Is System.DBNull.Value Then
                                    TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                Else
                                    If TSValuesDs.Tables(0).Rows(0).Item(rowCount) <> -1 Then
                                        TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1 ' set for clockwise
                                    End If
                                End If
                            Case "Def LowLimitUsed"
                                ' True is written as 1 and any other value as 2, both through
                                ' DataDs.
                                If TSValuesDs.Tables(0).Rows(0).Item(rowCount) = True Then
                                    DataDs = 1
                                    ConvertVal = 1
                                Else
                                    DataDs = 2
                                    ConvertVal = 1
                                End If
                            Case "DefPreTiggerLen"
                                ' Only 1, 5, 10, 15, 20 and 40 are kept; null or any other length
                                ' becomes 1.
                                If (IsDBNull(TSValuesDs.Tables(0).Rows(0).Item(rowCount))) Then
                                    TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                Else
                                    If TSValuesDs.Tables(0).Rows(0).Item(rowCount) <> 1 And TSValuesDs.Tables(0).Rows(0).Item(rowCount) <> 5 And TSValuesDs.Tables(0).Rows(0).Item(rowCount) <> 10 And TSValuesDs.Tables(0).Rows(0).Item(rowCount) <> 15 And TSValuesDs.Tables(0).Rows(0).Item(rowCount) <> 20 And TSValuesDs.Tables(0).Rows(0).Item(rowCount) <> 40 Then
                                        TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                    End If
                                End If
                            Case "'TriggerFactor'"
                                ' Same mapping as the FLA branch: null gives 2, 0 or -1 gives 1,
                                ' and other values give 2.
                                If (IsDBNull(TSValuesDs.Tables(0).Rows(0).Item(rowCount))) Then
                                    TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 2
                                Else
                                    If TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 0 Or TSValuesDs.Tables(0).Rows(0).Item(rowCount) = -1 Then
                                        TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 1
                                    Else
                                        TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 2
                                    End If
                                End If
                        End Select

                        Dim SCADAValueRow As DataRow
                        SCADAValueRow = convertTSValuesDs.Tables(0).NewRow()
                        SCADAValueRow.Item("asset_org_site") = AssetOrgSite
                        SCADAValueRow.Item("asset_uuid") = AssetUUId
                        SCADAValueRow.Item("ts_id") = AccessConvertRow.Item("ts_id")
                        ' A null carrier frequency defaults to 60 before the value is chosen
                        ' below.
                        If AccessConvertRow.Item("wv_ts_name") = "DefCarrierFreq" Then
                            If (IsDBNull(TSValuesDs.Tables(0).Rows(0).Item(rowCount))) Then
                                TSValuesDs.Tables(0).Rows(0).Item(rowCount) = 60
                            End If
                        End If

                        If AccessConvertRow.Item("ts_nc_id") = 24 Then
                            '60 should be forced in AC_Frequency
                            SCADAValueRow.Item("data_value") = 60
                        Else
                            ' IIf evaluates both arguments, which is harmless here because both
                            ' are plain values. ConvertVal picks DataDs over the fetched column.
                            SCADAValueRow.Item("data_value") = IIf(ConvertVal, DataDs, TSValuesDs.Tables(0).Rows(0).Item(rowCount))
                        End If

                        SCADAValueRow.Item("gmt_last_updated") = ProcessNowMilitaryHour ' for data insert time
                        SCADAValueRow.Item("last_upd_db_site") = mGlobal_iSiteCode
                        SCADAValueRow.Item("last_upd_db_id") = mGlobal_iDbId
                        SCADAValueRow.Item("rstat_type_code") = 1
                        convertTSValuesDs.Tables(0).Rows.Add(SCADAValueRow)
                        ' Cleared so a DataDs value set for one point is not reused for the next.
                        ConvertVal = 0
                    End If

                    rowCount = rowCount + 1

                Next

                ' After all points of a type-21 section, the first row of each listed ts_id gets a
                ' fixed value. This covers the 593/595 rows added above and any rows that came
                ' from points. Ids with no row are skipped, and the string literal in the filter
                ' is converted to ts_id's type by the DataTable expression.
                If BelmeMexTypeID = 21 Then
                    Dim rowx As DataRow()
                    rowx = convertTSValuesDs.Tables("TSValues").Select("ts_id = '593'")

                    If rowx.Length > 0 Then rowx(0).Item("data_Value") = 1

                    rowx = convertTSValuesDs.Tables("TSValues").Select("ts_id = '595'")

                    If rowx.Length > 0 Then rowx(0).Item("data_Value") = 0

                    rowx = convertTSValuesDs.Tables("TSValues").Select("ts_id = '591'")

                    If rowx.Length > 0 Then rowx(0).Item("data_Value") = 1

                    rowx = convertTSValuesDs.Tables("TSValues").Select("ts_id = '590'")

                    If rowx.Length > 0 Then rowx(0).Item("data_Value") = 1

                    rowx = convertTSValuesDs.Tables("TSValues").Select("ts_id = '592'")

                    If rowx.Length > 0 Then rowx(0).Item("data_Value") = 1

                    rowx = convertTSValuesDs.Tables("TSValues").Select("ts_id = '594'")

                    If rowx.Length > 0 Then rowx(0).Item("data_Value") = 1

                    rowx = convertTSValuesDs.Tables("TSValues").Select("ts_id = '589'")

                    If rowx.Length > 0 Then rowx(0).Item("data_Value") = 60
                End If

                'Insert the test setup data into the new data schema
                TSValuesDs = New DataSet
                PhaseConfigDone = False
                TSPointsDs = New DataSet
                ' The builder must exist before Update so the adapter can generate the INSERT from
                ' its schema-only select; Update sends every row added for this section.
                Dim tableDOleBuilder As New SqlClient.SqlCommandBuilder(tableDOleDbAdapter)
                tableDOleDbAdapter.Update(convertTSValuesDs, "TSValues")
                convertTSValuesDs.Dispose()
                tableDOleDbAdapter.Dispose()
                tableDOleBuilder.Dispose()
                ' Lets the form repaint between sections.
                System.Windows.Forms.Application.DoEvents()
            Next
            ' Runs only when every section succeeded; on an exception the set and adapter are not
            ' disposed here.
            sectDS.Dispose()
            sectAdap.Dispose()

            ' The function name is used as the return variable, so True is returned when the loop
            ' finishes.
            InsertTSValues = True
        Catch ex As Exception
            InsertTSValues = False
            ' Err reflects the caught exception, so the log gets its description, number and
            ' source. The machine number and the test type of the pair being processed when the
            ' error occurred are added.
            FileSystem.PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertTSValues: " & Err.Description & vbCrLf & "Number: " & CStr(Err.Number) & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf & "Test type: " & CStr(BelmeMexTypeID))
        End Try
    End Function

End Class
