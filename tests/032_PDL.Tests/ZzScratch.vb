Imports System.Reflection
<Collection("pdl")>
Public Class ZzScratch
    Private ReadOnly _f As PdlFixture
    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub
    Private Function Fld(o As Object, n As String) As Object
        Return o.GetType().GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function
    Private Sub Dump(sb As System.Text.StringBuilder, iface As String, params(,) As String)
        Dim pds As Object = Fld(_f.Pdl, "_PDS")
        Dim proc As Object = Fld(pds, "_clsProcess")
        Dim doc As Object = pds.GetType().GetProperty("qryDomDoc", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(pds)
        Dim conn As String = _f.NewToken().GetSqlAuthenticationConnectionString()
        Try
            Dim ds As DataSet = proc.getObjectFromDB(iface, conn, params, doc, "")
            sb.AppendLine(iface & ": " & ds.DataSetName)
            For Each t As DataTable In ds.Tables
                sb.AppendLine(" " & t.TableName & " rows=" & t.Rows.Count & " cols=" & String.Join(",", t.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName & ":" & c.DataType.Name)))
            Next
        Catch ex As Exception
            Dim e As Exception = ex
            While e.InnerException IsNot Nothing : e = e.InnerException : End While
            sb.AppendLine(iface & " error: " & e.ToString)
        End Try
    End Sub
    <Fact>
    Public Sub Probe()
        Dim sb As New System.Text.StringBuilder
        Dump(sb, "getAssetTemplate", New String(,) {{"as_db_site", "R", "200"}, {"as_db_id", "0", "3"}, {"as_type_code", "901", "3"}, {"belmemex_g_aa_id", "", "3"}, {"count_only", "0", "3"}})
        Dump(sb, "getMsgTemplate", New String(,) {{"msg_class_id", "1", "3"}, {"msg_type_id", "1", "3"}})
        File.WriteAllText("/tmp/scratch/probe.txt", sb.ToString)
    End Sub
End Class
