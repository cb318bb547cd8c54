Imports System.IO
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormManageModels

    ''' <summary>
    ''' A node chosen in the model tree: the boxes of the previous selection are checked and cleared, the
    ''' chosen asset class and type are kept, and for a model its nameplate, warning-setting tabs (the type's global
    ''' levels and the model's own limits), its test setup and test setup tabs and the assets made from it are loaded. An asset type
    ''' folder shows nothing more.
    ''' </summary>
    Private Sub TreeViewLeft_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeViewLeft.AfterSelect
        If TreeViewLeft.SelectedNode Is Nothing OrElse TreeViewLeft.SelectedNode.Tag Is Nothing Then Exit Sub
        Dim selected_tag As TreeViewTag = CType(TreeViewLeft.SelectedNode.Tag, TreeViewTag)
        Dim row As DataRow = selected_tag.row
        _treeViewSelectedNodeTag = selected_tag
        Change_Refresh_Selection()
        If row.Table.Columns.Contains("belmemex_as_class_id") Then _belmemexASClassID = row("belmemex_as_class_id").ToString
        If row.Table.Columns.Contains("belmemex_as_type_id") Then _belmemexASTypeID = row("belmemex_as_type_id").ToString
        _isSelected = True
        If selected_tag.type <> "model" Then Exit Sub
        Cursor = Cursors.WaitCursor
        Try
            loadNamePlateInfo(row("model_db_site").ToString, row("model_db_id").ToString, row("model_id").ToString)
            ' The warning limits the tabs show: the type's global levels and the model's own (its stored record and the limits it holds).
            _globalAADataSet = PdO.getGlobalAATemplate(CType(TreeViewLeft.SelectedNode.Parent.Tag, TreeViewTag).row("belmemex_as_type_id").ToString)
            _UserAADataSet = PdO.getUserAAByModel(row("model_db_site").ToString, row("model_db_id").ToString, row("model_id").ToString)
            _tabsDataSet = If(General.isValidDataset(_UserAADataSet), General.GetInnerDataSet(_UserAADataSet, "data_value"), BelmemexDataset.GetAssetInnerAADataset())
            ' The model's own test setup (its ts_user_global record, which model.lc_ts_tmp_id names).
            _dsTestSetup = PdO.getUserTSByTmpID(row("lc_ts_tmp_id").ToString)
            loadMotorSelectionTabs(row)
            loadTestSetupTabs()
            setAssetList()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>What a note box of the model edits: its data row and the row of its definition (length limits).</summary>
    Private Class UserNoteRTBTag
        Public dataRow As DataRow
        Public defRow As DataRow
    End Class

    ''' <summary>The icons of the model tree (folder closed, open, template), as the template manager loads them.</summary>
    Private Sub loadNavigationImageList()
        Dim inames(2) As String
        inames(0) = "closed.ico"
        inames(1) = "open.ico"
        inames(2) = "icon_template.ico"
        _navigationIL = New ImageList

        For i As Integer = 0 To inames.Length - 1
            Try
                ' Looks for each icon first in the component's Icons folder, then in the ui
                ' assembly's folder, and finally uses the default icon.
                Dim icoName = Path.Combine(CStr(UI.getcomponentAssemblyLocation("AssetManager")), "Icons", inames(i))

                If Not System.IO.File.Exists(icoName) Then
                    icoName = Path.Combine(CStr(UI.getcomponentAssemblyLocation("ui")), inames(i))
                    If Not System.IO.File.Exists(icoName) Then
                        icoName = UI.returnDefaultIcon()
                    End If
                End If

                Dim icon As Icon = New Icon(icoName, New Size(16, 16))

                _navigationIL.ColorDepth = ColorDepth.Depth32Bit
                _navigationIL.ImageSize = New Size(16, 16)
                _navigationIL.Images.Add(icon.ToBitmap())
                icon.Dispose()
            Catch ex As Exception

            End Try
        Next

        Me.TreeViewLeft.ImageList = _navigationIL

    End Sub

    ''' <summary>The assets selected in the model's asset list become the main window's multi-selection.</summary>
    Private Sub UpdateMultiSelectDataSet()

        ' Copying keeps the table schema of the current multi-select set; clearing drops its old
        ' rows so only the new selection remains.
        Dim dsMultiAsset As DataSet = UI.activeSelection.UIMultiSelectionDataSet.copy()
        dsMultiAsset.Tables(0).Clear()


        Try
            Dim i As Int16

            'loop through the selected items
            For i = 0 To lvAssetList.SelectedItems.Count - 1

                Dim r = DirectCast(lvAssetList.SelectedItems(i).Tag, DataRow)
                If Not r Is Nothing Then

                    'populate the multi-select dataset
                    Dim row = dsMultiAsset.Tables("item").NewRow

                    row("asset_org_site") = r("asset_org_site")
                    row("asset_UUID") = r("asset_UUID").ToString
                    row("name") = r("user_tag_ident")
                    row("lc_user_as_tag") = r("lc_user_as_tag")
                    row("lc_model_created") = r("lc_model_created")
                    row("circuit") = r("circuit")
                    row("lc_health_level_id") = r("lc_health_level_id")
                    row("lc_aa_tmp_id") = r("lc_aa_tmp_id")
                    row("lc_aa_local_as") = r("lc_aa_local_as")
                    row("belmemex_as_type_id") = r("belmemex_as_type_id")
                    ' All three fields are taken from the same source, from the row or from the
                    ' active asset, so values from both are never mixed.
                    If Not ((r("as_db_site") Is DBNull.Value) Or (r("as_db_id") Is DBNull.Value) Or (r("as_type_code") Is DBNull.Value)) Then
                        row("as_db_site") = r("as_db_site")
                        row("as_db_id") = r("as_db_id")
                        row("as_type_code") = r("as_type_code")
                    Else 'these fields were often not populated in older records
                        row("as_db_site") = ActiveAsset.as_db_site
                        row("as_db_id") = ActiveAsset.as_db_id
                        row("as_type_code") = ActiveAsset.as_type_code
                    End If

                    dsMultiAsset.Tables("item").Rows.Add(row)
                End If
            Next


        Catch ex As Exception
            Debug.DisplayError(ex, "update multiselect")
            MessageBox.Show(MultiLang.Translate("MultiSelect has Failed!"))
            Exit Sub
        End Try

        Try
            If dsMultiAsset.Tables("item").Rows.Count > 0 Then
                Dim activeselection = References.ActiveSelection
                activeselection.site.site_name = "" ' must be "" for multiselect to work
                activeselection.site.site_code = _siteCode
                activeselection.UIMultiSelectionDataSet = dsMultiAsset.Copy
                ' Accepting changes makes the new rows count as unchanged in the handed-over
                ' dataset.
                activeselection.UIMultiSelectionDataSet.AcceptChanges()
                activeselection.setMultiSelectMode()
                activeselection.NodeType = "asset"
                activeselection = Nothing

                UI.AssetSelectionNotification()
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There is nothing selected for MultiSelect."))
        End Try

    End Sub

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
