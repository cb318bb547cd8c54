Imports System.Xml

Namespace PDL
Partial Public Class clsPDSProcess

    ''' <summary>
    ''' Blob columns travel in the request XML as Base64 text. Before a write, the named column of
    ''' the named table (when both are there) becomes a Byte() column holding the decoded values,
    ''' at the same place; empty text becomes DBNull. The counterpart of ConvertBase64StringToArray.
    ''' </summary>
    Private Sub Base64ToRaw(ByRef data_dataset As DataSet, ByVal column_name As String, ByVal table_name As String)
        If data_dataset Is Nothing OrElse Not data_dataset.Tables.Contains(table_name) Then Exit Sub
        Dim data_table As DataTable = data_dataset.Tables(table_name)
        If Not data_table.Columns.Contains(column_name) Then Exit Sub
        Dim text_column As DataColumn = data_table.Columns(column_name)
        If text_column.DataType Is GetType(Byte()) Then Exit Sub

        Dim raw_column As New DataColumn(column_name & "_raw", GetType(Byte()))
        data_table.Columns.Add(raw_column)
        For Each data_row As DataRow In data_table.Rows
            If data_row.RowState = DataRowState.Deleted Then Continue For
            Dim text_value As String = If(data_row(text_column) Is DBNull.Value, "", CStr(data_row(text_column)))
            If text_value.Trim <> "" Then data_row(raw_column) = Convert.FromBase64String(text_value)
        Next
        Dim ordinal As Integer = text_column.Ordinal
        data_table.Columns.Remove(text_column)
        raw_column.ColumnName = column_name
        raw_column.SetOrdinal(ordinal)
    End Sub

    ''' <summary>
    ''' The rights definitions (sys_recon_rights_def) through the list lookup.
    ''' </summary>
    Friend Function getGroupRightsDef(ByVal connection_string As String,
                                      ByVal incoming_params(,) As String,
                                      ByVal level_2_qry_xml As XmlDocument,
                                      ByRef row_count As String) As DataSet
        Return getListFromDBUsingLookupXML("getGroupRightsDef", connection_string, incoming_params, level_2_qry_xml, row_count)
    End Function

End Class
End Namespace
