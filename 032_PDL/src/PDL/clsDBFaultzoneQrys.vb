Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Namespace PDL
Public Class clsDBFaultzoneQrys

    ''' <summary>
    ''' This class creates its own globals instance.
    ''' </summary>
    Dim _clsDBGlobs As New clsDBGlobals

    ''' <summary>
    ''' Doubles single quotes so the value stays one literal, e.g. it's becomes it''s.
    ''' </summary>
    Private Shared Function FaultzoneLiteralText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Brackets the trimmed name and doubles any closing bracket.
    ''' </summary>
    Private Shared Function FaultzoneColumnName(ByVal name As Object) As String
        Return "[" & Convert.ToString(name).Trim().Replace("]", "]]") & "]"
    End Function

    Public Function q_faultzone_report_template(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' purpose: build and run query to return the fault zone report template

        '  input values
        ' return columns is an array// we build this to tell us what should be in the answer set.
        ' the assumption is that the return_columns array comes from the data repository. We use the array
        ' to build a select statement and then send back what was asked for.
        'sql_connection is a Sql server connection already assigned to the database.
        'sql_parameters is an array of column names and values that tell us what the caller wants to get back for data. 
        'The assumption is that sql_parameters(0) is column name and (1) is the search value
        '   output values
        'return_dataset in an ADO dataset to be used to return a datset if requested. 

        Dim sql_query As String
        Dim where_clause As String = ""
        Dim return_column_name As String
        Dim i As Integer
        Dim count_only As Boolean
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim ub As Integer

        ub = sql_parameters.GetUpperBound(0)
        For i = 0 To ub

            ' Blank values are skipped and add no filter.
            If sql_parameters(i, 1) <> "" Then
                ' COUNT_ONLY is the only flag here. Every other key is a ref_faultzone_template
                ' column.
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_only = True
                        End If
                    Case Else
                        where_clause = where_clause & "ref_faultzone_template." _
                                & FaultzoneColumnName(sql_parameters(i, 0)) & " = '" _
                                & FaultzoneLiteralText(sql_parameters(i, 1)) & "' and "
                End Select
            End If
        Next i

        'build sql statement
        'one thing to notes is that we need different selects for different situations.
        If count_only Then
            ' Counting skips the caller's columns and the ORDER BY.
            return_column_name = " count(*) "
        Else
            return_column_name = _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' Left joins keep templates whose lookup rows are missing. A lookup id that matches more
        ' than one row repeats the template.
        sql_query = "SELECT " & return_column_name & " FROM ref_faultzone_template " _
            & "left join ref_BelmeMex_faultzone on ref_BelmeMex_faultzone.faultzone_id=ref_faultzone_template.faultzone_id " _
            & "left join ref_BelmeMex_sub_faultzone on ref_BelmeMex_sub_faultzone.sub_faultzone_id=ref_faultzone_template.sub_faultzone_id " _
            & "left join ref_faultzone_mloc_label on ref_faultzone_mloc_label.belmemex_mloc_type_id = ref_faultzone_template.belmemex_mloc_type_id " _
            & "left join ref_BelmeMex_test_type on ref_BelmeMex_test_type.test_type_id=ref_faultzone_template.test_type_id "
        If where_clause <> "" Then
            sql_query = sql_query & " where " & ClsUtil.removeLastAndORInString(where_clause)
        End If
        If count_only Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_query, False, 0)
        Else
            ' ASC applies only to the last column, and the others already sort ascending by
            ' default.
            sql_query = sql_query & " order by ref_faultzone_template.belmemex_as_type_id, zone_ordering_seq,sub_zone_ordering_seq,test_ordering_seq asc "

            'open connection. The connection is passed to this sub
            cmd.CommandText = sql_query
            cmd.Connection = sql_connection
            da.SelectCommand = cmd
            If return_dataset Is Nothing Then
                return_dataset = New DataSet
            End If
            da.Fill(return_dataset, "q_faultzone_report_template")

            ' The count is read from the filled table by name.
            Return return_dataset.Tables("q_faultzone_report_template").Rows.Count
        End If

    End Function

End Class
End Namespace
