' Reconciles a local XML copy of the ref_BelmeMex_tech_mloc_range table with the database. The
' constructor loads the local file, fetches the database rows with the same belmemex_mloc_ovr_id
' values through the "pdl" component, and merges local data into that network DataSet. Rows are
' added when missing and overwritten when the local row is newer. updateNetwork must be called
' afterwards to send the merged DataSet back. Both steps work on table 0 only.
Imports System.IO

Namespace belmemex.ui
    Public Class RefBelmeMexTechMlocRange
        Private _uiRef As MainForm
        ''' <summary>
        ''' Read from the local file; its table 0 drives both the query and the merge.
        ''' </summary>
        Private _localBelmeMexTechMlocRangeDB As DataSet
        ''' <summary>
        ''' Database rows for the local ids, changed in place by the merge and replaced by the
        ''' result of updateNetwork.
        ''' </summary>
        Private _networkBelmeMexTechMlocRangeDB As DataSet
        Private _tableName As String = "ref_BelmeMex_tech_mloc_range"
        Private _fileName As String = "RefBelmeMexTechMlocRange.spf"
        Private _localFilePath As String = ""

        '********************************************************************************************************/
        '*
        '* Name:		   	RefBelmeMexTechMlocRange
        '* Description:	This will read in the file and populate the DS
        '*
        '********************************************************************************************************/
        Public Sub New(ByRef uiRef As MainForm)

            _uiRef = uiRef
            ' The file is expected at <UI assembly folder>\Req\RefBelmeMexTechMlocRange.spf.
            ' Without it nothing is loaded or merged, and updateNetwork does nothing.
            _localFilePath = IO.Path.Combine(_uiRef.getComponentAssemblyLocation("UI"), "Req", _fileName)
            If File.Exists(_localFilePath) Then

                ' This empty DataSet is replaced at once by the one read from the file.
                _localBelmeMexTechMlocRangeDB = New DataSet()
                _localBelmeMexTechMlocRangeDB = setLocalBelmeMexTechMlocRange()

                getNetworkBelmeMexTechMlocRange()

                compareLocalAndNetworkEntries()
            Else
                Debug.WriteLine("file " & _localFilePath & " does not exist")
            End If
        End Sub

        ''' <summary>
        ''' ReadXml loads whatever schema and rows the file holds; later code expects at least one
        ''' table with a belmemex_mloc_ovr_id column.
        ''' </summary>
        Private Function setLocalBelmeMexTechMlocRange() As DataSet
            Dim retDS As New DataSet
            retDS.ReadXml(_localFilePath)
            Return retDS
        End Function

        '********************************************************************************************************/
        '*
        '* Name:		   	getNetworkBelmeMexTechMlocRange
        '* Description:	This will do a get of each table name
        '* and populate the associated DS
        '*
        '********************************************************************************************************/
        Private Sub getNetworkBelmeMexTechMlocRange()
            Dim dl As Object
            Dim whereStatement As String = "where "

            dl = _uiRef.getComponentRef("pdl")
            Try
                _networkBelmeMexTechMlocRangeDB = New DataSet()
                ' With no local rows the query is skipped and the network DataSet stays empty with
                ' no tables.
                If (_localBelmeMexTechMlocRangeDB.Tables(0).Rows.Count > 0) Then

                    For i As Integer = 0 To _localBelmeMexTechMlocRangeDB.Tables(0).Rows.Count - 1
                        ' For local ids 4 and 9 this gives "where  belmemex_mloc_ovr_id=4 or
                        ' belmemex_mloc_ovr_id=9". CLng throws on a non-numeric id, which lands in
                        ' the Catch below with the DataSet still empty.
                        whereStatement = whereStatement & " belmemex_mloc_ovr_id=" & CLng(_localBelmeMexTechMlocRangeDB.Tables(0).Rows(i).Item("belmemex_mloc_ovr_id"))
                        If i < _localBelmeMexTechMlocRangeDB.Tables(0).Rows.Count - 1 Then
                            whereStatement = whereStatement & " or "
                        End If
                    Next
                    ' Called late-bound with the second argument omitted. The result replaces the
                    ' empty DataSet, so a failure leaves it empty.
                    _networkBelmeMexTechMlocRangeDB = dl.getTableDataList(_tableName, , whereStatement)
                    Debug.WriteLine(String.Format("Getting the entries from the database from {0} table", _tableName))
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "getNetworkBelmeMexTechMlocRange")
            End Try

        End Sub
        ''' <summary>
        ''' For each local row, a network row with the same id and an older gmt_last_updated gets
        ''' every shared column copied from the local row. A missing row is added from the shared
        ''' columns. Network rows with an equal or newer timestamp are left alone, and local-only
        ''' columns are ignored. Example: network 10:00 and local 11:00 means the local values are
        ''' copied; any exception stops the rest of the merge.
        ''' </summary>
        Sub compareLocalAndNetworkEntries()
            Try
                If _localBelmeMexTechMlocRangeDB.Tables(0).Rows.Count > 0 Then
                    For Each localRow As DataRow In _localBelmeMexTechMlocRangeDB.Tables(0).Rows
                        ' The id is put into the filter text as is, so this matches exact id
                        ' values in the network table.
                        Dim filteredRows As DataRow() = _networkBelmeMexTechMlocRangeDB.Tables(0).Select("belmemex_mloc_ovr_id=" & localRow("belmemex_mloc_ovr_id"))
                        If filteredRows.Length > 0 Then
                            ' Only the first filtered row is compared and updated.
                            If filteredRows(0).Item("gmt_last_updated") < localRow.Item("gmt_last_updated") Then
                                For Each local_col As DataColumn In _localBelmeMexTechMlocRangeDB.Tables(0).Columns
                                    If _networkBelmeMexTechMlocRangeDB.Tables(0).Columns.Contains(local_col.ColumnName) Then
                                        ' Writes only columns whose values differ; the comparison
                                        ' runs late-bound on Object values.
                                        If filteredRows(0).Item(local_col.ColumnName) <> localRow.Item(local_col.ColumnName) Then
                                            filteredRows(0).Item(local_col.ColumnName) = localRow.Item(local_col.ColumnName)
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            Dim nrow As DataRow
                            nrow = _networkBelmeMexTechMlocRangeDB.Tables(0).NewRow
                            For Each local_col As DataColumn In _localBelmeMexTechMlocRangeDB.Tables(0).Columns
                                If _networkBelmeMexTechMlocRangeDB.Tables(0).Columns.Contains(local_col.ColumnName) Then
                                    nrow.Item(local_col.ColumnName) = localRow.Item(local_col.ColumnName)
                                End If
                            Next
                            ' Added rows sit beside the updated ones in the DataSet that
                            ' updateNetwork sends.
                            _networkBelmeMexTechMlocRangeDB.Tables(0).Rows.Add(nrow)
                        End If
                    Next
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "EX - compareLocalAndNetworkEntries")
            End Try
        End Sub
        ''' <summary>
        ''' Guarded by the same file check as the constructor, so it runs only when a network
        ''' DataSet was built. The DataSet is renamed to the update name before being passed to
        ''' updateDB, and the returned DataSet replaces it. Errors are logged, not rethrown.
        ''' </summary>
        Public Sub updateNetwork()
            Dim dl As Object
            If File.Exists(_localFilePath) Then


                dl = _uiRef.getComponentRef("pdl")
                Try

                    _networkBelmeMexTechMlocRangeDB.DataSetName = "update_ref_belmemex_tech_mloc_range"
                    _networkBelmeMexTechMlocRangeDB = dl.updateDB("update_ref_belmemex_tech_mloc_range", _networkBelmeMexTechMlocRangeDB)
                Catch ex As Exception
                    Debug.DisplayError(ex, "")
                End Try
            End If
        End Sub

    End Class
End Namespace
