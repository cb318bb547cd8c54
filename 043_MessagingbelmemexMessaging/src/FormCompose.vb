' Composes one message for an asset (a subject, a body, an optional section and test type, and
' file attachments) and saves it through the PdO data layer. The caller sets the UI and PdO
' references, the asset fields and the message class, then calls forminitialize. That call loads
' the attachment table and the asset's sections, and fills the type and section lists or shows
' fixed labels when preset values are given. Choosing a message type calls setMsgTemplate, which
' loads the DataSet that SaveNotesInfo fills and gives the subject and body boxes the length
' limits their key handlers enforce. Attachments are held in _tempNotesBlobDS until the save
' copies them into the template and calls CreateAssetMsg.
Option Explicit On
Imports System.IO
Imports System.Data
Imports System.Data.SqlTypes
Imports Util
Imports System.Text
Imports System.Windows.Forms
Imports belmemex.util

Partial Public Class FormCompose

#Region "Protected variables"
    ''' <summary>
    ''' Message class passed to getMsgTemplate; when it is "1" the save also inserts an
    ''' asset-message row linking the asset.
    ''' </summary>
    Protected _msgClassID As String = ""
#End Region


#Region "Private Variables"
    Private _msgID As String = ""
    ''' <summary>
    ''' Section id as text; "" means no section, and SaveNotesInfo adds characteristic "1" only when
    ''' it is non-empty.
    ''' </summary>
    Private _belmemexAsSectID As String
    ''' <summary>
    ''' Test type id as text; "" means none, and SaveNotesInfo adds characteristic "2" only when it
    ''' is non-empty.
    ''' </summary>
    Private _testTypeID As String
    ''' <summary>
    ''' Chosen message type; SaveMessageTriggered refuses to save while it is "".
    ''' </summary>
    Private _msgTypeID As String = ""
    Private _assetName As String
    Private _assetOrgSite As String
    Private _assetUUID As String
    ''' <summary>
    ''' Folder whose files DeleteAttachment removes by attachment name; it must be set through
    ''' setDirectory before an attachment is deleted.
    ''' </summary>
    Private _blobDirInfo As DirectoryInfo
    Private _content As String
    ''' <summary>
    ''' Shared timestamp: AddDataToTEMPBlob overwrites it for each attachment, and SaveNotesInfo
    ''' overwrites it again with the message time.
    ''' </summary>
    Private _dateCreated As String
    Private _saveDateCreated As String = ""
    ''' <summary>
    ''' Template returned by getMsgTemplate; SaveNotesInfo adds the message, characteristic, asset
    ''' and blob rows to it before handing it to CreateAssetMsg.
    ''' </summary>
    Private _msgTemplateDS As New DataSet
    ''' <summary>
    ''' Attachments waiting to be saved, in table "item" with name, extension, gmt_created and
    ''' image_data columns, laid out by the file read in forminitialize.
    ''' </summary>
    Private _tempNotesBlobDS As New DataSet
    Private _notesBlobDS As New DataSet
    Private _notesDS As New DataSet
    Private _msgTypeSelected As Boolean
    Private _isSaved As Boolean = False
    Private _blobisSaved As Boolean = False
    Private _blobfileisSaved As Boolean = False
    ''' <summary>
    ''' When True, forminitialize uses the preset type, section and test and shows them as labels
    ''' instead of combo boxes.
    ''' </summary>
    Private _setMsgInfo As Boolean = False
    Private _setMsgTypeId As String = ""
    Private _setAsSect As String = ""
    Private _setTestType As String = ""
    ''' <summary>
    ''' Definitions filled by getMsgTemplate; table "msg" holds the "title" and "data_value" rows
    ''' whose "max" column limits typing.
    ''' </summary>
    Private _messageDefDS As New DataSet

#End Region


#Region "Constructor"

    ''' <summary>
    ''' This constructor initializes all the UI components for the class.
    ''' </summary>
    ''' <param name="referenceObjects">UI Object to this Object passes by reference to allow us to refer
    ''' to the UI's PdO and other Objects.</param>
    Public Sub New(ByRef referenceObjects As ReferenceObjects)

        'FormCompose class initializing.

        MyBase.New(referenceObjects, False)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.CenterToScreen()

        ' Attached here rather than with Handles; it fires when forminitialize selects the first
        ' type, and that is how the template gets loaded in the combo path.
        AddHandler cbMsgType.SelectedIndexChanged, AddressOf cbMsgType_SelectedIndexChanged
    End Sub

#End Region


#Region "Properties"

    Property isSaved() As Boolean
        Get
            Return _isSaved
        End Get

        Set(ByVal value As Boolean)
            _isSaved = value
        End Set
    End Property

    Property setTestType() As String
        Get
            Return _setTestType
        End Get

        Set(ByVal value As String)
            _setTestType = value
        End Set
    End Property

    Property setAsSect() As String
        Get
            Return _setAsSect
        End Get

        Set(ByVal value As String)
            _setAsSect = value
        End Set
    End Property

    Public Property setMsgTypeId() As String
        Get

            Return _setMsgTypeId
        End Get

        Set(ByVal msgtypeid As String)

            _setMsgTypeId = msgtypeid

        End Set

    End Property

    ''' <summary>
    ''' The String value is converted to the Boolean field, so the setter needs text VB can convert,
    ''' such as "True".
    ''' </summary>
    Public Property setMsgInfo() As String
        Get

            Return _setMsgInfo
        End Get

        Set(ByVal setmsg As String)

            _setMsgInfo = setmsg


        End Set

    End Property

    ''' <summary>
    ''' Set only after CreateAssetMsg succeeds, so a caller can read the saved message's timestamp
    ''' after the form closes.
    ''' </summary>
    Property SaveDateCreated() As String
        Get
            Return _saveDateCreated
        End Get

        Set(ByVal value As String)
            _saveDateCreated = value
        End Set
    End Property


    Property asset_name() As String
        Get
            Return Me._assetName
        End Get

        Set(ByVal value As String)
            Me._assetName = value
        End Set
    End Property


    Property asset_org_site() As String
        Get
            Return Me._assetOrgSite
        End Get

        Set(ByVal value As String)
            Me._assetOrgSite = value
        End Set
    End Property


    Property asset_UUID() As String
        Get
            Return Me._assetUUID
        End Get

        Set(ByVal value As String)
            Me._assetUUID = value
        End Set
    End Property

    ''' <summary>
    ''' Base-class folder from which the Req files for the attachment tables are read and written.
    ''' </summary>
    Public WriteOnly Property setAssemblyLocation() As String
        Set(ByVal value As String)
            Me.AssemblyLocation = value
        End Set
    End Property


    Public Property msgClassID() As String

        Get
            Return _msgClassID
        End Get
        Set(ByVal value As String)
            _msgClassID = value
        End Set

    End Property


#End Region


#Region "Sub Routines"

    ''' <summary>
    ''' forminitialize reads ActiveSelection from this reference, so it must be set first.
    ''' </summary>
    Public Sub setUiRef(ByRef UI As Object)
        MyBase.UI = UI
    End Sub

    ''' <summary>
    ''' Data layer used for the section, test type and template lookups and for the save; it must be
    ''' set before forminitialize.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo As Object)
        MyBase.PdO = pdo
    End Sub


    Public WriteOnly Property setDirectory() As DirectoryInfo
        Set(ByVal value As DirectoryInfo)
            Me._blobDirInfo = value
        End Set
    End Property


    ''' <summary>
    ''' Must run after the references, asset fields and message class are set, because every lookup
    ''' below uses them.
    ''' </summary>
    Public Sub forminitialize()

        Dim oCB As New ComboBox
        Dim oCBItem As New ComboBox
        Dim tag As New ComposeTagData
        Dim tagmask As New ComposeTagData
        Dim tagmaxchar As New ComposeTagData
        Dim dsAssetSections As DataSet
        Dim row As DataRow
        Dim lastAssetSectList As New ArrayList


        Me.TesterLabel.Text = Me.UI.ActiveSelection.agent.agent_name
        Me.AssetLabel.Text = Me._assetName


        Try
            _msgTypeSelected = False
            _belmemexAsSectID = ""
            _testTypeID = ""
            _msgTypeID = ""
            ' Gives the attachment table its columns, which AttachFile and SaveNotesInfo depend
            ' on.
            _tempNotesBlobDS.ReadXml(Path.Combine(MyBase.AssemblyLocation, "Req", "msg_blob_temp_data.xsd"))
            dsAssetSections = Me.PdO.getBelmeMexSectionsByAssetList(Me._assetOrgSite, Me._assetUUID)

            If _setMsgInfo = True Then

                ' In the preset path the type combo stays hidden and empty, so the template is
                ' loaded directly rather than through the selection handler.
                _msgTypeID = _setMsgTypeId
                cbMsgType.Visible = False
                cbSection.Visible = False
                cbTestType.Visible = False
                setMsgTemplate()


                lblMsgType.Text = "Diagnostic"
                ' setSection must run before setTest because setTest looks up test types by the
                ' _belmemexAsSectID that setSection assigns.
                lblAsSect.Text = setSection(_setAsSect, dsAssetSections)
                lblTest.Text = setTest(_setAsSect, _setTestType)

                lblMsgType.Visible = True
                lblAsSect.Visible = True
                lblTest.Visible = True

            Else

                ' Only one type is offered, Diagnostic with id 1, carried in a ComposeTagData on
                ' the item's Tag.
                cbMsgType.Items.Clear()

                Me.cbMsgType.DisplayMember = "Text"
                cbMsgType.Visible = True

                tag.msg_type_id = 1
                tag.msg_type_id_name = "Diagnostic"

                oCB.Text = MultiLang.Translate("Diagnostic")

                ' ComboBox objects serve as list items: DisplayMember "Text" shows their Text, and
                ' their Tag carries the id.
                oCB.Tag = tag
                cbMsgType.Items.Add(oCB)

                cbSection.Items.Clear()
                Me.cbSection.DisplayMember = "Text"
                oCBItem = New ComboBox

                ' The blank first item has a Nothing tag, which cbSection_SelectedIndexChanged
                ' reads as "no section" and uses to clear both the section and the test type.
                oCBItem.Tag = Nothing
                oCBItem.Text = ""

                cbSection.Items.Add(oCBItem)

                cbSection.SelectedItem = oCBItem

                For Each row In dsAssetSections.Tables("section_by_asset_id").Rows

                    ' Sections are de-duplicated by name and the first id seen is kept; rows
                    ' (5,"Pump") and (7,"Pump") give one "Pump" item tagged 5.
                    If lastAssetSectList.Contains(row("belmemex_as_sect_name")) = False Then
                        oCBItem = New ComboBox()
                        oCBItem.Tag = row("belmemex_as_sect_id")
                        oCBItem.Text = row("belmemex_as_sect_name")

                        cbSection.Items.Add(oCBItem)

                        lastAssetSectList.Add((row("belmemex_as_sect_name")))
                    End If

                Next
            End If
            If Me.cbMsgType.Items.Count > 0 Then
                ' Selecting index 0 raises cbMsgType_SelectedIndexChanged, which sets _msgTypeID
                ' to "1" and loads the template.
                Me.cbMsgType.SelectedIndex = 0
            End If

        Catch ex As Exception

            ' Any failure above, including the schema read or the section lookup, ends here with
            ' the same message and the remaining steps skipped.
            MessageBox.Show(MultiLang.Translate("ERROR! ComboBox failed to load."))
        End Try


    End Sub


    ''' <summary>
    ''' The message template of the class and chosen type (pdo.getMsgTemplate): the tables the save
    ''' fills, and the title and body definitions whose "max" the key handlers read.
    ''' </summary>
    Private Sub setMsgTemplate()
        Dim drs() As DataRow
        Try
            _messageDefDS = New DataSet
            ' getMsgTemplate fills _messageDefDS through the argument as well as returning the
            ' template.
            _msgTemplateDS = Me.PdO.getMsgTemplate(_msgClassID, _msgTypeID, _messageDefDS)
            drs = _messageDefDS.Tables("msg").Select("name='title'")
            ' If either definition row is missing, drs(0) throws and the empty Catch skips the
            ' rest, so the text boxes keep their previous enabled state.
            txtSubject.Tag = drs(0)
            drs = _messageDefDS.Tables("msg").Select("name='data_value'")
            rtbMessage.Tag = drs(0)
            txtSubject.Enabled = True
            rtbMessage.Enabled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>A message type chosen from the list: its id, and the template for it.</summary>
    Private Sub cbMsgType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If cbMsgType.SelectedItem Is Nothing Then Exit Sub
            Dim tag As ComposeTagData = CType(cbMsgType.SelectedItem, ComboBox).Tag
            ' The numeric id is stored as text, so id 1 becomes "1".
            _msgTypeID = tag.msg_type_id
            _msgTypeSelected = True
            setMsgTemplate()
        Catch ex As Exception
            Debug.DisplayError(ex, "cbMsgType_SelectedIndexChanged")
        End Try
    End Sub

    Private Function setSection(ByVal section_id As String, ByVal dsAssetSections As DataSet) As String
        Dim rowsFromSection() As DataRow
        Dim strResponse As String

        Try

            ' Assigned before the lookup, so the id is kept even when the name lookup fails and ""
            ' is returned.
            _belmemexAsSectID = section_id

            ' The id is inserted into the filter as written, so it must be numeric text; an empty
            ' id or one with no matching row throws and yields "".
            rowsFromSection = dsAssetSections.Tables("section_by_asset_id").Select("belmemex_as_sect_id = " + section_id)
            strResponse = rowsFromSection(0)("belmemex_as_sect_name")

            Return strResponse

        Catch ex As Exception

            strResponse = ""

            Return strResponse

        End Try

    End Function

    Private Function setTest(ByVal section_id As String, ByVal test_id As String) As String
        Dim rowsFromTest() As DataRow
        Dim dsTestTypes As DataSet
        Dim strResponse As String


        Try


            _testTypeID = test_id
            ' Looks up by _belmemexAsSectID, which setSection has already set, rather than by the
            ' section_id argument.
            dsTestTypes = PdO.getBelmeMexTestTypesBySectionList(Me._belmemexAsSectID)

            rowsFromTest = dsTestTypes.Tables("q_belmemex_test_type_by_asset_section").Select("test_type_id = " + test_id)
            strResponse = rowsFromTest(0)("test_name")

            Return strResponse

        Catch ex As Exception

            strResponse = ""

            Return strResponse

        End Try

    End Function

    Private Sub SaveMessageTriggered()

        Try

            ' The checks run in order (subject, then body, then type), and the first failure stops
            ' with its own prompt.
            If Me.txtSubject.Text.Trim = "" Then

                MessageBox.Show(MultiLang.Translate("Please enter in a Message Subject."), MultiLang.Translate("Add Message"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If

            If Me.rtbMessage.Text.Trim = "" Then

                MessageBox.Show(MultiLang.Translate("Please enter in a Message."), MultiLang.Translate("Add Message"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If

            If Me._msgTypeID = "" Then

                MessageBox.Show(MultiLang.Translate("Please select a ""Message Type"" from the ComboBox."), MultiLang.Translate("Add Message"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub

            End If

            SaveNotesInfo()
            ' SaveNotesInfo reports its own failures and leaves _isSaved False, so the form stays
            ' open for another attempt.
            If _isSaved = True Then

                Me.Close()

            End If


        Catch ex As Exception

            MessageBox.Show(MultiLang.Translate("Save failed!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.AppStarting

        End Try

    End Sub

    Private Sub AttachFileTriggered()

        Try
            AttachFile()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Add Attachment failed!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.AppStarting
        End Try

    End Sub


    Private Sub SaveNotesInfo()

        Try

            Dim readOnlyStatus As Boolean
            Dim rowBlob As DataRow

            ' Sortable "s" UTC format with nine zero digits appended as the fractional part.
            Me._dateCreated = Date.Now.ToUniversalTime.ToString("s") + ".000000000"


            Me._content = Me.rtbMessage.Text
            ' Rows are added in this order: the message, the section characteristic "1", the
            ' test-type characteristic "2", the asset link for class "1", then one blob row per
            ' pending attachment.
            clsMsgUtil.InsertMessageRow(Me._msgTemplateDS, Me.UI.activeSelection.appMode, Me.UI.ActiveSelection.agent.agent_org_site, Me.UI.ActiveSelection.agent.agent_uuid, Me._msgClassID, Me._msgTypeID, Me.rtbMessage.Text, Me.txtSubject.Text, Me._dateCreated)

            If Me._belmemexAsSectID <> "" Then

                clsMsgUtil.UpdateMsgChrData(Me._msgTemplateDS, Me.UI.activeSelection.appMode, "1", Me._belmemexAsSectID)

            End If

            If Me._testTypeID <> "" Then

                clsMsgUtil.UpdateMsgChrData(Me._msgTemplateDS, Me.UI.activeSelection.appMode, "2", Me._testTypeID)

            End If

            If Me._msgClassID = "1" Then

                clsMsgUtil.InsertAssetMsgRow(Me._msgTemplateDS, Me.UI.activeSelection.appMode, Me._assetOrgSite, Me._assetUUID)

            End If


            For Each rowBlob In Me._tempNotesBlobDS.Tables("item").Rows

                clsMsgUtil.InsertMsgBlobRow(Me._msgTemplateDS, Me.UI.activeSelection.appMode, rowBlob)

            Next rowBlob

            ' The second optional argument is left out; True means the message was created.
            readOnlyStatus = Me.PdO.CreateAssetMsg(Me._msgTemplateDS, , Me.UI.activeSelection.site.site_code)

            If readOnlyStatus = False Then
                MessageBox.Show(MultiLang.Translate("Creating Asset Message Failed!"))

                ' On failure the pending attachments are dropped, so they must be attached again
                ' before the next try.
                Me._tempNotesBlobDS.Tables("item").Rows.Clear()

                Me._isSaved = False

            Else

                _saveDateCreated = _dateCreated
                _isSaved = True

            End If


        Catch ex As Exception

            MessageBox.Show(MultiLang.Translate("Failed to save message info!"))
            Me._isSaved = False

        End Try

    End Sub


    Private Sub AttachFile()

        Dim retAttach As String = ""
        Dim filePath As New System.Windows.Forms.OpenFileDialog()
        Dim strKeyPath As String = Nothing
        Dim position As Integer = Nothing
        Dim fileName As String = Nothing

        Try


            filePath.RestoreDirectory = True

            If filePath.ShowDialog() = DialogResult.OK Then

                strKeyPath = filePath.FileName

                Dim myArray() As String
                ' Splits the path on '/' and on the directory separator; the last element is taken
                ' as the file name.
                myArray = strKeyPath.Split("/"c, Path.DirectorySeparatorChar & Path.DirectorySeparatorChar)

                ' A name of 50 or more characters is rejected: a 49-character name passes and a
                ' 50-character one does not.
                If myArray(myArray.Length - 1).Length >= 50 Then

                    System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Filename length can be no longer than 45 characters, please rename the file and try again"), MultiLang.Translate("Filename Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub


                End If

                retAttach = attach(strKeyPath)

                ' attach returns Nothing for a file it will not add again, and the message shown
                ' says so.
                If retAttach Is Nothing Then

                    MessageBox.Show(MultiLang.Translate("ERROR! Can only add the file once as an attachment."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub

                End If

                position = myArray.Length - 1
                Dim newStrKeyPath As String = ""
                newStrKeyPath = myArray(position)

                Dim output As String = ""
                Dim myArrayName() As String
                ' Doubles each single quote so the name can go inside a DataTable filter:
                ' O'Neil.txt becomes O''Neil.txt, which matches the raw name stored in the row.
                myArrayName = myArray(myArray.Length - 1).Split(Chr(39))

                output = myArrayName(0)

                For i As Integer = 1 To myArrayName.Length - 1

                    output = output & "''" & myArrayName(i)

                Next


                'Check for duplicates
                Dim rowBlobs As DataRow()

                rowBlobs = _tempNotesBlobDS.Tables("item").Select("name = '" + output + "'")

                If rowBlobs.Length > 0 Then

                    MessageBox.Show(MultiLang.Translate("Cannot attach file with duplicate name. Please try again."), MultiLang.Translate("File Attachment"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub

                End If

                AddDataToTEMPBlob(retAttach, strKeyPath)

                ' AddDataToTEMPBlob shows its own errors without throwing, so the list entry is
                ' added only if the row actually landed.
                If _tempNotesBlobDS.Tables("item").Select("name = '" + output + "'").Length > 0 Then attachbox.Items.Add(newStrKeyPath)


            End If

        Catch

            ' If attach never returned, retAttach is still Nothing and the once-only message is
            ' shown; later failures show the general one.
            If retAttach Is Nothing Then
                MessageBox.Show(MultiLang.Translate("ERROR! Can only add the file once as an attachment."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(MultiLang.Translate("Add Attachment failed!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Reads the whole file into a buffer sized to its length; an empty file gives a zero-length
    ''' array.
    ''' </summary>
    Public Shared Function binaryFromFile(ByVal filename As String) As Byte()

        Using f As New IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)
            Dim data(f.Length - 1) As Byte

            f.Read(data, 0, f.Length)

            'return the byte array buffer (data)
            Return data
        End Using

    End Function

    ''' <summary>
    ''' Wired to KeyUp despite the name; Delete removes the selected attachment.
    ''' </summary>
    Private Sub attachBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles attachbox.KeyUp
        If e.KeyCode = Keys.Delete Then
            DeleteAttachment()
        End If

    End Sub


    Private Sub DeleteAttachment()

        Dim attachIndex As Integer
        Dim deleteFile As String = ""

        Try

            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            attachIndex = attachbox.SelectedIndex

            Dim strPath As String
            Dim attRowData As DataRow()

            ' Finds the pending row by the list text, with quotes doubled for the filter, as in
            ' AttachFile.
            attRowData = _tempNotesBlobDS.Tables("item").Select("name='" & Replace(CStr(attachbox.SelectedItem), "'", "''") & "'")
            If attRowData.Length > 0 Then
                strPath = attRowData(0)("name")

                ' The file removed is the one with the attachment's name inside _blobDirInfo.
                deleteFile = Path.Combine(Me._blobDirInfo.FullName, strPath)

                attRowData(0).Delete()

                ' Removed by the index captured before the lookup, so the list and the table stay
                ' in step.
                Me.attachbox.Items.RemoveAt(attachIndex)
                File.Delete(deleteFile)
            End If

            ' Writing this DataSet back to the Req file sets both saved flags True on success and
            ' False on failure.
            _notesBlobDS.AcceptChanges()
            Try

                _notesBlobDS.WriteXml(Path.Combine(MyBase.AssemblyLocation, "Req", "msg_blob_data.xsd"))
                _isSaved = True
                _blobisSaved = True

            Catch

                MessageBox.Show(MultiLang.Translate("Error with loading") + ": " + Path.Combine(MyBase.AssemblyLocation, "Req", "msg_blob_data.xsd"))
                _blobisSaved = False
                _isSaved = False

            End Try

        Catch

            MessageBox.Show(MultiLang.Translate("Delete attachment failed."), MultiLang.Translate("Delete Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        ' Reached on every path, including after the outer Catch.
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.AppStarting

    End Sub

#End Region


#Region "Subs"
    ''' <summary>
    ''' The fixed position replaces the centring done in the constructor.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        MyBase.Left = 200
        MyBase.Top = 200
    End Sub


#End Region


#Region "Functions"

    ''' <summary>
    ''' UnicodeEncoding is UTF-16 little-endian, so each character becomes two bytes; "ab" gives 4
    ''' bytes.
    ''' </summary>
    Public Shared Function ConvertStringToByteArray(ByVal stringToConvert As String) As Byte()
        Return (New UnicodeEncoding).GetBytes(stringToConvert)
    End Function


    ''' <summary>
    ''' This routine adds the attachment's name, extension, creation date and
    ''' data as a new row to the temporary blob DataSet.
    ''' </summary>
    Private Sub AddDataToTEMPBlob(ByVal Blob As String, ByVal FilePath As String)

        Dim arraySize As Integer = 0

        Dim count As Integer = 0
        Dim name As String = ""
        Dim extension As String = ""
        Dim rowTBlob As DataRow

        ' Blob is base64 text; invalid text throws here, outside both Try blocks, and the
        ' exception reaches AttachFile's Catch.
        Dim blobBytes As Byte() = System.Convert.FromBase64String(Blob)

        ' No fractional suffix here, unlike the message timestamp set in SaveNotesInfo.
        Me._dateCreated = Date.Now().ToUniversalTime.ToString("s")

        Dim myArray() As String
        myArray = FilePath.Split("/"c, Path.DirectorySeparatorChar + Path.DirectorySeparatorChar)

        'Attachment name
        count = myArray.Length - 1
        name = myArray(count)

        Try

            Dim myArrayext() As String

            ' The extension is the text after the last dot: report.v2.pdf gives "pdf", and README
            ' gives "".
            myArrayext = name.Split(".")
            count = myArrayext.Length - 1

            If count > 0 Then

                'Attachment extension
                extension = myArrayext(count)

            Else

                extension = ""

            End If

        Catch

            MessageBox.Show(MultiLang.Translate("Error with saving the file extension."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.AppStarting

            Exit Sub

        End Try

        'Save bytes
        Try

            rowTBlob = _tempNotesBlobDS.Tables("item").NewRow()

            rowTBlob("name") = name
            rowTBlob("extension") = extension
            rowTBlob("gmt_created") = _dateCreated
            rowTBlob("image_data") = blobBytes

            _tempNotesBlobDS.Tables("item").Rows.Add(rowTBlob)

        Catch

            MessageBox.Show(MultiLang.Translate("Error with saving Message Blob Data."))

            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.AppStarting

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the test-type list for the chosen section and keeps the previous test type selected
    ''' if the new section offers the same id.
    ''' </summary>
    Private Sub cbSection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSection.SelectedIndexChanged

        Dim dsTestTypes As DataSet
        Dim rowTestType As DataRow
        Dim oCBTestTypeItem As New ComboBox
        Dim selectedTestTypeId As String = ""
        Dim testTypeFound As Boolean = False

        Try

            If Me.cbTestType.Items.Count > 0 Then

                'Store selected object if one exists.
                If Me.cbTestType.SelectedIndex <> -1 Or Me.cbTestType.SelectedItem.tag IsNot Nothing Then

                    ' The previous id is kept so the loop below can select it again.
                    selectedTestTypeId = Me.cbTestType.SelectedItem.tag
                    testTypeFound = True

                End If

            End If
            Me.cbTestType.Items.Clear()
            ' The blank section item clears both ids, so the save adds neither characteristic.
            If cbSection.SelectedItem.tag Is Nothing Then
                Me._belmemexAsSectID = ""
                Me._testTypeID = ""
                Exit Sub
            End If

            Me._belmemexAsSectID = Me.cbSection.SelectedItem.tag

            ' The table name matches the one setTest reads.
            dsTestTypes = Me.PdO.getBelmeMexTestTypesBySectionList(Me._belmemexAsSectID)

            Me.cbTestType.DisplayMember = "Text"
            oCBTestTypeItem = New ComboBox
            oCBTestTypeItem.Tag = Nothing
            oCBTestTypeItem.Text = ""
            cbTestType.Items.Add(oCBTestTypeItem)
            ' A blank first item, tagged Nothing, lets the user choose no test type.
            cbTestType.SelectedItem = oCBTestTypeItem

            For Each rowTestType In dsTestTypes.Tables("q_belmemex_test_type_by_asset_section").Rows

                oCBTestTypeItem = New ComboBox()
                oCBTestTypeItem.Tag = rowTestType("test_type_id")
                oCBTestTypeItem.Text = rowTestType("test_name")
                cbTestType.Items.Add(oCBTestTypeItem)


                'If original selected object is still available, highlight
                If testTypeFound Then

                    ' Only an exact id match is selected again; otherwise the blank item stays
                    ' selected.
                    If selectedTestTypeId = rowTestType("test_type_id") Then
                        cbTestType.SelectedItem = oCBTestTypeItem
                    End If

                End If

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Blocks typing once the subject reaches the title definition's "max" but still lets Backspace
    ''' through; with max 40 and 40 characters typed, 'a' is suppressed.
    ''' </summary>
    Private Sub txtSubject_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSubject.KeyPress

        Try

            Dim row As DataRow
            Dim maxLen As Integer

            row = sender.tag
            ' Before a template is loaded the Tag is Nothing; this line then throws, the empty
            ' Catch swallows it, and the key is allowed.
            maxLen = row("max")

            If sender.Text.Length >= maxLen And Not e.KeyChar = Chr(8) Then ' plus BKSP

                e.Handled = True

            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Same limit for the body, using the "data_value" definition's "max".
    ''' </summary>
    Private Sub rtbMessage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbMessage.KeyPress

        Try

            Dim row As DataRow
            Dim maxLen As Integer

            row = sender.tag
            maxLen = row("max")

            If sender.Text.Length >= maxLen And Not e.KeyChar = Chr(8) Then ' plus BKSP

                e.Handled = True

            End If

        Catch ex As Exception

        End Try

    End Sub


    Private Sub cbTestType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTestType.SelectedIndexChanged


        Try

            ' The blank item stores Nothing, which VB string comparison treats as equal to "", so
            ' the save adds no test-type row.
            Me._testTypeID = cbTestType.SelectedItem.tag

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' Validation and the save run there; the form closes only when the save succeeds.
        SaveMessageTriggered()

    End Sub

    Private Sub btnAddAttachment_Click(sender As Object, e As EventArgs) Handles btnAddAttachment.Click

        ' Failures inside AttachFile are reported there; this wrapper shows a general error for
        ' anything that escapes.
        AttachFileTriggered()

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        ' Closes without saving; pending attachments in the temporary table are not written.
        Me.Close()

    End Sub

End Class
