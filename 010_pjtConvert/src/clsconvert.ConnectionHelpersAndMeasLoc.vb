' Moves data from an Access source, read through OleDb with the source database name in
' mGlobal_sOrigDB, into a SQL Server target reached through _sqlConnection. MakeConnection opens a
' SqlConnection, DropTable removes a target table while accepting that it may not exist, and
' CheckAssetOnSegment rejects a source in which one segment has more than one root asset.
' initilizeGlobalSegmentDataTable starts the segment id to UUID lookup table, and getManu turns a
' letter-prefixed manufacturer code into a numeric one. InsertMeasLoc builds target measurement
' locations for one machine from its sections' templates, records each one in the Access table
' conv_ref_mlocs, then calls InsertMeasEvent. DropTable, CheckAssetOnSegment and InsertMeasLoc
' write their failures with PrintLine to the open file number passed as ifilenum.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Win32

Partial Public Class clsconvert

   ''' <summary>
   ''' Returns True with sqlConn open. On any failure, sqlConn is closed if it was opened, then set
   ''' to Nothing, and False is returned, so callers must test the result before they use sqlConn.
   ''' </summary>
   Public Function MakeConnection(ByVal SQL_connection_string As String, ByRef sqlConn As SqlConnection) As Boolean
      'Creates the connection to the SQL database using the selected connection 
      'configuration.  The connection is returned for use by other functions.

      Try
         'Use the provided connection string to open the new SQL connection
         sqlConn = New SqlConnection(SQL_connection_string)
         sqlConn.Open()
         Return True

      Catch ex As Exception
         'No Connection
         MakeConnection = False
         If Not (sqlConn Is Nothing) Then
            If sqlConn.State = ConnectionState.Open Then
               sqlConn.Close()
            End If
         End If
         sqlConn = Nothing

         ' Inside the Catch, Err holds the caught exception's number, so FoundError is raised and
         ' the user is shown a message before False is returned.
         If Err.Number <> 0 Then
            RaiseEvent FoundError(Err.Number, Err.Description)

            MessageBox.Show("Invalid Username or Password." & vbNewLine & "Please Try Again.", "Connect To Database", MessageBoxButtons.OK)
         End If

      Finally

      End Try

   End Function

   ''' <summary>
   ''' Both columns are added without a type, so they hold strings. Calling this again discards any
   ''' rows collected so far. The WinVis root folder (1) is the new database's virtual segment.
   ''' </summary>
   Public Sub initilizeGlobalSegmentDataTable()
      'SegmentUUIDRefernce
      '2017-06-22 
      _segmentUUIDReferceDT = New DataTable("segment_refernces")
      _segmentUUIDReferceDT.Columns.Add("segment_id")
      _segmentUUIDReferceDT.Columns.Add("segment_uuid")
      ' Needs _sqlConnection to be open. Fill matches the query's segment_id and segment_uuid
      ' columns to the two columns added above by name.
      Dim virtualSegment As New SqlClient.SqlDataAdapter("select '1' as segment_id, segment_uuid from segment where is_virtual = 1", _sqlConnection)
      virtualSegment.Fill(_segmentUUIDReferceDT)
      ' AcceptChanges marks the loaded rows Unchanged, so the table starts with no pending edits.
      _segmentUUIDReferceDT.AcceptChanges()

   End Sub

   ''' <summary>
   ''' Maps a first character A to Z to its two-digit alphabet position and appends the last two
   ''' characters, so "B07" gives "02" &amp; "07" = "0207". A leading "0" gives just "0". An empty
   ''' string, a lowercase letter or any other first character matches no case and returns "". With
   ''' fewer than three characters, Right takes what exists, so "C5" gives "03C5".
   ''' </summary>
   Public Function getManu(ByRef wv_manu As String) As String

      'get manufacturer ID from input
      getManu = ""
      Select Case Left(wv_manu, 1)
         Case "0"
            getManu = "0"
         Case "A"
            getManu = "01" & Right(wv_manu, 2)
         Case "B"
            getManu = "02" & Right(wv_manu, 2)
         Case "C"
            getManu = "03" & Right(wv_manu, 2)
         Case "D"
            getManu = "04" & Right(wv_manu, 2)
         Case "E"
            getManu = "05" & Right(wv_manu, 2)
         Case "F"
            getManu = "06" & Right(wv_manu, 2)
         Case "G"
            getManu = "07" & Right(wv_manu, 2)
         Case "H"
            getManu = "08" & Right(wv_manu, 2)
         Case "I"
            getManu = "09" & Right(wv_manu, 2)
         Case "J"
            getManu = "10" & Right(wv_manu, 2)
         Case "K"
            getManu = "11" & Right(wv_manu, 2)
         Case "L"
            getManu = "12" & Right(wv_manu, 2)
         Case "M"
            getManu = "13" & Right(wv_manu, 2)
         Case "N"
            getManu = "14" & Right(wv_manu, 2)
         Case "O"
            getManu = "15" & Right(wv_manu, 2)
         Case "P"
            getManu = "16" & Right(wv_manu, 2)
         Case "Q"
            getManu = "17" & Right(wv_manu, 2)
         Case "R"
            getManu = "18" & Right(wv_manu, 2)
         Case "S"
            getManu = "19" & Right(wv_manu, 2)
         Case "T"
            getManu = "20" & Right(wv_manu, 2)
         Case "U"
            getManu = "21" & Right(wv_manu, 2)
         Case "V"
            getManu = "22" & Right(wv_manu, 2)
         Case "W"
            getManu = "23" & Right(wv_manu, 2)
         Case "X"
            getManu = "24" & Right(wv_manu, 2)
         Case "Y"
            getManu = "25" & Right(wv_manu, 2)
         Case "Z"
            getManu = "26" & Right(wv_manu, 2)
      End Select

   End Function

   ''' <summary>
   ''' Drops strTable on _sqlConnection. strTable is concatenated into the statement unchanged, so
   ''' it must already be a valid table name.
   ''' </summary>
   Public Function DropTable(ByRef strTable As String, ByVal ifilenum As Short) As Boolean
      Try
         'Initialize 
         DropTable = True
         ExecuteNonQuery(_sqlConnection, "DROP TABLE " & strTable, "")
         DropTable = True

      Catch ex As Exception
         ' A missing table counts as success, so callers can drop before creating whether or not
         ' the table exists. SQL Server reports that case as error 208.
         If Err.Number = -2147217865 OrElse (TypeOf ex Is SqlException AndAlso DirectCast(ex, SqlException).Number = 208) Then  'Invalid Object Name
            DropTable = True
         Else
            DropTable = False
            ' Any other failure returns False and appends the time, description, number and source
            ' to file ifilenum.
            PrintLine(ifilenum, Now & vbNewLine & "Error Occurred In Function DropTable: " & Err.Description & vbNewLine & "Number: " & Err.Number & vbNewLine & "Source: " & Err.Source & vbNewLine)
         End If
      End Try

   End Function
   ''' <summary>
   ''' Returns True only when no motparent appears more than once among the rows with motprev = '0'.
   ''' </summary>
   Public Function CheckAssetOnSegment(ByRef AccessOleConnection As OleDbConnection, ByVal ifilenum As Short) As Boolean
      'We know that if a MotPrev = 0 then it is the Root Asset of the segment
      'and these should be used to create versions in the conv_ref_assets table.
      'The issue is that some databases have multiple root assets per segment.
      'This should not be a valid RBI database.
      'But since it is a common data error, we want to be aware if one exists
      Dim sOSQLStmt As String
      Dim odsContSegs As New DataSet
      Dim odsContSegsDst As New DataSet
      Try


         sOSQLStmt = "select motparent from [" & mGlobal_sOrigDB & "].treemotor where motprev = '0'"
         Dim OleDa As New OleDbDataAdapter(sOSQLStmt, AccessOleConnection)
         OleDa.Fill(odsContSegs, "AOS")

         sOSQLStmt = "select distinct motparent from [" & mGlobal_sOrigDB & "].treemotor where motprev = '0'"
         OleDa = New OleDbDataAdapter(sOSQLStmt, AccessOleConnection)
         OleDa.Fill(odsContSegsDst, "AOSDistinct")

         ' Finding more rows than distinct parents means some parent has several roots. For
         ' example, parents 5, 5, 7 give 3 rows against 2 distinct, and 3 > 2 fails. The throw
         ' reaches the same Catch as any query failure, so both cases log the repair message and
         ' return False.
         If odsContSegs.Tables(0).Rows.Count > odsContSegsDst.Tables(0).Rows.Count Then
            Throw New System.Exception
         End If
         Return True
      Catch ex As Exception
         CheckAssetOnSegment = False
         PrintLine(ifilenum, Now & vbNewLine & "Error Occurred In Function CheckAssetOnSegment: " & vbNewLine & "The Database Must Be Repaired Before Conversion.")

      End Try

   End Function
   ''' <summary>
   ''' Returns True once every section has been processed and InsertMeasEvent has been called. If a
   ''' section fails with an error other than -2147217900, the function logs it and returns False at
   ''' once, and rows saved for earlier sections stay in place.
   ''' </summary>
   Public Function InsertMeasLoc(ByRef AccessOleConnection As OleDbConnection, ByVal MachineNum As String, ByVal AssetUUId As String, ByVal AssetType As Short, ByVal ifilenum As Short) As Boolean
      '-------------------------------------------------------------------------------------------
      ' Purpose: To insert the measurement location.
      '
      ' Inputs:
      '
      ' Returns:
      '-------------------------------------------------------------------------------------------


      Dim OleDa As OleDbDataAdapter
      Dim SQLDa As SqlDataAdapter
      Dim sSql As String
      Dim sTime As String = ""
      Dim MeasLocDS As DataSet
      Dim sValues As String = ""
      Dim sOSQLStmt As String = ""
      Dim rowMLoc As DataRow
      Dim tempmeas_loc_id As Integer
      Dim vbUpDate As SqlCommandBuilder
      Dim WriteVal As DataRow

      MeasLocDS = New DataSet

      Try

         'get all the measlocs for the Asset type

         sOSQLStmt = "SELECT distinct conv_ref_Sections.belmemex_as_sect_id, Machine.MtrType" _
                        & " FROM conv_ref_Sections INNER JOIN [" & mGlobal_sOrigDB & "].Machine ON conv_ref_Sections.belmemex_as_type_id = Machine.MtrType" _
                           & " WHERE (((Machine.KeyVal) = '" & Replace(MachineNum, "'", "''") & "'))"


         ' Yields one row per distinct section id whose asset type matches the machine's MtrType.
         ' MachineNum has its quotes doubled because it is spliced into the SQL.
         OleDa = New OleDbDataAdapter(sOSQLStmt, AccessOleConnection)
         OleDa.Fill(MeasLocDS, "Machine")

         'get matching Meas_locations from target database
         For Each rowMLoc In MeasLocDS.Tables(0).Rows
            ' Each section has its own Try, so a -2147217900 error only skips the rest of that
            ' section and the loop goes on to the next one.
            Try
               ' Reads this section's measurement location templates from the target database,
               ' each joined to its type, whose name becomes user_tag_ident.
               sOSQLStmt = "Select r.belmemex_mloc_id, r.ml_db_site, r.ml_db_id, r.ml_type_code, r.eu_db_site, r.eu_db_id, r.eu_type_code, m.name as ml_name from ref_belmemex_meas_loc r, meas_loc_type m" & _
               " where belmemex_as_sect_id = " & rowMLoc("belmemex_as_sect_id") & _
               " and r.ml_db_site = m.ml_db_site and r.ml_db_id = m.ml_db_id and r.ml_type_code = m.ml_type_code"


               SQLDa = New SqlDataAdapter(sOSQLStmt, _sqlConnection)

               Dim MLocDS As DataSet
               MLocDS = New DataSet

               SQLDa.Fill(MLocDS, "MLoc")
               ' Taken once per section, so every row of a section gets the same gmt_last_updated.
               sTime = GetNowGMT()

               Dim MeasLocTA As SqlDataAdapter
               Dim MeasLocDS2 As DataSet
               'create a new dataset
               sSql = "select * from meas_location where 0 = 1"
               ' The 0 = 1 filter returns no rows but the full meas_location schema. That gives
               ' NewRow the target columns and lets SqlCommandBuilder build the INSERT that Update
               ' uses.
               MeasLocTA = New SqlDataAdapter(sSql, _sqlConnection)
               MeasLocDS2 = New DataSet

               MeasLocTA.Fill(MeasLocDS2, "MeasLoc")
               'create new rows from matching machinfo and table lookup

               Dim rowMLocDS As DataRow
               Dim StatusRS As SqlDataAdapter
               Dim StatusDS As DataSet
               StatusDS = New DataSet
               Dim RowFound() As DataRow
               Dim DTFound() As DataRow
               Dim iCount As Integer
               For Each rowMLocDS In MLocDS.Tables(0).Rows
                  'Assign ID to object.
                  '-------------------------------------------------
                  tempmeas_loc_id = CInt(Random_number(2000000000))

                  ' A candidate id is rejected if it already exists in meas_location for this
                  ' site, or among rows added to MeasLocDS2 but not yet saved.
                  sSql = "Select * from meas_location where meas_loc_site = '" & mGlobal_iSiteCode & "' and meas_loc_id = " & tempmeas_loc_id


                  ' Clearing Tables makes Tables(0) the result of this query and not an earlier
                  ' one.
                  StatusDS.Tables.Clear()

                  StatusRS = New SqlDataAdapter(sSql, _sqlConnection)

                  StatusRS.Fill(StatusDS, "meas_location")

                  RowFound = StatusDS.Tables(0).Select("")
                  DTFound = MeasLocDS2.Tables(0).Select("Meas_Loc_Site = '" & mGlobal_iSiteCode & "' and Meas_Loc_Id = " & tempmeas_loc_id)

                  iCount = 0
                  ' iCount counts regenerated ids. The 11th regeneration makes iCount 11 and
                  ' throws whether or not that id was free, so only the first id or the next ten
                  ' can be used. The throw lands in the section's Catch, which logs it and leaves
                  ' the function.
                  Do While (RowFound).Length > 0 Or (DTFound).Length > 0
                     Pause(500)

                     tempmeas_loc_id = CInt(Random_number(2000000000))

                     sSql = "Select * from meas_location where meas_loc_site = '" & mGlobal_iSiteCode & "' and meas_loc_id = " & tempmeas_loc_id

                     StatusDS.Tables.Clear()

                     StatusRS = New SqlDataAdapter(sSql, _sqlConnection)

                     StatusRS.Fill(StatusDS, "meas_location")

                     RowFound = StatusDS.Tables(0).Select("")
                     DTFound = MeasLocDS2.Tables(0).Select("meas_loc_site = '" & mGlobal_iSiteCode & "' and meas_loc_id = " & tempmeas_loc_id)

                     iCount = iCount + 1

                     If iCount > 10 Then
                        Throw New System.Exception   'get out of loop
                     End If
                  Loop

                  WriteVal = MeasLocDS2.Tables(0).NewRow

                  WriteVal("Meas_Loc_Site") = mGlobal_iSiteCode
                  WriteVal("Meas_Loc_Id") = tempmeas_loc_id

                  WriteVal("ml_db_site") = rowMLocDS("ml_db_site")
                  WriteVal("ml_db_id") = rowMLocDS("ml_db_id")
                  WriteVal("ml_type_code") = rowMLocDS("ml_type_code")
                  WriteVal("segment_or_asset") = "A"  'conv_ref  2016/11/24   to "A"
                  WriteVal("asset_org_site") = mGlobal_iSiteCode  'conv_ref  2016/11/23
                  WriteVal("asset_uuid") = AssetUUId   'conv_ref 2016/11/23
                  WriteVal("user_tag_ident") = rowMLocDS("ml_name")
                  WriteVal("gmt_last_updated") = sTime
                  WriteVal("last_upd_db_site") = "000003F0066FD34F"
                  WriteVal("last_upd_db_id") = 0
                  WriteVal("rstat_type_code") = 1
                  ' The lc_ columns keep the template and section ids that produced this row.
                  WriteVal("lc_belmemex_mloc_id") = rowMLocDS("belmemex_mloc_id")
                  WriteVal("lc_belmemex_as_sect_id") = rowMLoc("belmemex_as_sect_id")
                  MeasLocDS2.Tables(0).Rows.Add(WriteVal)

                  ' Numeric and site values are spliced in without escaping. Only MachineNum and
                  ' AssetUUId have their quotes doubled.
                  sValues = "'" & Replace(MachineNum, "'", "''") & "', '" & Replace(AssetUUId, "'", "''") & "', " & rowMLocDS("belmemex_mloc_id") _
                                         & ", " & tempmeas_loc_id & ", " & rowMLoc("belmemex_as_sect_id") _
                                         & ", '" & rowMLocDS("ml_db_site") & "', " & rowMLocDS("ml_db_id") _
                                         & ", " & rowMLocDS("ml_type_code") _
                                         & ", '" & mGlobal_iSiteCode & "'"

                  sOSQLStmt = "Insert into conv_ref_mlocs (keyval, AssetUUId, belmemex_mloc_id, meas_loc_id, section_id, ml_db_site, ml_db_id, ml_type_code, meas_loc_site) " & _
                   " values (" & sValues & ")" & vbNewLine

                  ' The mapping row goes to Access at once, but meas_location rows are written
                  ' only by the Update after this loop. A failure in between therefore leaves
                  ' conv_ref_mlocs rows with no matching meas_location row.
                  ExecuteOleNonQuery(AccessOleConnection, sOSQLStmt)
                  sValues = ""
                  sOSQLStmt = ""
               Next

               Application.DoEvents()
               ' The builder derives its INSERT from the schema-only SELECT, and Update then sends
               ' every row added for this section in one call.
               vbUpDate = New SqlCommandBuilder(MeasLocTA)
               MeasLocTA.Update(MeasLocDS2, "MeasLoc")

               MeasLocDS2.Dispose()
               MeasLocTA.Dispose()
               MLocDS.Dispose()
               SQLDa.Dispose()
               vbUpDate.Dispose()

            Catch ex As Exception
               If Err.Number = -2147217900 Then  'An UPDATE statement encountered an operand that contains a bad or null value.
               Else
                  InsertMeasLoc = False
                  PrintLine(ifilenum, Now & vbNewLine & "Error Occurred In Function InsertMeasLoc: " & Err.Description & vbNewLine & "Number: " & Err.Number & vbNewLine & "Source: " & Err.Source & vbNewLine)
                  Exit Function
               End If
            End Try
         Next

         'Having gone through all the motors connected to templates and found measurement locations insert a declared ML for the site
         InsertMeasEvent(AccessOleConnection, mGlobal_iSiteCode, tempmeas_loc_id, mGlobal_iSiteCode, AssetUUId, MachineNum, AssetType, ifilenum)
         ' InsertMeasEvent above receives tempmeas_loc_id as last assigned, which is the id of the
         ' final row generated, or 0 if no section produced a template row.
         InsertMeasLoc = True


      Catch ex As Exception
         ' -2147217900 is ignored here too. If it comes from the source query, the function ends
         ' without setting its result and so returns the default False.
         If Err.Number = -2147217900 Then  'An UPDATE statement encountered an operand that contains a bad or null value.
         Else
            InsertMeasLoc = False
            PrintLine(ifilenum, Now & vbNewLine & "Error Occurred In Function InsertMeasLoc: " & Err.Description & vbNewLine & "Number: " & Err.Number & vbNewLine & "Source: " & Err.Source & vbNewLine)
         End If
      End Try

   End Function
End Class
