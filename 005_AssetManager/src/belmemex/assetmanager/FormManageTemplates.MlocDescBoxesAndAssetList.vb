' Manages the location description rich text box, the asset list view and the navigation tree
' icons on the template management form. Loading a location type puts its description row and a
' definition row into the text box's Tag, and the key, text and focus handlers read that Tag to
' enforce a maximum length and write edits back into the row. The asset list is filled from the
' asset query, with each item's Tag holding its source DataRow. Selecting one item switches the
' active selection to that asset, while selecting several builds a multi-select dataset after
' checking site access and that all items share one site.
Imports System.IO
Imports AssetManagement.AMEnums
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports belmemex.util
Imports DataTools

Namespace belmemex.assetmanager
Partial Public Class FormManageTemplates
    Inherits BelmemexForm
    ''' <summary>
    ''' These values are the positions of the images that loadNavigationImageList adds, in the same
    ''' order.
    ''' </summary>
    Enum navIndex
        closedFolder = 0
        openFolder = 1
        template = 2
    End Enum

    ''' <summary>
    ''' Stored in rtbMlocDesc.Tag, so a Nothing Tag means no description is loaded and the box takes
    ''' no typing.
    ''' </summary>
    Private Class UserNoteRTBTag
        ''' <summary>
        ''' The description row that edits are written back into.
        ''' </summary>
        Public dataRow As DataRow
        ''' <summary>
        ''' The definition row whose "max" column sets the description's length limit.
        ''' </summary>
        Public defRow As DataRow
    End Class

    Private Structure UserAATextBoxTag
        Public RowGlobal As DataRow
        Public RowAsset As DataRow
    End Structure

    Private Sub loadMlocDescTextBoxes(belmemex_mloc_base_type_id As String)
        Dim ntb As New UserNoteRTBTag
        ClearMlocTextBoxes()
        _inTextBoxSetup = True
        ' The id goes into the filter without quotes, so it must be a value the column's type can
        ' compare, such as a numeric string.
        Dim queryRows() As DataRow = _dsMlocDesc.Tables("q_user_mloc_base_type_desc_list").Select("belmemex_mloc_base_type_id = " & belmemex_mloc_base_type_id)
        Dim defRows() As DataRow = _dsMlocDescDef.Tables("UserMlocDesc").Select("name='description'")
        If queryRows.Length < 1 Then
            Me.rtbMlocDesc.Text = ""
            Me.rtbMlocDesc.Tag = Nothing
            _inTextBoxSetup = False
        Else
            ' ClearMlocTextBoxes has set Tag to Nothing, so the TextChanged raised here finds no
            ' definition row and the loaded text is not trimmed to the limit.
            rtbMlocDesc.Text = queryRows(0)("description")
            ' This assumes the definition table has a 'description' row whenever a data row
            ' exists.
            ntb.defRow = defRows(0)
            ntb.dataRow = queryRows(0)
            rtbMlocDesc.Tag = ntb
            _inTextBoxSetup = False
        End If
    End Sub

    Private Sub ClearMlocTextBoxes()
        Me.rtbMlocDesc.Text = ""
        Me.rtbMlocDesc.Tag = Nothing
        Me.rtbMlocDesc.Refresh()
    End Sub

    Private Sub rtbMlocDesc_LostFocus(sender As Object, e As EventArgs) Handles rtbMlocDesc.LostFocus
        Dim newVal As String
        Dim curVal As String
        Dim r As DataRow
        Dim ntb As New UserNoteRTBTag
        Try
            ' With no Tag there is no row to update.
            If Nothing Is sender.tag Then Exit Sub
            newVal = sender.text
            ntb = sender.tag
            r = ntb.dataRow
            ' A RichTextBox keeps line breaks as LF only, so carriage returns are removed from the
            ' stored value before comparing; otherwise unchanged multi-line text would count as
            ' edited.
            curVal = Replace(r("description").ToString, vbCr, "")
            If Not newVal = curVal Then
                r("description") = newVal
                _dsMlocDescUpdated = True

                'IsPending(0,NotPending,1,Pending,2,Rejected)
                If UI.getAppMode = AppMode.maintain Then
                    ' In maintain mode an edit is marked pending (1); in any other mode it is
                    ' marked not pending (0).
                    r("lc_IsPending") = 1
                Else
                    r("lc_IsPending") = 0
                End If
            End If

        Catch ex As Exception

            Throw ex
        End Try
    End Sub

    Private Sub rtbMlocDesc_TextChanged(sender As Object, e As EventArgs) Handles rtbMlocDesc.TextChanged
        Try
            Dim ntb As UserNoteRTBTag
            Dim r As DataRow
            Dim MaxLength As Integer

            ' Text can be pasted without a KeyPress, so the limit is enforced here as well by
            ' cutting off the excess.
            ntb = sender.tag
            r = ntb.defRow
            MaxLength = CInt(r("max"))
            If sender.text.Length > MaxLength Then
                sender.text = sender.text.Substring(0, MaxLength)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub rtbMlocDesc_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles rtbMlocDesc.KeyPress
        Try
            Dim ntb As UserNoteRTBTag
            Dim r As DataRow
            Dim MaxLength As Integer

            ' With no row loaded every key is swallowed, so the box cannot be typed into.
            If Nothing Is sender.tag Then e.Handled = True : Exit Sub

            ntb = sender.tag
            r = ntb.defRow
            MaxLength = CInt(r("max"))
            ' Once the text reaches the limit only backspace (character 8) gets through; for
            ' example with max 255 and 255 characters, typing a letter is blocked but backspace
            ' still deletes.
            If sender.Text.Length >= MaxLength And Not e.KeyChar = Microsoft.VisualBasic.ChrW(8) Then
                e.Handled = True
            End If


        Catch ex As Exception
        End Try
    End Sub

#Region "Formating Functions"

    ''' <summary>
    ''' One "#" per decimal place after the point: 3 gives ".###", and 0 or a negative count gives
    ''' ".".
    ''' </summary>
    Private Function BuildDecimalFormatString(ByVal decimalPoints As Integer) As String
        BuildDecimalFormatString = "."
        For i As Integer = 1 To decimalPoints
            BuildDecimalFormatString = BuildDecimalFormatString & "#"
        Next i
    End Function
#End Region
    Private Sub UpdateMultiSelectDataSet()

        ' Copying then clearing keeps the dataset's schema with none of the previous selection's
        ' rows.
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
                    ' If any one of the three fields is null, all three are taken from the active
                    ' asset together, so a row never mixes values from two sources.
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
            ' The active selection changes only when at least one selected item had a DataRow Tag;
            ' otherwise it stays as it was.
            If dsMultiAsset.Tables("item").Rows.Count > 0 Then
                Dim activeselection = References.ActiveSelection
                activeselection.site.site_name = "" ' must be "" for multiselect to work
                activeselection.site.site_code = _siteCode
                activeselection.UIMultiSelectionDataSet = dsMultiAsset.Copy
                ' Accepting changes marks the new rows as unchanged, so they do not count as
                ' pending edits.
                activeselection.UIMultiSelectionDataSet.AcceptChanges()
                activeselection.setMultiSelectMode()
                activeselection.NodeType = "asset"
                activeselection = Nothing

                ' Raised after the selection is fully set, so listeners read the new multi-select
                ' state.
                UI.AssetSelectionNotification()
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There is nothing selected for MultiSelect."))
        End Try

    End Sub

    Sub setAssetList(Optional user_g_aa_id As String = "", Optional forceRefresh As Boolean = False)
        Try
            ' An empty id, or a forced refresh, falls back to the form's own id.
            If user_g_aa_id = "" Or forceRefresh = True Then user_g_aa_id = _belmemexGAAID
            Dim ds As DataSet = PdO.getAssetListByUserAAID(user_g_aa_id, 0)
            Dim r As DataRow

            lvAssetList.Items.Clear()
            Dim dra() As DataRow = ds.Tables("asset").Select("", "user_tag_ident ASC")
            For Each r In dra
                Dim lvi As New ListViewItem
                ' The row's site name is the default and stays if the logon site lookup fails or
                ' finds no match.
                Dim ds_name As String = r("site_name")
                Try
                    Dim dra1() As DataRow = UI.activeSelection.belmemexLogonSiteList.tables(0).select("site_code='" & r("segment_site_id") & "'")
                    If dra1.Length = 0 Then
                        ' This colour marks a site the user cannot access; the selection handler
                        ' checks it to refuse the item.
                        lvi.BackColor = _restrictedSiteColour
                    Else
                        ds_name = CStr(dra1(0)("user_tag_ident"))
                    End If
                Catch ex2 As Exception
                End Try
                ' The selection handlers read the asset's fields back from this DataRow.
                lvi.Tag = r

                Dim lvSubItem = New ListViewItem.ListViewSubItem
                lvSubItem.Text = ds_name
                lvi.Text = r("user_tag_ident")
                lvAssetList.Items.Add(lvi)
                ' The sub item is the second column and shows the site name.
                lvi.SubItems.Add(lvSubItem)

            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "set asset list")
        End Try
    End Sub
    Private Sub lvAssetList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvAssetList.SelectedIndexChanged

        Try

            If lvAssetList.SelectedItems.Count > 0 Then
                If lvAssetList.SelectedItems.Count = 1 Then

                    'Bug fix 11710
                    If lvAssetList.SelectedItems(0).BackColor = _restrictedSiteColour Then
                        MessageBox.Show(MultiLang.Translate("You do not have access to this site."), MultiLang.Translate("Site Restriction"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If

                    Dim tag = lvAssetList.SelectedItems(0).Tag
                    UI.activeSelection.setSingleSelectMode()
                    ' The selected row's site and UUID become the active asset before the form is
                    ' told the asset changed.
                    _assetInterface.updateAssetActiveSelections(tag.item("asset_org_site"), tag.item("asset_UUID").ToString, True, tree_form_type.none, "", "")
                    _assetInterface.AssetChange(tree_form_type.none)
                    tag = Nothing

                Else
                    Dim sitecode As String = ""
                    For i As Integer = 0 To lvAssetList.SelectedItems.Count - 1
                        ' The first item's site sets the site that every later item must match.
                        If sitecode = "" Then
                            sitecode = lvAssetList.SelectedItems(i).tag.item("asset_org_site")
                        Else
                            If lvAssetList.SelectedItems(i).tag.item("asset_org_site") <> sitecode Then
                                MessageBox.Show(MultiLang.Translate("Please select assets from the same site"), MultiLang.Translate("Multi-site Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End If
                        End If

                        'Bug fix 11710
                        If lvAssetList.SelectedItems(i).BackColor = _restrictedSiteColour Then
                            MessageBox.Show(MultiLang.TranslateFormat("You do not have access to one or more of the selected sites.{0}Please check your selection again", Environment.NewLine), MultiLang.Translate("Multi-site Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    Next
                    ' Runs only when all items passed both the same-site check and the access
                    ' check.
                    UpdateMultiSelectDataSet()

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

#Region "Navigation"
    Sub loadNavigationImageList()
        ' The order of names matches navIndex, so index 0 is the closed folder, 1 the open folder
        ' and 2 the template.
        Dim inames(2) As String
        inames(0) = "closed.ico"
        inames(1) = "open.ico"
        inames(2) = "icon_template.ico"
        _navigationIL = New ImageList

        For i As Integer = 0 To inames.Length - 1
            Try
                Dim icoName = Path.Combine(CStr(UI.getcomponentAssemblyLocation("AssetManager")), "Icons", inames(i))

                ' Looks first in the AssetManager Icons folder, then in the ui component folder,
                ' then uses the default icon.
                If Not System.IO.File.Exists(icoName) Then
                    icoName = Path.Combine(CStr(UI.getcomponentAssemblyLocation("ui")), inames(i))
                    If Not System.IO.File.Exists(icoName) Then
                        icoName = UI.returnDefaultIcon()
                    End If
                End If

                Using icon As Icon = New Icon(icoName, New Size(16, 16))

                    _navigationIL.ColorDepth = ColorDepth.Depth32Bit
                    _navigationIL.ImageSize = New Size(16, 16)
                    ' If an icon fails to load, the catch skips it and nothing is added, so the
                    ' later images move down one index and stop matching navIndex.
                    _navigationIL.Images.Add(icon.ToBitmap())
                End Using
            Catch ex As Exception

            End Try
        Next

        Me.TreeViewLeft.ImageList = _navigationIL

    End Sub

#End Region


End Class
End Namespace
