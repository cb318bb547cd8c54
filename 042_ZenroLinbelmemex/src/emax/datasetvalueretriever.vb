' Fetches single numeric values, lc_status values and raw arrays from the DataSet held by
' DatasetValueRetriever. Each public Get method forwards to a private helper picked by the table
' name and by the type of the ByRef argument, so the caller's variable type decides which
' conversion is applied. The helpers filter a table with DataTable.Select on
' belmemex_mloc_type_id, use only the first matching row, and return True when a row was found.
' The value and raw helpers log any exception through Debug.DisplayError and rethrow it, while the
' lc_status helper lets exceptions pass without logging.
Namespace emax
    ''' <summary>
    ''' Looks up values by belmemex_mloc_type_id in the result tables of the DataSet given to the
    ''' constructor. Only the reference is kept, so later changes to that DataSet show in every
    ''' lookup.
    ''' </summary>
    Public Class DatasetValueRetriever

        ''' <summary>
        ''' Every lookup uses this DataSet, and nothing in the class reassigns it after
        ''' construction.
        ''' </summary>
        Private _ds As DataSet
        Private Const EVENT_NUM_DATA_TABLE_NAME As String = "q_belmemex_test_event_num_data"
        Private Const SCALAR_DATA_TABLE_NAME As String = "q_belmemex_test_scalar_data"

        Public Sub New(dataSet As DataSet)
            _ds = dataSet
        End Sub

        ''' <summary>
        ''' The overload is picked by the declared type of value. When no row matches, False is
        ''' returned and value keeps what the caller put in it, e.g. a Long set to -1 before the
        ''' call is still -1 afterward.
        ''' </summary>
        Public Function GetEventNumData(belmemex_mloc_type_id As Integer, ByRef value As Long) As Boolean
            Return get_ds_data_value(_ds, EVENT_NUM_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
        End Function

        Public Function GetEventNumData(belmemex_mloc_type_id As Integer, ByRef value As Short) As Boolean
            Return get_ds_data_value(_ds, EVENT_NUM_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
        End Function

        Public Function GetEventNumData(belmemex_mloc_type_id As Integer, ByRef value As Integer) As Boolean
            Return get_ds_data_value(_ds, EVENT_NUM_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
        End Function

        Public Function GetEventNumData(belmemex_mloc_type_id As Integer, ByRef value As Double) As Boolean
            Return get_ds_data_value(_ds, EVENT_NUM_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
        End Function

        Public Function GetEventNumData(belmemex_mloc_type_id As Integer, ByRef value As Single) As Boolean
            Return get_ds_data_value(_ds, EVENT_NUM_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
        End Function

        Public Function GetScalarNumData(belmemex_mloc_type_id As Integer, ByRef value As Long) As Boolean
            Return get_ds_data_value(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
        End Function

        Public Function GetScalarNumData(belmemex_mloc_type_id As Integer, ByRef value As Short) As Boolean
            Return get_ds_data_value(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
        End Function

        Public Function GetScalarNumData(belmemex_mloc_type_id As Integer, ByRef value As Integer) As Boolean
            Return get_ds_data_value(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
        End Function

        ''' <summary>
        ''' Reads the same table and column as GetLCStatus, since both forward to get_ds_lc_status
        ''' with identical arguments.
        ''' </summary>
        Public Function GetScalarNumDataLCStatus(belmemex_mlock_type_id As Integer, ByRef value As Integer) As Boolean
            Return get_ds_lc_status(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mlock_type_id, value)
        End Function

        Public Function GetScalarNumData(belmemex_mloc_type_id As Integer, ByRef value As Double) As Boolean
            Return get_ds_data_value(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
        End Function

        Public Function GetScalarNumData(belmemex_mloc_type_id As Integer, ByRef value As Single) As Boolean
            Return get_ds_data_value(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
        End Function

        Public Function GetLCStatus(belmemex_mloc_type_id As Integer, ByRef value As Integer) As Boolean
            Return get_ds_lc_status(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
        End Function

        ''' <summary>
        ''' The raw_data column is read from q_belmemex_test_raw_data, and value is set to Nothing
        ''' when the id has no row.
        ''' </summary>
        Public Function GetRawData(belmemex_mloc_type_id As Integer, ByRef value As Single()) As Boolean
            Return get_ds_raw_data(_ds, "q_belmemex_test_raw_data", belmemex_mloc_type_id, value)
        End Function

        ''' <summary>
        ''' ds is typed Object, so Tables and Select are bound at run time rather than checked at
        ''' compile time.
        ''' </summary>
        Private Function get_ds_raw_data(ByVal ds As Object, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Single()) As Boolean
            Try
                ' The id is sent as a quoted literal, e.g. 42 gives "belmemex_mloc_type_id = '42'".
                ' Select converts it to the column type. An unknown table name gives Nothing from
                ' Tables and fails here.
                Dim Dr() As DataRow = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
                If Dr.Length > 0 Then
                    ' The cell is converted to Single() at run time, and a cell holding another
                    ' array type or DBNull raises InvalidCastException, which is logged and
                    ' rethrown below.
                    value = Dr(0)("raw_data")
                    Return True
                Else
                    value = Nothing
                    Return False
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                ' Throw without an argument keeps the original stack trace, so callers get the
                ' same exception after it has been logged.
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Same lookup as the Single() version, for cells that hold Int32 arrays.
        ''' </summary>
        Private Function get_ds_raw_data(ByVal ds As Object, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Int32()) As Boolean
            Try
                Dim Dr() As DataRow = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
                If Dr.Length > 0 Then
                    value = Dr(0)("raw_data")
                    Return True
                Else
                    value = Nothing
                    Return False
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                Throw
            End Try
        End Function

        Private Function get_ds_lc_status(ds As DataSet, tname As String, belmemex_mloc_type_id As Integer, ByRef value As Integer) As Boolean
            ' Unlike the value helpers, there is no Try block here, so a missing table or a bad
            ' cell goes straight to the caller with no DisplayError log.
            Dim results() As DataRow = ds.Tables(tname).Select(String.Format("belmemex_mloc_type_id ='{0}'", belmemex_mloc_type_id))
            If results.Length > 0 Then
                value = results(0)("lc_status")
                Return True
            End If
            ' value is left untouched when no row matches.
            Return False
        End Function


        ''' <summary>
        ''' The value helpers leave value unchanged on a miss, unlike get_ds_raw_data, which sets it
        ''' to Nothing.
        ''' </summary>
        Private Function get_ds_data_value(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Int64) As Boolean
            Try
                Dim Dr() As DataRow = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
                If Dr.Length > 0 Then
                    ' data_value is converted to Long by late-bound conversion, and a DBNull cell
                    ' raises InvalidCastException.
                    value = Dr(0)("data_value")
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                Throw
            End Try
        End Function

        Private Function get_ds_data_value(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Int16) As Boolean
            Try
                Dim Dr() As DataRow = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
                If Dr.Length > 0 Then
                    ' This narrows to Short, so a cell outside -32768 to 32767, e.g. 40000, raises
                    ' OverflowException, which is logged and rethrown.
                    value = Dr(0)("data_value")
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                Throw
            End Try
        End Function

        Private Function get_ds_data_value(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Int32) As Boolean
            Try
                Dim Dr() As DataRow = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
                If Dr.Length > 0 Then
                    ' If the column holds fractional numbers, the conversion rounds to the nearest
                    ' integer with ties to even, so 2.5 gives 2 and 3.5 gives 4.
                    value = Dr(0)("data_value")
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                Throw
            End Try
        End Function

        ''' <summary>
        ''' This and the Single overload are Public, so callers can query any table of any DataSet,
        ''' not only the one held in _ds.
        ''' </summary>
        Public Function get_ds_data_value(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Double) As Boolean
            Try
                Dim Dr() As DataRow = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
                If Dr.Length > 0 Then
                    value = Dr(0)("data_value")
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                Throw
            End Try
        End Function

        Public Function get_ds_data_value(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Single) As Boolean
            Try
                Dim Dr() As DataRow = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
                If Dr.Length > 0 Then
                    ' If the cell is a Double, narrowing to Single keeps about 7 significant
                    ' digits, so 123456789 comes back as 123456792.
                    value = Dr(0)("data_value")
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                Throw
            End Try
        End Function

    End Class

End Namespace
