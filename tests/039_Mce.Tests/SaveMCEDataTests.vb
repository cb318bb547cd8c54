''' <summary>
''' The test event that component "1" saves for an MCE test (ClsSaveMCEData): its baseline flag as the
''' history and the data layer read it (baseline = 1 marks a baseline test).
''' </summary>
Public Class SaveMCEDataTests
    Private ReadOnly _mce As New McePart

    <Fact>
    Public Sub SavedTestEvent_IsMarkedBaseline_OnlyWhenTheTestIsABaseline()
        Dim refs As ReferenceObjects = ReferenceObjects.CreateReferenceObject(_mce.Form)
        Dim save As Object = Activator.CreateInstance(_mce.TypeOf_("Mce.belmemex.mce.ClsSaveMCEData"), refs)
        For Each isBaseline In {False, True}
            ' The test event of the test template (032_PDL Req\TestEventTemplate.xml), its columns as text.
            Dim template As New DataSet
            Dim table As DataTable = template.Tables.Add("belmemex_test_event")
            For Each column In {"asset_org_site", "asset_UUID", "gmt_event", "belmemex_as_sect_id", "test_type_id", "belmemex_tech_class_id",
                                "belmemex_tech_name", "baseline", "user_initials", "tester_id", "serial_number", "test_loc_item_id", "lc_ispending"}
                table.Columns.Add(column)
            Next
            table.Rows.Add(table.NewRow)
            save.GetType.GetField("_isBaseline", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(save, isBaseline)
            save.GetType.GetMethod("FillTestEventData", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(save, {template})
            Assert.Equal(If(isBaseline, "1", "0"), CStr(table.Rows(0)("baseline")))
        Next
    End Sub

End Class
