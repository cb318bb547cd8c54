Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormManageModels

    ''' <summary>What a limit box of the model's warning settings edits: the global row and the model's row of its point.</summary>
    Private Structure UserAATextBoxTag
        Public RowGlobal As DataRow
        Public RowAsset As DataRow
    End Structure

    ''' <summary>
    ''' Shows the model's test setup of the chosen test (attribs: test type, section, technology): one
    ''' box per numeric setup value (q_belmemex_ts_user_global_num_data rows of that test type and
    ''' section; a change goes into the row), then its test locations.
    ''' </summary>
    Private Sub loadTSBoxes(ByRef attribs As belmemexTechSummaryAttribs)
        _tsTestTypeID = attribs.test_type_id
        _tsPDMAASSectId = attribs.belmemex_as_sect_id
        _tsBELMEMEXTechClassId = attribs.belmemex_tech_class_id
        PanelTSLevels.Controls.Clear()
        If _dsTestSetup IsNot Nothing AndAlso _dsTestSetup.Tables.Contains("q_belmemex_ts_user_global_num_data") Then
            Dim table = _dsTestSetup.Tables("q_belmemex_ts_user_global_num_data")
            Dim filter As String = ""
            If table.Columns.Contains("test_type_id") Then filter = "test_type_id = '" & _tsTestTypeID & "'"
            If table.Columns.Contains("belmemex_as_sect_id") Then filter &= If(filter = "", "", " and ") & "belmemex_as_sect_id = '" & _tsPDMAASSectId & "'"
            Dim y As Integer = 10
            For Each row As DataRow In table.Select(filter)
                Dim name As String = If(table.Columns.Contains("name"), row("name").ToString, row("ts_id").ToString)
                PanelTSLevels.Controls.Add(New Label With {.Text = MultiLang.Translate(name), .Left = 10, .Top = y + 3, .Width = 200})
                Dim box As New TextBox With {.Text = row("data_value").ToString, .Left = 215, .Top = y, .Width = 120, .Tag = row, .ReadOnly = _readOnly}
                AddHandler box.TextChanged, Sub(s, e) CType(CType(s, TextBox).Tag, DataRow)("data_value") = CType(s, TextBox).Text
                PanelTSLevels.Controls.Add(box)
                y += 28
            Next
        End If
        LoadTestLocations()
        updateTSPanel(PanelTSLevels)
    End Sub

End Class
End Namespace
