' Writes an asset's summary data and a copy of a technical summary grid into one sheet of a new
' Excel file at a path the user picks. After the save dialog, Export writes a nameplate title, the
' asset type and one name/value row per summary record, leaves two blank rows, then copies the
' grid's first sheet with row labels in column 0. All columns get one shared width before saving,
' and the chosen path goes back to the UI reference.
Imports ZenroLin
Imports Newtonsoft.Json
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports belmemex.util

Public Class HistoryExportToExcel

    ''' <summary>
    ''' Shared references that supply the UI save-location calls and the Pdo data queries.
    ''' </summary>
    Private refs As ReferenceObjects

    Sub New(references As ReferenceObjects)
        refs = references
    End Sub


    ''' <summary>
    ''' The selection supplies the org site and UUID for the summary query, and sheetName names the
    ''' output sheet.
    ''' </summary>
    Public Sub Export(ByVal selection As SelectionIdentifier, sheetName As String, techSummaryAttributes As belmemex.assetmanager.belmemexTechSummaryAttribs)
        Try
            'CREATE EXCEL AND SHEETS OBJECTS
            Using spread As New FarPoint.Win.Spread.FpSpread
            Using sf As New SaveFileDialog
            sf.DefaultExt = "xml"
            sf.CheckFileExists = False
            sf.InitialDirectory = refs.UI.GetFileSaveLocation()
            sf.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            sf.Title = MultiLang.Translate("Save Data")
            ' The suggested name carries a timestamp down to the second, so each second's export
            ' gets a different default name.
            sf.FileName = "data_" + Format(Now(), "yyyyMMddHHmmss") + ".xls"
            If sf.ShowDialog() = DialogResult.OK Then
                Dim ds As DataSet = refs.Pdo.getBelmeMexAssetSummaryList(selection.AssetOrgSite, selection.AssetUUID)

                Dim belmemexAssetSummaryTableRowCount As Integer = ds.Tables("q_belmemex_as_sum").Rows.Count
                ' Rows 0 and 1 hold the title and the type, so summary records start at row 2.
                Dim startLine As Integer = 2
                Dim techSummaryTotalRows As Int64 = techSummaryAttributes.spreadRef.Sheets(0).RowCount
                Dim techSummaryTotalCacColumns As Integer = techSummaryAttributes.spreadRef.Sheets(0).ColumnCount
                Dim sheetView = New FarPoint.Win.Spread.SheetView
                ' One extra column because column 0 holds row labels and the copied cells start at
                ' column 1.
                sheetView.ColumnCount = techSummaryAttributes.spreadRef.Sheets(0).ColumnCount + 2

                ' The five extra rows cover the two header rows, the two-row gap and one spare
                ' row, e.g. 3 summary rows and 10 technical rows give 18 rows, with technical data
                ' in rows 7 to 16.
                sheetView.RowCount = techSummaryAttributes.spreadRef.Sheets(0).RowCount + belmemexAssetSummaryTableRowCount + 5
                sheetView.SheetName = sheetName

                'display asset summary table and asset attributes
                Try
                    ' If this fails before the loop, for example on an empty table or a null type
                    ' id, the header block is skipped, startLine stays 2 and the technical rows
                    ' begin at row 2.
                    Dim assetOrgSite As String = ds.Tables("q_belmemex_as_sum").Rows(0)("asset_org_site")
                    Dim assetUUID As String = ds.Tables("q_belmemex_as_sum").Rows(0)("asset_UUID").ToString
                    Dim ds2 As DataSet = refs.Pdo.getAssetsList(assetOrgSite, assetUUID)
                    Dim tableString As String = ""
                    Dim attrType As Integer = ds2.Tables("asset").Rows(0)("belmemex_as_type_id")
                    ' Merges row 0 across columns 0 and 1 so the title spans the label and value
                    ' columns.
                    sheetView.Models.Span.Add(0, 0, 1, 2)
                    sheetView.Cells(0, 0).Value = MultiLang.Translate("Nameplate Information")
                    sheetView.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                    sheetView.Cells(1, 0).Value = MultiLang.Translate("Type")
                    ' Type ids 1 to 8 map to motor and generator labels, and any other id shows
                    ' N/A.
                    Select Case attrType
                        Case 1
                            tableString = MultiLang.Translate("AC Mtr.")
                            Exit Select
                        Case 2
                            tableString = MultiLang.Translate("Sync Mtr.")
                            Exit Select
                        Case 3
                            tableString = MultiLang.Translate("Wound Mtr.")
                            Exit Select
                        Case 4
                            tableString = MultiLang.Translate("DC Mtr.")
                            Exit Select
                        Case 5
                            tableString = MultiLang.Translate("AC Gen.")
                            Exit Select
                        Case 6
                            tableString = MultiLang.Translate("Sync Gen.")
                            Exit Select
                        Case 7
                            tableString = MultiLang.Translate("Wound Gen.")
                            Exit Select
                        Case 8
                            tableString = MultiLang.Translate("DC Gen.")
                            Exit Select
                        Case Else
                            tableString = MultiLang.Translate("N/A")
                            Exit Select
                    End Select

                    sheetView.Cells(1, 1).Value = tableString
                    sheetView.Cells(1, 0).HorizontalAlignment = CellHorizontalAlignment.Right
                    sheetView.Cells(1, 1).HorizontalAlignment = CellHorizontalAlignment.Right
                    For Each row As DataRow In ds.Tables("q_belmemex_as_sum").Rows
                        sheetView.Cells(startLine, 0).HorizontalAlignment = CellHorizontalAlignment.Right
                        sheetView.Cells(startLine, 1).HorizontalAlignment = CellHorizontalAlignment.Right
                        sheetView.Cells(startLine, 0).Value = row("belmemex_point_name_abbr").ToString
                        sheetView.Cells(startLine, 1).Value = row("data_value").ToString
                        startLine = startLine + 1
                    Next
                    ' Leaves two blank rows between the summary block and the technical rows.
                    startLine = startLine + 2
                Catch ex As Exception
                End Try

                ' Each technical row goes to the next free output row, with its row header label
                ' in column 0.
                For r As Integer = 0 To techSummaryTotalRows - 1
                    sheetView.Cells(startLine, 0).Value = techSummaryAttributes.spreadRef.Sheets(0).Rows(r).Label

                    For c As Long = 0 To techSummaryAttributes.spreadRef.Sheets(0).ColumnCount - 1
                        ' Source column c lands in output column c + 1, one to the right of the
                        ' label.
                        sheetView.Cells(startLine, CInt(c + 1)).Value = techSummaryAttributes.spreadRef.Sheets(0).Cells(r, CInt(c)).Value
                    Next
                    startLine = startLine + 1
                Next

                'adjust for best column fit
                Dim columnWidth As Integer = 0
                Try
                    ' Takes the largest preferred width over all columns; if a call throws, the
                    ' widest value found so far is kept and applied to every column.
                    For i = 0 To sheetView.ColumnCount - 1
                        If columnWidth < sheetView.Columns(i).GetPreferredWidth Then
                            columnWidth = CInt(sheetView.Columns(i).GetPreferredWidth)
                        End If
                    Next
                Catch ex As Exception
                    columnWidth = columnWidth
                End Try

                For i = 0 To sheetView.ColumnCount - 1
                    sheetView.Columns(i).Width = columnWidth
                Next
                sheetView.Protect = False
                spread.Sheets.Add(sheetView)
                ' A False return from SaveExcel shows the error message, while thrown errors fall
                ' to the outer catch.
                If Not spread.SaveExcel((sf.FileName)) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
                ' Runs even after a failed save, passing the chosen file name to the UI reference.
                refs.UI.UpdateDefaultSaveLocation(sf.FileName)
            End If
            End Using
            End Using
        Catch ex As Exception
            ' Query, spread and file errors all end here with the same message.
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
        End Try
    End Sub
End Class
