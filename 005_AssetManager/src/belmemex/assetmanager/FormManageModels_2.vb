Imports System.Text.RegularExpressions
Imports AssetManager.UserFilters
Imports AssetManager.UserCustomization
Imports belmemex.dbInterface
Imports belmemex.util
Imports belmemex.tree

Namespace belmemex.assetmanager
Partial Public Class FormManageModels
    Inherits BelmemexForm

#Region "Model Facility Description"
    Private Sub rtbFZDesc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbFZDesc.KeyPress
        ' Without a tag there is no data row to store the text in, so all typing is blocked.
        If sender.tag Is Nothing Then
            e.Handled = True
            Exit Sub
        End If

        Dim tag As UserNoteRTBTag = CType(sender.tag, UserNoteRTBTag)
        Dim r As DataRow = tag.defRow
        Dim max As Integer = r("max")


        ' Once the text reaches the max length from the definition row, every key except Backspace
        ' is swallowed. With max 200 and 200 characters, typing "a" does nothing, but Backspace
        ' still shortens the text.
        If sender.Text.Length >= max And Not e.KeyChar = Chr(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub rtbFZSevere_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbFZSevere.KeyPress
        If sender.tag Is Nothing Then
            e.Handled = True
            Exit Sub
        End If

        Dim tag As UserNoteRTBTag = CType(sender.tag, UserNoteRTBTag)
        Dim r As DataRow = tag.defRow
        Dim max As Integer = r("max")


        If sender.Text.Length >= max And Not e.KeyChar = Chr(Keys.Back) Then
            e.Handled = True
        End If
    End Sub

    Private Sub LoadMlocDescTab()
        Dim r As DataRow
        Dim lvItemFirst As ListViewItem = Nothing
        Dim bFirst As Boolean
        Dim firstItemID As String = ""

        lvMlocDesc.Items.Clear()

        ' The first row is remembered so it can be selected and its description loaded once the
        ' list is built.
        For Each r In _dsMlocList.Tables("q_belmemex_mloc_base_type_by_as_type_list").Rows
            Dim lvItem As ListViewItem = New ListViewItem(r("belmemex_mloc_type_name").ToString)
            Dim tag As New MyMlocBaseListViewTag
            tag.belmemex_mloc_base_type_id = r("belmemex_mloc_base_type_id")
            tag.name = r("belmemex_mloc_type_name")
            lvItem.Tag = tag
            lvMlocDesc.Items.Add(lvItem)
            If Not bFirst Then
                bFirst = True
                lvItemFirst = lvItem
                firstItemID = r("belmemex_mloc_base_type_id")
            End If
        Next
        'ensure that the first item is selected
        If lvMlocDesc.Items.Count > 0 Then
            ' lvItemFirst is always set here because a non-empty list means the loop ran at least
            ' once.
            lvItemFirst.Selected = True

            loadMlocDescTextBoxes(firstItemID)
        End If

    End Sub

    Private Sub lvMlocDesc_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvMlocDesc.KeyUp
        ' KeyUp is handled as well as Click so that arrow-key moves also load the new item's
        ' description.
        processMlocDescEvent(sender)
    End Sub

    Private Sub lvMlocDesc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvMlocDesc.Click
        processMlocDescEvent(sender)
    End Sub

    Private Sub processMlocDescEvent(ByVal sender As Object)

        Dim lv As ListView = sender
        ' With nothing selected, the current description stays as it is.
        If lv.SelectedIndices.Count = 0 Then
            Exit Sub
        End If
        Dim lvItem As ListViewItem = lv.Items(lv.SelectedIndices(0))
        Dim tag As MyMlocBaseListViewTag = lvItem.Tag
        loadMlocDescTextBoxes(tag.belmemex_mloc_base_type_id)

    End Sub

    Private Sub loadMlocDescTextBoxes(ByVal belmemex_mloc_base_type_id As String)
        Dim utag As New UserNoteRTBTag
        ClearMlocTextBoxes()
        ' The flag is set while the box is filled from code and cleared on both exit paths.
        _inTextBoxSetup = True
        ' The id is placed unquoted in the filter, so it must be a numeric literal.
        Dim rData() As DataRow = _dsMlocDesc.Tables("q_user_mloc_base_type_desc_list").Select("belmemex_mloc_base_type_id = " & belmemex_mloc_base_type_id)

        Dim rDef() As DataRow = _dsMlocDescDef.Tables("UserMlocDesc").Select("name='description'")

        ' When the base type has no description row, the tag stays Nothing, so KeyPress blocks
        ' typing and LostFocus writes nothing.
        If rData.Length < 1 Then
            rtbMlocDesc.Text = ""
            rtbMlocDesc.Tag = Nothing
            _inTextBoxSetup = False
            Exit Sub
        End If

        ' Only the first matching row is shown and edited.
        rtbMlocDesc.Text = rData(0)("description")

        ' rDef(0) assumes the definition set has a 'description' row, because KeyPress reads the
        ' max length from it.
        utag.defRow = rDef(0) ' defRow contains max length
        utag.dataRow = rData(0)
        rtbMlocDesc.Tag = utag

        _inTextBoxSetup = False
    End Sub


    Private Sub ClearMlocTextBoxes()
        rtbMlocDesc.Text = ""
        rtbMlocDesc.Tag = Nothing
        rtbMlocDesc.Refresh()

    End Sub

    ' Note: some values are processed by key press

    Private Sub rtbMlocDesc_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbMlocDesc.LostFocus
        If sender.tag Is Nothing Then
            Exit Sub
        End If

        'get the current description from the sender and get the saved desc from the datarow and store the description text in the data set for later reference
        Dim txt As String = sender.text
        Dim utag As New UserNoteRTBTag
        utag = sender.tag
        Dim rData As DataRow = utag.dataRow
        Dim saveDesc As String = Replace(rData("description").ToString, vbCr, "")

        'if the two do not match then update mark the data as modifed and needing an update.
        If txt <> saveDesc Then
            rData("description") = txt
            _MlocDescDataSetUpdated = True
            ' Mark the lc_IsPending field in the dataset if appMode is 2.
            If (UI.activeSelection.appMode = AppMode.offline) Then
                rData("lc_IsPending") = 2    ' Do not save data, but enable the save button.
            Else
                rData("lc_IsPending") = 0   ' Do not save data, but enable the save button.
            End If
        End If
    End Sub

    Private Sub rtbMlocDesc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbMlocDesc.KeyPress
        If sender.tag Is Nothing Then
            e.Handled = True
            Exit Sub
        End If

        Dim tag As UserNoteRTBTag = CType(sender.tag, UserNoteRTBTag)
        Dim r As DataRow = tag.defRow
        Dim max As Integer = r("max")

        If sender.Text.Length >= max And Not e.KeyChar = Chr(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
#End Region

    Public Sub setAssetList(Optional selected_asset_string As String = "", Optional force_refresh As Boolean = False)
        'Users cannot see models if they do not have sites. but it does happen because of a problem with the permissions_set table
        'if there are no items in the Tag.row.table.columns then do not create a tag with the item in the treenode
        'added code in formTreeSelection so this is not an issue anymore.
        If Not TreeViewLeft.SelectedNode.Tag.row.table.columns.contains("model_db_site") Then
            Exit Sub
        End If
        ButtonResetAssetAA.Enabled = False
        ButtonResetAssetTS.Enabled = False

        Dim rAssets() As DataRow
        Dim COLSEL As String = "model_db_site='" & TreeViewLeft.SelectedNode.Tag.row.item("model_db_site") & "' and model_db_id='" & TreeViewLeft.selectednode.tag.row.item("model_db_id") & "' and model_id='" & TreeViewLeft.selectednode.tag.row.item("model_id") & "'"

        _dsAssetList = PdO.getAssetListByModel(TreeViewLeft.SelectedNode.Tag.row.item("model_db_site"), TreeViewLeft.selectednode.tag.row.item("model_db_id"), TreeViewLeft.selectednode.tag.row.item("model_id"))
        ' The current selection is saved as asset UUIDs joined by "|" (for example "a1|b2|")
        ' before the list is cleared, so those assets can be selected again after the reload.
        If selected_asset_string = "" And lvAssetList.SelectedItems.Count > 0 Then
            Dim item As ListViewItem
            For Each item In lvAssetList.SelectedItems
                selected_asset_string = selected_asset_string & item.Tag.item("asset_UUID").ToString & "|"
            Next
        End If

        rAssets = _dsAssetList.Tables("q_belmemex_as_list_by_model").Select(COLSEL, "user_tag_ident ASC")

        lvAssetList.Items.Clear()

        For Each r In rAssets
            Dim lvItem As New ListViewItem()
            Dim lvItemAdapted As New ListViewItem.ListViewSubItem
            Dim lvItemCreated As New ListViewItem.ListViewSubItem
            lvItem.Tag = r
            lvItem.Text = r("user_tag_ident")
            lvAssetList.Items.Add(lvItem)

            '-- check to see if the asset is adapted and offline users can change em.
            If r("lc_aa_local_as") Is DBNull.Value Then
                lvItemAdapted.Text = "False"
            Else
                ' A null lc_aa_local_as or a value of 1 shows "False" in the adapted column, and
                ' any other value shows "True".
                If r("lc_aa_local_as") = 1 Then
                    lvItemAdapted.Text = "False"
                Else
                    lvItemAdapted.Text = "True"
                End If
            End If

            '--- check to see if the asset is has a site that the user has permissions for. this controls the color of the ListViewItem we made above.
            Dim rSites() As DataRow = UI.activeSelection.belmemexLogonSiteList.tables(0).select("site_code='" & r("asset_org_site") & "'")
            ' Rows whose asset_org_site is missing from the logon site list get
            ' _restrictedSiteColour, and lvAssetList_SelectedIndexChanged detects restricted
            ' assets only by this BackColor, so the colour must differ from the normal item
            ' background.
            If rSites.Length = 0 Then
                lvItem.BackColor = _restrictedSiteColour
            End If

            ' A null lc_model_created or a value of 0 shows "False", and any other value shows
            ' "True".
            If r("lc_model_created") Is DBNull.Value Then
                lvItemCreated.Text = "False"
            Else
                If r("lc_model_created") = 0 Then
                    lvItemCreated.Text = "False"
                Else
                    lvItemCreated.Text = "True"
                End If
            End If

            ' Subitems are added as adapted, created, then site name, and this order must match
            ' the list view's columns.
            lvItem.SubItems.Add(lvItemAdapted)
            lvItem.SubItems.Add(lvItemCreated)

            lvItem.SubItems.Add(r("site_name"))
            '--- check to see if this was a from a drag and drop interaction and if it was then highlight the asset in the listview
            If Not force_refresh Then
                ' This is a substring test on the joined UUID string. Setting Selected raises
                ' SelectedIndexChanged, so the selection handler runs for each asset selected
                ' again here.
                If selected_asset_string.Contains(r("asset_UUID").ToString) Then
                    lvItem.Selected = True
                End If
            End If

        Next

    End Sub

    Private Sub TreeViewLeft_MouseDown(sender As Object, e As MouseEventArgs) Handles TreeViewLeft.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim treeNode As TreeNode
            treeNode = TreeViewLeft.GetNodeAt(e.X, e.Y)
            ' A right-click selects the node under the pointer. Over empty space GetNodeAt returns
            ' Nothing, which clears the selection.
            TreeViewLeft.SelectedNode = treeNode

        End If
    End Sub
    ''' <summary>
    ''' Reads the agent's rights to manage models and create assets.
    ''' </summary>
    Private Sub checkRights()
        ' Check agent rights to manage models and create assets.
        If UI.activeSelection.appMode() <> AppMode.demo Then
            _manageModelRight = UI.activeselection.agentrights.checkRights(agentRightsEnum.manageAsset)
            _createAssetRight = UI.activeselection.agentrights.checkRights(agentRightsEnum.CreateAsset)
        Else
            _manageModelRight = True
            _createAssetRight = True
        End If
    End Sub

    '-- click on add locations.
    Private Sub testLocBtn_Click(sender As Object, e As EventArgs) Handles testLocBtn.Click
        Try
            Dim ff As New FormTestLocSelection
            ff.formInitialize(_dsTestSetup, _tsTestTypeID, _tsPDMAASSectId, _tsBELMEMEXTechClassId, 0, -1, True, -1, False)
            ff.ShowDialog()

            ' The dialog is modal, so test locations are reloaded after it closes, whatever it
            ' returns. A failure in either step shows the same message.
            LoadTestLocations()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error showing test location picture"), MultiLang.Translate("Test Location Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub lvAssetList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvAssetList.SelectedIndexChanged
        'Enable/disable asset specific buttons
        If lvAssetList.SelectedItems.Count > 0 Then
            ' The reset buttons start disabled and are enabled only for a single asset whose
            ' lc_model_created is 1.
            ButtonResetAssetAA.Enabled = False
            ButtonResetAssetTS.Enabled = False
            '-- if one asset is selected check that asset for data and reset id or adapted and update the formview with the asset id's

            If lvAssetList.SelectedItems.Count = 1 Then
                ' A restricted asset exits with the buttons disabled and leaves the active
                ' selection unchanged.
                If lvAssetList.SelectedItems(0).BackColor = _restrictedSiteColour Then
                    MessageBox.Show(MultiLang.Translate("You do not have access to this site."), MultiLang.Translate("Site Restriction"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Dim tag As Object = lvAssetList.SelectedItems(0).Tag

                'Enables the Reset model takes buttons if the selected Assets is adapted
                If tag.item("lc_model_created") IsNot DBNull.Value Then
                    If tag.item("lc_model_created") = "1" Then
                        ButtonResetAssetAA.Enabled = True
                        ButtonResetAssetTS.Enabled = True
                    End If
                End If

                ' Single-select mode is set before the active selection is updated.
                UI.activeSelection.setSingleSelectMode()
                If _assetInterface IsNot Nothing Then
                    _assetInterface.updateAssetActiveSelections(tag.item("asset_org_site"), (tag.item("asset_UUID")).ToString, True, tree_form_type.none, "", "")
                    _assetInterface.AssetChange(tree_form_type.none)
                End If

                tag = Nothing

            Else
                Dim site As String = ""
                ' Every selected asset must be on the same site and none may be restricted. The
                ' first violation exits before UpdateMultiSelectDataSet runs.
                For i = 0 To lvAssetList.SelectedItems.Count - 1
                    If site = "" Then
                        site = lvAssetList.SelectedItems(i).Tag.item("asset_org_site")
                    Else
                        If lvAssetList.SelectedItems(i).Tag.item("asset_org_site") <> site Then
                            MessageBox.Show(MultiLang.Translate("Please select assets from the same site"), MultiLang.Translate("Multi-site Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If

                    If lvAssetList.SelectedItems(i).BackColor = _restrictedSiteColour Then
                        MessageBox.Show(MultiLang.TranslateFormat("You do not have access to one or more of the selected sites.{0}Please check your selection again", Environment.NewLine), MultiLang.Translate("Multi-site Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If

                Next

                UpdateMultiSelectDataSet()
            End If

        End If
    End Sub
End Class
End Namespace
