''' <summary>Component "2" as the main program loads it from its registry row, and the verbs it answers.</summary>
Public Class ComponentTests

    ''' <summary>What the asset manager hands "setassetaa": the asset's template and the global alert/alarm rules.</summary>
    Public Class AssetAlertAlarmArguments
        Public asset_dataset As DataSet
        Public global_aa_dataSet As DataSet
    End Class

    <Fact>
    Public Sub Component2_IsTheEmaxInterface_AndSetsAnAssetsHorsepowerAlarms()
        Dim program As New ProgramComponents(ProgramComponents.EmaxRow)
        Dim emax As Object = program.getComponentRef("2")
        Assert.Equal("Emax.belmemex.emax.EmaxInterface", emax.GetType.FullName)

        Dim asset As New DataSet
        Dim nums = asset.Tables.Add("asset_num_tmp")
        nums.Columns.Add("eu_db_site") : nums.Columns.Add("eu_db_id", GetType(Integer)) : nums.Columns.Add("eu_type_code", GetType(Integer)) : nums.Columns.Add("data_value")
        nums.Rows.Add("0000000000000000", 0, 243, "200")
        Dim groups = asset.Tables.Add("q_belmemex_groups")
        groups.Columns.Add("belmemex_as_type_id")
        groups.Rows.Add("99")
        Dim rules As New DataSet
        Dim mlocs = rules.Tables.Add("q_belmemex_aa_mlocs_by_belmemex_global")
        mlocs.Columns.Add("belmemex_mloc_base_type_id", GetType(Integer)) : mlocs.Columns.Add("calc_type", GetType(Integer)) : mlocs.Columns.Add("value", GetType(Double))
        For Each calc_type In {1, 2, 5, 6}
            mlocs.Rows.Add(87, calc_type, 0.0)
        Next

        emax.methodInterface("setassetaa", New AssetAlertAlarmArguments With {.asset_dataset = asset, .global_aa_dataSet = rules})

        ' Alert above/below at 5 %, alarm above/below at 10 % of the nameplate 200 HP.
        Assert.Equal({210.0, 190.0, 220.0, 180.0}, mlocs.Rows.Cast(Of DataRow).Select(Function(r) Math.Round(CDbl(r("value")), 6)).ToArray())
    End Sub
End Class
