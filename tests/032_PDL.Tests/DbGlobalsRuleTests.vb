Imports System.Xml

''' <summary>
''' The rules of the data layer's SQL engine (PDL.clsDBGlobals, from the loaded install/UI/PDL.dll): select
''' lists from Req\level2_qrys.xml and where clauses from a search dataset.
''' </summary>
<Collection("pdl")>
Public Class DbGlobalsRuleTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    Private Function NewGlobals() As Object
        Return Activator.CreateInstance(_f.PdlAssembly.GetType("PDL.clsDBGlobals"))
    End Function

    <Fact>
    Public Sub SelectListComesFromTheQueryColumnsOfLevel2Qrys()
        Dim doc As XmlDocument = _f.Level2Queries()
        Dim cols(,) As Object = Nothing
        Assert.True(General.getQueryInfoFromXML("query_sg", doc, cols))
        Dim select_list As String = NewGlobals().BuildSelectColumns(cols, "")
        Assert.StartsWith("segment.segment_UUID AS [segment_UUID], segment.sg_db_site AS [sg_db_site]", select_list)
        Assert.EndsWith("segment_on_site.site_code AS [segment_site]", select_list)
        ' A query the file does not list selects everything.
        Assert.False(General.getQueryInfoFromXML("q_not_listed", doc, cols))
        Assert.Equal("*", NewGlobals().BuildSelectColumns(Nothing, ""))
    End Sub

    <Fact>
    Public Sub WhereClauseComesFromTheSearchDataset()
        Dim g As Object = NewGlobals()
        Dim search As New DataSet
        Dim t As DataTable = search.Tables.Add("assets")
        t.Columns.Add("asset_UUID")
        t.Columns.Add("site_code")
        t.Rows.Add("A1", "S1")
        t.Rows.Add("O'B", "S2")
        ' The asset list: values quoted, quotes doubled; the whole site when asked.
        Assert.Equal("(BelmeMex_test_event.asset_UUID IN ('A1', 'O''B'))", g.BuildParamList("assets", search, 0, False, False, False))
        Assert.Equal("(segment_on_site.site_code IN ('S1', 'S2'))", g.BuildParamList("assets", search, 0, False, True, False))
        ' Any other list: every column of a row must match; rows are joined by OR, or AND with match_all.
        Assert.Equal("(([asset_UUID] = 'A1' AND [site_code] = 'S1') OR ([asset_UUID] = 'O''B' AND [site_code] = 'S2'))",
                     g.BuildParamList("other", search, 0, False, False, False))
        Assert.Equal("(([asset_UUID] = 'A1' AND [site_code] = 'S1') AND ([asset_UUID] = 'O''B' AND [site_code] = 'S2'))",
                     g.BuildParamList("other", search, 0, False, False, True))
        ' No search rows: no restriction.
        Assert.Equal("(1 = 1)", g.BuildParamList("other", Nothing, 0, False, False, False))
        ' Numeric search: the comparison operator comes from the data and only the six comparisons pass.
        Dim num As New DataSet
        Dim n As DataTable = num.Tables.Add("search_num_data")
        n.Columns.Add("base_type")
        n.Columns.Add("value")
        n.Columns.Add("op")
        n.Rows.Add("4", "1.5", ">=")
        Assert.Contains("mevent_num_data.data_value >= 1.5", CStr(g.BuildParamList("search_num_data", num, 0, False, False, False)))
        n.Rows(0)("op") = "= 1 OR 1"
        Assert.ThrowsAny(Of Exception)(Sub() g.BuildParamList("search_num_data", num, 0, False, False, False))
    End Sub
End Class
