Imports System.Data.SqlClient
Imports System.IO
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormManageModels
    Inherits BelmemexForm

    ' -----------------------------------------
    ' TREE VIEW related code
    ' ----------------------------------------- 

    Private Sub UpdateMultiSelectDataSet()
        Dim dataRow As DataRow = Nothing
        Dim selectionDS As DataSet = Nothing
        Dim selectionDR As DataRow = Nothing

        Try
            ' Work on a copy so the shared selection stays untouched if building any row fails
            ' partway.
            selectionDS = UI.activeSelection.UIMultiSelectionDataSet.copy()
            selectionDS.Tables(0).Clear()
            For i As Int16 = 0 To lvAssetList.SelectedItems.Count - 1
                dataRow = lvAssetList.SelectedItems.Item(i).Tag
                If Not dataRow Is Nothing Then
                    selectionDR = selectionDS.Tables("item").NewRow
                    selectionDR("asset_org_site") = dataRow("asset_org_site")
                    selectionDR("asset_UUID") = dataRow("asset_UUID").ToString
                    selectionDR("name") = dataRow("user_tag_ident")
                    selectionDR("lc_user_as_tag") = dataRow("lc_user_as_tag")
                    selectionDR("lc_model_created") = dataRow("lc_model_created")
                    selectionDR("circuit") = dataRow("circuit")
                    selectionDR("lc_health_level_id") = dataRow("lc_health_level_id")
                    selectionDR("lc_aa_tmp_id") = dataRow("lc_aa_tmp_id")
                    selectionDR("lc_aa_local_as") = dataRow("lc_aa_local_as")
                    selectionDR("belmemex_as_type_id") = dataRow("belmemex_as_type_id")
                    ' If any of the three database keys is missing, all three come from the active
                    ' asset, so they always form one consistent set.
                    If dataRow("as_db_site") Is Nothing Or dataRow("as_db_id") Is Nothing Or dataRow("as_type_code") Is Nothing Then
                        selectionDR("as_db_site") = ActiveAsset.as_db_site
                        selectionDR("as_db_id") = ActiveAsset.as_db_id
                        selectionDR("as_type_code") = ActiveAsset.as_type_code
                    Else
                        selectionDR("as_db_site") = dataRow("as_db_site")
                        selectionDR("as_db_id") = dataRow("as_db_id")
                        selectionDR("as_type_code") = dataRow("as_type_code")
                    End If

                    selectionDS.Tables("item").Rows.Add(selectionDR)
                End If
            Next
        Catch ex As Exception
            ' On failure the shared selection is left as it was.
            MessageBox.Show(MultiLang.Translate("MultiSelect has Failed!"))
            Return
        End Try
        Try
            ' An empty selection leaves the previous shared selection in place and sends no
            ' notification.
            If selectionDS.Tables("item").Rows.Count > 0 Then
                UI.activeSelection.site.site_name = ""
                UI.activeSelection.site.site_code = _siteCode
                UI.activeSelection.UIMultiSelectionDataSet = selectionDS.Copy
                ' Rows are marked unchanged so later consumers do not treat them as pending
                ' additions.
                UI.activeSelection.UIMultiSelectionDataSet.AcceptChanges()
                UI.activeSelection.setMultiSelectMode()
                UI.activeSelection.nodeType = "asset"
                ' Notify only after the site, rows, mode and node type are set, so listeners see
                ' the complete selection.
                UI.AssetSelectionNotification()
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There is nothing selected for MultiSelect."))
            Return
        End Try
    End Sub

#Region "Load TreeView"

    Private Structure UserAATextBoxTag
        Public RowGlobal As DataRow
        Public RowAsset As DataRow
    End Structure

#End Region
#Region "Load UserNotes RichTextBox"

    Private Class UserNoteRTBTag
        Public dataRow As DataRow
        Public defRow As DataRow
    End Class


#End Region
#Region "Nav Tree icons"
    ''' <summary>
    ''' These values are image indexes and must follow the order the icons are added.
    ''' </summary>
    Enum navIndex
        closedFolder = 0
        openFolder = 1
        model = 2
    End Enum

    Sub loadNavigationImageList()
        ' -----------------------------------------
        ' LOAD ICONS 
        ' -----------------------------------------
        Dim iconLoc As String
        ' The order here must match navIndex.
        Dim icons() As String = {"closed.ico", "open.ico", "icon_model.ico"}
        Dim MyIcon As System.Drawing.Icon

        Dim currentPath As String

        _navigationIL = New ImageList
        For i As Int32 = 0 To icons.Length - 1
            ' Look in the Icons folder first, then the ui component folder, then fall back to the
            ' default icon.
            iconLoc = Path.Combine(AssemblyLocation(), "Icons", icons(i))
            If Not File.Exists(iconLoc) Then
                currentPath = Path.Combine(UI.getcomponentAssemblyLocation("ui"), icons(i))
                If File.Exists(currentPath) Then
                    iconLoc = currentPath
                Else
                    iconLoc = UI.returnDefaultIcon
                End If
            End If

            ' Request the 16x16 image from the icon file to match the list's ImageSize.
            MyIcon = New System.Drawing.Icon(iconLoc, New Size(16, 16))

            _navigationIL.ColorDepth = ColorDepth.Depth32Bit
            _navigationIL.ImageSize = New Size(16, 16)
            _navigationIL.Images.Add(MyIcon.ToBitmap)
        Next
        TreeViewLeft.ImageList = _navigationIL
    End Sub

#End Region


End Class
End Namespace
