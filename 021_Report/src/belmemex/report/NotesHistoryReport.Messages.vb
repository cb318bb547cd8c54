Imports AR = GrapeCity.ActiveReports
Namespace belmemex.report
    ''' <summary>
    ''' The notes of the selected assets (all in the chosen dates, or only each asset's last one), read
    ''' through the data layer in lists of pdoDSCallSize assets: a header per asset (name, condition,
    ''' location), then one block per note (date, user, subject, text).
    ''' </summary>
    Partial Public Class NotesHistoryReport

        Private Sub addNotes()
            addMessages(False)
        End Sub

        Private Sub addLastMessage()
            addMessages(True)
        End Sub

        Private Sub addMessages(ByVal last_only As Boolean)
            ' Run on its own (no list handed on by a summary report), the report takes the selected assets.
            If Not Global.belmemex.util.General.isValidDataset(_assetsListDS) Then _assetsListDS = selectedAssets()
            If Not Global.belmemex.util.General.isValidDataset(_assetsListDS) Then Exit Sub
            If _pdoSplitSize <= 0 Then _pdoSplitSize = Math.Max(1, _assetsListDS.Tables(0).Rows.Count)
            ' splitDS gives Nothing where it fails (a last part left empty): the whole list is then asked for at once.
            Dim parts As DataSet() = splitDS(_assetsListDS)
            If parts Is Nothing Then parts = New DataSet() {_assetsListDS}
            For Each part As DataSet In parts
                If Not Global.belmemex.util.General.isValidDataset(part) Then Continue For
                Dim messages As DataSet
                If last_only Then
                    messages = pdo.getAssetLastMsgListByAsList(True, "", "", part, _msgTypeID, _gmtFormatFromDTP, _gmtFormatToDTP, True)
                Else
                    messages = pdo.getAssetMsgListByAsList(True, "", "", part, _msgTypeID, _gmtFormatFromDTP, _gmtFormatToDTP, True)
                End If
                For Each asset As DataRow In part.Tables(0).Rows
                    Dim rows() As DataRow = messagesOf(messages, asset)
                    If rows.Length = 0 Then Continue For
                    is_empty = False
                    addMessageAssetHeader(textOf(asset, "location_info", "asset_segmentsite"), textOf(asset, "name"),
                                          textOf(asset, "belmemex_health_name"), textOf(asset, "lc_color_code"), asset)
                    For Each message As DataRow In rows
                        addLabelClone(Me.Sections(1), Me.CreateDatelbl)
                        addLabelClone(Me.Sections(1), Me.CreateDate, textOf(message, "gmt_created"))
                        addLabelClone(Me.Sections(1), Me.Userlbl)
                        addLabelClone(Me.Sections(1), Me.user, (textOf(message, "agent_first_name") & " " & textOf(message, "agent_last_name")).Trim)
                        lastrowpos += 0.25
                        addLabelClone(Me.Sections(1), Me.lblSubject, textOf(message, "title"))
                        lastrowpos += 0.25
                        addLabelClone(Me.Sections(1), Me.Noteslbl)
                        addLabelClone(Me.Sections(1), Me.Notes, textOf(message, "data_value"))
                        lastrowpos += 0.25
                    Next
                    addHorizLineClone(Me.Sections(1), Me.LocationLine)
                    lastrowpos += 0.1
                Next
            Next
            Detail.Height = CSng(Math.Max(defaultdetailheight, lastrowpos))
        End Sub

        ''' <summary>The main window's selection as the summary reports take it: the one selected asset, or the multi-selection.</summary>
        Private Function selectedAssets() As DataSet
            If ui.activeselection.isMultiSelectMode Then Return ui.activeselection.uimultiselectiondataset.Copy
            If Not ui.activeselection.isSingleSelectMode Then Return Nothing
            Dim item_ds As New DataSet()
            With item_ds.Tables.Add("item")
                For Each column As String In {"asset_org_site", "asset_UUID", "name", "belmemex_health_name", "lc_color_code"}
                    .Columns.Add(column)
                Next
                Dim asset As Object = ui.activeselection.asset
                .Rows.Add(asset.asset_org_site, asset.asset_UUID, asset.name, asset.belmemex_health_name, asset.lc_color_code)
            End With
            Return item_ds
        End Function

        Private Shared Function messagesOf(ByVal messages As DataSet, ByVal asset As DataRow) As DataRow()
            If Not Global.belmemex.util.General.isValidDataset(messages) Then Return New DataRow() {}
            Dim table As DataTable = messages.Tables(0)
            If Not table.Columns.Contains("asset_UUID") Then Return table.Select()
            Return table.Select("asset_UUID = '" & asset("asset_UUID").ToString.Replace("'", "''") & "'", If(table.Columns.Contains("gmt_created"), "gmt_created DESC", ""))
        End Function

        Private Shared Function textOf(ByVal row As DataRow, ByVal ParamArray columns() As String) As String
            For Each column As String In columns
                If row.Table.Columns.Contains(column) AndAlso Not IsDBNull(row(column)) Then Return row(column).ToString
            Next
            Return ""
        End Function
    End Class
End Namespace
