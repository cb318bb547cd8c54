' Handles events from the notes form's FarPoint Spread grids: sorting the schedule grid, clicking
' rows in the remote and schedule grids, creating child views, and expanding schedule rows into
' their audit rows. The remote click copies row text into the message box and agent label. The
' schedule click changes the application's active asset selection and tells other listeners
' through MessagingInterface. Row expansion fetches audit history from PdO and appends it to the
' bound DataSet's "audits" table. The sort handler keeps _lastColumnSortedIndex and
' _lastColumnSortedAscending between calls to decide direction, and most handlers end by calling
' drawFPSColors.
#Region "Imports"

Imports belmemex.util
Imports FarPoint.Win
Imports System.Math
Imports FarPoint.CalcEngine
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

#End Region

Partial Public Class FormNotes
    Inherits BelmemexForm

#Region "Grid Methods"


    ''' <summary>
    ''' When a translated date header is sorted, the sheet is re-sorted on the column whose label is
    ''' the raw field name ("scheduled_date" or "gmt_audit"). Any exception is silently ignored.
    ''' </summary>
    Private Sub FPSSchedule_AutoSorted(sender As Object, e As FarPoint.Win.Spread.AutoSortedColumnEventArgs)
        Try

            If sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Scheduled Date") Then
                For Each c As FarPoint.Win.Spread.Column In sender.activesheet.columns
                    If sender.activesheet.columns(c.Index).Label = "scheduled_date" Then

                        ' Sorting the same raw column again flips the direction, and sorting a new
                        ' one starts descending. For example, with scheduled_date at index 5 and a
                        ' last index of 2, the first sort is descending and stores 5. The next
                        ' sort on it is ascending.
                        If _lastColumnSortedIndex = c.Index Then
                            _lastColumnSortedAscending = Not _lastColumnSortedAscending
                        Else
                            _lastColumnSortedAscending = False
                        End If
                        sender.ActiveSheet.AutoSortColumn(c.Index, _lastColumnSortedAscending)
                        _lastColumnSortedIndex = c.Index
                        Exit For
                    End If
                Next
            ElseIf sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Updated On") Then
                For Each mColumn As FarPoint.Win.Spread.Column In sender.activesheet.columns
                    If sender.activesheet.columns(mColumn.Index).Label = "gmt_audit" Then
                        If _lastColumnSortedIndex = mColumn.Index Then
                            _lastColumnSortedAscending = Not _lastColumnSortedAscending
                        Else
                            _lastColumnSortedAscending = False
                        End If
                        sender.ActiveSheet.AutoSortColumn(mColumn.Index, _lastColumnSortedAscending)
                        _lastColumnSortedIndex = mColumn.Index
                    End If
                Next
            Else
                ' Recording other columns here means a later date-column sort counts as new and
                ' starts descending.
                _lastColumnSortedIndex = e.Column
            End If

            drawFPSColors("", False)
            drawFPSColors("", False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub FPSRemote_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)

        'row 0
        Dim cell As FarPoint.Win.Spread.Model.CellRange = sender.GetCellFromPixel(0, 0, e.X, e.Y)
        ' The row comes from a pixel hit test at the click position. A result of -1 means no cell
        ' was hit, so the labels are left unchanged.
        Dim iRow As Integer = cell.Row
        If iRow > -1 Then
            sender.ActiveSheet.ActiveRowIndex = iRow
            ' Columns 3 and 4 are read positionally for the message body and the agent.
            rtbMessage.Text = sender.activesheet.cells(iRow, 3).text
            lblAgent.Text = sender.activesheet.cells(iRow, 4).text
        End If
        drawFPSColors("", False)

    End Sub

    Private Sub FPSSchedules_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        Try
            ' The row is stored even when column 0 is clicked, although activation and selection
            ' are skipped for that column.
            _lastClickedRow = e.Row
            If e.Column < 1 Then Exit Sub
            e.View.Sheets(0).SetActiveCell(e.Row, e.Column)
            FPSSchedules_SelectionChanged(e.View.Sheets(0), e.Row)


            drawFPSColors("", False)


            ' Positions in the DataSet's "audits" table are used directly as sheet column indexes,
            ' so the sheet's columns must keep the table's order.
            Dim ds As DataSet = e.View.Sheets(0).DataSource

            Dim s_cIndex As Integer = ds.Tables("audits").Columns.IndexOf("asset_org_site")
            Dim a_cIndex As Integer = ds.Tables("audits").Columns.IndexOf("asset_UUID")

            Dim strOrg As String = e.View.Sheets(0).Cells(e.Row, s_cIndex).Text
            Dim strAsset As String = e.View.Sheets(0).Cells(e.Row, a_cIndex).Text

            ' The shared selection is reset and others are notified only when a non-empty asset
            ' differs from the current one.
            If UI.activeselection.asset.asset_UUID <> strAsset And strAsset <> "" Then
                Call General.setAssetActiveSelection(UI, PdO, strOrg, strAsset)
                Call MessagingInterface.GetInstance().AssetUpdateOthers()
            End If


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub FPSSchedule_ChildViewCreated(sender As Object, e As FarPoint.Win.Spread.ChildViewCreatedEventArgs)
        Try
            Dim sheet As FarPoint.Win.Spread.SheetView = sender.ActiveSheet

            Dim childSheets As ArrayList = sheet.GetChildSheets
            ' The last entry in the child-sheet list is taken as the view just created.
            Dim childView As FarPoint.Win.Spread.SheetView = childSheets.Item(childSheets.Count - 1)
            _scheduleRef.formatSheet(childView)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FPSSchedule_RowExpanded(sender As Object, e As ExpandEventArgs)
        Try
            'add newly expanded scheduled audit rows
            Dim ds As DataSet = sender.datasource

            ' e.Row is the parent schedule row, and its key values come from the "schedules" table
            ' columns.
            Dim s_rIndex As Integer = e.Row
            Dim s_cIndex As Integer = ds.Tables("schedules").Columns.IndexOf("as_schedule_id")
            Dim sc_cIndex As Integer = ds.Tables("schedules").Columns.IndexOf("as_sched_config_id")
            Dim a_cIndex As Integer = ds.Tables("schedules").Columns.IndexOf("asset_UUID")
            Dim ao_cIndex As Integer = ds.Tables("schedules").Columns.IndexOf("asset_org_site")

            Dim strSchedId As String = sender.activesheet.Cells(s_rIndex, s_cIndex).Text
            Dim strSchedConfigId As String = sender.activesheet.Cells(s_rIndex, sc_cIndex).Text
            Dim strAsset As String = sender.activesheet.Cells(s_rIndex, a_cIndex).Text
            Dim strOrg As String = sender.activesheet.Cells(s_rIndex, ao_cIndex).Text

            'avoids re-retrieving an already retrieved set of audits
            If ds.Tables("audits").Select("as_schedule_id='" & Replace(strSchedId, "'", "''") & "' and asset_UUID='" & Replace(strAsset, "'", "''") & "' and asset_org_site='" & Replace(strOrg, "'", "''") & "'").Length <> 0 Then
                Exit Sub
            End If

            Dim rec As DataSet = PdO.getAssetscheduleAuditList(strSchedId, strOrg, strAsset)

            Dim dsRec As DataSet = CType(rec, DataSet)
            ' Audits are appended in ascending ordering_seq order.
            Dim recAudit() As DataRow = dsRec.Tables("q_belmemex_as_sched_audit").Select("", "ordering_seq ASC")
            For Each Row As DataRow In recAudit
                Dim nRow As DataRow = ds.Tables("audits").NewRow()
                nRow("as_schedule_id") = strSchedId
                nRow("gmt_audit") = Row("gmt_audit")
                nRow("msg_UUID") = Row("msg_UUID").ToString
                nRow("asset_org_site") = strOrg
                nRow("asset_UUID") = strAsset
                ' Display columns are addressed by their translated names. Key columns use raw
                ' field names.
                nRow(MultiLang.Translate("Order")) = Row("ordering_seq")
                nRow(MultiLang.Translate("Status")) = Row("name")
                nRow(MultiLang.Translate("Updated On")) = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(Row("gmt_audit")))
                ' An agent lookup runs for each audit. "Updated By" is filled only when exactly
                ' one agent row returns, and otherwise stays blank.
                Dim ds3 As DataSet = PdO.getBelmeMexAgent(Row("by_agent_uuid").ToString)
                If ds3.Tables("q_belmemex_belmemex_agent").Rows.Count = 1 Then
                    nRow(MultiLang.Translate("Updated By")) = ds3.Tables("q_belmemex_belmemex_agent").Rows(0).Item("alias")
                Else
                    nRow(MultiLang.Translate("Updated By")) = ""
                End If

                ds.Tables("audits").Rows.Add(nRow)
            Next

            drawFPSColors("", False)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region


End Class
