' This form moves a batch of assets off one user warning template and saves them through pdo.
' InitChangeFromUserAA stores the template id and the asset DataSet, lists one ListView1 item per
' asset row, and opens the form modally. Each item's Tag holds a ListRowTag that points at the
' live DataRow. Toolbar buttons dispatch on the Method string in their tag to SelectAll,
' SetToLocal or SetToUser, which write into those shared rows and mark items updated. Apply and OK
' save the whole DataSet; Cancel after an earlier successful save offers to write the original
' template back.
Imports belmemex.util
Namespace belmemex.assetmanager

    Public Class FormEditMultipleAssets
        Inherits System.Windows.Forms.Form

#Region "declarations"
        ''' <summary>
        ''' UpdateSelectedAssets and CancelUpdates both switch on this mode, so a mode with no
        ''' matching Case saves nothing and makes UpdateSelectedAssets return the default False.
        ''' </summary>
        Private Enum ManipType
            ChangeFromGlobalTemp
        End Enum
        Private EditType As ManipType
        ''' <summary>
        ''' row is the same DataRow object held in dsAssetListVal, so edits made through it are what
        ''' editAsset later saves. IsUpdated records whether the row has been moved off the template
        ''' being removed.
        ''' </summary>
        Private Class ListRowTag
            Public row As DataRow
            Public IsUpdated As Boolean
        End Class

        ''' <summary>
        ''' Stored in each ToolBarButton's Tag so ToolBar1_ButtonClick can dispatch on Method
        ''' instead of on button position.
        ''' </summary>
        Private Class ToolBarButtonTag
            Public Method As String
        End Class

        ''' <summary>
        ''' Both are late bound, so member calls on them are resolved at run time. They must be set
        ''' before InitChangeFromUserAA, which calls pdo straight away.
        ''' </summary>
        Public ui As Object
        Public pdo As Object

        Private as_db_siteVal As String
        Private as_db_idVal As String
        Private as_type_codeVal As String
        Private belmemex_as_type_idVal As String
        ''' <summary>
        ''' Both start at their defaults, column 0 and SortOrder.None, which ListView1_ColumnClick
        ''' relies on for the first click.
        ''' </summary>
        Private LastColumnSorted As Integer
        Private SortType As SortOrder
        Private R_user_g_aa_idVal As String
        Private TemplateName As String
        ''' <summary>
        ''' Holds the result of the last Apply or OK and is what InitChangeFromUserAA returns.
        ''' ChangesMade, by contrast, stays True after any successful save and decides whether
        ''' Cancel offers a rollback.
        ''' </summary>
        Private ChangesDone As Boolean
        Private AllAreChanged As Boolean
        Private ChangesMade As Boolean
        Private dsAssetListVal As DataSet
        Private dsUserAAList As DataSet

#End Region

#Region "public methods"

        ''' <summary>
        ''' Lists the assets that use the user warning template being deleted (asset_ds, table asset) so each
        ''' can be set to its own limits or to another template of its type; modal. True when every asset
        ''' was changed and saved, so the template may go.
        ''' </summary>
        Public Function InitChangeFromUserAA(ByVal user_g_aa_id As String, ByVal asset_ds As DataSet, ByVal user_aa_ds As DataSet) As Boolean
            EditType = ManipType.ChangeFromGlobalTemp
            R_user_g_aa_idVal = user_g_aa_id
            dsAssetListVal = asset_ds
            ChangesDone = False
            ' Requires at least one row in the template table and one in the asset table. Rows(0)
            ' on an empty table throws IndexOutOfRangeException.
            Dim template_row As DataRow = user_aa_ds.Tables(0).Rows(0)
            TemplateName = template_row("tmp_name").ToString
            ' Site, database id and type code are read from the first asset only, so the choice of
            ' alternative templates is fetched for that asset's type.
            Dim first_asset As DataRow = asset_ds.Tables("asset").Rows(0)
            as_db_siteVal = first_asset("as_db_site").ToString
            as_db_idVal = first_asset("as_db_id").ToString
            as_type_codeVal = first_asset("as_type_code").ToString
            belmemex_as_type_idVal = template_row("belmemex_as_type_id").ToString
            dsUserAAList = pdo.getUserAAByAsTypeList(as_db_siteVal, as_db_idVal, as_type_codeVal)

            Text = MultiLang.TranslateFormat("Assets using {0}", TemplateName)
            ' Each button's image index equals its position on the toolbar.
            LoadToolBarButton(0, MultiLang.Translate("Select All"), "selectall")
            LoadToolBarButton(1, MultiLang.Translate("Set to Local"), "settolocal")
            LoadToolBarButton(2, MultiLang.Translate("Set to User Template"), "settouser")
            ListView1.Items.Clear()
            ListView1.Columns.Add(MultiLang.Translate("Asset"), 250)
            ListView1.Columns.Add(MultiLang.Translate("Warning Template"), 250)
            For Each row As DataRow In asset_ds.Tables("asset").Rows
                Dim item As New ListViewItem(row("user_tag_ident").ToString)
                item.SubItems.Add(TemplateName)
                item.Tag = New ListRowTag With {.row = row, .IsUpdated = False}
                ListView1.Items.Add(item)
            Next
            ' Both stay disabled until CheckIfAllUpdated finds every item updated.
            btnApply.Enabled = False
            btnOk.Enabled = False
            ' ShowDialog blocks until a button handler calls Close, so ChangesDone holds whatever
            ' the last save or cancel left in it.
            ShowDialog()
            Return ChangesDone
        End Function

        Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

            Dim success As Boolean = UpdateSelectedAssets()

            ' ChangesDone becomes True only when the save succeeded and every row had already been
            ' moved off the template. A save of a partly changed list reports False.
            If success And Me.AllAreChanged Then
                ChangesDone = True
            Else
                ChangesDone = False
            End If
        End Sub

        Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

            ' CancelUpdates clears ChangesDone before any rollback, so a cancelled dialog always
            ' returns False.
            Me.CancelUpdates()
            Close()

        End Sub

        Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

            Dim success As Boolean = UpdateSelectedAssets()

            If success And Me.AllAreChanged Then
                ChangesDone = True
            Else
                ChangesDone = False
            End If

            ' A failed save leaves the form open so the user can retry. A successful one closes it
            ' even if not every row was changed.
            If success Then
                Close()
            End If

        End Sub

        Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick

            ' Example: the first click on column 0 finds SortType at None, so it sorts ascending.
            ' A second click on column 0 switches to descending. A click on column 1 resets to
            ' ascending.
            If e.Column = LastColumnSorted Then

                If Me.SortType = SortOrder.Ascending Then

                    SortType = SortOrder.Descending

                Else

                    SortType = SortOrder.Ascending

                End If

            Else

                LastColumnSorted = e.Column
                SortType = SortOrder.Ascending
            End If

            ListView1.ListViewItemSorter = New ListViewItemComparer(e.Column, SortType)
            ListView1.Sort()

        End Sub

        Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
            ' Implicit narrowing from Object; every button added through LoadToolBarButton carries
            ' a ToolBarButtonTag.
            Dim ttag As ToolBarButtonTag = e.Button.Tag

            Select Case ttag.Method

                Case "selectall"
                    SelectAll()

                Case "settouser"

                    SetToUser()

                Case "settolocal"

                    SetToLocal()

            End Select

        End Sub

        Private Sub SelectAll()
            'this hack gets around the problem of multiline and automatic select setting
            ListView1.MultiSelect = False
            ' DoEvents lets the ListView process each MultiSelect change before the next step
            ' runs.
            Application.DoEvents()
            ListView1.MultiSelect = True
            Application.DoEvents()

            Dim thisItem As ListViewItem
            For Each thisItem In ListView1.Items
                thisItem.Selected = True
            Next

        End Sub
        ''' <summary>
        ''' Marks every selected row as using local settings. The change stays in memory until Apply
        ''' or OK saves it.
        ''' </summary>
        Private Sub SetToLocal()
            Dim thisItem As ListViewItem
            Dim rt As ListRowTag
            For Each thisItem In ListView1.Items

                If thisItem.Selected Then

                    rt = CType(thisItem.Tag, ListRowTag)
                    rt.row.Item("lc_aa_local_as") = 1

                    ' lc_IsPending becomes 2 in readwrite mode and 0 otherwise, matching what
                    ' SetToUser and Cancel_FromUserAA write.
                    If ui.activeSelection.appmode = AppMode.readwrite Then
                        rt.row.Item("lc_IsPending") = 2
                    Else
                        rt.row.Item("lc_IsPending") = 0
                    End If

                    rt.IsUpdated = True
                    thisItem.SubItems(1).Text = MultiLang.Translate("Local")

                End If
            Next

            'if all are updated, set teh buttons properly
            CheckIfAllUpdated()

        End Sub

        Private Sub SetToUser()
            Try
                Dim tmp_id As String
                Dim frmUserAA As New FormTempWarningSettings(ReferenceObjects.CreateReferenceObject(ui))
                ' The chooser gets only the templates other than the one being removed. Example:
                ' with R_user_g_aa_idVal "42", the filter is "user_g_aa_id <> 42".
                Dim DSCopy As DataSet = General.copySelectionToNewDataset(Me.dsUserAAList.Tables("q_belmemex_aa_user_by_as_type_list"), _
                                                                          "user_g_aa_id <> " & R_user_g_aa_idVal, _
                                                                          "q_belmemex_aa_user_by_as_type_list")


                ' When the copy holds no table, an empty clone is added so the chooser still
                ' receives a table with the same columns.
                If Not DSCopy.Tables.Count > 0 Then
                    DSCopy.Tables.Add(Me.dsUserAAList.Tables("q_belmemex_aa_user_by_as_type_list").Clone)

                End If

                frmUserAA.setpdoRef(pdo)
                frmUserAA.setUiRef(ui)

                tmp_id = frmUserAA.FormInitializeGetID(as_db_siteVal, as_db_idVal, as_type_codeVal, DSCopy)
                ' Nothing or an empty id leaves every row untouched.
                If tmp_id Is Nothing Then Exit Sub
                If tmp_id = "" Then Exit Sub

                Dim thisItem As ListViewItem

                For Each thisItem In ListView1.Items
                    If thisItem.Selected Then
                        Dim rt As ListRowTag = CType(thisItem.Tag, ListRowTag)
                        'update the datarow reference
                        rt.row.Item("lc_aa_local_as") = 0
                        rt.row.Item("lc_aa_tmp_id") = tmp_id

                        If ui.activeSelection.appmode = AppMode.readwrite Then
                            rt.row.Item("lc_IsPending") = 2
                        Else
                            rt.row.Item("lc_IsPending") = 0
                        End If

                        ' Choosing the template being removed still counts as not updated, so that
                        ' row keeps CheckIfAllUpdated from reporting all changed.
                        If tmp_id = R_user_g_aa_idVal Then
                            rt.IsUpdated = False
                        Else
                            rt.IsUpdated = True
                        End If

                        ' The id is concatenated unquoted into the filter, as in the copy above.
                        ' An id with no matching row shows an empty template name.
                        Dim selectedR() As DataRow = dsUserAAList.Tables("q_belmemex_aa_user_by_as_type_list").Select("user_g_aa_id = " & tmp_id)
                        If selectedR.Length > 0 Then
                            thisItem.SubItems(1).Text = CType(selectedR(0).Item("tmp_name"), String)
                        Else
                            thisItem.SubItems(1).Text = ""
                        End If

                    End If
                Next
                'if all are updated, set the save buttons
                Me.CheckIfAllUpdated()

            Catch ex As Exception

                ' Rows changed before the exception keep their new values. Only the message is
                ' shown.
                MessageBox.Show(MultiLang.Translate("Problem setting asset(s) to User AA settings."), MultiLang.Translate("Update Assets"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        End Sub
        ''' <summary>
        ''' Stops at the first item not marked updated. It enables Apply and OK when all are marked,
        ''' and in either case it leaves AllAreChanged for the click handlers.
        ''' </summary>
        Private Sub CheckIfAllUpdated()
            Dim ok As Boolean = True
            Dim thisItem As ListViewItem
            For Each thisItem In ListView1.Items
                Dim rt As ListRowTag = CType(thisItem.Tag, ListRowTag)
                If Not rt.IsUpdated Then
                    ok = False
                    Exit For
                End If
            Next
            If ok Then
                Me.btnApply.Enabled = True
                Me.btnOk.Enabled = True
                Me.AllAreChanged = True
            Else
                Me.AllAreChanged = False
            End If

        End Sub


#End Region

#Region "private methods"
        ''' <summary>
        ''' Wraps the method key in a ToolBarButtonTag so the click handler can tell buttons apart.
        ''' </summary>
        Private Sub LoadToolBarButton(ByVal ImageIndex As Integer, ByVal Text As String, ByVal Method As String)

            Dim tbutton As New ToolBarButton
            Dim TTag As New ToolBarButtonTag

            tbutton.Text = Text
            tbutton.ToolTipText = Text
            tbutton.Style = Windows.Forms.ToolBarButtonStyle.PushButton
            tbutton.ImageIndex = ImageIndex

            TTag.Method = Method
            tbutton.Tag = TTag
            Me.ToolBar1.Buttons.Add(tbutton)

        End Sub


        ''' <summary>
        ''' Any exception from the save path is turned into False rather than passed to the click
        ''' handler.
        ''' </summary>
        Private Function UpdateSelectedAssets() As Boolean
            Try
                Select Case Me.EditType

                    Case ManipType.ChangeFromGlobalTemp

                        Return Update_FromUserAA()

                End Select

            Catch ex As Exception

                Return False

            End Try

        End Function
        Private Sub CancelUpdates()

            ChangesDone = False

            Select Case Me.EditType

                Case ManipType.ChangeFromGlobalTemp
                    Cancel_FromUserAA()
            End Select

        End Sub
        ''' <summary>
        ''' Runs only after an earlier successful save (ChangesMade) and only if the user answers
        ''' Yes. A failing prompt is treated like No.
        ''' </summary>
        Private Sub Cancel_FromUserAA()
            Dim ok As Boolean
            Dim msg As String
            Dim icon As MessageBoxIcon

            If Not ChangesMade Then
                Exit Sub
            End If

            Try
                Dim result As DialogResult = MessageBox.Show(MultiLang.TranslateFormat("Do you want to assign the assets back to {0}?", TemplateName), MultiLang.Translate("Cancel Changes"), MessageBoxButtons.YesNo)
                If result = DialogResult.No Then
                    Exit Sub
                End If

            Catch ex As Exception
                Exit Sub
            End Try

            Try

                ' Every asset row is pointed back at the original template and off local settings,
                ' whatever each row was changed to, and then the whole DataSet is saved again.
                For Each r As DataRow In dsAssetListVal.Tables("asset").Rows
                    r.Item("lc_aa_tmp_id") = Me.R_user_g_aa_idVal
                    r.Item("lc_aa_local_as") = 0
                    If ui.activeSelection.appmode = AppMode.readwrite Then
                        r.Item("lc_IsPending") = 2
                    Else
                        r.Item("lc_IsPending") = 0

                    End If

                Next

                ' An exception from the save is reported as a failed rollback instead of being
                ' thrown.
                ok = pdo.editAsset(dsAssetListVal, ui.activeSelection.site.site_code)
            Catch ex As Exception
                ok = False
            End Try


            If ok Then
                msg = MultiLang.Translate("Assign Back Complete")
                icon = MessageBoxIcon.Information
            Else
                msg = MultiLang.Translate("Assign Back Failed")
                icon = MessageBoxIcon.Error
            End If
            MessageBox.Show(msg, MultiLang.Translate("Cancel Changes"), MessageBoxButtons.OK, icon)


        End Sub
        ''' <summary>
        ''' Saves the whole asset DataSet, not just the selected items. On success it sets
        ''' ChangesMade, which later enables the rollback on Cancel.
        ''' </summary>
        Private Function Update_FromUserAA() As Boolean
            Dim msg As String
            Dim icon As MessageBoxIcon


            Dim ok As Boolean
            Try
                ok = pdo.editAsset(dsAssetListVal, ui.activeSelection.site.site_code)
            Catch ex As Exception
                ok = False
            End Try


            Dim caption As String = MultiLang.Translate("Update Assets")
            If ok Then
                msg = MultiLang.Translate("Update Complete")
                icon = MessageBoxIcon.Information
                ChangesMade = True
            Else
                msg = MultiLang.Translate("Update Failed")
                icon = MessageBoxIcon.Error
            End If

            MessageBox.Show(msg, caption, MessageBoxButtons.OK, icon)
            Return ok

        End Function
        ''' <summary>
        ''' Rebuilds dsAssetListVal by loading each listed asset from pdo by its UUID, site,
        ''' database id and type code.
        ''' </summary>
        Private Sub GetAssetList(ByVal dsInput As DataSet, ByVal tableName As String)

            dsAssetListVal = New DataSet

            Dim r As DataRow
            For Each r In dsInput.Tables(tableName).Rows

                Dim asset_org_site As String = CType(r("asset_org_site"), String)
                Dim as_db_site As String = CType(r("as_db_site"), String)
                Dim as_db_id As String = CType(r("as_db_id"), String)
                Dim as_type_code As String = CType(r("as_type_code"), String)

                Dim guid As String = r("asset_UUID").ToString

                Dim ds As DataSet = pdo.getAssetDataSet(guid, as_db_site, as_db_id, as_type_code)

                ' The first asset's table is copied whole to create the "asset" table. Later
                ' assets add only their first row into it.
                If dsAssetListVal.Tables.Count < 1 Then
                    dsAssetListVal.Tables.Add(General.copySelectionToTable( _
                                                 "", ds.Tables("asset"), Nothing))
                Else

                    Dim nr As DataRow = dsAssetListVal.Tables("asset").NewRow
                    Dim sr As DataRow = ds.Tables("asset").Rows(0)
                    copyDataRow(sr, nr)
                    dsAssetListVal.Tables("asset").Rows.Add(nr)

                End If

            Next

        End Sub
        ''' <summary>
        ''' Assigning ItemArray copies values by column position, so both rows' tables must list the
        ''' same columns in the same order. Only newRow's contents change, never the reference.
        ''' </summary>
        Private Sub copyDataRow(ByVal row As DataRow _
                                  , ByRef newRow As DataRow)

            newRow.ItemArray = row.ItemArray

        End Sub
#End Region
    End Class
End Namespace
