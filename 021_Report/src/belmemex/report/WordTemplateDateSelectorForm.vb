Namespace belmemex.report
Public Class WordTemplateDateSelectorForm
    Dim _refObjects As ReferenceObjects
    Dim _isLocal As Boolean
    Public dateList As List(Of TestDateObject) = New List(Of TestDateObject)

    Public Sub New(refObjects As ReferenceObjects, isLocal As Boolean)
        InitializeComponent()
        _refObjects = refObjects
        _isLocal = isLocal
    End Sub

    Public Sub LoadAllTestDateComboBoxes(fileNameOrId As String)
        'Alteration of this method to be able to account for both, a local appmode and for global appmode(server side retrieval of word template)
        'If we are just local we shall have the file name of the word doc in the fileNameOrId place
        'If we are server side then the fileNameOrId is actually the id of the word template
        Dim loader As MicrosoftWordTemplateLoader = New MicrosoftWordTemplateLoader(_refObjects)
        Dim template As MicrosoftWordTemplate = New MicrosoftWordTemplate()
        Dim templateImages As List(Of MicrosoftWordImageObject) = New List(Of MicrosoftWordImageObject)
        Dim wordTag As String = ""
        Dim wordTagProperty As String = ""
        Dim asset As Global.belmemex.util.selection.Asset = _refObjects.UI.ActiveSelection.Asset


        If _isLocal Then
            templateImages = template.getMCEGoldImages(fileNameOrId) 'RO path
        Else
            'set up a byteArray
            Dim setupByteArray As Byte() = getMSDocByteArray(fileNameOrId)
            templateImages = template.getMCEGoldImages("", setupByteArray)
        End If

        For f As Integer = 0 To templateImages.Count - 1
            Dim imgObj = templateImages(f) '.tag is what we are after
            Dim tag As BelmeMexWordImageTag = imgObj.tag
            ' The stored asset is replaced by the active selection, so dates always come from the
            ' currently selected asset.
            tag.asset_org_site = asset.asset_org_site
            tag.asset_UUID = asset.asset_UUID
            createAndLoadControls(tag, f + 1, imgObj.ID)
            imgObj = Nothing
        Next

    End Sub

    ''' <summary>
    ''' fileNameOrId is converted to Integer on this call, so in server mode it must be a numeric
    ''' template id or the call throws.
    ''' </summary>
    Private Function getMSDocByteArray(templateID As Integer) As Byte()
        'Loading the document from the database as a byte array
        Dim templateDS As DataSet = _refObjects.Pdo.getMSRptTemplate(templateID)
        ' Only the first returned row is read; if the template id has no rows, Rows(0) throws.
        Dim imageData As Byte() = templateDS.Tables("q_belmemex_ms_tmp").Rows(0)("image_data")
        Return imageData
    End Function

    Private Function isStandAlone() As Boolean
        Dim mode As Integer = _refObjects.UI.getAppMode()
        'need to account for both RO and XFER mode ( Both are RO and so need the chart to be 1 in image width )
        Dim standAlone = False
        If mode = 1 Or mode = 2 Then
            standAlone = True
        End If
        Return standAlone
    End Function

    Public Sub createAndLoadControls(ByVal wordTagObject As BelmeMexWordImageTag, ByVal rowIndex As Integer, ByVal wordObjectId As String)
        createLabel(wordTagObject, rowIndex)
        createComboBox(wordTagObject, rowIndex, wordObjectId)
    End Sub

    Private Sub createComboBox(ByVal wordTagObject As BelmeMexWordImageTag, ByVal index As Integer, ByVal wordObjectID As String)
        Dim dateCB As ComboBox = New ComboBox
        ' Rows are 40 pixels apart starting at row 1, so the third chart sits at y=120. The label
        ' uses the same y at x=10.
        dateCB.Location = New Size(220, index * 40)
        dateCB.Width = 200
        ' The Word object ID is returned as TestDateObject.id, so it ties each chosen date to its
        ' chart image.
        dateCB.Tag = wordObjectID
        dateCB.DropDownStyle = ComboBoxStyle.DropDownList
        Dim ds As DataSet = New DataSet
        ' Charts with object_id -1 get neither label nor combo box, so they are left out of
        ' getListOfDates, and their row stays empty.
        If wordTagObject.object_id <> -1 Then
            ds = _refObjects.Pdo.getTestEventsByAssetList(wordTagObject.asset_org_site, wordTagObject.asset_UUID)
            'Alteration to pass the section id(belmemex_as_sect_id) for appropriate date selection
            Dim dataRow As DataRow() = ds.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" & wordTagObject.belmemex_as_test_type & "' AND belmemex_as_sect_id='" & wordTagObject.belmemex_as_sect_id & "'", "gmt_event DESC")
            'Alteration of oder to be from "ASC" to "DESC" guarantees that ths droplist will display the most recent test date first(more natural)

            For Each image In dataRow
                ' The text shows local time, while the item value keeps the raw gmt_event string.
                Dim displayDate As String = Global.belmemex.util.BelmemexTimeZoneInformation.DisplayDTForGMT_Event_UseLocal(_refObjects.UI, image("gmt_event").ToString()).ToString()
                dateCB.Items.Add(New cbListItem(displayDate, image("gmt_event")))
            Next
            ' Every combo box gets at least one item so that SelectedIndex 0 is valid and
            ' getListOfDates never reads a null SelectedItem; "Not Tested" returns gmt_event "0".
            If dateCB.Items.Count = 0 Then
                dateCB.Items.Add(New cbListItem("Not Tested", 0))
            End If
            dateCB.SelectedIndex = 0

            mainPNL.Controls.Add(dateCB)

        End If
    End Sub

    Private Sub createLabel(wordTagObject As BelmeMexWordImageTag, index As Integer)
        Dim l As Label
        Dim ds As DataSet
        Dim row() As DataRow
        Dim imageComponent = _refObjects.UI.getcomponentref(wordTagObject.component_id)
        ds = imageComponent.getAvailableObjectsDef
        'Alteration to param list below, to add a search on object_type_name as there may be an object id of the same value
        'This method should be like the one on the track and trend screen(Display)
        If wordTagObject.object_id <> -1 Then
            ' row(0) requires a matching object definition; with no match it throws.
            row = ds.Tables("object").Select("object_id='" & wordTagObject.object_id & "' AND object_type_name = '" & wordTagObject.object_name & "'")

            Dim chartObjectName As String = row(0)("object_name")
            Dim wordTest As String = wordTagObject.test_name
            Dim wordSection As String = wordTagObject.section_name
            l = New Label
            l.Location = New Size(10, index * 40)
            l.Text = wordTest & " " & wordSection & " " & chartObjectName
            l.Width = 200
            mainPNL.Controls.Add(l)
        End If
    End Sub

    Private Sub okBT_Click(sender As Object, e As EventArgs) Handles okBT.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cancelBT_Click(sender As Object, e As EventArgs) Handles cancelBT.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' This appends to the dateList field, so a second call adds a second set of entries. Labels
    ''' are skipped, and entries follow the order the combo boxes were added.
    ''' </summary>
    Public Function getListOfDates() As List(Of TestDateObject)
        For Each s As Control In mainPNL.Controls
            If (s.GetType() Is GetType(ComboBox)) Then
                Dim d As ComboBox = DirectCast(s, ComboBox)
                Dim o As cbListItem = d.SelectedItem
                Dim newDate As TestDateObject = New TestDateObject
                newDate.id = d.Tag
                newDate.gmt_event = o.Value
                dateList.Add(newDate)
            End If
        Next
        Return dateList
    End Function

End Class

Public Class cbListItem
    Public Sub New(text As String, value As String)
        cbText = text
        cbValue = value
    End Sub
    Private cbText As String
    Private cbValue As String
    Public ReadOnly Property Text As String
        Get
            Return cbText
        End Get
    End Property
    Public ReadOnly Property Value As String
        Get
            Return cbValue
        End Get
    End Property

    ''' <summary>
    ''' A ComboBox displays ToString, so the list shows Text and not Value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return cbText
    End Function
End Class

Public Class TestDateObject
    Public id As String
    Public gmt_event As String
    Public displayTestDate As String
End Class
End Namespace
