' Backs two tabs of the template form and provides row helpers for a shared tabs dataset. The
' fault zone tab lists the rows of _dsFZList in lvFZ. A click or key navigation passes the
' selected item's id to loadFZTextBoxes, which fills three rich text boxes from _dsFZText and tags
' each box with its data row and its definition row from _dsFZTextDef. KeyPress and TextChanged
' handlers read the definition row's max to cap length, and LostFocus handlers write changed text
' back into the data row and raise _dsFZUpdated. The mloc description tab follows the same
' list-and-select pattern using _dsMlocList. AddRows, DeleteRows and UpdateRows mirror matching
' template rows from _globalAATemplateDS into _tabsDataSet.Tables(0) and raise _AADataSetUpdated.
Imports belmemex
Imports belmemex.util
Imports belmemex.bll
Imports belmemex.entities

Namespace belmemex.assetmanager
Partial Public Class FormManageTemplates
    Inherits Global.belmemex.util.BelmemexForm

#Region "    Class Variables"


#End Region

    ''' <summary>
    ''' Adds one row to _tabsDataSet.Tables(0) for each template row matching the base type, section
    ''' and calc type, and each new row carries NewVal as its value. TagRowAsset returns the last
    ''' row added: with two matches it is the second new row, and with none it is Nothing.
    ''' </summary>
    Private Sub AddRows(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_as_sect_id As String, ByVal calc_type As String, ByRef TagRowAsset As System.Data.DataRow, ByVal NewVal As String)
        Dim AllForThisPassSelectArg As String = ""
        ' Set up the select statement
        AllForThisPassSelectArg = "belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'"
        ' The filter wraps each argument in single quotes, so each one is matched as text against
        ' its column.
        Dim DRIs() As DataRow = _globalAATemplateDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select(AllForThisPassSelectArg)
        ' There should be atleast 2 contained in the DRIs array. We should walk through the array adding rows to the assetDataSet
        Dim newAARow As DataRow = Nothing
        For Each row As DataRow In DRIs
            newAARow = _tabsDataSet.Tables(0).NewRow
            newAARow.Item("belmemex_mloc_id") = row("belmemex_mloc_id")
            ' Column names differ between the two tables: calc_type and severity_rank in the
            ' template become calc_type_id and severity_rank_id in the tabs table.
            newAARow.Item("calc_type_id") = row("calc_type")
            newAARow.Item("severity_rank_id") = row("severity_rank")
            newAARow.Item("belmemex_as_sect_id") = belmemex_as_sect_id
            newAARow.Item("value") = NewVal
            newAARow.Item("rstat_type_code") = row("rstat_type_code")
            _tabsDataSet.Tables(0).Rows.Add(newAARow)
        Next
        ' The flag is raised even when no template row matched and nothing was added.
        _AADataSetUpdated = True
        TagRowAsset = newAARow
    End Sub

    ''' <summary>
    ''' For each matching template row, removes the first tabs row with the same mloc id, section
    ''' and calc type. A second tabs row with the same key stays. TagRowAsset is always returned as
    ''' Nothing.
    ''' </summary>
    Private Sub DeleteRows(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_as_sect_id As String, ByVal calc_type As String, ByRef TagRowAsset As System.Data.DataRow)
        Dim AllForThisPassSelectArg As String = ""
        ' Set up the select statement
        AllForThisPassSelectArg = "belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'"
        Dim DRIs() As DataRow = _globalAATemplateDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select(AllForThisPassSelectArg)
        ' There should be atleast 2 contained in the DRIs array. We should walk through the array removing rows from the assetDataSet
        Dim assetDataRow As DataRow
        TagRowAsset = Nothing
        For Each row As DataRow In DRIs
            ' This query only tests whether a match exists. The same filter runs again below to
            ' fetch the row to remove, so a template row with no tabs row is skipped without
            ' error.
            Dim aDRI() As DataRow = _tabsDataSet.Tables(0).Select("belmemex_mloc_id = '" & row.Item("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & row.Item("calc_type") & "'")
            If aDRI.Length > 0 Then
                assetDataRow = _tabsDataSet.Tables(0).Select("belmemex_mloc_id = '" & row.Item("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & row.Item("calc_type") & "'")(0)
                _tabsDataSet.Tables(0).Rows.Remove(assetDataRow)
            End If
        Next
        _AADataSetUpdated = True
    End Sub

    ''' <summary>
    ''' Sets NewVal on the tabs row matching each template row. Every matched template row must
    ''' already have a tabs row; otherwise indexing the empty Select result throws
    ''' IndexOutOfRangeException. TagRowAsset returns the last row updated, or Nothing when no
    ''' template row matched.
    ''' </summary>
    Private Sub UpdateRows(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_as_sect_id As String, ByVal calc_type As String, ByRef TagRowAsset As System.Data.DataRow, ByVal NewVal As String)
        Dim AllForThisPassSelectArg As String
        AllForThisPassSelectArg = ""
        ' Set up the select statement
        AllForThisPassSelectArg = "belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'"
        Dim DRIs() As DataRow = _globalAATemplateDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select(AllForThisPassSelectArg)
        ' There should be atleast 2 contained in the DRIs array. We should walk through the array updating rows in the assetDataSet
        Dim assetDataRow As DataRow = Nothing
        For Each row As DataRow In DRIs
            assetDataRow = _tabsDataSet.Tables(0).Select("belmemex_mloc_id = '" & row.Item("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & calc_type & "'")(0)
            assetDataRow.Item("value") = NewVal
        Next
        _AADataSetUpdated = True
        TagRowAsset = assetDataRow
    End Sub

    ''' <summary>
    ''' Returns a new DataSet holding one table, a schema clone of section_by_asset_type, that keeps
    ''' only the first row seen for each belmemex_as_sect_id. Input order is kept: sections A, B, A,
    ''' C give A, B, C. The input dataset is not changed.
    ''' </summary>
    Private Function RemoveDuplicateSections(ByVal dsSectionByAssetType As DataSet) As DataSet
        Dim sbatRow As DataRow
        Dim sbatDRIs() As DataRow ' This is defined to hold the result of checking the datatable for duplicate rows
        Dim sbatRowSectionName As String
        ' define the dataset into which this method will copy the rows of the table provided as input
        Dim sbatNewDS As DataSet = New DataSet()
        ' add a clone of the source table to the new dataset; rows will be copied into it.
        sbatNewDS.Tables.Add(dsSectionByAssetType.Tables("section_by_asset_type").Clone)
        Dim newRow As DataRow
        For Each sbatRow In dsSectionByAssetType.Tables("section_by_asset_type").Rows
            sbatRowSectionName = sbatRow("belmemex_as_sect_id")
            ' The lookup runs against the rows already copied, so it finds a section only if an
            ' earlier row had it.
            sbatDRIs = sbatNewDS.Tables("section_by_asset_type").Select("belmemex_as_sect_id = '" & sbatRowSectionName & "'")
            If sbatDRIs.Length < 1 Then
                ' Since nothing was returned, we will make a copy of the current row
                newRow = sbatNewDS.Tables("section_by_asset_type").NewRow
                copyDataRow(sbatRow, newRow)
                sbatNewDS.Tables("section_by_asset_type").Rows.Add(newRow)
            End If
        Next
        Return sbatNewDS
    End Function

    ''' <summary>
    ''' Assigning ItemArray copies values by position, so both rows need the same column layout; the
    ''' clone made in RemoveDuplicateSections ensures that.
    ''' </summary>
    Private Sub copyDataRow(ByVal row As DataRow, ByRef newRow As DataRow)
        newRow.ItemArray = row.ItemArray
    End Sub


    ''' <summary>
    ''' Fills lvFZ with one item per fault zone, then selects the first item and loads its text
    ''' boxes, so the tab opens on a record. Any exception is caught and dropped, leaving the list
    ''' filled only as far as the loop got.
    ''' </summary>
    Private Sub LoadFZTextTab()

        Dim F As DataRow
        Dim firstLvi As ListViewItem = Nothing
        Dim firstOk As Boolean
        Dim firstFaultzoneId As String = ""

        Try

            lvFZ.Items.Clear()

            firstOk = False
            For Each F In _dsFZList.Tables("q_belmemex_faultzone_list").Rows

                Dim lvi As New ListViewItem(F.Item("name").ToString)

                Dim listtag As New MyFZListViewTag

                listtag.faultzone_id = F.Item("faultzone_id")
                listtag.name = F.Item("name")
                lvi.Tag = listtag

                lvFZ.Items.Add(lvi)

                ' Only the first row is remembered; firstOk stays True for the rest of the loop.
                If firstOk = False Then
                    firstOk = True
                    firstLvi = lvi
                    firstFaultzoneId = F.Item("faultzone_id")
                End If

            Next

            ' A count above zero means the loop added at least one item, so firstLvi and
            ' firstFaultzoneId have been set.
            If lvFZ.Items.Count > 0 Then
                firstLvi.Selected = True
                loadFZTextBoxes(firstFaultzoneId)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub lvFZ_KeyUp(sender As Object, e As KeyEventArgs) Handles lvFZ.KeyUp
        processFZEvent(sender)
    End Sub

    Private Sub lvFZ_Click(sender As Object, e As EventArgs) Handles lvFZ.Click
        processFZEvent(sender)
    End Sub
    Private Sub processFZEvent(ByVal sender As Object)

        Dim lv As ListView
        Dim lvi As ListViewItem
        Dim listtag As MyFZListViewTag

        lv = sender
        ' SelectedIndices(0) requires a selected item, so the event is ignored when none is
        ' selected. KeyUp is handled too, so arrow-key navigation reloads the boxes.
        If lv.SelectedIndices.Count < 1 Then Exit Sub
        lvi = lv.Items(lv.SelectedIndices(0))
        listtag = lvi.Tag

        loadFZTextBoxes(listtag.faultzone_id)

    End Sub

    ''' <summary>
    ''' Shows the caution and severe recommendations and the description of one fault zone. Each
    ''' box's Tag gets a UserNoteRTBTag that pairs the data row, which the LostFocus handlers edit,
    ''' with the definition row whose max the KeyPress and TextChanged handlers enforce.
    ''' </summary>
    Private Sub loadFZTextBoxes(ByVal faultzone_id As String)

        Dim userFZRecDRI() As DataRow
        Dim userFZDescDRI() As DataRow
        Dim faultzoneRow As DataRow
        Dim recommendationDefArr() As DataRow
        Dim rtfTag As New UserNoteRTBTag

        ' Clearing first removes the previous zone's tags, so a zone with no rows leaves every box
        ' empty and, through the KeyPress handlers, closed to typing. _inTextBoxSetup is raised
        ' while the boxes are filled and lowered on both exits.
        ClearFZTextBoxes()
        _inTextBoxSetup = True

        ' The id is placed in the filter without quotes, so faultzone_id is compared as a number.
        userFZRecDRI = _dsFZText.Tables("q_user_faultzone_rec").Select("faultzone_id = " & faultzone_id)
        userFZDescDRI = _dsFZText.Tables("q_user_faultzone_desc").Select("faultzone_id = " & faultzone_id)

        ' Both a recommendation row and a description row are required; if either is missing,
        ' nothing is shown.
        If (userFZRecDRI.Length < 1 Or userFZDescDRI.Length < 1) Then
            rtbFZCaution.Text = ""
            rtbFZCaution.Tag = Nothing

            _inTextBoxSetup = False
            Exit Sub
        End If

        ' Only the first definition row named recommendation is used, and it serves both
        ' recommendation boxes.
        recommendationDefArr = _dsFZTextDef.Tables("UserFZRec").Select("name='recommendation'")

        For Each faultzoneRow In userFZRecDRI

            rtfTag = New UserNoteRTBTag()

            ' Severity rank 5 fills the caution box and rank 10 fills the severe box. Any other
            ' rank is ignored, and a later row with the same rank replaces an earlier one.
            If faultzoneRow.Item("severity_rank") = 5 Then  ' Caution
                ' Text is set while the box's Tag is still Nothing. The TextChanged handler's read
                ' of defRow therefore fails inside its Try, and no truncation is applied to loaded
                ' text.
                rtbFZCaution.Text = faultzoneRow.Item("recommendation")

                rtfTag.defRow = recommendationDefArr(0)
                rtfTag.dataRow = faultzoneRow


                rtbFZCaution.Tag = rtfTag

            ElseIf faultzoneRow.Item("severity_rank") = 10 Then  ' Severe
                rtbFZSevere.Text = faultzoneRow.Item("recommendation")

                rtfTag.defRow = recommendationDefArr(0)
                rtfTag.dataRow = faultzoneRow


                rtbFZSevere.Tag = rtfTag
            End If
        Next

        ' The description box gets a fresh tag and its definition row from the UserFZDesc table.
        ' Only the zone's first description row is shown.
        rtfTag = New UserNoteRTBTag()
        recommendationDefArr = _dsFZTextDef.Tables("UserFZDesc").Select("name='description'")


        rtbFZDesc.Text = userFZDescDRI(0).Item("description")
        rtfTag.defRow = recommendationDefArr(0)
        rtfTag.dataRow = userFZDescDRI(0)
        rtbFZDesc.Tag = rtfTag

        _inTextBoxSetup = False
    End Sub
    ''' <summary>
    ''' Refresh repaints each box at once after its text and tag are cleared.
    ''' </summary>
    Private Sub ClearFZTextBoxes()
        rtbFZCaution.Text = ""
        rtbFZSevere.Text = ""
        rtbFZDesc.Text = ""
        rtbFZCaution.Tag = Nothing
        rtbFZSevere.Tag = Nothing
        rtbFZDesc.Tag = Nothing

        rtbFZCaution.Refresh()
        rtbFZSevere.Refresh()
        rtbFZDesc.Refresh()
    End Sub

    ''' <summary>
    ''' Writes the caution box's text back to the recommendation column of its tagged row when the
    ''' text differs. A box with no tag has no row to update and is skipped.
    ''' </summary>
    Private Sub rtbFZCaution_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles rtbFZCaution.LostFocus
        Dim rrRec As DataRow
        Dim newText As String
        Dim oldText As String
        Dim strTag As New UserNoteRTBTag

        Try

            If (sender.tag Is Nothing) Then Exit Sub

            newText = sender.text
            strTag = sender.tag

            ' Does Analyst Note DataSet need updating
            rrRec = strTag.dataRow

            ' Carriage returns are stripped from the stored value before comparing, so a stored
            ' CRLF line break alone does not count as a change. For example, stored "a" & vbCrLf &
            ' "b" compares equal to box text "a" & vbLf & "b".
            oldText = rrRec.Item("recommendation").ToString
            oldText = Replace(oldText, vbCr, "")

            If String.Compare(newText, oldText) <> 0 Then
                rrRec.Item("recommendation") = newText
                _dsFZUpdated = True

                ' The row is marked pending only when the application is in PENDING_EDIT mode; any
                ' other mode marks it not pending.
                If (UI.getAppMode() = Global.belmemex.util.AppMode.PENDING_EDIT) Then
                    rrRec.Item("lc_IsPending") = IsPending.YES
                Else
                    rrRec.Item("lc_IsPending") = IsPending.NO
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Same write-back as the caution box, but into the description column of the row tagged on the
    ''' description box.
    ''' </summary>
    Private Sub rtbFZDesc_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles rtbFZDesc.LostFocus
        Dim rrRec As DataRow
        Dim newText As String
        Dim oldText As String
        Dim strTag As New UserNoteRTBTag


        Try

            If (sender.tag Is Nothing) Then Exit Sub

            newText = sender.text
            strTag = sender.tag

            ' Does Analyst Note DataSet need updating

            rrRec = strTag.dataRow
            oldText = rrRec.Item("description").ToString
            oldText = Replace(oldText, vbCr, "")

            If newText <> (oldText) Then
                rrRec.Item("description") = newText
                _dsFZUpdated = True

                If (UI.getAppMode() = Global.belmemex.util.AppMode.PENDING_EDIT) Then
                    rrRec.Item("lc_IsPending") = IsPending.YES
                Else
                    rrRec.Item("lc_IsPending") = IsPending.NO
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Same write-back as the caution box, applied to the recommendation row tagged on the severe
    ''' box.
    ''' </summary>
    Private Sub rtbFZSevere_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles rtbFZSevere.LostFocus
        Dim rrRec As DataRow
        Dim newText As String
        Dim oldText As String
        Dim strTag As New UserNoteRTBTag()
        Try

            If (sender.tag Is Nothing) Then Exit Sub

            newText = sender.text
            strTag = sender.tag
            ' Does Analyst Note DataSet need updating

            rrRec = strTag.dataRow

            oldText = rrRec.Item("recommendation").ToString
            oldText = Replace(oldText, vbCr, "")

            If newText <> (oldText) Then
                rrRec.Item("recommendation") = newText
                _dsFZUpdated = True

                If (UI.getAppMode() = Global.belmemex.util.AppMode.PENDING_EDIT) Then
                    rrRec.Item("lc_IsPending") = IsPending.YES
                Else
                    rrRec.Item("lc_IsPending") = IsPending.NO
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Catches length changes that do not pass through KeyPress, such as pastes. If the box has no
    ''' tag, reading defRow throws and the Catch ends the handler without truncating.
    ''' </summary>
    Private Sub rtbFZCaution_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rtbFZCaution.TextChanged
        Try

            Dim strTag As UserNoteRTBTag = sender.tag
            Dim strDataDefRow As DataRow = strTag.defRow
            Dim maxTextLength As Integer

            maxTextLength = strDataDefRow("max")

            If sender.text.Length > maxTextLength Then
                ' Truncation keeps max characters. With max 200, a 250 character
                ' paste is cut to 200. Setting Text raises TextChanged again, which then finds the
                ' length within the limit and stops. A max below 0 makes Substring throw.
                sender.text = sender.text.Substring(0, maxTextLength)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Blocks every key when no record is loaded. Otherwise, once the text has reached max
    ''' characters, every key except backspace (ChrW(8)) is blocked. With max 200 and 200
    ''' characters, a letter is dropped and backspace still works. The Delete key raises no
    ''' KeyPress, so it is never blocked here.
    ''' </summary>
    Private Sub rtbFZCaution_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles rtbFZCaution.KeyPress
        Try
            If (sender.tag Is Nothing) Then
                e.Handled = True
                Exit Sub
            End If

            Dim strTag As UserNoteRTBTag = sender.tag
            Dim strDataDefRow As DataRow = strTag.defRow
            Dim maxTextLength As Integer

            maxTextLength = strDataDefRow("max")

            If sender.Text.Length >= maxTextLength And e.KeyChar <> ChrW(8) Then
                e.Handled = True
            End If

        Catch ex As Exception

        End Try
    End Sub


    Private Sub rtbFZDesc_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rtbFZDesc.TextChanged
        Try

            Dim strTag As UserNoteRTBTag = sender.tag
            Dim strDataDefRow As DataRow = strTag.defRow
            Dim maxTextLength As Integer

            maxTextLength = strDataDefRow("max")

            If sender.text.Length > maxTextLength Then
                ' Same rule as the caution box: an over-long text is cut to max characters.
                sender.text = sender.text.Substring(0, maxTextLength)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same key rule as the caution box, using the max from the description box's definition row.
    ''' </summary>
    Private Sub rtbFZDesc_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles rtbFZDesc.KeyPress
        Try
            If (sender.tag Is Nothing) Then
                e.Handled = True
                Exit Sub
            End If

            Dim strTag As UserNoteRTBTag = sender.tag
            Dim strDataDefRow As DataRow = strTag.defRow
            Dim maxTextLength As Integer

            maxTextLength = strDataDefRow("max")

            If sender.Text.Length >= maxTextLength And e.KeyChar <> ChrW(8) Then
                e.Handled = True
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub rtbFZSevere_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rtbFZSevere.TextChanged
        Try

            Dim strTag As UserNoteRTBTag = sender.tag
            Dim strDataDefRow As DataRow = strTag.defRow
            Dim maxTextLength As Integer

            maxTextLength = strDataDefRow("max")

            If sender.text.Length > maxTextLength Then
                ' Same rule as the caution box: an over-long text is cut to max characters.
                sender.text = sender.text.Substring(0, maxTextLength)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same key rule as the caution box, using the max from the severe box's definition row.
    ''' </summary>
    Private Sub rtbFZSevere_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles rtbFZSevere.KeyPress
        Try
            If (sender.tag Is Nothing) Then
                e.Handled = True
                Exit Sub
            End If

            Dim strTag As UserNoteRTBTag = sender.tag
            Dim strDataDefRow As DataRow = strTag.defRow
            Dim maxTextLength As Integer

            maxTextLength = strDataDefRow("max")

            If sender.Text.Length >= maxTextLength And e.KeyChar <> ChrW(8) Then
                e.Handled = True
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills lvMlocDesc with one item per row of the mloc base type list, each keyed by
    ''' belmemex_mloc_base_type_id, then selects the first item and loads its description boxes. As
    ''' in LoadFZTextTab, exceptions are caught and dropped.
    ''' </summary>
    Private Sub LoadMlocDescTab()

        Dim firstLvi As ListViewItem = Nothing
        Dim initialized As Boolean

        Dim firstMlocTypeId As String = ""

        Dim R As DataRow

#Region "    Init MLoc Desc"

#Region "        Setup MlocDesc Tab"

        Try
            lvMlocDesc.Items.Clear()

            For Each R In _dsMlocList.Tables("q_belmemex_mloc_base_type_by_as_type_list").Rows

                Dim lvi As New ListViewItem(R.Item("belmemex_mloc_type_name").ToString)

                Dim listtag As New MyMlocBaseListViewTag

                listtag.belmemex_mloc_base_type_id = R.Item("belmemex_mloc_base_type_id")
                listtag.name = R.Item("belmemex_mloc_type_name")

                lvi.Tag = listtag

                lvMlocDesc.Items.Add(lvi)

                ' initialized is not assigned before the loop and starts as False, so the first
                ' row is the one remembered.
                If initialized = False Then
                    initialized = True
                    firstLvi = lvi
                    firstMlocTypeId = R.Item("belmemex_mloc_base_type_id")
                End If

            Next

            ' A count above zero means the loop ran, so firstLvi and firstMlocTypeId are set.
            If lvMlocDesc.Items.Count > 0 Then
                firstLvi.Selected = True
                loadMlocDescTextBoxes(firstMlocTypeId)
            End If

        Catch ex As Exception

        End Try
#End Region

#End Region

    End Sub

    Private Sub lvMlocDesc_KeyUp(sender As Object, e As KeyEventArgs) Handles lvMlocDesc.KeyUp
        processMlocDescEvent(sender)
    End Sub

    Private Sub lvMlocDesc_Click(sender As Object, e As EventArgs) Handles lvMlocDesc.Click
        processMlocDescEvent(sender)
    End Sub
    ''' <summary>
    ''' Mirrors processFZEvent for the mloc list, passing the base type id from the selected item's
    ''' tag.
    ''' </summary>
    Private Sub processMlocDescEvent(ByVal sender As Object)

        Dim lv As ListView
        Dim lvi As ListViewItem
        Dim listtag As MyMlocBaseListViewTag

        lv = sender
        ' SelectedIndices(0) requires a selected item, so the event is ignored when none is
        ' selected. KeyUp is handled too, so arrow-key navigation reloads the boxes.
        If lv.SelectedIndices.Count < 1 Then Exit Sub
        lvi = lv.Items(lv.SelectedIndices(0))
        listtag = lvi.Tag

        loadMlocDescTextBoxes(listtag.belmemex_mloc_base_type_id)

    End Sub

End Class
End Namespace
