''' <summary>
''' Lets the user pick a test location item for one test type and section, either from a combo box
''' or by clicking hotspot panels drawn over a location image. formInitialize must run first: it
''' chooses which DataSet tables to read, resolves one test location from the section, tech class,
''' drive and excitation filters, then loads the image with its hotspots and fills the combo. The
''' combo items and the hotspot panels are linked through the test_loc_item_id held in their Tag, so
''' choosing on either side highlights or selects the other. OK writes the chosen id back into the
''' shared DataSet row; Cancel closes without changing it.
''' </summary>
Public Class FormTestLocSelection
    Private _dsTestSetup As DataSet
    Private _testTypeID As Integer
    Private _belmemexAsSec As Integer
    Private _belmemexTechTypeID As Integer
    Private _assetExciteType As Integer
    Private _hasDrive As Boolean = False
    Private _testLocTableName As String
    Private _tsTestLocTableName As String
    Private _testLocItemTableName As String
    ''' <summary>
    ''' Stays True until formInitialize finishes, so setting the radio buttons' Checked state during
    ''' setup does not re-run the location reload in excitedRBSelf_CheckedChanged.
    ''' </summary>
    Private _initializing As Boolean = True
    ''' <summary>
    ''' Alpha 100 of 255 gives a semi-transparent red tint, so the image stays visible under a
    ''' highlighted hotspot.
    ''' </summary>
    Private _selectedColor As Color = Color.FromArgb(100, 255, 0, 0)
    ''' <summary>
    ''' Set only while a hotspot click drives the combo, so cboTestLocation_SelectedIndexChanged
    ''' skips its own highlight and scroll for that change.
    ''' </summary>
    Private _comboBoxChangeFromClick As Boolean = False

    Public Sub formInitialize(ByRef test_setup_dataset As DataSet, test_type_id As Integer, belmemex_as_sec As Integer, belmemex_tech_type_id As Integer, Optional has_drive As Integer = 0, Optional excite_type As Integer = -1, Optional is_model As Boolean = False, Optional pre_selected_test_loc_item_id As Integer = -1, Optional is_channel_location As Boolean = False)
        ' Any excitation type below 1, including the -1 default, is treated as 0, and 0 is the
        ' value that checks the self radio button further down.
        If excite_type >= 1 Then
            _assetExciteType = excite_type
        Else
            _assetExciteType = 0
        End If
        _testTypeID = test_type_id
        _belmemexAsSec = belmemex_as_sec
        _dsTestSetup = test_setup_dataset
        _belmemexTechTypeID = belmemex_tech_type_id
        ' The Integer converts to Boolean, so 0 becomes False and any other value becomes True.
        _hasDrive = has_drive

        ' The three table-name fields decide every later query, including the tooltip lookup and
        ' the write-back in btnOK_Click. Channel locations use one query, and models and assets
        ' each use their own.
        If is_channel_location Then
            _testLocItemTableName = "q_belmemex_channel_test_location"
            _testLocTableName = "q_belmemex_test_locations_by_channel_id"
            _tsTestLocTableName = "q_belmemex_channel_test_location"
        Else
            _testLocItemTableName = "q_belmemex_test_loc_items_by_location"
            If is_model Then
                _testLocTableName = "q_belmemex_test_locations_by_belmemex_asset_type"
                _tsTestLocTableName = "q_belmemex_ts_user_test_location"
            Else
                _testLocTableName = "q_belmemex_test_locations_by_asset_id"
                _tsTestLocTableName = "q_belmemex_ts_test_locations_by_asset_id"
            End If
        End If

        ' The section id is compared as quoted text, while the tech class and drive flag are
        ' compared as numbers.
        Dim test_locations_rows() = test_setup_dataset.Tables(_testLocTableName).Select("belmemex_as_sect_id = '" & belmemex_as_sec & "' and belmemex_tech_class_id=" & belmemex_tech_type_id & " and has_drive=" & has_drive)
        Dim pre_selected_test_loc_id As Integer
        Dim test_loc_item_id As Integer
        ' With more than one candidate location, the excitation type narrows the choice. The radio
        ' buttons are shown only to display that type and are disabled so it cannot be changed
        ' here.
        If test_locations_rows.Length > 1 Then
            'To display the radio buttons properly
            excitedRBSelf.Visible = True
            excitedRBExternal.Visible = True
            excitedRBSelf.Enabled = False
            excitedRBExternal.Enabled = False
            test_locations_rows = test_setup_dataset.Tables(_testLocTableName).Select("belmemex_as_sect_id = '" & belmemex_as_sec & "' and belmemex_tech_class_id=" & belmemex_tech_type_id & " and has_drive=" & has_drive & " and excite_type=" & _assetExciteType)
            If test_locations_rows.Length > 0 Then
                pre_selected_test_loc_id = test_locations_rows(0)("test_loc_id")
            Else
                ' This fallback drops the drive filter and forces excitation 0. It takes the first
                ' row without checking, so it needs at least one row to exist.
                test_locations_rows = test_setup_dataset.Tables(_testLocTableName).Select("belmemex_as_sect_id = '" & belmemex_as_sec & "' and excite_type=0 and belmemex_tech_class_id=" & belmemex_tech_type_id)
                pre_selected_test_loc_id = test_locations_rows(0)("test_loc_id")
            End If
            If _assetExciteType = 0 Then
                excitedRBSelf.Checked = True
            Else
                excitedRBExternal.Checked = True
            End If
        Else
            ' With zero or one candidate, row 0 must exist, and the per-test row must exist too,
            ' because its stored test_loc_item_id becomes the default selection.
            pre_selected_test_loc_id = test_locations_rows(0)("test_loc_id")
            Dim ts_test_loc_rows() = test_setup_dataset.Tables(_tsTestLocTableName).Select("test_type_id = '" & test_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sec & "'")
            test_loc_item_id = ts_test_loc_rows(0)("test_loc_item_id")
        End If

        ' An explicit preselection from the caller overrides both the stored item id and the
        ' default 0 left by the multi-location branch.
        If pre_selected_test_loc_item_id > -1 Then
            test_loc_item_id = pre_selected_test_loc_item_id
        End If

        ' The image has to load before the items, because loadMenuItems sets SelectedIndex, and
        ' that event highlights overlay panels that only exist once loadMenuImage has created
        ' them.
        loadMenuImage(test_setup_dataset.Tables(_testLocTableName), pre_selected_test_loc_id, _assetExciteType)
        loadMenuItems(test_setup_dataset.Tables(_testLocItemTableName), pre_selected_test_loc_id, test_loc_item_id, _assetExciteType, has_drive, belmemex_as_sec, belmemex_tech_type_id)
        _initializing = False
    End Sub

    Private Sub loadMenuImage(ByVal test_loc_items_datatable As DataTable, ByVal test_loc_id As Integer, ByVal excite_type As Integer)
        Dim img_byte_array() As Byte
        ' The test type filter is added only when the table has that column, since the chosen
        ' location tables differ in shape.
        Dim selection_string As String = "test_loc_id =" & test_loc_id & " and excite_type=" & excite_type
        If test_loc_items_datatable.Columns.Contains("test_type_id") Then
            selection_string &= " and test_type_id=" & _testTypeID
        End If
        Dim image_rows() As DataRow = test_loc_items_datatable.Select(selection_string)
        img_byte_array = image_rows(0)("image_data")
        ' The stream is left open because a GDI+ Bitmap built from a stream needs that stream for
        ' as long as the Bitmap is in use.
        Dim mem_stream As New System.IO.MemoryStream(img_byte_array, True)
        Dim bm As New Bitmap(mem_stream)
        PicTestLoc.Image = bm

        ' The scroll position resets to the top-left corner, and AutoScrollMinSize is set to the
        ' bitmap size so Panel2 can scroll across the whole image.
        Panel2.AutoScroll = True
        Panel2.VerticalScroll.Value = 0
        Panel2.HorizontalScroll.Value = 0
        Panel2.AutoScrollMinSize = bm.Size


        Call loadSelectedTestLocationOverlayImage(image_rows(0)("image_overlay"))

        AddHandler Panel2.MouseHover, AddressOf overlayPanel_MouseHover
        AddHandler Panel2.MouseEnter, AddressOf overlayPanel_MouseEnter
        AddHandler Panel2.MouseDown, AddressOf overlayPanel_MouseDown
        AddHandler Panel2.MouseUp, AddressOf overlayPanel_MouseUp
        AddHandler Panel2.MouseMove, AddressOf overlayPanel_MouseMove
    End Sub

    ''' <summary>
    ''' Fills the combo with the visible items of one location, sorted by ordering_seq. Each filter
    ''' is added only if the table has the matching column, so one routine serves the channel, model
    ''' and asset item tables.
    ''' </summary>
    Private Sub loadMenuItems(ByVal test_loc_items_datatable As DataTable, ByVal test_loc_id As Integer, Optional ByVal pre_selected_test_loc_item_id As Integer = -1, Optional ByVal excite_type As Integer = 0, Optional ByVal has_drive As Integer = 0, Optional belmemex_as_sect_id As Integer = 0, Optional ByVal belmemex_tech_class_id As Integer = 0)
        Dim selected_index As Integer = 0
        Dim test_loc_item_rows() As DataRow
        Dim cData As String
        Dim selection_string As String = "display = 1 and test_loc_id =" & test_loc_id
        cboTestLocation.Items.Clear()
        cboTestLocation.DisplayMember = "Text"
        If test_loc_items_datatable.Columns.Contains("excite_type") Then
            selection_string &= " And excite_type=" & excite_type
        End If
        If test_loc_items_datatable.Columns.Contains("has_drive") Then
            selection_string &= " And has_drive=" & has_drive
        End If
        If test_loc_items_datatable.Columns.Contains("belmemex_as_sect_id") Then
            selection_string &= " And belmemex_as_sect_id='" & belmemex_as_sect_id & "' "
        End If
        If test_loc_items_datatable.Columns.Contains("belmemex_tech_class_id") Then
            selection_string &= " And belmemex_tech_class_id=" & belmemex_tech_class_id
        End If
        If test_loc_items_datatable.Columns.Contains("test_type_id") Then
            selection_string &= " And test_type_id=" & _testTypeID
        End If
        test_loc_item_rows = test_loc_items_datatable.Select(selection_string, "ordering_seq asc")
        For x As Integer = 0 To test_loc_item_rows.Length - 1
            ' A ComboBox object is used only as a holder for Text and Tag, and DisplayMember
            ' "Text" makes the list show that text.
            Dim cbi As New ComboBox
            cData = test_loc_item_rows(x)("test_loc_item_id")
            If pre_selected_test_loc_item_id > -1 Then
                ' cData is the id as a string, so the comparison with the integer relies on VB's
                ' implicit conversion. If no item matches, selected_index stays 0 and the first
                ' item is chosen.
                If cData = pre_selected_test_loc_item_id Then selected_index = x
            End If
            ' An ordering_seq of -1 shows the bare name. Otherwise the sequence is prefixed, so
            ' seq 3 with name "Front" displays "3 - Front".
            If test_loc_item_rows(x)("ordering_seq") = -1 Then
                cbi.Text = test_loc_item_rows(x)("name")
            Else
                cbi.Text = test_loc_item_rows(x)("ordering_seq") & " - " & test_loc_item_rows(x)("name")
            End If
            cbi.Tag = cData
            cboTestLocation.Items.Add(cbi)
        Next
        cboTestLocation.SelectedIndex = selected_index
    End Sub

    ''' <summary>
    ''' The overlay bytes are decoded as UTF-16 text and read as XML into a DataSet. Each row of its
    ''' first table gives X, Y, width, height and an ID, and becomes one hotspot.
    ''' </summary>
    Private Sub loadSelectedTestLocationOverlayImage(ByVal overlay_image As Byte())

        Dim dsPanels As New DataSet
        Try
            Dim s As String = System.Text.Encoding.Unicode.GetString(overlay_image)
            dsPanels.ReadXml(Xml.XmlReader.Create(New System.IO.StringReader(s)))
            If dsPanels.Tables.Count > 0 Then
                For Each row As DataRow In dsPanels.Tables.Item(0).Rows
                    generateNewPanelFromXML(PicTestLoc, CInt(row.Item("X")), CInt(row.Item("Y")), CInt(row.Item("width")), CInt(row.Item("height")), CInt(row.Item("ID")))
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub overlayPanel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)

    End Sub

    Private Sub overlayPanel_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)

        Me.Invalidate()

    End Sub
    Private Sub overlayPanel_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Panel2 is repainted only while the left button is held during the drag.
        If Not e.Button = MouseButtons.Left Then Exit Sub
        Panel2.Invalidate()
    End Sub

    Private Sub overlayPanel_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)

    End Sub

    Private Sub overlayPanel_MouseHover(ByVal sender As Object, ByVal e As EventArgs)
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub overlayPanel_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Each hotspot is a transparent Panel added as a child of the PictureBox, so its coordinates
    ''' are relative to the image and scroll with it. The Tag holds the overlay ID, which is matched
    ''' against the combo items' test_loc_item_id.
    ''' </summary>
    Private Sub generateNewPanelFromXML(ByRef PictureBox As PictureBox, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal panelTag As Integer)
        Try
            Dim NewPanel As New Panel
            With NewPanel
                .Location = New Point(x, y)
                .Size = New Size(width, height)
                .BackColor = Color.Transparent
                .Tag = panelTag
                AddHandler .MouseHover, AddressOf newPanel_MouseHover
                AddHandler .MouseEnter, AddressOf newPanel_MouseEnter
                AddHandler .MouseLeave, AddressOf newPanel_MouseLeave
                AddHandler .MouseDown, AddressOf newPanel_MouseDown
                AddHandler .MouseUp, AddressOf newPanel_MouseUp
                AddHandler .MouseMove, AddressOf newPanel_MouseMove
            End With

            PictureBox.Controls.Add(NewPanel)
            Me.Invalidate()
        Catch ex As Exception
            MessageBox.Show("generatePanel EX - " & ex.Message)
        End Try

    End Sub

    Private Sub newPanel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
    End Sub

    Private Sub newPanel_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            ' Raising the flag stops the combo handler from clearing highlights and scrolling,
            ' because the clicked panel is already tinted by MouseEnter and sits under the cursor.
            _comboBoxChangeFromClick = True

            ' sender.tag is late-bound, so this depends on VB's late binding on Object.
            setTestLocationCB(sender.tag)

            _comboBoxChangeFromClick = False

            Me.Invalidate()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub newPanel_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Not e.Button = MouseButtons.Left Then Exit Sub

    End Sub

    Private Sub newPanel_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)

    End Sub

    Private Sub newPanel_MouseHover(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.Hand
        Dim p As Panel = CType(sender, Panel)
        ' The tooltip shows the name of the item whose id equals the panel's Tag. If no row
        ' matches, no tooltip appears.
        Dim sql_selection_string = "test_loc_item_id='" & p.Tag.ToString & "'"
        If _dsTestSetup.Tables(_testLocItemTableName).Columns.Contains("test_type_id") Then
            sql_selection_string &= " and test_type_id='" & _testTypeID & "'"
        End If
        Dim ar() As DataRow = _dsTestSetup.Tables(_testLocItemTableName).Select(sql_selection_string)

        If ar.Length > 0 Then

            ' The tooltip is offset 15 pixels to the right of the panel's origin, relative to the
            ' panel.
            panelToolTip.Show(ar(0).Item("name").ToString, p, 15, 0)

        End If

    End Sub

    Private Sub newPanel_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.Hand
        Dim p As Panel = CType(sender, Panel)

        p.BackColor = _selectedColor

    End Sub

    ''' <summary>
    ''' Leaving any hotspot clears every panel's tint, including the one highlighted from the combo
    ''' selection.
    ''' </summary>
    Private Sub newPanel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        Me.Cursor = Cursors.Default
        panelToolTip.Hide(CType(sender, Panel))
        For Each c As Control In Me.PicTestLoc.Controls
            If TypeOf c Is Panel Then
                c.BackColor = Color.Transparent
            End If
        Next

    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    Private Sub setTestLocationCB(ByVal test_loc_item_id As Integer)
        Try

            ' Tags hold string ids and are compared to the integer here. The first match wins, and
            ' if nothing matches the current selection is kept.
            For x As Integer = 0 To cboTestLocation.Items.Count - 1
                If cboTestLocation.Items(x).tag = test_loc_item_id Then
                    cboTestLocation.SelectedIndex = x
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Tables(name) returns Nothing when the DataSet has no table of that name, and in that
        ' case the form closes without writing anything.
        If _dsTestSetup.Tables(_tsTestLocTableName) IsNot Nothing Then
            Dim ts_test_loc_rows() As DataRow
            Dim cbi_index As Integer
            Dim new_test_loc_item_id As Integer
            ts_test_loc_rows = _dsTestSetup.Tables(_tsTestLocTableName).Select("test_type_id = '" & _testTypeID & "' and belmemex_as_sect_id = '" & _belmemexAsSec & "'")
            cbi_index = cboTestLocation.SelectedIndex
            ' This relies on the combo having a selection, which loadMenuItems always sets.
            new_test_loc_item_id = cboTestLocation.Items(cbi_index).tag
            If ts_test_loc_rows.Length > 0 Then
                ' Only the first matching row is updated, and the change goes into the caller's
                ' DataSet. If no row matches, nothing is written.
                ts_test_loc_rows(0)("test_loc_item_id") = new_test_loc_item_id
            End If
        End If
        Me.Close()
    End Sub

    Private Sub PicTestLoc_MouseEnter(sender As Object, e As EventArgs) Handles PicTestLoc.MouseEnter
        ' Focusing the scroll panel sends mouse-wheel input to it, so the image scrolls while the
        ' pointer is over the picture.
        Panel2.Focus()
    End Sub

    Private Sub cboTestLocation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTestLocation.SelectedIndexChanged
        If Not _comboBoxChangeFromClick Then
            Dim currPanel As Panel = Nothing
            For Each c As Control In Me.PicTestLoc.Controls
                If TypeOf c Is Panel Then
                    c.BackColor = Color.Transparent
                    ' Integer Tags on the panels are compared with the string Tag of the selected
                    ' item by late binding. The matching panel is tinted and scrolled into view.
                    If c.Tag = Me.cboTestLocation.SelectedItem.tag Then
                        c.BackColor = _selectedColor
                        currPanel = c
                    End If
                End If
            Next
            If currPanel IsNot Nothing Then
                Me.Panel2.ScrollControlIntoView(currPanel)
            End If
        End If
    End Sub

    Private Sub excitedRBSelf_CheckedChanged(sender As Object, e As EventArgs) Handles excitedRBSelf.CheckedChanged
        ' The handler is ignored during formInitialize, which sets Checked itself.
        If _initializing Then Return
        Dim test_locations_rows() As DataRow
        Dim test_loc_id As Integer
        ' Unlike formInitialize, this query has no drive filter, and it uses the excitation type
        ' stored at setup. At least one row must match.
        test_locations_rows = _dsTestSetup.Tables(_testLocTableName).Select("belmemex_as_sect_id = '" & _belmemexAsSec & "' and belmemex_tech_class_id=" & _belmemexTechTypeID & " and excite_type=" & _assetExciteType)
        test_loc_id = test_locations_rows(0)("test_loc_id")
        loadMenuImage(_dsTestSetup.Tables(_testLocTableName), test_loc_id, _assetExciteType)
        ' Passing -1 means no preselection, so the first item in ordering_seq order becomes
        ' selected.
        loadMenuItems(_dsTestSetup.Tables(_testLocItemTableName), test_loc_id, -1, _assetExciteType, CInt(_hasDrive), _belmemexAsSec, _belmemexTechTypeID)
    End Sub
End Class
