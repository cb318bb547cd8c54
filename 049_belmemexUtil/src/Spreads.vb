Namespace belmemex.util

    ''' <summary>
    ''' Shared set-up of the result grids (FarPoint spreads, reached late-bound so that this library needs
    ''' no spread assembly) and the asset nameplate panel shown beside them.
    ''' </summary>
    Public Class Spreads

        ''' <summary>
        ''' The look every result grid starts with: the given operation mode (read only, row mode...) on each
        ''' sheet, no tab strip, no drag and drop, scroll bars as needed.
        ''' </summary>
        Public Shared Sub defaultGridSetup(ByVal grid As Object, ByVal operation_mode As Object)
            If grid Is Nothing Then Exit Sub
            For Each sheet As Object In grid.Sheets
                sheet.OperationMode = operation_mode
            Next
            grid.AllowDragDrop = False
            grid.TabStripPolicy = 2 ' Never
            grid.HorizontalScrollBarPolicy = 0 ' AsNeeded
            grid.VerticalScrollBarPolicy = 0
        End Sub

        ''' <summary>
        ''' A panel with the asset's nameplate: one line per column of the first row of the asset summary
        ''' (the data set the test carries as m_AssetSummary). The given panel is filled when there is one.
        ''' </summary>
        Public Shared Function CreateNamePlatePanel(ByVal ui As Object, ByVal asset_summary As DataSet,
                                                    Optional ByVal show_name As Boolean = True, Optional ByVal show_location As Boolean = True,
                                                    Optional ByVal show_nameplate As Boolean = True, Optional ByVal owner As Object = Nothing,
                                                    Optional ByVal read_only As Boolean = True, Optional ByVal panel As Object = Nothing) As Panel
            Dim result As Panel = TryCast(panel, Panel)
            If result Is Nothing Then result = New Panel()
            result.Controls.Clear()
            Dim list As New ListView With {.View = View.Details, .Dock = DockStyle.Fill, .FullRowSelect = True, .HeaderStyle = ColumnHeaderStyle.None}
            list.Columns.Add("", 140)
            list.Columns.Add("", 200)
            If asset_summary IsNot Nothing AndAlso asset_summary.Tables.Count > 0 AndAlso asset_summary.Tables(0).Rows.Count > 0 Then
                Dim row As DataRow = asset_summary.Tables(0).Rows(0)
                For Each column As DataColumn In asset_summary.Tables(0).Columns
                    If IsDBNull(row(column)) Then Continue For
                    list.Items.Add(New ListViewItem(New String() {MultiLang.Translate(column.ColumnName), row(column).ToString}))
                Next
            End If
            result.Controls.Add(list)
            Return result
        End Function
    End Class

End Namespace
