' Converts one machine's alarm limit values from the Access Default Rule table into an XML blob,
' which it stores as a new aa_asset row in SQL Server, and points the asset's template ids at its
' asset type. For each motor section found for the machine, it maps the section code to a section
' id and queries the measurement-location rows for that id. From those rows it builds a column
' list in the same order, reads one row of values with it, and pairs value column i with point row
' i to fill an in-memory table. After all sections the table is serialized once and inserted. The
' given OleDb connection, the shared _sqlConnection, the progress form and the global site values
' are all used directly, so they must be ready before the call.
Imports System.Text

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.ControlChars
Imports System.Math


Partial Public Class clsconvert

    ''' <summary>
    ''' Returns True when the work completes, including when the machine has no motor sections, in
    ''' which case nothing is written. Returns False when any step throws, after logging the error
    ''' to file number ifilenum. The ByRef string parameters are only read, never assigned.
    ''' </summary>
    Public Function InsertAAValues(ByRef AccessOleConnection As OleDbConnection, ByRef AssetOrgSite As String, _
                                  ByRef AssetUUId As String, ByVal MachineNumber As String, _
                                  ByVal AssetType As Short, _
                                  ByVal ifilenum As Short, ByRef aryAAValues(,) As String) As Boolean

        Dim sSQL1 As String = ""
        Dim sSQL2 As String = ""
        Dim ssql3 As String = ""
        Dim ssql4 As String = ""
        Dim i As Short, j As Short
        Dim prev_prefix As String = ""
        Dim sqlstring As String = ""
        Dim iTSId As Short
        Dim categoryID As Short
        Dim sQuery As String

        Dim rsMotorSection As New DataSet
        Dim rsAAValues As New DataSet
        Dim rsAAValues2 As New DataSet
        Dim rsAAPoints As New DataSet

        Try

            ' DoEvents lets the form repaint the label before the long queries block the UI
            ' thread.
            _progressFormInstance.lblProgress.Text = "Inserting A/A Values"
            Application.DoEvents()

            ' The database name in brackets makes Access read the table from mGlobal_sOrigDB
            ' through this connection. OleDb parameters are positional, so the "?" name is
            ' ignored, and a Nothing machine number is sent as an empty string.
            sQuery = "select distinct motorsection from [" & mGlobal_sOrigDB & "].[default rule] where keyval = ?"

            Dim da2 As OleDbDataAdapter = New OleDbDataAdapter(sQuery, AccessOleConnection)
            da2.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))

            ' The table name given to Fill is never used; later code reads the result as
            ' Tables(0).
            da2.Fill(rsMotorSection, "AASections")

            ' With no motor sections, no aa_asset row is written and the asset is not updated, yet
            ' the function still returns True.
            If rsMotorSection.Tables(0).Rows.Count > 0 Then
                Dim dsXML As New DataSet
                Dim strXML As String
                Dim xmlbyte() As Byte
                Dim m_err As New System.Text.ASCIIEncoding
                Dim daAsset As SqlDataAdapter
                Dim dsAsset As DataSet
                Dim AsRow As DataRow
                Dim sNow As String
                Dim cb As SqlCommandBuilder

                Dim r As DataRow

                ' GetXml turns each row of this table into one Asset_AA_Mlocs element, so these
                ' column names become the XML element names.
                dsXML.Tables.Add("Asset_AA_Mlocs")
                dsXML.Tables(0).Columns.Add("belmemex_mloc_id")
                dsXML.Tables(0).Columns.Add("calc_type_id")
                dsXML.Tables(0).Columns.Add("severity_rank_id")
                dsXML.Tables(0).Columns.Add("belmemex_as_sect_id")
                dsXML.Tables(0).Columns.Add("value")
                dsXML.Tables(0).Columns.Add("rstat_type_code")

                For Each r In rsMotorSection.Tables(0).Rows


                    ' This maps the Access motor section code to the belmemex_as_sect_id used to pick
                    ' points below.
                    Select Case r("motorsection")
                        ' A code not listed here leaves categoryID at the previous section's
                        ' value, or at 0 for the first section.
                        Case 11
                            categoryID = 1
                        Case 21
                            categoryID = 2
                        Case 22
                            categoryID = 3
                        Case 31
                            categoryID = 8
                        Case 32
                            categoryID = 6
                        Case 33
                            categoryID = 7
                        Case 44
                            categoryID = 5
                        Case 45
                            categoryID = 4
                        Case 51
                            If AssetType = 1 Then
                                categoryID = 1
                            ElseIf AssetType = 2 Then
                                categoryID = 2
                            ElseIf AssetType = 3 Then
                                categoryID = 8
                            Else
                                ' For section 51 on an asset type other than 1, 2 or 3, this
                                ' stores the XML built so far as the aa_asset row and leaves at
                                ' once. Later sections are not read, and the asset update below is
                                ' skipped. The function returns True, as the row is saved.
                                strXML = dsXML.GetXml
                                ' ASCIIEncoding writes any non-ASCII character of the XML as '?'.
                                xmlbyte = m_err.GetBytes(strXML)

                                'insert into aa_asset
                                sqlstring = "select * from aa_asset where 0 = 1"
                                ' The "0 = 1" filter returns no rows but still loads the schema.
                                ' NewRow then carries every aa_asset column, and SqlCommandBuilder
                                ' can derive the INSERT from the select.
                                daAsset = New SqlDataAdapter(sqlstring, _sqlConnection)

                                dsAsset = New DataSet()
                                daAsset.Fill(dsAsset, "aa_asset")

                                AsRow = dsAsset.Tables(0).NewRow
                                AsRow("asset_org_site") = AssetOrgSite
                                AsRow("asset_UUID") = AssetUUId
                                AsRow("data_value") = xmlbyte
                                sNow = clsUtil.GetNowGMT
                                AsRow("gmt_last_updated") = sNow
                                AsRow("last_upd_db_site") = mGlobal_iSiteCode
                                AsRow("last_upd_db_id") = mGlobal_iDbId
                                AsRow("rstat_type_code") = 1
                                AsRow("lc_IsPending") = 0
                                dsAsset.Tables(0).Rows.Add(AsRow)
                                cb = New SqlCommandBuilder(daAsset)

                                daAsset.Update(dsAsset, "aa_asset")

                                daAsset.Dispose()
                                cb.Dispose()

                                InsertAAValues = True
                                Exit Function
                            End If

                    End Select

                    ' Rows are sorted by prefix, location, calc type and severity. The column list
                    ' built from them follows this same order, which is what lets value column i
                    ' be matched to point row i below.
                    sQuery = "SELECT DISTINCT ref_belmemex_meas_loc.AlarmPrefix, conv_ref_point_info.belmemex_mloc_id, " & _
                            "conv_ref_point_info.belmemex_as_sect_id, [Default Rule].KeyVal, conv_ref_point_info.wv_section, " & _
                            "aa_belmemex_global_mloc.belmemex_g_aa_id, aa_belmemex_global_mloc.calc_type_id, " & _
                            "aa_belmemex_global_mloc.severity_rank_id " & _
                            "FROM ([" & mGlobal_sOrigDB & "].[Default Rule] INNER JOIN (conv_ref_point_info INNER JOIN " & _
                            "ref_belmemex_meas_loc ON (conv_ref_point_info.belmemex_mloc_id = ref_belmemex_meas_loc.belmemex_mloc_id) " & _
                            "AND (conv_ref_point_info.belmemex_as_sect_id = ref_belmemex_meas_loc.belmemex_as_sect_id)) ON " & _
                            "[Default Rule].MotorSection = conv_ref_point_info.wv_section) INNER JOIN aa_belmemex_global_mloc " & _
                            "ON (ref_belmemex_meas_loc.belmemex_as_sect_id = aa_belmemex_global_mloc.belmemex_as_sect_id) AND " & _
                            "(ref_belmemex_meas_loc.belmemex_mloc_id = aa_belmemex_global_mloc.belmemex_mloc_id) " & _
                            "WHERE ref_belmemex_meas_loc.AlarmPrefix Is Not Null AND conv_ref_point_info.belmemex_as_sect_id=" & _
                            categoryID & " AND [Default Rule].KeyVal=?" & _
                            " ORDER BY ref_belmemex_meas_loc.AlarmPrefix, conv_ref_point_info.belmemex_mloc_id, " & _
                            "aa_belmemex_global_mloc.calc_type_id, aa_belmemex_global_mloc.severity_rank_id"

                    da2 = New OleDbDataAdapter(sQuery, AccessOleConnection)
                    da2.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
                    ' rsAAPoints starts empty in each pass because it is replaced at the end of
                    ' the loop. Filling the old dataset again would append rows and shift that
                    ' pairing.
                    da2.Fill(rsAAPoints, "AAPoints")

                    j = 0 'count for records

                    ' Because the Dim has an initializer, at1hi_count goes back to 1 for each
                    ' motor section.
                    Dim at1hi_count As Short = 1
                    For Each rs1 As DataRow In rsAAPoints.Tables(0).Rows
                        ' calc_type_id 1 to 8 picks the Access column suffix: At or Am, Hi or Lo,
                        ' with or without Pct. For prefix X with two full runs of types 1 to 8,
                        ' the first run yields XAtHi through XAmLoPct. Type 8 then sets
                        ' prev_prefix to X, so the next type 1 matches, raises the count to 2 and
                        ' yields "XAtHi as 'XAtHi2'" through "XAmLoPct as 'XAmLoPct2'". This
                        ' selects the same columns again under distinct names.
                        Select Case rs1("calc_type_id")
                            Case 1
                                ' After an increment, prev_prefix holds the prefix plus the count,
                                ' such as X2. Only the type 8 row that ends a run resets it to the
                                ' bare prefix for the next comparison, and it is not cleared
                                ' between motor sections.
                                If prev_prefix = rs1("AlarmPrefix") Then
                                    at1hi_count += 1
                                    prev_prefix = rs1("AlarmPrefix") & at1hi_count
                                Else
                                    at1hi_count = 1    'reset counter when prefix changes
                                End If
                                If at1hi_count > 1 Then
                                    sSQL1 = rs1("AlarmPrefix") & "AtHi as '" & rs1("AlarmPrefix") & "AtHi" & at1hi_count & "'"
                                Else
                                    sSQL1 = rs1("AlarmPrefix") & "AtHi"
                                End If
                            Case 2
                                If at1hi_count > 1 Then
                                    sSQL1 = rs1("AlarmPrefix") & "AtLo as '" & rs1("AlarmPrefix") & "AtLo" & at1hi_count & "'"
                                Else
                                    sSQL1 = rs1("AlarmPrefix") & "AtLo"
                                End If
                            Case 3
                                If at1hi_count > 1 Then
                                    sSQL1 = rs1("AlarmPrefix") & "AtHiPct as '" & rs1("AlarmPrefix") & "AtHiPct" & at1hi_count & "'"
                                Else
                                    sSQL1 = rs1("AlarmPrefix") & "AtHiPct"
                                End If
                            Case 4
                                If at1hi_count > 1 Then
                                    sSQL1 = rs1("AlarmPrefix") & "AtLoPct as '" & rs1("AlarmPrefix") & "AtLoPct" & at1hi_count & "'"
                                Else
                                    sSQL1 = rs1("AlarmPrefix") & "AtLoPct"
                                End If
                            Case 5
                                If at1hi_count > 1 Then
                                    sSQL1 = rs1("AlarmPrefix") & "AmHi as '" & rs1("AlarmPrefix") & "AmHi" & at1hi_count & "'"
                                Else
                                    sSQL1 = rs1("AlarmPrefix") & "AmHi"
                                End If
                            Case 6
                                If at1hi_count > 1 Then
                                    sSQL1 = rs1("AlarmPrefix") & "AmLo as '" & rs1("AlarmPrefix") & "AmLo" & at1hi_count & "'"
                                Else
                                    sSQL1 = rs1("AlarmPrefix") & "AmLo"
                                End If
                            Case 7
                                If at1hi_count > 1 Then
                                    sSQL1 = rs1("AlarmPrefix") & "AmHiPct as '" & rs1("AlarmPrefix") & "AmHiPct" & at1hi_count & "'"
                                Else
                                    sSQL1 = rs1("AlarmPrefix") & "AmHiPct"
                                End If
                            Case 8
                                If at1hi_count > 1 Then
                                    sSQL1 = rs1("AlarmPrefix") & "AmLoPct as '" & rs1("AlarmPrefix") & "AmLoPct" & at1hi_count & "'"
                                Else
                                    sSQL1 = rs1("AlarmPrefix") & "AmLoPct"
                                End If
                                prev_prefix = rs1("AlarmPrefix")
                        End Select

                        'create fields to insert
                        If j < 254 Then
                            ' The first 254 columns go into sSQL2 and every later one into ssql3,
                            ' so the first select never holds more than 254 columns. j counts
                            ' point rows, so a column's position always equals its point row
                            ' index.
                            sSQL2 &= sSQL1 & ", "
                        Else
                            ssql3 &= sSQL1 & ", "
                        End If


                        j += 1 'increment counter

                    Next
                    ' This drops the trailing ", ". With no point rows, sSQL2 is empty, Left gets
                    ' a length of -2 and throws, and control moves to the Catch block, which
                    ' returns False.
                    sSQL2 = Left(sSQL2, Len(sSQL2) - 2)
                    If ssql3 <> "" Then ssql3 = Left(ssql3, Len(ssql3) - 2)

                    ' The section code from r is written straight into the SQL. Only the first row
                    ' of the distinct result is read below, and an empty result makes Rows(0)
                    ' throw into the Catch block.
                    sQuery = "Select distinct " & sSQL2 & " from [" & mGlobal_sOrigDB & "].[Default Rule] where keyval = ?" & _
                             " and MotorSection = " & r("motorsection")
                    da2 = New OleDbDataAdapter(sQuery, AccessOleConnection)
                    da2.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
                    da2.Fill(rsAAValues, "AAValues")

                    If ssql3 <> "" Then
                        ssql4 = "Select distinct " & ssql3 & " from [" & mGlobal_sOrigDB & "].[Default Rule] where keyval = ?" & _
                                " and MotorSection = " & r("motorsection")
                    End If
                    'create insert statement
                    Dim r1 As DataRow
                    If ssql3 <> "" Then
                        ' With 300 point rows, this loop reads columns 0 to 253 from rsAAValues,
                        ' and the second query's 46 columns are matched further down to point rows
                        ' 254 to 299.
                        i = 0
                        Do
                            ' A null limit in Access produces no XML row, so only limits that have
                            ' values are carried over.
                            If rsAAValues.Tables(0).Rows(0).Item(i) IsNot System.DBNull.Value Then 'if not null then insert
                                r1 = dsXML.Tables(0).NewRow
                                r1("belmemex_mloc_id") = rsAAPoints.Tables(0).Rows(i)("belmemex_mloc_id")
                                r1("calc_type_id") = rsAAPoints.Tables(0).Rows(i)("calc_type_id")
                                r1("belmemex_as_sect_id") = rsAAPoints.Tables(0).Rows(i)("belmemex_as_sect_id")
                                r1("severity_rank_id") = rsAAPoints.Tables(0).Rows(i)("severity_rank_id")
                                r1("Value") = rsAAValues.Tables(0).Rows(0).Item(i)
                                r1("rstat_type_code") = 1
                                dsXML.Tables(0).Rows.Add(r1)
                            End If
                            i += 1

                        Loop Until i > 253
                    Else
                        ' With 254 or fewer points, every column comes from the single value row,
                        ' at the same index as its point row.
                        For i = 0 To rsAAPoints.Tables(0).Rows.Count - 1
                            If rsAAValues.Tables(0).Rows(0).Item(i) IsNot System.DBNull.Value Then 'if not null then insert 
                                r1 = dsXML.Tables(0).NewRow
                                r1("belmemex_mloc_id") = rsAAPoints.Tables(0).Rows(i)("belmemex_mloc_id")
                                r1("calc_type_id") = rsAAPoints.Tables(0).Rows(i)("calc_type_id")
                                r1("belmemex_as_sect_id") = rsAAPoints.Tables(0).Rows(i)("belmemex_as_sect_id")
                                r1("severity_rank_id") = rsAAPoints.Tables(0).Rows(i)("severity_rank_id")
                                r1("Value") = rsAAValues.Tables(0).Rows(0).Item(i)
                                r1("rstat_type_code") = 1
                                dsXML.Tables(0).Rows.Add(r1)
                            End If
                        Next
                    End If

                    If ssql3 <> "" Then
                        da2 = New OleDbDataAdapter(ssql4, AccessOleConnection)
                        da2.SelectCommand.Parameters.AddWithValue("?", If(MachineNumber, ""))
                        da2.Fill(rsAAValues2, "AAValues2")

                        ' Count - 255 is the last column index of the second query. With 300
                        ' points, i runs from 0 to 45, and the offset of 254 maps it to point rows
                        ' 254 to 299.
                        For i = 0 To rsAAPoints.Tables(0).Rows.Count - 255
                            If rsAAValues2.Tables(0).Rows(0).Item(i) IsNot System.DBNull.Value Then 'if not null then insert 
                                r1 = dsXML.Tables(0).NewRow
                                r1("belmemex_mloc_id") = rsAAPoints.Tables(0).Rows(i + 254)("belmemex_mloc_id")
                                r1("calc_type_id") = rsAAPoints.Tables(0).Rows(i + 254)("calc_type_id")
                                r1("belmemex_as_sect_id") = rsAAPoints.Tables(0).Rows(i + 254)("belmemex_as_sect_id")
                                r1("severity_rank_id") = rsAAPoints.Tables(0).Rows(i + 254)("severity_rank_id")
                                r1("Value") = rsAAValues2.Tables(0).Rows(0).Item(i)
                                r1("rstat_type_code") = 1
                                dsXML.Tables(0).Rows.Add(r1)
                            End If
                        Next
                    End If

                    ' iTSId is a copy of AssetType, so the update writes the same id to the alarm,
                    ' test-set and test-location template fields.
                    iTSId = AssetType

                    ' This runs once per motor section with identical values. Single quotes in the
                    ' keys are doubled so the string literals stay intact.
                    clsUtil.ExecuteNonQuery(_sqlConnection, "Update asset set lc_aa_tmp_id = " & AssetType & ", lc_aa_local_as = 1, lc_ts_tmp_id = " & _
                             iTSId & ", lc_ts_local_as = 1, lc_test_loc_id = " & AssetType & " where Asset_Org_Site = '" & _
                             Replace(AssetOrgSite, "'", "''") & "' and asset_uuid = '" & Replace(AssetUUId, "'", "''") & "'", "")

                    ' Each pass reads Tables(0) and Rows(0), so fresh datasets and empty lists are
                    ' needed; refilling an existing dataset would append to the earlier tables.
                    ' rsAAValues2 is replaced only when it was filled in this pass.
                    sSQL2 = ""
                    rsAAValues = New DataSet
                    If ssql3 <> "" Then rsAAValues2 = New DataSet
                    rsAAPoints = New DataSet

                    sSQL2 = ""
                    ssql3 = ""
                    ssql4 = ""
                Next 'r
                ' The XML covering every section is built only after the loop, so a single
                ' aa_asset row holds all of them.
                strXML = dsXML.GetXml
                xmlbyte = m_err.GetBytes(strXML)

                'insert into aa_asset
                sqlstring = "select * from aa_asset where 0 = 1"
                ' This uses the same empty-schema fill and command-builder insert as the section
                ' 51 branch; Update sends an INSERT for the one new row.
                daAsset = New SqlDataAdapter(sqlstring, _sqlConnection)

                dsAsset = New DataSet
                daAsset.Fill(dsAsset, "aa_asset")

                AsRow = dsAsset.Tables(0).NewRow
                AsRow("asset_org_site") = AssetOrgSite
                AsRow("asset_uuid") = AssetUUId
                AsRow("data_value") = xmlbyte
                sNow = clsUtil.GetNowGMT
                AsRow("gmt_last_updated") = sNow
                AsRow("last_upd_db_site") = mGlobal_iSiteCode
                AsRow("last_upd_db_id") = mGlobal_iDbId
                AsRow("rstat_type_code") = 1
                AsRow("lc_IsPending") = 0
                dsAsset.Tables(0).Rows.Add(AsRow)

                cb = New SqlCommandBuilder(daAsset)
                daAsset.Update(dsAsset, "aa_asset")
                daAsset.Dispose()
                cb.Dispose()
            End If

            ' DoEvents lets the progress form process pending messages before control returns.
            Application.DoEvents()

            InsertAAValues = True
            Exit Function

        Catch ex As Exception

            InsertAAValues = False

            ' The log goes to the file number ifilenum, which must already be open. Err holds the
            ' description, number and source of the caught exception, and the machine number
            ' identifies which record failed.
            PrintLine(ifilenum, Now & ControlChars.CrLf & "Error Occurred In Function InsertAAValues: " & _
                  Err.Description & ControlChars.CrLf & "Number: " & Err.Number & ControlChars.CrLf & _
                  "Source: " & Err.Source & ControlChars.CrLf & "Machine #: " & MachineNumber & _
                  ControlChars.CrLf)
            Exit Function
        End Try
    End Function
End Class
