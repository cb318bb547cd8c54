Namespace belmemex.util

    ''' <summary>Spread sheets the result screens share.</summary>
    Public Class Spreads

        ''' <summary>
        ''' A panel with the asset's nameplate in a read-only spread (its first control): the rows of
        ''' the dataset's nameplate table (NamePlate, else AssetInfo, else its first table). An existing
        ''' panel is cleared and used again.
        ''' </summary>
        Public Shared Function CreateNamePlatePanel(ByVal ui As Object, ByVal asset_ds As DataSet,
                                                    Optional ByVal show_column_headers As Boolean = True,
                                                    Optional ByVal show_row_headers As Boolean = True,
                                                    Optional ByVal auto_size_columns As Boolean = True,
                                                    Optional ByVal columns As Object = Nothing,
                                                    Optional ByVal read_only As Boolean = True,
                                                    Optional ByVal existing_panel As Panel = Nothing) As Panel
            Dim panel As Panel = If(existing_panel, New Panel)
            panel.Controls.Clear()
            Dim spread As New FarPoint.Win.Spread.FpSpread With {.Dock = DockStyle.Fill}
            Dim sheet As New FarPoint.Win.Spread.SheetView
            spread.Sheets.Add(sheet)
            Dim table As DataTable = Nothing
            If asset_ds IsNot Nothing Then
                For Each name In {"NamePlate", "AssetInfo"}
                    If asset_ds.Tables.Contains(name) Then table = asset_ds.Tables(name) : Exit For
                Next
                If table Is Nothing AndAlso asset_ds.Tables.Count > 0 Then table = asset_ds.Tables(0)
            End If
            If table IsNot Nothing Then sheet.DataSource = table
            sheet.ColumnHeaderVisible = show_column_headers
            sheet.RowHeaderVisible = show_row_headers
            If read_only Then sheet.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
            panel.Controls.Add(spread)
            Return panel
        End Function

    End Class

End Namespace
