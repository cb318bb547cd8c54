' Copies a machine's characteristic values from the Access source database into the SQL Server
' asset tables, one method for character values and one for numeric values. Each method reads the
' machine row by KEYVAL, uses its mtrtype to load the spec rows that say which source columns map
' to which characteristic, and builds new rows in an empty schema-only DataSet. A
' SqlCommandBuilder then turns those Added rows into inserts. Both rely on the shared
' _sqlConnection, mGlobal_sOrigDB, mGlobal_iSiteCode and mGlobal_iDbId. Any exception is written
' to the already open file number ifilenum and reported as False.
Imports System.Data.SqlClient

Imports System.Math
Imports Microsoft.VisualBasic

Imports Util.Miscellaneous.Logging
Imports System.data.OleDb

Imports Util

Partial Public Class clsconvert

    ''' <summary>
    ''' Writes one asset_chr_data row per character spec row of the machine's motor type and returns
    ''' True when the inserts succeed or when the type has no character spec rows.
    ''' </summary>
    Function InsertAsChr(ByRef AccessOleConnection As OleDbConnection, ByVal MachineNum As String, ByVal AssetUUId As String, ByVal ifilenum As Short) As Boolean

        Dim sLastUpdatedBy As String = ""
        Dim bRet As Boolean
        Dim sSelSql As String
        Dim sSpecStr As String = ""
        Dim iCount As Short
        Dim sSpecSql As String
        Dim rMachineAsChr As DataSet = New DataSet
        Dim rMachineAsChrAdapter As OleDbDataAdapter
        Dim rSpec As DataSet
        Dim rSpecAdapter As SqlDataAdapter
        Dim rWork As DataRow
        Dim rAssetAsChr As DataSet
        Dim rAssetAsChrAdapter As SqlDataAdapter
        Dim rNewrow As DataRow
        Dim cb2 As SqlClient.SqlCommandBuilder

        Try

            ' OleDb binds ? by position, so the "@keyval" name is only a label. This first read
            ' only supplies mtrtype.
            sSelSql = "Select * from [" & mGlobal_sOrigDB & "].machine " & "where KEYVAL = ?"
            rMachineAsChrAdapter = New OleDbDataAdapter(sSelSql, AccessOleConnection)
            rMachineAsChrAdapter.SelectCommand.Parameters.AddWithValue("@keyval", If(MachineNum, ""))
            rMachineAsChrAdapter.Fill(rMachineAsChr, "MachineChr")


            ' Joins on the three key columns of the nc type and keeps only rows whose num_or_chr
            ' is 'C'. The spec row order here fixes the column order of the second machine query.
            sSpecSql = "Select ref_BelmeMex_as_chr.*, ref_BelmeMex_as_nc_type.list_style, ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id" & " from ref_BelmeMex_as_chr inner join ref_BelmeMex_as_nc_type" & " on ref_BelmeMex_as_chr.ac_db_site = ref_BelmeMex_as_nc_type.anc_db_site" & " and ref_BelmeMex_as_chr.ac_db_id = ref_BelmeMex_as_nc_type.anc_db_id" & " and ref_BelmeMex_as_chr.ac_type_code = ref_BelmeMex_as_nc_type.anc_type_code" & " where belmemex_as_type_id = @type" & " and ref_BelmeMex_as_nc_type.num_or_chr = '" & "C" & "'"
            rSpecAdapter = New SqlDataAdapter(sSpecSql, _sqlConnection)
            ' If no machine row matches MachineNum, Rows(0) throws and the Catch returns False.
            rSpecAdapter.SelectCommand.Parameters.AddWithValue("@type", rMachineAsChr.Tables(0).Rows(0).Item("mtrtype"))
            rSpec = New DataSet
            rSpecAdapter.Fill(rSpec, "AsChr")
            ' No characteristic mapped for this motor type: nothing to read (an empty column list is no query).
            If rSpec.Tables(0).Rows.Count = 0 Then Return True

            ' DesignType and WindingDate are left out because they are not read from the machine
            ' table. For example, names Frame and Poles give "Select [Frame], [Poles], ".
            sSelSql = "Select "
            For Each rWork In rSpec.Tables(0).Rows
                If rWork.Item("wv_name") <> "DesignType" And rWork.Item("wv_name") <> "WindingDate" Then
                    sSelSql = sSelSql & "[" & rWork.Item("wv_name") & "], "
                End If
            Next rWork

            ' With no spec columns, keyval keeps the query valid; iCount never reads it.
            If sSelSql = "Select " Then sSelSql = "Select keyval, "
            ' Drops the trailing comma and space, so "Select [Frame], [Poles], " becomes "Select
            ' [Frame], [Poles]".
            sSelSql = Left(sSelSql, Len(sSelSql) - 2)
            sSelSql = sSelSql & " from [" & mGlobal_sOrigDB & "].machine " & "where keyval = ?"
            rMachineAsChr = New DataSet

            ' The machine is read again with only the spec columns. Column position iCount in this
            ' row then matches the spec rows that were not skipped.
            rMachineAsChrAdapter = New OleDbDataAdapter(sSelSql, AccessOleConnection)
            rMachineAsChrAdapter.SelectCommand.Parameters.AddWithValue("@keyval", If(MachineNum, ""))
            rMachineAsChrAdapter.Fill(rMachineAsChr, "MachineChr")
            ' One GMT timestamp is shared by every row written in this call.
            sLastUpdatedBy = clsUtil.GetNowGMT()


            ' The "0 = 1" filter returns no rows but does give the table schema for NewRow. The
            ' command builder later derives the insert from this same select.
            sSpecSql = "select * from asset_chr_data where 0 = 1"
            rAssetAsChrAdapter = New SqlDataAdapter(sSpecSql, _sqlConnection)
            rAssetAsChr = New DataSet
            rAssetAsChrAdapter.Fill(rAssetAsChr, "AssetChr")
            ' iCount advances only for spec rows included in the select. This keeps it in step
            ' with the narrowed machine row.
            iCount = 0
            For Each rWork In rSpec.Tables(0).Rows
                If rWork.Item("wv_name") <> "DesignType" And rWork.Item("wv_name") <> "WindingDate" Then
                    If Not IsDBNull(rMachineAsChr.Tables(0).Rows(0)(iCount)) Then
                        ' A value whose string equals the string clsUtil.GetStringValue makes from
                        ' the column's DefaultValue counts as unset, and no row is written for it.
                        If CStr(rMachineAsChr.Tables(0).Rows(0)(iCount)) <> clsUtil.GetStringValue(rMachineAsChr.Tables(0).Columns.Item(rWork.Item("wv_name")).DefaultValue) Then
                            If IsDBNull(rWork.Item("list_style")) Then
                                sSpecStr = rMachineAsChr.Tables(0).Rows(0)(iCount)
                            ElseIf rWork.Item("list_style") = 2 Then

                                ' For list_style 2, the raw value is passed to get_list_id with
                                ' the nc type id, except for type ids 22, 28 and 29, which keep
                                ' the raw value.
                                If rWork.Item("belmemex_as_nc_type_id") <> 22 And rWork.Item("belmemex_as_nc_type_id") <> 28 And rWork.Item("belmemex_as_nc_type_id") <> 29 Then

                                    sSpecStr = get_list_id(rMachineAsChr.Tables(0).Rows(0)(iCount), rWork.Item("belmemex_as_nc_type_id"), _sqlConnection)

                                Else
                                    sSpecStr = rMachineAsChr.Tables(0).Rows(0)(iCount)
                                End If

                            Else
                                sSpecStr = rMachineAsChr.Tables(0).Rows(0)(iCount)
                            End If

                            rNewrow = rAssetAsChr.Tables(0).NewRow
                            rNewrow.Item("asset_org_site") = mGlobal_iSiteCode
                            rNewrow.Item("UUID") = AssetUUId
                            rNewrow.Item("ac_db_site") = rWork.Item("ac_db_site")
                            rNewrow.Item("ac_db_id") = rWork.Item("ac_db_id")
                            rNewrow.Item("ac_type_code") = rWork.Item("ac_type_code")
                            rNewrow.Item("eu_db_site") = rWork.Item("eu_db_site")
                            rNewrow.Item("eu_db_id") = rWork.Item("eu_db_id")
                            rNewrow.Item("eu_type_code") = rWork.Item("eu_type_code")
                            rNewrow.Item("data_value") = sSpecStr
                            rNewrow.Item("gmt_last_updated") = sLastUpdatedBy
                            rNewrow.Item("last_upd_db_site") = mGlobal_iSiteCode
                            rNewrow.Item("last_upd_db_id") = mGlobal_iDbId
                            rNewrow.Item("rstat_type_code") = 1
                            rAssetAsChr.Tables(0).Rows.Add(rNewrow)
                        End If
                    Else
                        ' A null source value still gets a row, but data_value is never assigned.
                        rNewrow = rAssetAsChr.Tables(0).NewRow
                        rNewrow.Item("asset_org_site") = mGlobal_iSiteCode
                        rNewrow.Item("UUID") = AssetUUId
                        rNewrow.Item("ac_db_site") = rWork.Item("ac_db_site")
                        rNewrow.Item("ac_db_id") = rWork.Item("ac_db_id")
                        rNewrow.Item("ac_type_code") = rWork.Item("ac_type_code")
                        rNewrow.Item("eu_db_site") = rWork.Item("eu_db_site")
                        rNewrow.Item("eu_db_id") = rWork.Item("eu_db_id")
                        rNewrow.Item("eu_type_code") = rWork.Item("eu_type_code")
                        rNewrow.Item("gmt_last_updated") = sLastUpdatedBy
                        rNewrow.Item("last_upd_db_site") = mGlobal_iSiteCode
                        rNewrow.Item("last_upd_db_id") = mGlobal_iDbId
                        rNewrow.Item("rstat_type_code") = 1
                        rAssetAsChr.Tables(0).Rows.Add(rNewrow)

                    End If
                    iCount = iCount + 1
                Else
                    ' DesignType and WindingDate always get a row without data_value and do not
                    ' advance iCount.
                    rNewrow = rAssetAsChr.Tables(0).NewRow
                    rNewrow.Item("asset_org_site") = mGlobal_iSiteCode
                    rNewrow.Item("UUID") = AssetUUId
                    rNewrow.Item("ac_db_site") = rWork.Item("ac_db_site")
                    rNewrow.Item("ac_db_id") = rWork.Item("ac_db_id")
                    rNewrow.Item("ac_type_code") = rWork.Item("ac_type_code")
                    rNewrow.Item("eu_db_site") = rWork.Item("eu_db_site")
                    rNewrow.Item("eu_db_id") = rWork.Item("eu_db_id")
                    rNewrow.Item("eu_type_code") = rWork.Item("eu_type_code")
                    rNewrow.Item("gmt_last_updated") = sLastUpdatedBy
                    rNewrow.Item("last_upd_db_site") = mGlobal_iSiteCode
                    rNewrow.Item("last_upd_db_id") = mGlobal_iDbId
                    rNewrow.Item("rstat_type_code") = 1
                    rAssetAsChr.Tables(0).Rows.Add(rNewrow)
                End If
            Next rWork
            ' The builder must exist before Update so the adapter can generate an INSERT from the
            ' select. Update then sends every Added row.
            cb2 = New SqlClient.SqlCommandBuilder(rAssetAsChrAdapter)
            rAssetAsChrAdapter.Update(rAssetAsChr, "AssetChr")

            rAssetAsChr.Dispose()

            rAssetAsChrAdapter.Dispose()

            rSpec.Dispose()

            rSpecAdapter.Dispose()
            cb2.Dispose()
            bRet = True
        Catch ex As Exception

            bRet = False

            ' Err carries the same exception as ex here. The entry goes to the open file numbered
            ' ifilenum.
            PrintLine(ifilenum, Now & vbNewLine & "Error Occurred In Function InsertAsChr: " & Err.Description & vbNewLine & "Number: " & Err.Number & vbNewLine & "Source: " & Err.Source & vbNewLine)
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Writes the machine's numeric nameplate values (the ref_BelmeMex_as_num spec of its motor type, numeric
    ''' characteristics) as asset_num_data rows, as InsertAsChr writes the character ones; npValues comes back
    ''' with each WinVis field name and the value written.
    ''' </summary>
    Function InsertAsNum(ByRef AccessOleConnection As OleDbConnection, ByVal MachineNum As String, ByVal AssetUUId As String, ByVal ifilenum As Short, ByRef npValues(,) As String) As Boolean
        ' Stays False unless every step, including the Update, finishes.
        Dim bRet As Boolean = False
        Try
            Dim rMachine As New DataSet
            Dim machineAdapter As New OleDbDataAdapter("Select * from [" & mGlobal_sOrigDB & "].machine where KEYVAL = ?", AccessOleConnection)
            machineAdapter.SelectCommand.Parameters.AddWithValue("@keyval", If(MachineNum, ""))
            machineAdapter.Fill(rMachine, "MachineNum")

            Dim specSql As String = "Select ref_BelmeMex_as_num.*, ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id" & " from ref_BelmeMex_as_num inner join ref_BelmeMex_as_nc_type" & " on ref_BelmeMex_as_num.an_db_site = ref_BelmeMex_as_nc_type.anc_db_site" & " and ref_BelmeMex_as_num.an_db_id = ref_BelmeMex_as_nc_type.anc_db_id" & " and ref_BelmeMex_as_num.an_type_code = ref_BelmeMex_as_nc_type.anc_type_code" & " where belmemex_as_type_id = @type and ref_BelmeMex_as_nc_type.num_or_chr = 'N'"
            Dim specAdapter As New SqlDataAdapter(specSql, _sqlConnection)
            ' As in InsertAsChr, a missing machine row makes Rows(0) throw and the method returns
            ' False.
            specAdapter.SelectCommand.Parameters.AddWithValue("@type", rMachine.Tables(0).Rows(0).Item("mtrtype"))
            Dim rSpec As New DataSet
            specAdapter.Fill(rSpec, "AsNum")

            Dim numAdapter As New SqlDataAdapter("select * from asset_num_data where 0 = 1", _sqlConnection)
            Dim rAssetNum As New DataSet
            numAdapter.Fill(rAssetNum, "AssetNum")
            Dim sLastUpdated As String = clsUtil.GetNowGMT()
            Dim machineRow As DataRow = rMachine.Tables(0).Rows(0)
            ' npValues gets two rows (field name, value) and one column per spec row. It keeps at
            ' least one column, so an empty spec still yields a 2×1 array.
            ReDim npValues(1, Math.Max(rSpec.Tables(0).Rows.Count - 1, 0))
            Dim iCount As Integer = 0
            For Each rWork As DataRow In rSpec.Tables(0).Rows
                Dim field As String = rWork.Item("wv_name")
                ' The column is looked up by name in the full Select * row, so a spec name missing
                ' from the source is skipped instead of failing. Null and non-numeric values write
                ' no row, unlike the null branch of InsertAsChr.
                If rMachine.Tables(0).Columns.Contains(field) AndAlso Not IsDBNull(machineRow(field)) AndAlso IsNumeric(machineRow(field)) Then
                    Dim rNewrow As DataRow = rAssetNum.Tables(0).NewRow
                    ' Each numeric row gets its own new Guid, and the asset is linked through
                    ' asset_UUID.
                    rNewrow.Item("UUID") = Guid.NewGuid
                    rNewrow.Item("asset_UUID") = AssetUUId
                    rNewrow.Item("asset_org_site") = mGlobal_iSiteCode
                    rNewrow.Item("an_db_site") = rWork.Item("an_db_site")
                    rNewrow.Item("an_db_id") = rWork.Item("an_db_id")
                    rNewrow.Item("an_type_code") = rWork.Item("an_type_code")
                    rNewrow.Item("eu_db_site") = rWork.Item("eu_db_site")
                    rNewrow.Item("eu_db_id") = rWork.Item("eu_db_id")
                    rNewrow.Item("eu_type_code") = rWork.Item("eu_type_code")
                    ' CDbl is safe to call here because IsNumeric already passed, and the value is
                    ' stored as a number, not as text.
                    rNewrow.Item("data_value") = CDbl(machineRow(field))
                    rNewrow.Item("gmt_last_updated") = sLastUpdated
                    rNewrow.Item("last_upd_db_site") = mGlobal_iSiteCode
                    rNewrow.Item("last_upd_db_id") = mGlobal_iDbId
                    rNewrow.Item("rstat_type_code") = 1
                    rAssetNum.Tables(0).Rows.Add(rNewrow)
                    ' Only written fields are packed, from column 0 upward. With three spec rows
                    ' where the second is null, columns 0 and 1 are filled and column 2 stays
                    ' Nothing.
                    npValues(0, iCount) = field
                    npValues(1, iCount) = CStr(machineRow(field))
                    iCount += 1
                End If
            Next
            ' Creating the builder attaches the generated insert to numAdapter. An empty rAssetNum
            ' makes Update insert nothing, and the method still returns True.
            Dim cb As New SqlCommandBuilder(numAdapter)
            numAdapter.Update(rAssetNum, "AssetNum")
            bRet = True
        Catch ex As Exception
            bRet = False
            ' npValues may already have been redimensioned and partly filled when this runs.
            PrintLine(ifilenum, Now & vbNewLine & "Error Occurred In Function InsertAsNum: " & Err.Description & vbNewLine & "Number: " & Err.Number & vbNewLine & "Source: " & Err.Source & vbNewLine)
        End Try
        Return bRet
    End Function

End Class
