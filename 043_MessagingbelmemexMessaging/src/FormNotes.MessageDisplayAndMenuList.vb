' Drives the message form's list views and its attachment combo box. BuildMenuListView reads menu
' button rows from an XML file, loads their icons and adds each permitted row to MenuListView with
' MsgTagData in its Tag. ChangeListMenuListViewSelection reads that tag back, highlights the
' matching entry, refills the subject list, resets the attachment controls and branches on the
' class and type ids. Selecting a subject loads its content and fills ComboBox1 through
' buildMessageBlobDataComboBox, and createBlobDataDirectory writes base64-decoded attachments into
' a Temp folder. Several methods set the wait cursor on entry and AppStarting on exit, and report
' exceptions through Debug.DisplayError instead of rethrowing them.
Partial Public Class FormNotes
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Turns a stored value id into display text. A null or DBNull value id gives "". A null,
    ''' DBNull or zero list_style returns the id itself. Any other style looks up the matching
    ''' msg_value in the msg_value_list table. For example, list_style 0 with value id 7 returns
    ''' "7", while list_style 1 returns the msg_value of the first row matching both the type id and
    ''' 7.
    ''' </summary>
    Private Function GetDynamicDisplay(ByVal note_dataset As DataSet, _
                                      ByVal belmemex_msg_nc_type_id As Object, _
                                      ByVal msg_value_id As Object, _
                                      ByVal list_style As Object) As String
        Try
            If msg_value_id Is DBNull.Value Then
                Return ""
            End If
            If msg_value_id Is Nothing Then
                Return ""
            End If

            If list_style Is DBNull.Value Then
                Return msg_value_id
            End If
            If list_style Is Nothing Then
                Return msg_value_id
            End If

            ' The comparison is late-bound on an Object, so a numeric style such as 0 or "0" both
            ' take the pass-through branch.
            If list_style = 0 Then
                Return msg_value_id
            Else
                Dim results() As DataRow
                ' The filter string is built by concatenating both ids into the expression, so the
                ' ids must be values that DataTable.Select can parse as literals.
                results = note_dataset.Tables("msg_value_list").Select("belmemex_msg_nc_type_id = " _
                                                                   & belmemex_msg_nc_type_id & "and msg_value_id = " _
                                                                   & msg_value_id)
                ' When no row matches, results(0) throws, and the Catch below turns that into "".
                ' A missing table or a bad filter also returns "".
                Dim [TYPE] As String = results(0).Item("msg_value")
                Return [TYPE]
            End If

        Catch
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' Handles a change in subject selection. With no selection, it disables the first two
    ''' drop-down entries of the second top-level menu. With exactly one selection, it enables them
    ''' and loads that subject. With more than one selection, no case matches and nothing changes
    ''' apart from the cursor.
    ''' </summary>
    Private Sub SubjectListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubjectListView.SelectedIndexChanged
        Try
            Cursor.Current = Cursors.WaitCursor
            Select Case SubjectListView.SelectedItems.Count
                Case 0
                    Dim menu As ToolStripMenuItem = messageMenuStrip.Items.Item(1)
                    menu.DropDownItems.Item(0).Enabled = False
                    menu.DropDownItems.Item(1).Enabled = False
                    ' Exit Sub skips the cursor reset at the end of the method, so the cursor is
                    ' restored here first.
                    Cursor.Current = Cursors.AppStarting
                    Exit Sub

                Case 1
                    Dim menu As ToolStripMenuItem = messageMenuStrip.Items.Item(1)
                    menu.DropDownItems.Item(0).Enabled = True
                    menu.DropDownItems.Item(1).Enabled = True
                    ' The Tag must hold MsgTagData. A class id of "2" routes to the event-notes
                    ' loader, and every other class goes through the note dataset and attachment
                    ' combo box path.
                    Dim m_TagData As MsgTagData = SubjectListView.SelectedItems(0).Tag
                    If m_TagData.msg_class_id = "2" Then
                        FillEventNotesContent(m_TagData.msg_UUID)
                    Else
                        Dim notes_ds As New DataSet
                        notes_ds = FillNotesContent("", "")

                        buildMessageBlobDataComboBox(notes_ds)

                        'Sets the ActiveSelection to the Asset or Site selected in the NotesList
                        Global.belmemex.util.General.setAssetActiveSelection(UI, PdO,
                                                    SubjectListView.SelectedItems(0).Tag.asset_org_site,
                                                    SubjectListView.SelectedItems(0).Tag.asset_UUID)

                        'Update Other Items
                        MessagingInterface.GetInstance.AssetUpdateOthers()
                    End If

            End Select
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

        ' Runs after both a normal finish and a caught exception, because it sits outside the Try.
        Cursor.Current = Cursors.AppStarting
    End Sub

    Private Sub buildMessageBlobDataComboBox(Optional ByVal notes_dataset As DataSet = Nothing, Optional ByVal msg_UUID As String = "")

        Dim message_ds As New DataSet
        If notes_dataset Is Nothing Then

            Dim l_msg_UUID As String
            If msg_UUID = "" Then
                l_msg_UUID = SubjectListView.SelectedItems(0).Tag.msg_UUID.ToString
            Else
                l_msg_UUID = msg_UUID
            End If

            Try
                ' If the fetch fails, the combo box keeps its previous contents and the user sees
                ' no message.
                message_ds = PdO.getMsg(l_msg_UUID)
            Catch ex As Exception
                Cursor.Current = Cursors.AppStarting
                Exit Sub
            End Try
        Else
            message_ds = notes_dataset
        End If

        Dim notesds As New DataSet
        Dim notesdr As DataRow

        Dim blobds As New DataSet

        Try


            ' A missing q_belmemex_msg_blob_data_list table throws here and is reported by the
            ' Catch below. An empty table hides the combo box and its label.
            If message_ds.Tables("q_belmemex_msg_blob_data_list").Rows.Count > 0 Then
                ComboBox1.Items.Clear()
                ' Setting DisplayMember to "Text" makes each ComboBox object added below show its
                ' Text. Its Tag carries the attachment name and the msg_blob_data_id for later
                ' use.
                ComboBox1.DisplayMember = "Text"
                ComboBox1.Text = Global.belmemex.util.MultiLang.Translate("Attachment File Name:")
                ComboBox1.Visible = True
                Label2.Visible = True
                For Each r As DataRow In message_ds.Tables("q_belmemex_msg_blob_data_list").Rows
                    Dim m_combo_box_item As New ComboBox
                    Dim m_TagData As New MsgTagData
                    m_TagData.attachment_name = r.Item("name")
                    m_TagData.msg_blob_data_id = r.Item("msg_blob_data_id")
                    m_combo_box_item.Text = r.Item("name")
                    m_combo_box_item.Tag = m_TagData
                    ComboBox1.Items.Add(m_combo_box_item)
                Next
            Else
                ComboBox1.Visible = False
                Label2.Visible = False
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Adding Blog data to Directory failed!"))
        End Try
        Cursor.Current = Cursors.AppStarting
    End Sub

    ''' <summary>
    ''' Serves as the abort delegate that GetThumbnailImage requires. Returning False lets the
    ''' thumbnail finish.
    ''' </summary>
    Public Function ThumbnailAbortCallback() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Builds the Message Menu ListView used for Autofilling the AddSubjectListView
    ''' </summary>
    Private Sub BuildMenuListView()
        Cursor.Current = Cursors.WaitCursor


        Dim m_ListItem As ListViewItem

        Dim dbRow As DataRow
        Dim dbRows() As DataRow


        ' The menu definition file is read from Req under the assembly location. If it fails to
        ' load or translate, a message is shown and MenuListView is left unfilled.
        Dim MsgMenuListButtonsXMLString = System.IO.Path.Combine(AssemblyLocation, "Req", "MsgMenuListButtons.xml")
        Try
            Me._notesMenuListButtonsDS = New DataSet
            Me._notesMenuListButtonsDS.ReadXml(MsgMenuListButtonsXMLString)
            _notesMenuListButtonsDS = Global.belmemex.util.MultiLang.TranslateDataset(_notesMenuListButtonsDS)

        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("Error with loading: {0}", MsgMenuListButtonsXMLString), _
          Global.belmemex.util.MultiLang.Translate("XML Error"))
            Cursor.Current = Cursors.AppStarting
            Exit Sub
        End Try

        'Create ImageList2 used for ListView images
        ImageList2 = New ImageList
        ImageList2.ImageSize = New Size(32, 32)

        Dim dsImageNoComp As New DataSet

        Dim PathNoComponent As String = UI.getcomponentAssemblyLocation("ui")

        ' An empty filter with sort "order" returns every item row in ascending order. The same
        ' sorted array drives both the icon loop and the item loop below.
        dbRows = _notesMenuListButtonsDS.Tables("item").Select("", "order")
        For Each dbRow In dbRows
            Try
                Dim ComponentAssemblyLoc As String = UI.getcomponentAssemblyLocation(dbRow("image_component"))
                Dim filePath As String = System.IO.Path.Combine(ComponentAssemblyLoc, "Icons", dbRow("image"))


                ' Falls back to the Icons folder of the "ui" component when the row's own
                ' component has no such file.
                If Not System.IO.File.Exists(filePath) Then
                    filePath = System.IO.Path.Combine(PathNoComponent, "Icons", dbRow("image"))
                End If

                ' The extension check is case-sensitive. Matching .ico files are rendered at the
                ' list's 32x32 size and appended, and every other file is thumbnailed to 32x32 and
                ' inserted at the index given by the row's order value.
                If (System.IO.Path.GetExtension(filePath).Equals(".ico")) Then

                    Dim newico As New System.Drawing.Icon(filePath, ImageList2.ImageSize)
                    ImageList2.Images.Add(newico.ToBitmap())

                Else

                    Dim myImage As Image = System.Drawing.Image.FromFile(filePath)
                    Dim myCallback As New System.Drawing.Image.GetThumbnailImageAbort(AddressOf ThumbnailAbortCallback)
                    Dim myImageThumb As Image = myImage.GetThumbnailImage(32, 32, myCallback, IntPtr.Zero)
                    ' Disposing the source image releases the file that Image.FromFile keeps open.
                    ' The thumbnail is an independent image.
                    myImage.Dispose()
                    ImageList2.Images.Add(CInt(dbRow("order")), myImageThumb)

                End If

            Catch ex As Exception
                ' A failing icon is only logged, so the loop continues with the remaining rows.
                Debug.DisplayError(ex, "")
            End Try

        Next


        ' Tile view is used only when visual styles are available. Otherwise large icons are used
        ' and the left panel is narrowed to 80.
        If UI.IsVisualStylesReady Then
            MenuListView.View = View.Tile
        Else
            MenuListView.View = View.LargeIcon
            PanelLeft.Width = 80
        End If
        MenuListView.LargeImageList = ImageList2



        Dim blnAllow As Boolean = True

        For Each dbRow In dbRows
            blnAllow = True

            Try

                'if the item is not set to all components and ui is set
                If dbRow("component").ToString.ToLower <> "-1" Then
                    'just checking to make sure the ui is installed
                    Dim tst = UI.getComponentRef(dbRow("component").ToString)
                    If Not tst Is Nothing Then

                        If UI.checkComponentAccess(CInt(dbRow("component_id"))) = False Then
                            blnAllow = False
                        End If
                    Else
                        blnAllow = False
                    End If
                End If


                If blnAllow Then
                    m_ListItem = New ListViewItem(Global.belmemex.util.MultiLang.Translate(dbRow("display_name")))
                    m_ListItem.ToolTipText = Global.belmemex.util.MultiLang.Translate(dbRow("display_name"))

                    ' The image index is the row's order value, so each item's picture is taken
                    ' from ImageList2 at that position. Only the Text of the item built above is
                    ' reused, which is why the tooltip is set again below.
                    m_ListItem = MenuListView.Items.Add(m_ListItem.Text, CInt(dbRow("order").ToString))
                    Dim m_TagData As New MsgTagData
                    ' These tag fields are what ChangeListMenuListViewSelection reads back when
                    ' the item is clicked.
                    m_TagData.msg_class_id = dbRow("msg_class_id")
                    m_TagData.msg_type_id = dbRow("msg_type_id")
                    m_TagData.menu_name = Global.belmemex.util.MultiLang.Translate(dbRow("display_name"))
                    m_ListItem.ToolTipText = Global.belmemex.util.MultiLang.Translate(dbRow("display_name"))
                    m_ListItem.Tag = m_TagData
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                Cursor.Current = Cursors.AppStarting
            End Try

        Next


        Cursor.Current = Cursors.AppStarting
    End Sub

    ''' <summary>
    ''' Performs the same highlight, subject refill and control reset as the public overload, but
    ''' takes the ids directly. It does no class or type branching and does not record the last
    ''' selection.
    ''' </summary>
    Private Sub ChangeListMenuListViewSelection(ByVal msg_class_id As String, ByVal msg_type_id As String, ByVal menu_name As String)
        Cursor.Current = Cursors.WaitCursor
        Try

            lblAgent.Text = ""

            'Will highlight the menu item in the ListView used for Autofill
            highlightMenuListView(msg_type_id)
            AddSubjectListItems(msg_class_id, msg_type_id, menu_name)
            rtbMessage.Text = ""

            'Resets the Repeat Combobox
            ComboBox1.Items.Clear()
            ComboBox1.Text = ""
            ComboBox1.Visible = False
            Label2.Visible = False

            'Sets notes display Elements to invisible
            lblNCData1.Visible = False
            lblNC1.Visible = False
            lblNCData2.Visible = False
            lblNC2.Visible = False

        Catch OhNo As Exception
            Debug.DisplayError(OhNo, "")
        End Try
        Cursor.Current = Cursors.AppStarting
    End Sub

    ''' <summary>
    ''' Determines By Selection in the MenuListView what Itineraries to load and changes the Subject texts in the NewMessageData Box
    ''' </summary>
    Public Sub ChangeListMenuListViewSelection()
        Cursor.Current = Cursors.WaitCursor

        Try
            ' With nothing selected in MenuListView, the method does nothing except toggle the
            ' cursor.
            If MenuListView.SelectedItems.Count > 0 Then
                Dim msg_class_id As String = MenuListView.SelectedItems(0).Tag.msg_class_id
                Dim msg_type_id As String = MenuListView.SelectedItems(0).Tag.msg_type_id
                Dim menu_name As String = MenuListView.SelectedItems(0).Tag.menu_name


                lblAgent.Text = ""

                'Will highlight the menu item in the ListView used for Autofill
                highlightMenuListView(msg_type_id)
                AddSubjectListItems(msg_class_id, msg_type_id, menu_name)
                rtbMessage.Text = ""

                'Resets the Repeat Combobox
                ComboBox1.Items.Clear()
                ComboBox1.Text = ""
                ComboBox1.Visible = False
                Label2.Visible = False

                'Sets notes display Elements to invisible
                lblNCData1.Visible = False
                lblNC1.Visible = False
                lblNCData2.Visible = False
                lblNC2.Visible = False


                'loads the itinerary pertaining to icons by asset, site and segment
                Dim siteForLookup As String = ""

                ' The site code is taken from the active selection only while
                ' _showActiveAssetMsgTSM is unchecked. Any other node type, or a checked item,
                ' leaves it as "".
                If _showActiveAssetMsgTSM.Checked = False Then

                    Select Case UI.activeselection.nodetype.ToString
                        Case "asset"
                            siteForLookup = UI.activeselection.asset.asset_segmentsite

                        Case "segment"
                            siteForLookup = UI.activeselection.segment.segment_site

                        Case "site"
                            siteForLookup = UI.activeselection.site.site_code

                    End Select

                End If

                ' The string type id is compared late-bound to integers, so "9" equals 9. A
                ' non-numeric id other than those handled earlier would fail that conversion and
                ' land in the Catch. Class "1" with types 9 to 11 shows schedules, "-1"/"-1" shows
                ' work orders, type 6 warns unless an asset is selected, type 12 does nothing, and
                ' any other type clears schedules.
                If msg_class_id = "1" And (msg_type_id = 9 Or msg_type_id = 10 Or msg_type_id = 11) Then

                    showSchedules()
                    highlightMenuListView(msg_type_id)

                ElseIf msg_class_id = "-1" And msg_type_id = "-1" Then
                    highlightMenuListView(msg_type_id)
                    showWorkOrders()

                ElseIf msg_type_id = 6 Then 'repair request
                    If Not UI.activeselection.NodeType = "asset" Then
                        InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Select an Asset"), Global.belmemex.util.MultiLang.Translate("Message Center"))
                    End If
                ElseIf msg_type_id = 12 Then

                Else
                    clearSchedules()
                End If

                ' These remember the site and type of this selection for use elsewhere in the
                ' form.
                _previousSiteCode = siteForLookup
                _menuListViewLastSelected = msg_type_id

            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

        Cursor.Current = Cursors.AppStarting
    End Sub

    ''' <summary>
    ''' Highlights the menu item associated with the current message type
    ''' </summary>
    ''' <param name="msg_type_id">msg_type_id to highlight</param>
    Public Sub highlightMenuListView(ByVal msg_type_id As String)
        ' Paints every MenuListView item whose tag type id equals the argument in dark blue on
        ' white, and resets all other items to black on white. Several matching items are all
        ' highlighted, and with no match every item is reset. Each Tag must hold MsgTagData.
        Cursor.Current = Cursors.WaitCursor
        Dim i As Int32
        Dim m_TagData As New MsgTagData
        Dim menu_item As String
        Try

            MenuListView.SuspendLayout()
            For i = 0 To MenuListView.Items.Count - 1 Step 1

                m_TagData = MenuListView.Items.Item(i).Tag
                menu_item = m_TagData.msg_type_id

                'If a match is found the appropriate action is taken
                If menu_item = msg_type_id Then
                    MenuListView.Items(i).BackColor = Color.DarkBlue
                    MenuListView.Items(i).ForeColor = Color.White
                Else
                    MenuListView.Items(i).BackColor = Color.White
                    MenuListView.Items(i).ForeColor = Color.Black
                End If
            Next
            ' Forces an immediate repaint so the colour change shows without waiting for the next
            ' paint message.
            MenuListView.Update()

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("HighlightListViewSite Failed!"))

        End Try
        Cursor.Current = Cursors.AppStarting
    End Sub

    ''' <summary>
    ''' Reads a whole file into a byte array sized from the stream length. An empty file gives a
    ''' zero-length array, and the Using block closes the stream on every path.
    ''' </summary>
    Public Shared Function binaryFromFile(ByVal file_name As String) As Byte()

        ' Open the file to read from.
        Using FileStream As New System.IO.FileStream( _
            file_name, System.IO.FileMode.Open, System.IO.FileAccess.Read)

            ' Read the source file into a byte array.
            Dim bytes(FileStream.Length - 1) As Byte
            FileStream.Read(bytes, 0, FileStream.Length)

            Return bytes
        End Using
    End Function

    ''' <summary>
    ''' Clears the Temp folder under the assembly location and keeps its DirectoryInfo. It then
    ''' reads the item rows of the msg_blob_temp_data file into _msgBlobTempDataXSDDS and writes
    ''' each row's base64 image_data as a file named by its name column.
    ''' </summary>
    Private Sub createBlobDataDirectory()
        Cursor.Current = Cursors.WaitCursor

        Dim subjectFilePath As String
        Dim DecodedByteArray() As Byte

        Try
            'create a temp directory to store attachments
            'create the temp directory
            _blobDirPath = System.IO.Path.Combine(AssemblyLocation, "Temp")

            ' If clearing or opening the folder fails, the method shows an error and exits before
            ' any data is read.
            Global.belmemex.util.FilesControl.ClearFolder(_blobDirPath, False)
            Dim BlobDir As New System.IO.DirectoryInfo(_blobDirPath)
            _blobDirectoryInfo = BlobDir
        Catch
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Failed to create temp directory!"), Global.belmemex.util.MultiLang.Translate("Error"), _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cursor.Current = Cursors.AppStarting
            Exit Sub
        End Try

        subjectFilePath = System.IO.Path.Combine(AssemblyLocation, "Req", "msg_blob_temp_data.xsd")

        Try
            _msgBlobTempDataXSDDS.ReadXml(subjectFilePath)
        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("Error with loading: {0}", subjectFilePath))
            Cursor.Current = Cursors.AppStarting
            Exit Sub
        End Try

        For Each r As DataRow In _msgBlobTempDataXSDDS.Tables("item").Rows
            ' Each file lands directly in the Temp folder, and a repeated name overwrites the
            ' earlier file.
            Dim subjectAttachmentFilePath As String = CStr(_blobDirectoryInfo.FullName & System.IO.Path.DirectorySeparatorChar & r("name"))


            ' Decoding happens outside the inner Try, so malformed base64 is not caught here and
            ' propagates to the caller.
            DecodedByteArray = Convert.FromBase64String(r("image_data"))

            Try
                ' The folder is cleared a second time just before the first row is written, so
                ' only files from this run remain.
                If r Is _msgBlobTempDataXSDDS.Tables("item").Rows(0) Then Global.belmemex.util.FilesControl.ClearFolder(_blobDirectoryInfo.FullName, False)
                Dim fs As System.IO.FileStream = System.IO.File.Create(subjectAttachmentFilePath)
                Dim bw As New System.IO.BinaryWriter(fs)
                bw.Write(DecodedByteArray)
                ' Closing the writer also closes the underlying FileStream. A failed write shows a
                ' message and stops the loop, and later rows are not written.
                bw.Close()
            Catch ex As Exception
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Adding Blob data to file failed!"))
                Cursor.Current = Cursors.AppStarting
                Exit Sub

            End Try

        Next

        Cursor.Current = Cursors.AppStarting
    End Sub

End Class
