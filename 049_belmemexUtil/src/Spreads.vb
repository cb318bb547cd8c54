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
        Public Shared Sub defaultGridSetup(ByVal grid As Object, Optional ByVal operation_mode As Object = Nothing)
            If grid Is Nothing Then Exit Sub
            For Each sheet As Object In grid.Sheets
                If operation_mode IsNot Nothing Then sheet.OperationMode = operation_mode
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

        Public Shared Function CreateModelNamePlatePanel(ByRef ui As Object, ByVal ds As DataSet, ByVal show_header As Boolean, ByVal read_only As Boolean, ByVal auto_size As Boolean,
                                                         Optional ByVal font As Object = Nothing) As Panel
            Dim panel As New Panel With {.Dock = DockStyle.Fill}
            Dim spread = CreateFieldSpread(ds, show_header, read_only)
            If TypeOf font Is System.Drawing.Font Then spread.Font = CType(font, System.Drawing.Font)
            panel.Controls.Add(spread)
            If auto_size Then SetPreferredRowWidthAndColumnHeight(spread)
            Return panel
        End Function

        Public Shared Function CreateTestSetupPanel(ByRef ui As Object, ByVal ds As DataSet, ByVal read_only As Boolean, Optional ByVal font As Object = Nothing) As FarPoint.Win.Spread.FpSpread
            Dim spread = CreateFieldSpread(ds, True, read_only)
            If TypeOf font Is System.Drawing.Font Then spread.Font = CType(font, System.Drawing.Font)
            Return spread
        End Function

        ''' <summary>Columns as wide as their texts.</summary>
        Public Shared Sub SetPreferredRowWidthAndColumnHeight(ByVal spread As FarPoint.Win.Spread.FpSpread)
            For Each sheet As FarPoint.Win.Spread.SheetView In spread.Sheets
                For c = 0 To sheet.ColumnCount - 1
                    sheet.Columns(c).Width = Math.Max(sheet.Columns(c).Width, sheet.Columns(c).GetPreferredWidth())
                Next
            Next
        End Sub

        Private Shared Function CreateFieldSpread(ByVal ds As DataSet, ByVal show_header As Boolean, ByVal read_only As Boolean) As FarPoint.Win.Spread.FpSpread
            Dim spread As New FarPoint.Win.Spread.FpSpread With {.Dock = DockStyle.Fill}
            Dim sheet As New FarPoint.Win.Spread.SheetView
            spread.Sheets.Add(sheet)
            sheet.ColumnCount = 2
            sheet.RowHeaderVisible = False
            sheet.ColumnHeaderVisible = show_header
            sheet.ColumnHeader.Cells(0, 0).Value = MultiLang.Translate("Field")
            sheet.ColumnHeader.Cells(0, 1).Value = MultiLang.Translate("Value")
            If read_only Then sheet.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                Dim table = ds.Tables(0)
                Dim row = table.Rows(0)
                sheet.RowCount = table.Columns.Count
                For i = 0 To table.Columns.Count - 1
                    sheet.Cells(i, 0).Value = MultiLang.Translate(table.Columns(i).ColumnName)
                    sheet.Cells(i, 1).Value = If(row.IsNull(i), "", row(i).ToString)
                    sheet.Cells(i, 1).Tag = table.Columns(i).ColumnName
                Next
            End If
            Return spread
        End Function
    End Class

End Namespace
