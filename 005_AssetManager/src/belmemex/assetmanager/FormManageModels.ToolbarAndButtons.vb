' Handles the model-management form's toolbar, menu and button actions: creating an asset from a
' type or model, editing or removing a model, and resetting warning settings on selected assets.
' Most handlers read the selected tree node's Tag. The node's ds tells type nodes from model nodes
' by which table it contains, and its row supplies the ids. Toolbar clicks all pass through
' ToolBar1_ButtonClick, which calls CheckIfDataChanged before dispatching by button name. A
' successful removal reloads the tree with loadTreeAssetTypes, and a reset reloads the asset list
' only while the tpAssets tab is showing.
Imports AssetManager.belmemex.assetmanager.models
Imports belmemex.util
Imports belmemex.bll
Imports ZenroLin.belmemexTables
Imports System.Timers
Namespace belmemex.assetmanager
Partial Public Class FormManageModels
    Inherits BelmemexForm

    ''' <summary>
    ''' Builds the asset-creation controller and picks class and type ids by the kind of sender. For
    ''' a menu item, a node whose data set holds asset_type_list supplies its own ids, while a node
    ''' holding q_belmemex_model_list takes them from its parent and also passes its model_id. For
    ''' the toolbar, a root node is treated as a type and any other node as a model under it.
    ''' </summary>
    Private Sub showCreateAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myControl As ControllerAddAssetFromModel
        myControl = New ControllerAddAssetFromModel(References, New AddAssetFromModelView(References, Nothing))
        myControl.setSegmentSite(_siteCode)
        myControl.setParentObject(Me)

        ' A sender of any other type sets no ids or model, yet the controller is still
        ' initialised, registered and shown below.
        If sender.GetType().ToString() = "System.Windows.Forms.MenuItem" Then
            ' this sub is showing the asset creation form for the selected  model 
            If CBool(TreeViewLeft.SelectedNode.Tag.ds.tables.contains("asset_type_list")) Then
                myControl.setActive(CType(TreeViewLeft.SelectedNode.Tag.row.item("belmemex_as_class_id"), String), CType(TreeViewLeft.SelectedNode.Tag.row.item("belmemex_as_type_id"), String))
            ElseIf CBool(TreeViewLeft.SelectedNode.Tag.ds.tables.contains("q_belmemex_model_list")) Then
                ' Class and type ids are read from the parent node, and the model id from the
                ' selected node itself.
                myControl.setActive(CType(TreeViewLeft.SelectedNode.Parent.Tag.row.item("belmemex_as_class_id"), String), CType(TreeViewLeft.SelectedNode.Parent.Tag.row.item("belmemex_as_type_id"), String))
                myControl.setModelId(CInt(TreeViewLeft.SelectedNode.Tag.row.item("model_id")))
            End If
        ElseIf sender.GetType().ToString() = "System.Windows.Forms.ToolBar" Then
            ' this sub is showing the asset creation form for the selected asset type class

            If TreeViewLeft.SelectedNode.Parent Is Nothing Then
                myControl.setActive(CType(TreeViewLeft.SelectedNode.Tag.row.item("belmemex_as_class_id"), String), CType(TreeViewLeft.SelectedNode.Tag.row.item("belmemex_as_type_id"), String))
            Else
                myControl.setActive(CType(TreeViewLeft.SelectedNode.Parent.Tag.row.item("belmemex_as_class_id"), String), CType(TreeViewLeft.SelectedNode.Parent.Tag.row.item("belmemex_as_type_id"), String))
                myControl.setModelId(CInt(TreeViewLeft.SelectedNode.Tag.row.item("model_id")))
            End If
        End If

        ' The controller is initialised before it is stored in clsFormRef and displayed.
        myControl.FormInitialize()
        clsFormRef.FormAddAssetFromModel = myControl
        myControl.DisplayView()
    End Sub

    ''' <summary>
    ''' Opens FormAddModel for the selected node. Class and type are preset only when _isSelected is
    ''' true. Any exception clears clsFormRef.FormAddModel, so the registry holds no half-built
    ''' form, and the message is shown under an "Edit Model" title.
    ''' </summary>
    Private Sub showEditModel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim form As FormAddModel

        Try

            Dim ref As ReferenceObjects = ReferenceObjects.CreateReferenceObject(UI)
            form = New FormAddModel(ref)


            clsFormRef.FormAddModel = form
            If _isSelected Then
                form.setActive(_belmemexASClassID, _belmemexASTypeID)
            End If
            ' The row lookups throw if the node's row lacks these columns, and control goes to the
            ' Catch.
            form.setAssetDBID = TreeViewLeft.SelectedNode.Tag.row("as_db_id")
            form.setAssetDBSite = TreeViewLeft.SelectedNode.Tag.row("as_db_site")
            form.setModelDBID = TreeViewLeft.SelectedNode.Tag.row("model_db_id")
            form.setModelDBSite = TreeViewLeft.SelectedNode.Tag.row("model_db_site")
            form.setModelID = TreeViewLeft.SelectedNode.Tag.row("model_id")
            form.setAssetTypeCode = TreeViewLeft.SelectedNode.Tag.row("as_type_code")
            ' formInitialize runs after every id has been assigned, so it sees the full key set.
            form.formInitialize()
            form.Show(False)

        Catch ex As Exception
            clsFormRef.FormAddModel = Nothing
            MessageBox.Show(ex.Message, MultiLang.Translate("Edit Model"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub showRemoveModel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim words As String

        ' Only nodes whose data set holds q_belmemex_model_list can be removed. Type nodes stop
        ' here with a prompt.
        If Not CBool(TreeViewLeft.SelectedNode.Tag.ds.tables.contains("q_belmemex_model_list")) Then
            MessageBox.Show(MultiLang.Translate("Please select a model to remove."), MultiLang.Translate("Remove Model"), MessageBoxButtons.OK)
            Exit Sub
        End If

        ' After this call, i is read as the number of assets tied to the model.
        Dim ds As DataSet = CType(PdO.getAssetListByModel(TreeViewLeft.SelectedNode.Tag.row.item("model_db_site"), TreeViewLeft.SelectedNode.Tag.row.item("model_db_id"), TreeViewLeft.SelectedNode.Tag.row.item("model_id"), , , i), DataSet)
        ' Any count above zero blocks removal. For example, with i = 3 the user is told about the
        ' 3 assets and the form switches to the tpAssets tab.
        If i > 0 Then
            words = MultiLang.TranslateFormat("There are {0} assets tied to this model.{1}Before you can delete this model you must{1} - Delete model created assets{1} - Reassign assets", i, Environment.NewLine)
            MessageBox.Show(words, MultiLang.Translate("Existing Assets"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            TabControl2.SelectTab("tpAssets")
            TabControl2.Refresh()

            Exit Sub

        End If

        ' Chr(34) wraps the tag in double quotes, for example: Do you want to remove "M-100" ?
        words = MultiLang.TranslateFormat("Do you want to remove {0}{1}{0} ?", Chr(34), TreeViewLeft.SelectedNode.Tag.Row("user_tag_ident"))
        If MessageBox.Show(words, MultiLang.Translate("Remove Model"), MessageBoxButtons.YesNo) = DialogResult.No Then
            Exit Sub

        End If

        ' removeModel receives a one-row table named model that holds the three model keys.
        Dim dsModel As New DataSet
        Dim ret As Boolean = False
        dsModel.Tables.Add(New DataTable("model"))
        dsModel.Tables("model").Columns.Add("model_id")
        dsModel.Tables("model").Columns.Add("model_db_site")
        dsModel.Tables("model").Columns.Add("model_db_id")
        Dim drNew As DataRow
        drNew = dsModel.Tables("model").NewRow
        drNew.Item("model_id") = TreeViewLeft.SelectedNode.Tag.Row("model_id")
        drNew.Item("model_db_site") = TreeViewLeft.SelectedNode.Tag.Row("model_db_site")
        drNew.Item("model_db_id") = TreeViewLeft.SelectedNode.Tag.Row("model_db_id")
        dsModel.Tables("model").Rows.Add(drNew)

        If PdO.removeModel(dsModel) Then
            words = MultiLang.TranslateFormat("Model {0}{1}{0} was removed successfully", Chr(34), TreeViewLeft.SelectedNode.Tag.Row("user_tag_ident"))
            ret = True
        Else
            words = MultiLang.TranslateFormat("Model {0}{1}{0} failed to be removed", Chr(34), TreeViewLeft.SelectedNode.Tag.Row("user_tag_ident"))
        End If
        MessageBox.Show(words, MultiLang.Translate("Remove Model"), MessageBoxButtons.OK)

        ' The tree is reloaded only after a successful removal, so a failure leaves the current
        ' view unchanged.
        If ret Then
            loadTreeAssetTypes()
        End If
    End Sub

    ''' <summary>
    ''' CheckIfDataChanged runs before every button action. A button name not listed here does
    ''' nothing after that check.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        CheckIfDataChanged()
        Select Case e.Button.Name
            Case "addModelTBB" : showAddModel_Click(sender, e)
            Case "addAssetTBB" : showCreateAsset_Click(sender, e)
            Case "refreshTBB" : loadTreeAssetTypes()
            Case "removeModelTBB" : showRemoveModel_Click(sender, e)
        End Select
    End Sub

    Private Sub ButtonResetAssetAA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonResetAssetAA.Click
        resetAssetAA()
    End Sub
    Private Sub ButtonResetAssetTS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonResetAssetTS.Click
        resetAssetTS()
    End Sub

    ''' <summary>
    ''' Changes are applied before the form closes, whereas Cancel closes without applying them.
    ''' </summary>
    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        applyTheChanges()
        Me.Close()
    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Loops over the selected list items and skips any whose lc_aa_local_as is not 1. For each
    ''' remaining item it calls PdO.setAssetWarningReference with 1, the asset's keys and the
    ''' current site code. If the item matches ActiveAsset on both UUID and org site, it also clears
    ''' the in-memory flag so the two stay in step.
    ''' </summary>
    Private Sub resetAssetAA()
        Try
            If lvAssetList.SelectedItems.Count = 0 Then
                MessageBox.Show(MultiLang.Translate("Please select a model asset to reset"), MultiLang.Translate("Asset Selection Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim ret As Boolean = False
            For Each lvi As ListViewItem In lvAssetList.SelectedItems

                If lvi.Tag.item("lc_aa_local_as") = CInt(1) Then  'then turn off -- otherwise leave off
                    ret = True
                    PdO.setAssetWarningReference(1, lvi.Tag.item("asset_org_site"), lvi.Tag.item("asset_UUID").ToString, lvi.Tag.item("as_db_site"), lvi.Tag.item("as_db_id"), lvi.Tag.item("as_type_code"), lvi.Tag.item("lc_aa_tmp_id"), UI.activeSelection.site.site_code)

                    If CBool(ActiveAsset.asset_UUID = lvi.Tag.item("asset_UUID").ToString) And (ActiveAsset.asset_org_site = lvi.Tag.item("asset_org_site")) Then
                        ActiveAsset.lc_aa_local_as = 0

                    End If
                End If

            Next

            ' The list is reloaded only when at least one asset was reset and the assets tab is
            ' showing.
            If ret Then
                If TabControl2.SelectedTab.Name = "tpAssets" Then
                    setAssetList("", False)
                End If
                lvAssetList.Focus()
            End If

            ' This message appears even when no selected asset had the flag set.
            MessageBox.Show(MultiLang.Translate("Warning Settings have been reset successfully"), MultiLang.Translate("Reset Warning Settings"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' An exception stops the loop, so assets reset before it stay reset and the rest are
            ' left untouched.
            MessageBox.Show(MultiLang.Translate("An error occurred while resetting the asset Warning Settings"), MultiLang.Translate("Reset Warning Settings Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
End Namespace
