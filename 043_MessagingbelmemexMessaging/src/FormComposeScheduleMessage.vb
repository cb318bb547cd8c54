' Composes a schedule message for an asset, lets the user attach files, and saves the message
' through the late-bound pdo object. The caller first supplies context through the write-only
' properties, setUiRef, setpdoRef and setDirectory, and then calls forminitialize. forminitialize
' loads the template, the pending-attachment table, the agents and the tests, and fills in the
' subject and body. Attachments chosen in AttachFile become rows of _tempNotesBlobDataSet and
' names in attachbox. SaveNotesInfo copies the message, the asset link and those rows into
' _msgTemplateDataSet for pdo.CreateAssetMsg, and the save button closes the form only when
' isSaved ends up True.
Imports System.IO
Imports belmemex.util

Public Class FormComposeScheduleMessage


#Region "Class Variables"
    ''' <summary>
    ''' pdo and _ui have no declared type, so every member call on them is resolved at run time.
    ''' They are filled by setpdoRef and setUiRef and must be set before forminitialize or
    ''' SaveNotesInfo runs.
    ''' </summary>
    Dim pdo
    Dim _ui
    ''' <summary>
    ''' Folder whose FullName is combined with an attachment's file name when AddDataToBlob writes a
    ''' file and when DeleteAttachment removes one.
    ''' </summary>
    Dim _blobDirInfo As DirectoryInfo
    Dim _assemblyLocation As String
    Dim _dateCreated As String
    Dim _belmemexAsSectID As String
    Dim _testTypeID As String
    ''' <summary>
    ''' Stays empty unless the caller sets setMsgTypeId. While it is empty, the save button refuses
    ''' to save and SaveNotesInfo is never reached from the toolbar.
    ''' </summary>
    Dim _msgTypeID As String = ""
    ''' <summary>
    ''' Holds the timestamp of the last save that CreateAssetMsg reported as successful.
    ''' </summary>
    Dim _saveDateCreated As String = ""
    Dim _blobFileName As String = ""
    Dim _content As String
    ''' <summary>
    ''' forminitialize clears this, and AddDataToBlob refuses to add a row while it is empty.
    ''' </summary>
    Dim _msgID As String = ""

    Dim _blobisSaved As Boolean = False
    Dim _blobfileisSaved As Boolean = False
    Dim _msgTypeSelected As Boolean
    ''' <summary>
    ''' setMsgTemplate replaces this with the dataset from pdo.getMsgTemplate. SaveNotesInfo then
    ''' appends the message, asset and blob rows to it before sending it.
    ''' </summary>
    Dim _msgTemplateDataSet As New DataSet
    ''' <summary>
    ''' Pending attachments. Its "item" table is loaded in forminitialize, and attachbox shows the
    ''' same names, so rows are matched to list entries by the "name" column.
    ''' </summary>
    Dim _tempNotesBlobDataSet As New DataSet
    ''' <summary>
    ''' Cached agent list: loadCBAgent fetches it only while it is Nothing, so later calls reuse the
    ''' first result.
    ''' </summary>
    Dim _agentsDS As DataSet
    Dim _notesDataSet As New DataSet
    ''' <summary>
    ''' Blob rows used by AddDataToBlob and DeleteAttachment, persisted to Req\msg_blob_data.xsd
    ''' under _assemblyLocation.
    ''' </summary>
    Dim _notesBlobDS As New DataSet
    Dim _msgClassID As String = ""
    Dim _assetUUID As String
    Dim _assetOrgSite As String
    Dim _subject As String = ""
    Dim _body As String = ""
    Dim _agentID As String = ""
    Dim _isSaved As Boolean = False
    Dim _byAgentSite As String = ""
    Dim _byAgentID As String = ""
    Public setMsgInfo As Boolean = False

    ''' <summary>
    ''' Supplied through setTestsDS. If it is Nothing, filltestsLB fails inside its own Try and the
    ''' test list stays empty.
    ''' </summary>
    Private _testsDS As DataSet


#End Region

#Region "Properties"

    Public WriteOnly Property setTestsDS As DataSet
        Set(value As DataSet)
            _testsDS = value
        End Set
    End Property

    Public Property MsgTemplateDataSet() As DataSet
        Get
            Return _msgTemplateDataSet
        End Get
        Set(ByVal value As DataSet)
            _msgTemplateDataSet = value
        End Set
    End Property

    ''' <summary>
    ''' Besides the result of SaveNotesInfo, DeleteAttachment also sets this from whether its XML
    ''' write succeeded.
    ''' </summary>
    Public Property isSaved() As Boolean
        Get
            Return _isSaved
        End Get
        Set(ByVal value As Boolean)
            _isSaved = value
        End Set
    End Property

    Public WriteOnly Property setByAgentID() As String
        Set(ByVal value As String)
            _byAgentID = value
        End Set
    End Property

    Public WriteOnly Property setByAgentSite() As String
        Set(ByVal value As String)
            _byAgentSite = value
        End Set
    End Property

    Public WriteOnly Property setMsgTypeId() As String
        Set(ByVal value As String)
            _msgTypeID = value
        End Set
    End Property

    Public WriteOnly Property setAssetOrgSite() As String
        Set(ByVal value As String)
            _assetOrgSite = value
        End Set
    End Property

    Public WriteOnly Property setAgentID() As String
        Set(ByVal value As String)
            _agentID = value
        End Set
    End Property

    Public WriteOnly Property setSubject() As String
        Set(ByVal value As String)
            _subject = value
        End Set
    End Property

    Public WriteOnly Property setBody() As String
        Set(ByVal value As String)
            _body = value
        End Set
    End Property

    Public WriteOnly Property setAssetUUID() As String
        Set(ByVal value As String)
            _assetUUID = value
        End Set
    End Property

    Public WriteOnly Property setMsgClassID() As String
        Set(ByVal value As String)
            _msgClassID = value
        End Set
    End Property

    ''' <summary>
    ''' Base folder whose Req subfolder holds the XML files. It must be set before forminitialize,
    ''' which reads from it at once.
    ''' </summary>
    Public WriteOnly Property setAssemblyLocation() As String
        Set(ByVal value As String)
            _assemblyLocation = value
        End Set
    End Property
#End Region

#Region "Sub New"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub
#End Region

#Region "SetUIRefsub"
    'setUiRef
    'Follows the (Set.....Part sub and function rules)
    '
    Public Sub setUiRef(ByRef UI)
        ' Only activeSelection is read from this reference: app mode, agent org site and uuid, and
        ' site code, all used in SaveNotesInfo.
        _ui = UI
    End Sub
#End Region

#Region "SetPDORef Sub"

    'setpdoRef
    'Follows the (Set.....Part sub and function rules)
    '
    Public Sub setpdoRef(ByRef pdo)
        Me.pdo = pdo
    End Sub


#End Region

#Region "Set Directory Info"

    Public WriteOnly Property setDirectory As DirectoryInfo
        Set(value As DirectoryInfo)
            _blobDirInfo = value
        End Set
    End Property

#End Region

#Region "Initialize Form"
    ''' <summary>
    ''' setMsgTemplate runs first so that the subject and body Tags hold their template rows before
    ''' the user can type. Any exception jumps to the single Catch and skips every step after it.
    ''' </summary>
    Public Sub forminitialize()


        Dim cbo As New ComboBox
        Dim cbo_belmeMex_As_sections As New ComboBox
        Dim tag_blank As New ComposeTagData
        Dim tag_belmemex_as_sect As New ComposeTagData
        Dim tag_msg_type_id As New ComposeTagData
        Dim dsSections As DataSet
        Dim row As DataRow
        Dim listSections As ArrayList = New ArrayList

        Try
            setMsgTemplate()
            _msgTypeSelected = False
            _belmemexAsSectID = ""
            _testTypeID = ""
            _msgID = ""

            ' Loads the "item" table that AttachFile, AddDataToTEMPBlob, DeleteAttachment and
            ' SaveNotesInfo all index by name.
            _tempNotesBlobDataSet.ReadXml(Path.Combine(_assemblyLocation, "Req", "msg_blob_temp_data.xsd"))

            ' The loop keeps only the first id seen for each section name, tracked in
            ' listSections. For rows (3,"A"), (5,"A"), (7,"B"), section A keeps id 3 and B keeps
            ' id 7.
            dsSections = pdo.getBelmeMexSectionsByAssetList(_assetOrgSite, _assetUUID)
            tag_msg_type_id = New ComposeTagData
            tag_msg_type_id.msg_type_id = "9"
            tag_msg_type_id.msg_type_id_name = "Schedule"
            cbo.Text = Multilang.Translate("Schedule")
            cbo.Tag = tag_msg_type_id
            If dsSections IsNot Nothing Then
                cbo_belmeMex_As_sections = New ComboBox
                cbo_belmeMex_As_sections.Tag = Nothing
                cbo_belmeMex_As_sections.Text = ""
                For Each row In dsSections.Tables("section_by_asset_id").Rows
                    If Not (listSections.Contains(row("belmemex_as_sect_name"))) Then
                        cbo_belmeMex_As_sections = New ComboBox
                        cbo_belmeMex_As_sections.Tag = row("belmemex_as_sect_id")
                        cbo_belmeMex_As_sections.Text = row("belmemex_as_sect_name")
                        listSections.Add(row("belmemex_as_sect_name"))
                    End If
                Next
            End If

            ' Subject and body are prefilled from setSubject and setBody after the lists load;
            ' both are empty strings when the caller set nothing.
            loadCBAgent()
            'fill the tests in the listbox
            filltestsLB()
            txtSubject.Text = _subject
            rtbMessage.Text = _body

        Catch ex As Exception
            ' A failure at any earlier step, including the schema read, ends up here, so agents,
            ' tests and prefilled text may all be missing.
            MessageBox.Show(Multilang.Translate("ERROR! ComboBox failed to load."))
        End Try


    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Saves the schedule note on the asset (CreateAssetMsg) with the attachments listed; attach_file
    ''' first asks for a file to attach (the silent save of composeScheduleMsg). The saved template
    ''' stays in MsgTemplateDataSet and isSaved tells the caller.
    ''' </summary>
    Public Sub SaveNotesInfo(ByVal attach_file As Boolean)
        Try
            ' Attaching first puts the chosen file into _tempNotesBlobDataSet before its rows are
            ' copied below.
            If attach_file Then AttachFile()
            Dim app_mode = _ui.activeSelection.appMode
            ' The timestamp is UTC in sortable yyyy-MM-ddTHH:mm:ss form, followed by nine zero
            ' fraction digits.
            _dateCreated = Date.Now.ToUniversalTime.ToString("s") + ".000000000"
            _content = rtbMessage.Text
            Global.Messaging.clsMsgUtil.InsertMessageRow(_msgTemplateDataSet, app_mode, _ui.activeSelection.agent.agent_org_site, _ui.activeSelection.agent.agent_uuid, _msgClassID, _msgTypeID, rtbMessage.Text, txtSubject.Text, _dateCreated)
            Global.Messaging.clsMsgUtil.InsertAssetMsgRow(_msgTemplateDataSet, app_mode, _assetOrgSite, _assetUUID)
            ' Every pending attachment row is copied into the template dataset in table order.
            For Each rowBlob As DataRow In _tempNotesBlobDataSet.Tables("item").Rows
                Global.Messaging.clsMsgUtil.InsertMsgBlobRow(_msgTemplateDataSet, app_mode, rowBlob)
            Next
            ' The second argument is left out and the active site code is passed third. The
            ' Boolean result becomes isSaved, which the toolbar checks before closing.
            _isSaved = pdo.CreateAssetMsg(_msgTemplateDataSet, , _ui.activeSelection.site.site_code)
            If _isSaved Then
                _saveDateCreated = _dateCreated
            Else
                MessageBox.Show(Multilang.Translate("Creating Asset Message Failed!"))
                ' After a failed create, the pending attachment rows are dropped, so a retry sends
                ' none of them.
                _tempNotesBlobDataSet.Tables("item").Rows.Clear()
            End If
        Catch ex As Exception
            MessageBox.Show(Multilang.Translate("Failed to save message info!"))
            ' The exception path forces False so the toolbar keeps the form open.
            _isSaved = False
        End Try
    End Sub
#End Region

#Region "Fill Test Listbox"
    ''' <summary>
    ''' Rebuilds LBtests from _testsDS. A missing table leaves the list empty, and any error is
    ''' swallowed.
    ''' </summary>
    Private Sub filltestsLB()

        Dim row As DataRow
        Dim listTests As testListBoxItem

        Try
            LBtests.Items.Clear()
            LBtests.DisplayMember = "Text"

            If _testsDS.Tables.Contains("q_belmemex_test_type_by_asset_id") Then


                ' The empty filter selects all rows, and the sort string orders them by
                ' test_type_id ascending.
                For Each row In _testsDS.Tables("q_belmemex_test_type_by_asset_id").Select("", "test_type_id ASC")
                    listTests = New testListBoxItem(row, row("test_name"))
                    LBtests.Items.Add(listTests)
                Next
            End If



        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "Show Msg Template"
    ''' <summary>
    ''' getMsgTemplate fills ds, whose "msg" table rows named title and data_value are stored in the
    ''' Tag of the subject and body boxes. The KeyPress handlers read their "max" column. If either
    ''' row is missing, dr(0) throws, the error is swallowed, and the boxes are not enabled by this
    ''' method.
    ''' </summary>
    Private Sub setMsgTemplate()

        Dim dr() As DataRow
        Dim ds As New DataSet

        Try
            _msgTemplateDataSet = pdo.getMsgTemplate(_msgClassID, messageTypes.AssetSchedule, ds)

            dr = ds.Tables("msg").Select("name='title'")
            txtSubject.Tag = dr(0)
            dr = ds.Tables("msg").Select("name='data_value'")
            rtbMessage.Tag = dr(0)
            txtSubject.Enabled = True
            rtbMessage.Enabled = True
            _msgTypeSelected = True

        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "Set Section ComboBox"
    ''' <summary>
    ''' Records the section id and returns its name. Because the filter is built by concatenation,
    ''' "12" becomes "belmemex_as_sect_id = 12". No match or a bad id makes sections(0) throw, and
    ''' "" is returned.
    ''' </summary>
    Private Function setSection(ByVal section_id As String, ByVal dsAssetSections As DataSet) As String

        Dim sections() As DataRow

        Try
            _belmemexAsSectID = section_id
            sections = dsAssetSections.Tables("section_by_asset_id").Select("belmemex_as_sect_id = " & section_id)
            Return sections(0)("belmemex_as_sect_name")
        Catch ex As Exception
            Return ""
        End Try

    End Function
#End Region

#Region "Set Test ComboBox"

    ''' <summary>
    ''' Looks tests up by _belmemexAsSectID, so setSection must run first for the right section.
    ''' </summary>
    Private Function setTest(ByVal section_id As String, ByVal test_id As String) As String

        ' Returns "" when the fetch fails or no row has the given test_type_id, because tests(0)
        ' then throws.
        Try
            _testTypeID = test_id
            Dim dsAssetTests As DataSet = pdo.getBelmeMexTestTypesBySectionList(_belmemexAsSectID)
            Dim tests() As DataRow

            tests = dsAssetTests.Tables("q_belmemex_test_type_by_asset_section").Select("test_type_id = " & test_id)
            Return tests(0)("test_name")
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region

#Region "Toolbar Click eefects"
    ''' <summary>
    ''' Save checks subject, body and message type in that order and stops at the first failure. The
    ''' cursor is switched to WaitCursor for the action and set back at the end.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If e.Button Is savebutton Then

            Try

                If txtSubject.Text.Trim = "" Then
                    MessageBox.Show(Multilang.Translate("Please enter in a Message Subject."), Multilang.Translate("Add Message"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If rtbMessage.Text.Trim = "" Then
                    MessageBox.Show(Multilang.Translate("Please enter in a Message."), Multilang.Translate("Add Message"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If _msgTypeID = "" Then
                    MessageBox.Show(Multilang.Translate("Please select a ""Message Type"" from the ComboBox."), Multilang.Translate("Add Message"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                Else
                    ' False means no file dialog is shown; attachments must already be pending.
                    SaveNotesInfo(False)
                End If

                ' Failure messages for the save come from SaveNotesInfo itself, so this only
                ' closes on success.
                If isSaved Then
                    Me.Close()
                End If

            Catch
                MessageBox.Show(Multilang.Translate("Save failed!"), Multilang.Translate("Save Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try


        ElseIf e.Button Is attachbutton Then
            Try

                AttachFile()

            Catch
                MessageBox.Show(Multilang.Translate("Add Attachment failed!"), Multilang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try


        ElseIf e.Button Is deletebutton Then

            Try


                ' Delete needs both a non-empty list and a selected entry before DeleteAttachment
                ' runs.
                If attachbox.Items.Count > 0 Then
                    If (attachbox.SelectedItems.Count > 0) Then
                        DeleteAttachment()
                    Else
                        MessageBox.Show(Multilang.Translate("Please select an attachment to delete."), Multilang.Translate("No Attachment Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(Multilang.Translate("There are no attachment's to delete."), Multilang.Translate("Delete Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch
                MessageBox.Show(Multilang.Translate("Delete Attachment failed!"), Multilang.Translate("Delete Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        ElseIf e.Button Is exitbutton Then

        End If

        System.Windows.Forms.Cursor.Current = Cursors.AppStarting

    End Sub
#End Region

#Region "Load Agents ComboBox"
    ''' <summary>
    ''' Index 0 is a blank entry with an empty Tag, and only agents whose rstat_type_code is "1"
    ''' follow it. Each item is a ComboBox used as a Text/Tag holder, shown through DisplayMember
    ''' "Text".
    ''' </summary>
    Private Sub loadCBAgent()

        Dim agentName As String = ""
        Dim count_activeAgents As Integer = 0
        Dim select_index As Integer = 0

        Dim cbo_agent As New ComboBox
        Dim row As DataRow

        Try
            CBAgent.Items.Clear()

            'Build Agent's ComboBox if nothing is already associated with Note
            If _agentsDS Is Nothing Then
                _agentsDS = pdo.getAgentList()
            End If

            cbo_agent.Visible = True
            cbo_agent.Text = ""
            cbo_agent.Tag = ""
            cbo_agent.DisplayMember = "Text"
            CBAgent.Items.Add(cbo_agent)

            ' select_index counts active agents, and the blank entry fills index 0, so the count
            ' equals the item's index. For active agents A, B, C with _agentID equal to B's uuid,
            ' B is item 2 and select_index is 2. With no match, the blank entry is selected.
            For Each row In _agentsDS.Tables("q_belmemex_agent_list").Rows

                If row("rstat_type_code") = "1" Then
                    count_activeAgents = count_activeAgents + 1
                    cbo_agent = New ComboBox
                    cbo_agent.Visible = True
                    cbo_agent.Text = "     " & row("name")
                    cbo_agent.Tag = row("agent_uuid").ToString
                    cbo_agent.DisplayMember = "Text"
                    CBAgent.Items.Add(cbo_agent)

                    ' If several active agents share the uuid, the last one wins.
                    If cbo_agent.Tag = _agentID Then
                        select_index = count_activeAgents
                    End If

                End If


            Next

            'Build Agent's ComboBox when Note is associated to an Agent
            If CBAgent.Items.Count > 0 Then
                CBAgent.SelectedIndex = select_index
            End If

            CBAgent.DisplayMember = "Text"

        Catch ex As Exception
            MessageBox.Show(Multilang.Translate("ERROR! Agent list failed to load."))

        End Try
    End Sub
#End Region

#Region "Attach File"
    ''' <summary>
    ''' Returns True on a completed attach, and also when the dialog closes with a result other than
    ''' OK or Cancel. Every refusal or error shows its own message and returns False.
    ''' </summary>
    Private Function AttachFile() As Boolean

        Dim Blob As String = ""
        Dim myFile As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Dim selectedFile As String = Nothing
        Dim idxFile As Integer = 0
        Dim filePath As String = Nothing
        Dim file() As String
        Dim nameFile As String

        Try

            myFile.RestoreDirectory = True
            myFile.Title = Multilang.Translate("File Attachment")

            Dim dialogChoice As DialogResult = myFile.ShowDialog()
            If dialogChoice = DialogResult.OK Then
                selectedFile = myFile.FileName
                Dim foundDupName() As DataRow
                ' Under late binding the second separator becomes its first character, so the path
                ' is split on '/' and the directory separator. The last piece is the file name,
                ' for example C:\docs\plan.pdf gives plan.pdf.
                file = selectedFile.Split("/"c, Path.DirectorySeparatorChar & Path.DirectorySeparatorChar)
                ' File names of 50 characters or more are refused before the file is read.
                If file(file.Length - 1).Length >= 50 Then
                    MessageBox.Show(Multilang.Translate("Filename length can be no longer than 45 characters, please rename the file and try again"),
                                    Multilang.Translate("Filename Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                ' AddDataToTEMPBlob decodes this string as Base64. A Nothing result is reported as
                ' the file already being attached.
                Blob = attach(selectedFile)

                If Blob Is Nothing Then
                    MessageBox.Show(Multilang.Translate("ERROR! Can only add the file once as an attachment."),
                                    Multilang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                'Check for duplicate file names
                idxFile = (file.Length - 1)
                nameFile = file(idxFile)
                ' Single quotes are doubled for the Select filter, so o'neil.txt becomes name =
                ' 'o''neil.txt'.
                foundDupName = _tempNotesBlobDataSet.Tables("item").Select("name = '" & Replace(nameFile, "'", "''") & "'")
                If foundDupName.Length > 0 Then
                    MessageBox.Show(Multilang.Translate("Cannot attach file with duplicate name. Please try again."), Multilang.Translate("File Attachment"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                ' attachbox gets the name only if the row really landed in the table, so a failed
                ' add leaves the list unchanged.
                AddDataToTEMPBlob(Blob, selectedFile)
                'Update Attachment Listbox
                If _tempNotesBlobDataSet.Tables("item").Select("name = '" & Replace(nameFile, "'", "''") & "'").Length > 0 Then attachbox.Items.Add(nameFile)
            ElseIf dialogChoice = DialogResult.Cancel Then
                Return False
            End If

        Catch
            If Blob Is Nothing Then
                MessageBox.Show(Multilang.Translate("ERROR! Can only add the file once as an attachment."),
                                 Multilang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(Multilang.Translate("Add Attachment failed!"), Multilang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return False
        End Try

        Return True

    End Function

#End Region

#Region "Convert a File into Bytes"
    ''' <summary>
    ''' Reads the whole file in a single Read call. A zero-length file gives an empty array, and
    ''' Finally closes the stream even when reading throws.
    ''' </summary>
    Public Shared Function binaryFromFile(ByVal filename As String) As Byte()
        Dim fileStream As System.IO.FileStream
        fileStream = New System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Try
            Dim byteArray(fileStream.Length - 1) As Byte
            fileStream.Read(byteArray, 0, fileStream.Length)
            Return byteArray
        Finally
            fileStream.Close()
        End Try
    End Function
#End Region

#Region "Add Blog Data"

    ''' <summary>
    ''' Builds a row in _notesBlobDS with a random id, writes that dataset to XML, then decodes the
    ''' Base64 text and writes it under _blobDirInfo. Each stage exits on failure, so a later stage
    ''' never runs after an earlier one failed.
    ''' </summary>
    Private Sub AddDataToBlob(ByVal Blog As String, ByVal FilePath As String)

        Dim maxLenFile As Integer = 0
        Dim i As Integer = 0
        Dim file() As String
        Dim fileName As String = ""
        Dim fileExt As String = ""
        _dateCreated = Date.Now.ToUniversalTime.ToString("s")
        Randomize()
        Dim rndNumber As Integer

        ' Rnd lies in [0,1), so the id ranges from 0 to 999,999,999.
        rndNumber = Int((1000000000 - 0) * Rnd()) + 0

        file = FilePath.Split("/"c, Path.DirectorySeparatorChar & Path.DirectorySeparatorChar)
        maxLenFile = file.Length - 1
        fileName = file(maxLenFile)

        Try
            ' The extension is the text after the last dot: archive.tar.gz gives gz, and README
            ' gives "".
            file = fileName.Split(".")
            maxLenFile = file.Length - 1

            If maxLenFile > 0 Then
                fileExt = file(maxLenFile)
            Else
                fileExt = ""
            End If
        Catch
            fileExt = ""
        End Try

        Try


            If _msgID = "" Then
                MessageBox.Show(Multilang.Translate("Need to save a Note before an attachment can be added!"), Multilang.Translate("Information"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim crow As DataRow = _notesBlobDS.Tables("item").NewRow
            crow("msg_id") = _msgID
            crow("msg_blob_data_id") = rndNumber
            crow("data_value") = Blog
            crow("name") = fileName
            crow("extension") = fileExt
            crow("gmt_created") = _dateCreated
            crow("assoc_image_data") = "nothing for now?"
            crow("image_data") = "nothing for now!"
            _notesBlobDS.Tables("item").Rows.Add(crow)
            ' AcceptChanges marks the new row unchanged before the dataset is written out.
            _notesBlobDS.AcceptChanges()

        Catch
            MessageBox.Show(Multilang.Translate("Error with saving Message Blob Data."))
            System.Windows.Forms.Cursor.Current = Cursors.AppStarting
            Exit Sub
        End Try


        Try
            _notesBlobDS.WriteXml(System.IO.Path.Combine(_assemblyLocation, "Req", "msg_blob_data.xsd"))
            _blobisSaved = True
        Catch
            MessageBox.Show(Multilang.TranslateFormat("Error with loading: {0}", System.IO.Path.Combine(_assemblyLocation, "Req", "msg_blob_data.xsd")))
            _blobisSaved = False
            System.Windows.Forms.Cursor.Current = Cursors.AppStarting
            Exit Sub
        End Try

        'write file to the attachments directory
        Dim blobPath As String = System.IO.Path.Combine(_blobDirInfo.FullName, fileName)
        ' File.Create overwrites any file of the same name already in the folder.
        Dim fileData As Byte() = Convert.FromBase64String(Blog)

        Try

            ' Create file and BinaryWriter object
            Dim outFile As FileStream = System.IO.File.Create(blobPath)
            Dim writer As New BinaryWriter(outFile)
            writer.Write(fileData)
            ' Close the BinaryWriter
            writer.Close()

            _blobfileisSaved = True
            _blobFileName = fileName

        Catch
            _blobfileisSaved = False
            MessageBox.Show(Multilang.Translate("Adding Blog data to file failed!"))
            System.Windows.Forms.Cursor.Current = Cursors.AppStarting
        End Try

    End Sub
#End Region

#Region "Delete Attachment Key Press Sub"
    ''' <summary>
    ''' Bound to KeyUp. Only the Delete key triggers removal, with no check that an entry is
    ''' selected.
    ''' </summary>
    Private Sub attachBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles attachbox.KeyUp
        If e.KeyCode = Keys.Delete Then

            DeleteAttachment()

        End If

    End Sub
#End Region

#Region "Delete Attachment Sub"
    ''' <summary>
    ''' Removes the matching pending row, its list entry and the same-named file under _blobDirInfo.
    ''' It then rewrites _notesBlobDS and sets isSaved from whether that write worked.
    ''' </summary>
    Private Sub DeleteAttachment()
        Dim idxSelect As Integer
        Dim pathFileToDelete As String = ""
        Dim namFile As String
        Dim row As DataRow


        Try

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            idxSelect = attachbox.SelectedIndex

            Dim drBlobRow() As DataRow = _tempNotesBlobDataSet.Tables("item").Select("name='" & Replace(CStr(attachbox.SelectedItem), "'", "''") & "'")

            If drBlobRow.Length > 0 Then
                namFile = drBlobRow(0).Item("name")
                pathFileToDelete = Path.Combine(_blobDirInfo.FullName, namFile)
                ' The pending rows were never accepted, so Delete removes an added row outright,
                ' and SaveNotesInfo will not send it.
                drBlobRow(0).Delete()
                attachbox.Items.RemoveAt(idxSelect)
                ' File.Delete raises no error when the file does not exist.
                File.Delete(pathFileToDelete)
            End If

            _notesBlobDS.AcceptChanges()
            Try

                _notesBlobDS.WriteXml(Path.Combine(_assemblyLocation, "Req", "msg_blob_data.xsd"))
                isSaved = True
                _blobisSaved = True
            Catch
                MessageBox.Show(Multilang.TranslateFormat("Error with loading: {0}", Path.Combine(_assemblyLocation, "Req", "msg_blob_data.xsd")))
                _blobisSaved = False
                isSaved = False
            End Try

        Catch
            MessageBox.Show(Multilang.Translate("Delete attachment failed."), Multilang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        System.Windows.Forms.Cursor.Current = Cursors.AppStarting


    End Sub

#End Region

#Region "Add Blog Data"
    ''' <summary>
    ''' Places the form at 200,200 before the base OnLoad raises the Load event.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Me.Left = 200
        Me.Top = 200
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' UnicodeEncoding produces UTF-16 little-endian with two bytes per character and no byte-order
    ''' mark: "AB" gives 41 00 42 00.
    ''' </summary>
    Public Shared Function ConvertStringToByteArray(ByVal stringToConvert As String) As Byte()
        Return (New System.Text.UnicodeEncoding).GetBytes(stringToConvert)

    End Function
#End Region

#Region "Add Temporary Blog Data"

    ''' <summary>
    ''' Stores the decoded bytes in image_data together with name, extension and UTC creation time.
    ''' </summary>
    Private Sub AddDataToTEMPBlob(ByVal Blob As String, ByVal FilePath As String)

        Dim itemDataSet As DataSet
        Dim assocDataDataSet As DataSet
        Dim maxLenFile As Integer = 0
        Dim i As Integer = 0
        Dim file() As String
        Dim fileName As String = ""
        Dim fileExt As String = ""
        Dim oRead As BinaryReader

        ' Decoding happens outside any Try, so text that is not Base64 throws to AttachFile, whose
        ' Catch reports the failure.
        Dim result As Byte() = Convert.FromBase64String(Blob)
        Dim temp_row As DataRow

        _dateCreated = Date.Now.ToUniversalTime.ToString("s")

        file = FilePath.Split("/"c, Path.DirectorySeparatorChar & Path.DirectorySeparatorChar)
        maxLenFile = file.Length - 1
        fileName = file(maxLenFile)

        Try
            file = fileName.Split(".")
            maxLenFile = file.Length - 1

            If maxLenFile > 0 Then
                fileExt = file(maxLenFile)
            Else
                fileExt = ""
            End If
        Catch
            MessageBox.Show(Multilang.Translate("Error with saving the file extension."), Multilang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Cursor.Current = Cursors.AppStarting
            Exit Sub
        End Try

        Try

            temp_row = _tempNotesBlobDataSet.Tables("item").NewRow
            temp_row("name") = fileName
            temp_row("extension") = fileExt
            temp_row("gmt_created") = _dateCreated
            temp_row("image_data") = result
            _tempNotesBlobDataSet.Tables("item").Rows.Add(temp_row)

        Catch
            MessageBox.Show(Multilang.Translate("Error with saving Message Blob Data."))
            System.Windows.Forms.Cursor.Current = Cursors.AppStarting
            Exit Sub
        End Try


    End Sub
#End Region

#Region "onKeyPress events for textboxes"

    ''' <summary>
    ''' Once the text length reaches the "max" value of the Tag row, every key except Backspace is
    ''' swallowed: with max 255 and 255 characters typed, 'a' is blocked but Backspace still works.
    ''' If Tag holds no row, the exception is swallowed and the key goes through.
    ''' </summary>
    Private Sub txtSubject_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSubject.KeyPress

        Try

            Dim dr_sender = DirectCast(sender.tag, DataRow)

            Dim maxLength As Integer = dr_sender("max")

            '## Beggin - Disallow the operator from entering more characters than allowed  ( typically MAX_VARCHAR(255) )
            '## Allow the Backspace Key - But disallow any other key being entered once the max is reached
            If sender.Text.Length >= maxLength And Not (e.KeyChar = Chr(Keys.Back)) Then
                e.Handled = True
            End If
            ' End
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Applies the same limit to the body, using the data_value template row stored in its Tag by
    ''' setMsgTemplate.
    ''' </summary>
    Private Sub rtbMessage_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rtbMessage.KeyPress

        Try

            Dim drSender = DirectCast(sender.tag, DataRow)

            Dim maxLength As Integer = drSender("max")

            '## Beggin - Disallow the operator from entering more characters than allowed  ( typically MAX_VARCHAR(255) )
            '## Allow the Backspace Key - But disallow any other key being entered once the max is reached
            If sender.Text.Length >= maxLength And Not (e.KeyChar = Chr(Keys.Back)) Then
                e.Handled = True
            End If
            ' End
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
