Imports System.Reflection

''' <summary>
''' The data layer's clear request and raw-data reading (PDL.DataSyncTransfers, PDL.TaskQueueEditsAndPackages), through the data layer as the main program loads it.
''' </summary>
<Collection("pdl")>
Public Class ClearAndRawDataTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    ''' <summary>The clear request's reply is now checked; a clear that worked is still reported as done and the rows are gone.</summary>
    <Fact>
    Public Sub ClearAgentAssignmentTables_ClearsWithoutError()
        _f.Exec("INSERT INTO agent_on_site (agent_uuid, site_code) VALUES ('" & Guid.NewGuid().ToString() & "', 'S300')")
        _f.Pdl.clearAgentAssignmentTables("agent_on_site")
        Assert.Equal(0, CInt(_f.Scalar("SELECT COUNT(*) FROM agent_on_site")))
    End Sub

    ''' <summary>A raw-data row with no value does not cost the rows after it their arrays.</summary>
    <Fact>
    Public Sub RawDataWithANullRow_LaterRowsKeepTheirArrays()
        Dim ds As New DataSet
        Dim table As DataTable = ds.Tables.Add("belmemex_sp_raw_data")
        table.Columns.Add("raw_data", GetType(String))
        table.Rows.Add(DBNull.Value)
        Dim bytes(7) As Byte
        Buffer.BlockCopy(New Single() {1.5F, 2.5F}, 0, bytes, 0, 8)
        table.Rows.Add(Convert.ToBase64String(bytes))

        _f.PdlAssembly.GetType("PDL.belmemex.pdl.PDL").GetMethod("ConvertBase64StringToArray", BindingFlags.Instance Or BindingFlags.NonPublic) _
            .Invoke(_f.Pdl, New Object() {ds, "belmemex_sp_raw_data", "raw_data"})

        Assert.True(IsDBNull(ds.Tables(0).Rows(0)("raw_data")))
        Assert.Equal(New Single() {1.5F, 2.5F}, CType(ds.Tables(0).Rows(1)("raw_data"), Single()))
    End Sub
End Class
