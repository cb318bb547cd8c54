''' <summary>
''' Provides functions for retrieving single values from an ActiveTestData or ATDLive dataset object
''' </summary>
Public Class DatasetValueRetriever

    ''' <summary>
    ''' The dataset passed to the constructor. Every instance getter queries it, so later changes to
    ''' that dataset show up in later calls.
    ''' </summary>
    Dim _ds As DataSet

    ''' <summary>
    ''' Event values come from this table. Scalar values and lc_status come from the scalar table,
    ''' and raw arrays from q_belmemex_test_raw_data.
    ''' </summary>
    Const EVENT_NUM_DATA_TABLE_NAME As String = "q_belmemex_test_event_num_data"
    Const SCALAR_DATA_TABLE_NAME As String = "q_belmemex_test_scalar_data"

    ''' <summary>
    ''' The dataset is not checked here. If the named table is missing, the data and raw getters
    ''' return False, while the status getters raise the error.
    ''' </summary>
    Sub New(ByVal dataSet As DataSet)
        _ds = dataSet
    End Sub

    ''' <summary>
    ''' Event getters read q_belmemex_test_event_num_data. True means a row matched and its
    ''' data_value converted to the requested type.
    ''' </summary>
    Function GetEventNumData(ByVal belmemex_mloc_type_id As Integer, ByRef value As Long) As Boolean
        ' The declared type of the variable passed for value picks the overload. A Long argument
        ' reaches the Long version of get_ds_data_value, which converts the cell to Long.
        Return get_ds_data_value(_ds, EVENT_NUM_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
    End Function

    Function GetEventNumData(ByVal belmemex_mloc_type_id As Integer, ByRef value As Int16) As Boolean
        Return get_ds_data_value(_ds, EVENT_NUM_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
    End Function

    Function GetEventNumData(ByVal belmemex_mloc_type_id As Integer, ByRef value As Integer) As Boolean
        Return get_ds_data_value(_ds, EVENT_NUM_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
    End Function

    Function GetEventNumData(ByVal belmemex_mloc_type_id As Integer, ByRef value As Double) As Boolean
        Return get_ds_data_value(_ds, EVENT_NUM_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
    End Function

    Function GetEventNumData(ByVal belmemex_mloc_type_id As Integer, ByRef value As Single) As Boolean
        Return get_ds_data_value(_ds, EVENT_NUM_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
    End Function

    ''' <summary>
    ''' Scalar getters mirror the event getters but query q_belmemex_test_scalar_data. With the
    ''' Integer overload a stored 2.5 comes back as 2 and 3.5 as 4, because Visual Basic rounds to
    ''' the nearest even number when narrowing a Double.
    ''' </summary>
    Function GetScalarNumData(ByVal belmemex_mloc_type_id As Integer, ByRef value As Long) As Boolean
        Return get_ds_data_value(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
    End Function

    Function GetScalarNumData(ByVal belmemex_mloc_type_id As Integer, ByRef value As Int16) As Boolean
        Return get_ds_data_value(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
    End Function

    Function GetScalarNumData(ByVal belmemex_mloc_type_id As Integer, ByRef value As Integer) As Boolean
        Return get_ds_data_value(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
    End Function

    ''' <summary>
    ''' Behaves exactly like GetLCStatus: both read lc_status from the scalar table through
    ''' get_ds_lc_status.
    ''' </summary>
    Function GetScalarNumDataLCStatus(ByVal belmemex_mlock_type_id As Integer, ByRef value As Integer) As Boolean
        Return get_ds_lc_status(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mlock_type_id, value)
    End Function

    Function GetScalarNumData(ByVal belmemex_mloc_type_id As Integer, ByRef value As Double) As Boolean
        Return get_ds_data_value(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
    End Function

    Function GetScalarNumData(ByVal belmemex_mloc_type_id As Integer, ByRef value As Single) As Boolean
        Return get_ds_data_value(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
    End Function

    Function GetLCStatus(ByVal belmemex_mloc_type_id As Integer, ByRef value As Integer) As Boolean
        Return get_ds_lc_status(_ds, SCALAR_DATA_TABLE_NAME, belmemex_mloc_type_id, value)
    End Function
    ''' <summary>
    ''' The element type of the caller's array chooses which get_ds_raw_data overload runs.
    ''' </summary>
    Function GetRawData(ByVal belmemex_mloc_type_id As Integer, ByRef value() As Single) As Boolean
        Return get_ds_raw_data(_ds, "q_belmemex_test_raw_data", belmemex_mloc_type_id, value)
    End Function

    Function GetRawData(ByVal belmemex_mloc_type_id As Integer, ByRef value() As Double) As Boolean
        Return get_ds_raw_data(_ds, "q_belmemex_test_raw_data", belmemex_mloc_type_id, value)
    End Function

    Function GetRawData(ByVal belmemex_mloc_type_id As Integer, ByRef value() As Integer) As Boolean
        Return get_ds_raw_data(_ds, "q_belmemex_test_raw_data", belmemex_mloc_type_id, value)
    End Function

    ''' <summary>
    ''' Only the first matching row's raw_data is returned. With no match, value is set to Nothing
    ''' and the result is False. On an error, such as a missing table or a cell that does not hold a
    ''' Single array (DBNull, for instance), the result is False and value keeps what it had.
    ''' </summary>
    Private Function get_ds_raw_data(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value() As Single) As Boolean

        Try
            Dim FoundRows() As System.Data.DataRow

            ' For id 12 the filter text is belmemex_mloc_type_id = '12', the same form that every
            ' helper in this class builds.
            FoundRows = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

            If FoundRows.Length > 0 Then
                value = FoundRows(0)("raw_data")
                Return True
            Else
                value = Nothing
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Function get_ds_raw_data(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value() As Double) As Boolean

        Try
            Dim FoundRows() As System.Data.DataRow

            FoundRows = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

            If FoundRows.Length > 0 Then
                value = FoundRows(0)("raw_data")
                Return True
            Else
                value = Nothing
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same steps as the Single version, for Integer arrays.
    ''' </summary>
    Private Function get_ds_raw_data(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value() As Integer) As Boolean

        Try
            Dim FoundRows() As System.Data.DataRow

            FoundRows = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

            If FoundRows.Length > 0 Then
                value = FoundRows(0)("raw_data")
                Return True
            Else
                value = Nothing
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Unlike the other helpers this has no Try. A missing table, or an lc_status cell that cannot
    ''' convert to Integer, raises the error to the caller. With no match, value is left as it was
    ''' and False is returned.
    ''' </summary>
    Private Function get_ds_lc_status(ByVal ds As DataSet, ByVal tname As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Integer) As Boolean

        Dim FoundRows() As System.Data.DataRow

        FoundRows = ds.Tables(tname).Select(String.Format("belmemex_mloc_type_id ='{0}'", belmemex_mloc_type_id))

        If FoundRows.Length > 0 Then
            ' When several rows share the id, only the first one's status is read.
            value = FoundRows(0)("lc_status")

            Return True
        Else
            Return False

        End If

    End Function

    ''' <summary>
    ''' The value helpers return True only after a conversion succeeds. With no match, or on any
    ''' error such as DBNull in data_value, control falls through the empty Catch to End Function.
    ''' That returns the Boolean default False and leaves value unchanged.
    ''' </summary>
    Private Function get_ds_data_value(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Long) As Boolean
        Try
            Dim FoundRows() As System.Data.DataRow

            FoundRows = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

            If FoundRows.Length > 0 Then
                ' The conversion happens in this assignment, and a failure leaves value as the
                ' caller passed it. So the return value, not value, tells whether a read happened.
                value = FoundRows(0)("data_value")
                Return True
            End If
        Catch ex As Exception

        End Try
    End Function

    Private Function get_ds_data_value(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Int16) As Boolean
        Try
            Dim FoundRows() As System.Data.DataRow

            FoundRows = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

            If FoundRows.Length > 0 Then
                ' A cell outside the Int16 range, such as 40000, throws an overflow here. The
                ' overflow is caught and the result is False.
                value = FoundRows(0)("data_value")
                Return True
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' A string cell such as "7" also converts, because the assignment from Object is converted at
    ''' run time.
    ''' </summary>
    Private Function get_ds_data_value(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Integer) As Boolean
        Try
            Dim FoundRows() As System.Data.DataRow

            FoundRows = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

            If FoundRows.Length > 0 Then
                value = FoundRows(0)("data_value")
                Return True
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Public, unlike the Long, Int16 and Integer helpers, so outside code can read any table of
    ''' any dataset without going through _ds.
    ''' </summary>
    Public Function get_ds_data_value(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Double) As Boolean
        Try
            Dim FoundRows() As System.Data.DataRow

            FoundRows = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

            If FoundRows.Length > 0 Then
                value = FoundRows(0)("data_value")
                Return True
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same rules as the Double helper. A Double cell narrowed to Single keeps only about seven
    ''' significant digits, so 0.1 is stored approximately.
    ''' </summary>
    Public Function get_ds_data_value(ByVal ds As DataSet, ByVal tName As String, ByVal belmemex_mloc_type_id As Integer, ByRef value As Single) As Boolean
        Try
            Dim FoundRows() As System.Data.DataRow

            FoundRows = ds.Tables(tName).Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

            If FoundRows.Length > 0 Then
                value = FoundRows(0)("data_value")
                Return True
            End If
        Catch ex As Exception

        End Try
    End Function


End Class
