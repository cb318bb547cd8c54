' Turns a JSON array of captured channel readings into a one-table DataSet, with one row per
' channel holding its name and a measurement-type id. While walking the array, it also copies each
' channel's data into the caller's key_val_list. The caller's physical_channel_mapping, when it
' labels a channel, decides the type id ahead of the channel number.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class EmaxCalculations
    Implements ICloneable

    'convert array_of_capture_data into TEST_RAW_DATA data.
    Private Function createEAMCaptureRawDataSet(ByVal array_of_capture_data As JArray, ByRef key_val_list As Dictionary(Of String, String), ByRef physical_channel_mapping As Dictionary(Of String, String)) As DataSet
        ' The result is returned through the function name, which holds a single table named
        ' q_belmemex_test_raw_data.
        createEAMCaptureRawDataSet = New DataSet

        ' create the datatable
        Dim tablename As String = "q_belmemex_test_raw_data"
        ' Later row assignments refer to these column names, so renaming a column here means
        ' changing them there too, or the assignment fails at run time.
        Dim col_raw_data As New DataColumn("raw_data", Type.GetType("System.Object"))
        Dim col_binary_data_id As New DataColumn("belmemex_mloc_type_id", GetType(Integer))
        Dim col_name As New DataColumn("name", GetType(String))
        ' Create the Dataset
        createEAMCaptureRawDataSet.Tables.Add(tablename)
        createEAMCaptureRawDataSet.Tables(tablename).Columns.Add(col_raw_data)
        createEAMCaptureRawDataSet.Tables(tablename).Columns.Add(col_binary_data_id)
        createEAMCaptureRawDataSet.Tables(tablename).Columns.Add(col_name)

        ' convert the array of data to a belmemex_test_raw_data dataset
        Dim array_length As Integer = array_of_capture_data.Children.Count - 1
        ' For an empty array the bound is -1, so the loop never runs and an empty table is
        ' returned.
        For i = 0 To array_length

            ' add a row to the data table
            Dim obj As JObject = array_of_capture_data.Item(i)
            ' Dictionary.Add throws on a duplicate key, so a channel that repeats in the array
            ' ends the conversion with an exception.
            key_val_list.Add(obj.Item("channel"), obj.Item("data"))

            Dim row As DataRow = createEAMCaptureRawDataSet.Tables("q_belmemex_test_raw_data").NewRow
            row("name") = obj.Item("channel")

            ' default is 84 unless the channel number selects another type
            Dim binary_type_id As Integer = 84
            ' Channels that are not listed, such as "13", keep the default id 84.
            Select Case obj.Item("channel")
                ' 84 - RF Power V1
                ' 23 - C1 Current, 
                Case "1"
                    binary_type_id = 84
                Case "4"
                    binary_type_id = 23
                Case "2"
                    binary_type_id = 159
                Case "5"
                    binary_type_id = 127
                Case "3"
                    binary_type_id = 160
                Case "6", "7", "8", "9", "10", "11", "12"
                    binary_type_id = 128
                Case Else

            End Select

            'Failsafe for repeated current entries
            If physical_channel_mapping.ContainsKey(obj.Item("channel")) Then
                ' A mapping label overrides the channel-number choice. For example, channel "4"
                ' mapped to "V2" gets 159 instead of 23, and an unknown label falls back to
                ' binary_type_id.
                Select Case physical_channel_mapping.Item(obj.Item("channel"))
                    Case "V1"
                        row("belmemex_mloc_type_id") = 84
                    Case "V2"
                        row("belmemex_mloc_type_id") = 159
                    Case "V3"
                        row("belmemex_mloc_type_id") = 160
                    Case "C1"
                        row("belmemex_mloc_type_id") = 23
                    Case "C2"
                        row("belmemex_mloc_type_id") = 127
                    Case "C3"
                        row("belmemex_mloc_type_id") = 128
                    Case Else
                        row("belmemex_mloc_type_id") = binary_type_id
                End Select
            Else
                row("belmemex_mloc_type_id") = binary_type_id
            End If

            ' The row is added only after its type id is set, on every branch.
            createEAMCaptureRawDataSet.Tables(tablename).Rows.Add(row)
        Next
    End Function

End Class
