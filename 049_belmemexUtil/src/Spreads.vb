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
        ''' A panel with the asset's nameplate grid: one line per item of the asset summary (getBelmeMexAssetSummaryList's
        ''' q_belmemex_as_sum, the data set the test carries as m_AssetSummary), the item's name and its value with its unit.
        ''' The given panel is filled when there is one.
        ''' </summary>
        Public Shared Function CreateNamePlatePanel(ByVal ui As Object, ByVal asset_summary As DataSet,
                                                    Optional ByVal show_name As Boolean = True, Optional ByVal show_location As Boolean = True,
                                                    Optional ByVal show_nameplate As Boolean = True, Optional ByVal owner As Object = Nothing,
                                                    Optional ByVal read_only As Boolean = True, Optional ByVal panel As Object = Nothing) As Panel
            Dim result As Panel = TryCast(panel, Panel)
            If result Is Nothing Then result = New Panel()
            result.Controls.Clear()
            ' The callers take Controls(0) as the nameplate's grid (FpSpread).
            Dim spread = CreateFieldSpread(False, read_only)
            If asset_summary IsNot Nothing AndAlso asset_summary.Tables.Contains("q_belmemex_as_sum") Then ListNamePlateItems(spread.Sheets(0), asset_summary.Tables("q_belmemex_as_sum"))
            result.Controls.Add(spread)
            Return result
        End Function

        ''' <summary>
        ''' A picture of the grid with all the cells of its active sheet, drawn at the given size (the grid's
        ''' full size when none is given); with keep_ratio the picture keeps the grid's proportions inside it.
        ''' </summary>
        Public Shared Function getImage(ByVal grid As Object, Optional ByVal size As Drawing.Size = Nothing, Optional ByVal keep_ratio As Boolean = False) As Drawing.Image
            Dim control As Control = CType(grid, Control)
            Dim full As Drawing.Size = realSize(grid)
            If full.Width <= 0 OrElse full.Height <= 0 Then full = New Drawing.Size(1, 1)
            Dim shot As New Drawing.Bitmap(full.Width, full.Height)
            Dim old_size As Drawing.Size = control.Size
            control.Size = full
            control.DrawToBitmap(shot, New Drawing.Rectangle(Drawing.Point.Empty, full))
            control.Size = old_size
            If size.IsEmpty Then Return shot
            Dim target As Drawing.Size = size
            If keep_ratio Then
                Dim ratio As Double = Math.Min(size.Width / full.Width, size.Height / full.Height)
                target = New Drawing.Size(Math.Max(1, CInt(full.Width * ratio)), Math.Max(1, CInt(full.Height * ratio)))
            End If
            Dim result As New Drawing.Bitmap(target.Width, target.Height)
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(result)
                g.Clear(Drawing.Color.White)
                g.DrawImage(shot, New Drawing.Rectangle(Drawing.Point.Empty, target))
            End Using
            shot.Dispose()
            Return result
        End Function

        ''' <summary>The grid's picture at the given width and height.</summary>
        Public Shared Function getImage(ByVal grid As Object, ByVal width As Integer, ByVal height As Integer, Optional ByVal keep_ratio As Boolean = False) As Drawing.Image
            Return getImage(grid, New Drawing.Size(width, height), keep_ratio)
        End Function

        ''' <summary>Takes the selection off every sheet, so a picture of the grid shows no highlight.</summary>
        Public Shared Sub clearSelection(ByVal grid As Object)
            If grid Is Nothing Then Exit Sub
            For Each sheet As Object In grid.Sheets
                sheet.ClearSelection()
            Next
        End Sub

        ''' <summary>The size the grid needs to show all cells of its active sheet, headers included.</summary>
        Public Shared Function realSize(ByVal grid As Object) As Drawing.Size
            Dim sheet As Object = grid.ActiveSheet
            Dim width As Integer = 0
            Dim height As Integer = 0
            If sheet.RowHeaderVisible Then width += CInt(sheet.RowHeader.Columns(0).Width)
            If sheet.ColumnHeaderVisible Then height += CInt(sheet.ColumnHeader.Rows(0).Height)
            For c As Integer = 0 To sheet.ColumnCount - 1
                If sheet.Columns(c).Visible Then width += CInt(sheet.Columns(c).Width)
            Next
            For r As Integer = 0 To sheet.RowCount - 1
                If sheet.Rows(r).Visible Then height += CInt(sheet.Rows(r).Height)
            Next
            Return New Drawing.Size(width + 4, height + 4)
        End Function

        ''' <summary>The nameplate panel, its text in the report's colours (black on white).</summary>
        Public Shared Function CreateNamePlatePanelChangeTextColor(ByVal ui As Object, ByVal asset_summary As DataSet, ByVal show_name As Boolean,
                                                                   ByVal show_location As Boolean, ByVal show_nameplate As Boolean, ByVal owner As Object) As Panel
            Dim panel As Panel = CreateNamePlatePanel(ui, asset_summary, show_name, show_location, show_nameplate, owner)
            For Each control As Control In panel.Controls
                control.ForeColor = Drawing.Color.Black
                control.BackColor = Drawing.Color.White
            Next
            Return panel
        End Function

        ''' <summary>
        ''' A panel with the model's nameplate grid: one line per item of the model summary (getBelmeMexModelSummaryList, one
        ''' row an item in each of its tables), the item's name and its value with its unit.
        ''' </summary>
        Public Shared Function CreateModelNamePlatePanel(ByRef ui As Object, ByVal ds As DataSet, ByVal show_header As Boolean, ByVal read_only As Boolean, ByVal auto_size As Boolean,
                                                         Optional ByVal font As Object = Nothing) As Panel
            Dim panel As New Panel With {.Dock = DockStyle.Fill}
            Dim spread = CreateFieldSpread(show_header, read_only)
            Dim sheet = spread.Sheets(0)
            If ds IsNot Nothing Then
                For Each table As DataTable In ds.Tables
                    ListNamePlateItems(sheet, table)
                Next
            End If
            If TypeOf font Is System.Drawing.Font Then spread.Font = CType(font, System.Drawing.Font)
            panel.Controls.Add(spread)
            If auto_size Then SetPreferredRowWidthAndColumnHeight(spread)
            Return panel
        End Function

        ''' <summary>One line an item of the summary table: its name, its value with its unit.</summary>
        Private Shared Sub ListNamePlateItems(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal table As DataTable)
            If Not table.Columns.Contains("belmemex_point_name") OrElse Not table.Columns.Contains("data_value") Then Exit Sub
            For Each row As DataRow In table.Rows
                ListItem(sheet, row("belmemex_point_name"), row("data_value"), If(table.Columns.Contains("belmemex_eu_name_abbr"), row("belmemex_eu_name_abbr").ToString, ""))
            Next
        End Sub

        ''' <summary>One line of an item: its name, its value with its unit (blank for an item without a value).</summary>
        Private Shared Sub ListItem(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal name As Object, ByVal value As Object, ByVal unit As String)
            Dim line = sheet.RowCount
            sheet.RowCount = line + 1
            sheet.Cells(line, 0).Value = name.ToString
            If Not IsDBNull(value) Then sheet.Cells(line, 1).Value = (value.ToString & " " & unit).Trim
        End Sub

        ''' <summary>
        ''' The test set-up grid of the asset of the given asset summary (q_belmemex_as_sum): one line per set-up item of its auto
        ''' tests (EMAX Auto, MCE Auto, EMAX DC Auto, as the set-up summaries of the process layer and the simplified window take
        ''' them), read from the data layer (getTestSetupDatasetByAsset), its name and its value (a list's caption) with its unit.
        ''' </summary>
        Public Shared Function CreateTestSetupPanel(ByRef ui As Object, ByVal ds As DataSet, ByVal read_only As Boolean, Optional ByVal font As Object = Nothing) As FarPoint.Win.Spread.FpSpread
            Dim spread = CreateFieldSpread(True, read_only)
            If ds IsNot Nothing AndAlso ds.Tables.Contains("q_belmemex_as_sum") AndAlso ds.Tables("q_belmemex_as_sum").Rows.Count > 0 Then
                Dim asset = ds.Tables("q_belmemex_as_sum").Rows(0)
                Dim setup As DataSet = ui.getComponentRef("pdl").getTestSetupDatasetByAsset(asset("asset_org_site").ToString, asset("asset_UUID").ToString)
                For Each item In setup.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id in (16, 17, 18)", "test_type_id, ordering_seq")
                    Dim caption = setup.Tables("q_belmemex_ts_list_values").AsEnumerable.FirstOrDefault(Function(v) v("ts_list_id").ToString = item("ts_list_id").ToString AndAlso v("ts_list_value").ToString = item("data_value").ToString)
                    ListItem(spread.Sheets(0), item("ts_point_name"), If(caption Is Nothing, item("data_value"), caption("ts_caption")), item("eu_name").ToString)
                Next
            End If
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

        Private Shared Function CreateFieldSpread(ByVal show_header As Boolean, ByVal read_only As Boolean) As FarPoint.Win.Spread.FpSpread
            Dim spread As New FarPoint.Win.Spread.FpSpread With {.Dock = DockStyle.Fill}
            Dim sheet As New FarPoint.Win.Spread.SheetView
            spread.Sheets.Add(sheet)
            sheet.ColumnCount = 2
            sheet.RowHeaderVisible = False
            sheet.ColumnHeaderVisible = show_header
            sheet.ColumnHeader.Cells(0, 0).Value = MultiLang.Translate("Field")
            sheet.ColumnHeader.Cells(0, 1).Value = MultiLang.Translate("Value")
            If read_only Then sheet.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
            sheet.RowCount = 0
            Return spread
        End Function
    End Class

End Namespace
