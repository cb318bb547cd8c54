' Collects a new segment or folder to be placed under the node selected in the navigator, building
' its input controls at run time and binding each one to a field of a row in a template DataSet.
' formInitialize must run before the form is used: it records the destination parent, fills the
' type list, creates the template rows and then builds the Identification tab that binds to them.
' Each generated box carries a NamePlateTag naming its row and field, and its key, focus-loss and
' selection handlers write edited values straight into that row, with numeric boxes range-checked
' against 0 to 99999. Checking Has Drive rebuilds a Drive tab whose sections depend on the chosen
' drive type, and resizes the form to match. The FillOut helpers stamp the remaining columns
' before saving, and OK and Apply share _addStatus so a record already added by Apply is not added
' again by OK.
Imports ZenroLin
Imports belmemex.util
Namespace belmemex.assetmanager
Public Class FormAddSegment

    ''' <summary>
    ''' The fields from here to _parentIsSite describe the destination parent; formInitialize fills
    ''' them from the active selection, and UpdateLocation refills them when the user switches to
    ''' picking a new destination.
    ''' </summary>
    Private _siteCode As String
    Private _parentSegmentUUID As String
    Private _isParentSegmentUUIDVirtual As Boolean = False
    Private _parentSegmentType As Integer
    Private _parentName As String
    ''' <summary>
    ''' Set True only while the change-destination radio button is chosen; UpdateLocation does
    ''' nothing while it is False, so navigator clicks cannot move the destination by accident.
    ''' </summary>
    Private _allowDesLocUpdate As Boolean
    ''' <summary>
    ''' True when the parent is a site rather than a segment; GetSegmentName and
    ''' CheckParentInDataBase read it to choose between the site list and the segment table.
    ''' </summary>
    Private _parentIsSite As Boolean
    ''' <summary>
    ''' Template from getSegmentTemplate. InitSegment adds one row each to the segment and drive
    ''' tables, and every generated control binds to Rows(0) of one of them; the child-link and
    ''' on-site tables are refilled just before saving.
    ''' </summary>
    Private _dsNewSegment As DataSet
    Private _toolTip1 As ToolTip
    Private _segmentTypeName As String = ""
    ''' <summary>
    ''' 0 builds a segment and 1 a folder, matching the setupType values. It defaults to 1 until
    ''' formInitialize sets it, and it decides whether Has Drive and the drive tabs appear at all.
    ''' </summary>
    Private _setUpSegmentType As Integer = 1
    Private _eamCheckBox As CheckBox
    Private _eamCBL As ComboBox
    Private _hasDriveCB As CheckBox
    Private _driveAssetCBL As ComboBox
    Private _driveOnSegDS As DataSet


    ''' <summary>
    ''' Set by AddTextBoxRangeControlsToTab when a stator section is built and reset to Nothing by
    ''' removeDriveTabs; compareFrequencyBoxRange treats Nothing as no range to check.
    ''' </summary>
    Private _driveMaxFreqTB As TextBox = Nothing
    Private _driveMinFreqTB As TextBox = Nothing

    Private _selectedEAMUUID As String = ""
    ''' <summary>
    ''' Ensures the location-change hint appears once per switch into change mode; choosing
    ''' keep-current clears it so the hint shows again next time.
    ''' </summary>
    Private _shownChangeDestMessage As Boolean = False
    ''' <summary>
    ''' True once an add has succeeded. OK then closes without adding again, while any non-Enter key
    ''' in a plain text box clears it and re-enables Apply.
    ''' </summary>
    Private _addStatus As Boolean = False
    ''' <summary>
    ''' Starts False, so the first out-of-range value reaching a focus-loss or range KeyUp check
    ''' only arms it without a popup. The numeric Enter handler shows its own message and clears it,
    ''' so the focus loss that follows stays quiet.
    ''' </summary>
    Private _showOutOfRangePopUp As Boolean
    Private _util As New Util
    ''' <summary>
    ''' Declared without a type, so calls on it bind at run time; formInitialize fetches it, and the
    ''' numeric KeyPress handlers rely on its TextBox_ComboBox_NumbersOnly to filter keystrokes.
    ''' </summary>
    Private _charting
    ''' <summary>
    ''' Target height applied by setupDriveTabsAccordingToSelections: 550 or 750 for drive layouts,
    ''' and back to _initialFormHeight, captured in formInitialize, when the drive tabs are removed.
    ''' </summary>
    Private _formHeight As Integer
    Private _initialFormHeight As Integer
    ''' <summary>
    ''' Used as an information marker rather than an error: formInitialize sets a non-blinking info
    ''' icon, and the Name box gets the list of forbidden characters as its text.
    ''' </summary>
    Private WithEvents TxtBoxProvider As New ErrorProvider

    ''' <summary>
    ''' Values match the plain 0 and 1 that _setUpSegmentType is compared against throughout the
    ''' form.
    ''' </summary>
    Public Enum setupType
        Segment = 0
        Folder = 1
    End Enum

    ''' <summary>
    ''' Hands the shared references and True to the base form. The window needs formInitialize
    ''' afterwards before it has any content.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)


        InitializeComponent() 'add any initialization after the InitializeComponent() call.
        ' A manual start position lets the Location set in FormAddSegment_Load take effect instead
        ' of the default placement.
        StartPosition = FormStartPosition.Manual
    End Sub

    ''' <summary>
    ''' The type list is usable only while Has Drive is checked, and the drive tabs are rebuilt for
    ''' the new state; any exception is swallowed, so a failed rebuild leaves the tabs as they were.
    ''' </summary>
    Private Sub hasDriveCB_CheckedChanged(sender As Object, e As EventArgs)
        Try
            _driveAssetCBL.Enabled = _hasDriveCB.Checked
            setupDriveTabsAccordingToSelections()

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Attached only after the initial selection is made, so choosing a different drive type
    ''' rebuilds the Drive tab, but setting the first item during setup does not.
    ''' </summary>
    Private Sub driveAssetCBL_SelectedIndexChanged(sender As Object, e As EventArgs)

        setupDriveTabsAccordingToSelections()
    End Sub
    ''' <summary>
    ''' Writes the chosen item's value string into the tagged row field; choosing Variable Torque in
    ''' the V/F Mode list stores "2" in vf_mode. Any exception, such as no item being selected, is
    ''' ignored.
    ''' </summary>
    Private Sub dynamicDriveCBL_SelectedIndexChanged(sender As Object, e As EventArgs)
        Try
            Dim bindTag As NamePlateTag = sender.Tag
            Dim selectedItem As dynamicCBItem = sender.selectedItem
            bindTag.row(bindTag.field) = selectedItem._itemTag
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Clears the shared form reference so the next request to add a segment builds a fresh form
    ''' rather than reusing this one.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        clsFormRef.FormAddSegment = Nothing 'NOTE: this is a work around the weirdness associated with destroying forms.
    End Sub
    ''' <summary>
    ''' Runs on every activation, so returning to the window always puts the cursor back in the Name
    ''' box.
    ''' </summary>
    Private Sub myBase_OnActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        FocusToTextBox("user_tag_ident")
    End Sub

    ''' <summary>
    ''' Skips adding when Apply has already succeeded, and closes only after a successful add, so a
    ''' failed check keeps the form open with the user's input.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If Not _addStatus Then
            _addStatus = AddSegment()
        End If
        If _addStatus Then
            Close()
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Disabled during the add to block a second click. After success it stays disabled until a
    ''' keystroke in a plain text box re-enables it; after failure it is enabled again for another
    ''' try.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        btnApply.Enabled = False
        _addStatus = AddSegment()

        If _addStatus Then
            btnApply.Enabled = False
        Else
            btnApply.Enabled = True
        End If

    End Sub

    Private Sub cboSegmentClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSegmentType.SelectedIndexChanged
    End Sub


    ''' <summary>
    ''' Rejects any key except Backspace once the text reaches the tag's maximumTextLength (100 for
    ''' Name, 32 for the drive text fields). A box without such a tag keeps the 32 fallback because
    ''' the lookup failure is ignored.
    ''' </summary>
    Private Sub TextBoxSegment_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim maxLength As Integer = 32
        Try
            maxLength = sender.Tag.maximumTextLength
        Catch ex As Exception
        End Try
        If sender.Text.Length >= maxLength Then
            If Not e.KeyChar = Convert.ToChar(Keys.Back) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter commits the text to the bound row, with an empty box stored as DBNull. Any other key
    ''' marks the form as changed by re-enabling Apply and clearing _addStatus, so OK will add
    ''' again.
    ''' </summary>
    Private Sub TextBoxSegment_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            Dim fieldValue As String = CType(sender, TextBox).Text
            Dim row As DataRow = CType(sender.Tag, NamePlateTag).row
            Dim fieldName As String = CType(sender.Tag, NamePlateTag).field
            Dim origValue As String
            ' Read-only boxes such as Location never write back, so the parent name shown there
            ' never reaches the row.
            If sender.ReadOnly Then
                Exit Sub
            End If
            If row(fieldName) Is DBNull.Value Then
                origValue = ""
            Else
                origValue = CStr(row(fieldName))
            End If
            If fieldValue = "" Then
                row(fieldName) = DBNull.Value
            Else
                row(fieldName) = fieldValue
            End If
        Else
            btnApply.Enabled = True
            _addStatus = False
        End If
    End Sub

    ''' <summary>
    ''' Commits the same way as Enter does, so text typed without pressing Enter still reaches the
    ''' row before a save reads it.
    ''' </summary>
    Private Sub TextBoxSegment_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim fieldValue As String = CType(sender, TextBox).Text
        Dim row As DataRow = CType(sender.Tag, NamePlateTag).row
        Dim fieldName As String = CType(sender.Tag, NamePlateTag).field
        Dim origValue As String
        If sender.ReadOnly Then
            Exit Sub
        End If
        If row(fieldName) Is DBNull.Value Then
            origValue = ""
        Else
            origValue = CStr(row(fieldName))
        End If
        If fieldValue = "" Then
            row(fieldName) = DBNull.Value
        Else
            row(fieldName) = fieldValue
        End If
    End Sub

    ''' <summary>
    ''' Wired to Click, so it runs on every click. A True tag means change destination: the hint is
    ''' shown once, updates are allowed and the current navigator selection is taken at once. A
    ''' False tag locks the destination and rearms the hint.
    ''' </summary>
    Private Sub RadioButton_SelectedChanged(sender As Object, e As EventArgs)
        If sender.tag Then
            If Not _shownChangeDestMessage Then
                MessageBox.Show(MultiLang.Translate("Select new destination segment in the Site Navigator."), MultiLang.Translate("Location Change"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                _shownChangeDestMessage = True
            End If
            _allowDesLocUpdate = True

            UpdateLocation()
        Else
            _allowDesLocUpdate = False
            _shownChangeDestMessage = False
        End If

    End Sub

    ''' <summary>
    ''' A key is rejected whenever the shared filter returns False; the omitted argument and the 2
    ''' are passed through unchanged.
    ''' </summary>
    Private Sub NumericTextBoxRange_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim bindTag As NamePlateTag = sender.tag
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , 2)
    End Sub

    ''' <summary>
    ''' Reformats the text to the tag's decimal places on leaving; the row was already updated by
    ''' KeyUp.
    ''' </summary>
    Private Sub NumericTextBoxRange_LostFocus(sender As Object, e As EventArgs)
        formatNumValue(sender)
    End Sub

    ''' <summary>
    ''' Validates on every key release, not only on Enter, so the row tracks the text while the user
    ''' types.
    ''' </summary>
    Private Sub NumericTextBoxRange_KeyUp(sender As Object, e As KeyEventArgs)
        checkMaxNumValue(sender)
    End Sub

    ''' <summary>
    ''' Range 0 to 99999. Empty text stores DBNull, in-range text is stored as typed, and
    ''' out-of-range text leaves the row alone. Example: typing 120000 stores 1, 12 and so on up to
    ''' 12000, then keeps 12000 when the last digit makes 120000. Non-numeric text is replaced by
    ''' the stored value.
    ''' </summary>
    Private Sub checkMaxNumValue(sender As Object)
        Dim bindTag As NamePlateTag = sender.tag
        Dim fieldValue As String = sender.Text
        Dim row As DataRow = bindTag.row
        Dim fieldName As String = bindTag.field
        Dim origValue As String
        Dim min As Integer = 0
        Dim max As Integer = 99999

        If row(fieldName) Is DBNull.Value Then
            origValue = ""
        Else
            origValue = CStr(row(fieldName))
        End If
        If fieldValue = "" Then
            If Not row(fieldName) Is DBNull.Value Then
                row(fieldName) = DBNull.Value
            End If
        Else
            If _util.isNumeric(fieldValue) Then
                Dim nvalue As Double = MultiLang.ParseNumberToInvariantCulture(fieldValue)
                If nvalue < min Or nvalue > max Then
                    If _showOutOfRangePopUp Then
                        MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", min, max), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    ' Arms the popup, so the next out-of-range value shows the message.
                    _showOutOfRangePopUp = True
                Else
                    row(fieldName) = fieldValue
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
                sender.Text = origValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the text with FormatNumber at the tag's decimalPoint precision; non-numeric text is
    ''' left untouched.
    ''' </summary>
    Private Sub formatNumValue(sender As Object)
        If _util.isNumeric(sender.Text) Then

            Dim bindTag As NamePlateTag = sender.tag
            Dim precision As Integer = bindTag.decimalPoint
            Dim nvalue As Double = MultiLang.ParseNumberToInvariantCulture(sender.Text)
            sender.text = FormatNumber(nvalue, precision)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when no range boxes exist, which covers folders, no drive and drive types
    ''' without a stator section. A minimum needs a maximum, and the minimum may not exceed it; for
    ''' example, min 60 and max 50 fails with the minimum message.
    ''' </summary>
    Private Function compareFrequencyBoxRange() As Boolean
        If _driveMaxFreqTB Is Nothing Or _driveMinFreqTB Is Nothing Then
            Return True
        End If
        If _driveMaxFreqTB.Text <> "" Then
            If _driveMinFreqTB.Text <> "" AndAlso CInt(_driveMinFreqTB.Text) > CInt(_driveMaxFreqTB.Text) Then
                MessageBox.Show(MultiLang.Translate("Minimum Range cannot be more than Maximum range"))
                Return False
            End If
        Else
            If _driveMinFreqTB.Text <> "" Then
                MessageBox.Show(MultiLang.Translate("Please enter a Maximum range"))
                Return False
            End If
        End If
        If _driveMinFreqTB.Text <> "" Then
            If CInt(_driveMaxFreqTB.Text) < CInt(_driveMinFreqTB.Text) Then
                MessageBox.Show(MultiLang.Translate("Maximum Range cannot be less than Minimum range"))
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Uses the same keystroke filter as the range boxes.
    ''' </summary>
    Private Sub NumericTextBoxNumData_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim bindTag As NamePlateTag = sender.tag
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , 2)
    End Sub

    ''' <summary>
    ''' On leaving, the text is reformatted to two decimals whatever the tag says. An in-range value
    ''' is stored as a Double, and an out-of-range one puts the stored value back. Example: with 50
    ''' stored, typing 150000 and leaving restores "50" and the row keeps 50. Empty text stores
    ''' DBNull.
    ''' </summary>
    Private Sub NumericTextBoxNumData_LostFocus(sender As Object, e As EventArgs)
        Dim bindTag As NamePlateTag = sender.tag
        Dim fieldValue As String = sender.Text
        Dim row As DataRow = bindTag.row
        Dim fieldName As String = bindTag.field
        Dim origValue As String
        Dim min As Integer = 0
        Dim max As Integer = 99999
        Dim decimalPlace As Integer = 2
        Dim nvalue As Double

        If row(fieldName) Is DBNull.Value Then
            origValue = ""
        Else
            origValue = CStr(row(fieldName))
        End If
        If fieldValue = "" Then
            If Not row(fieldName) Is DBNull.Value Then
                row(fieldName) = DBNull.Value
            End If
        Else
            If _util.isNumeric(sender.Text) Then
                nvalue = MultiLang.ParseNumberToInvariantCulture(fieldValue)
                sender.text = FormatNumber(nvalue, decimalPlace)
                ' The popup only appears here once the flag has been armed; the Enter handler
                ' clears it after showing its own message, which keeps this check quiet.
                If nvalue < min Or nvalue > max Then
                    If _showOutOfRangePopUp Then
                        MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", min, max), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    _showOutOfRangePopUp = True
                    If Not origValue = "" Then
                        sender.text = FormatNumber(origValue, decimalPlace)
                    End If
                End If
                If nvalue < min Then
                    sender.text = origValue
                ElseIf nvalue > max Then
                    sender.text = origValue
                Else
                    row(fieldName) = nvalue
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
                sender.Text = origValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same checks as on focus loss, but only for Enter, and the out-of-range message always
    ''' appears here. The flag is cleared after that message and set again by an in-range value.
    ''' </summary>
    Private Sub NumericTextBoxNumData_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            Dim bindTag As NamePlateTag = sender.tag
            Dim fieldValue As String = sender.Text
            Dim row As DataRow = bindTag.row
            Dim fieldName As String = bindTag.field
            Dim origValue As String
            Dim min As Integer = 0
            Dim max As Integer = 99999
            Dim decimalPlace As Integer = 2

            If row(fieldName) Is DBNull.Value Then
                origValue = ""
            Else
                origValue = CStr(row(fieldName))
            End If
            If fieldValue = "" Then
                row(fieldName) = DBNull.Value
            Else
                If _util.isNumeric(sender.Text) Then
                    Dim nvalue As Double = MultiLang.ParseNumberToInvariantCulture(fieldValue)
                    sender.text = FormatNumber(nvalue, decimalPlace)
                    If nvalue < min Or nvalue > max Then
                        _showOutOfRangePopUp = False
                        MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", min, max), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If Not origValue = "" Then
                            sender.text = FormatNumber(origValue, decimalPlace)
                        End If
                    Else
                        _showOutOfRangePopUp = True
                    End If

                    If nvalue < min Then
                        sender.text = origValue
                    ElseIf nvalue > max Then
                        sender.text = origValue
                    Else
                        row(fieldName) = nvalue
                    End If
                Else
                    MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
                    sender.Text = origValue
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Must be called once before the form is shown. The parent is recorded first because
    ''' InitSegment builds the Location box and its tooltip from _parentName, _siteCode and
    ''' _parentSegmentUUID. Any failure disables OK and Apply and reports the error.
    ''' </summary>
    Public Sub formInitialize(ByVal setup_segment_type As Integer)
        Try
            TxtBoxProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink
            TxtBoxProvider.Icon = My.Resources.InfoCircle
            _allowDesLocUpdate = False

            _setUpSegmentType = setup_segment_type 'this will be either segment or folder

            ' Fetched before any numeric box exists, because their KeyPress handlers call into it.
            _charting = UI.getComponentRef("Charting")
            ' Captured before any drive tab changes the size, so removeDriveTabs can restore it.
            _initialFormHeight = Size.Height

            If setup_segment_type = setupType.Folder Then
                _segmentTypeName = "Folder"
            Else
                _segmentTypeName = "Segment"

            End If
            ' The navigator node type picks the parent. An asset's own segment becomes the parent,
            ' and any other node type leaves the parent fields unset.
            Select Case UI.activeselection.nodetype.ToString
                Case "segment"
                    _parentSegmentType = UI.ActiveSelection.segment.sg_type_code
                    _parentName = UI.ActiveSelection.segment.name
                    _parentSegmentUUID = UI.ActiveSelection.segment.segment_uuid
                    _siteCode = UI.ActiveSelection.segment.segment_site
                    _parentIsSite = False

                Case "site"
                    ' A site has no segment of its own, so its virtual segment id stands in as the
                    ' parent segment, with type 0.
                    _parentSegmentType = 0
                    _parentName = UI.ActiveSelection.site.site_name
                    _parentSegmentUUID = UI.ActiveSelection.site.virtual_segment_uuid
                    _siteCode = UI.ActiveSelection.site.site_code
                    _parentIsSite = True

                Case "asset"
                    _parentSegmentUUID = ActiveAsset.asset_segment_uuid
                    _siteCode = ActiveAsset.asset_segmentsite
                    ' GetSegmentName reads _parentIsSite before it is set on the next lines, so
                    ' this path depends on its default of False.
                    _parentSegmentType = GetSegmentTypeCode(_parentSegmentUUID)
                    _parentName = GetSegmentName(_siteCode, _parentSegmentUUID)
                    _parentIsSite = False
            End Select

            InitCboSegmentType()
            InitSegment()


        Catch ex As Exception
            Debug.DisplayError(ex, "")
            btnOk.Enabled = False
            btnApply.Enabled = False
            MessageBox.Show(MultiLang.TranslateFormat("Error initializing Add {0}", _segmentTypeName), MultiLang.Translate("Add Segment"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one empty row to each bound table before the tabs are built, because every generated
    ''' control binds to Rows(0) and would fail if the row were missing.
    ''' </summary>
    Private Sub InitSegment()
        _dsNewSegment = PdO.getSegmentTemplate()
        Dim rowSegment As DataRow = _dsNewSegment.Tables("q_belmemex_sg_tmp").NewRow
        _dsNewSegment.Tables("q_belmemex_sg_tmp").Rows.Add(rowSegment)

        rowSegment = _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").NewRow
        _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows.Add(rowSegment)

        AddStaticTabs()
        Me.btnOk.Enabled = True
        Me.btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Requests the type list with a default code, sorts it by name and preselects the entry named
    ''' Undetermined, or Folder in folder mode. Matching ignores case, the last match wins, and
    ''' index 0 is used when nothing matches. In folder mode the list is locked. Any failure is
    ''' ignored and may leave the list empty.
    ''' </summary>
    Private Sub InitCboSegmentType()
        Try
            Dim segTypeItm As segTypeItem
            Dim segTypeRow As DataRow
            Dim defaultSegmentTypeName As String = "Undetermined"
            Dim segTypeIndx As Integer = 0
            Dim defaultSegmentTypeCode As String = "0000000000000000"

            cboSegmentType.DropDownStyle = ComboBoxStyle.DropDownList
            cboSegmentType.Items.Clear()
            If _setUpSegmentType = 1 Then
                defaultSegmentTypeCode = "000003F0066FD34F"
                defaultSegmentTypeName = "Folder"
            End If
            Dim dsSgTypes As DataSet = PdO.getSegmentTypesList(defaultSegmentTypeCode)
            Dim dtblSgTypes As DataTable = dsSgTypes.Tables(0)
            ' An empty filter returns every row, here sorted by name.
            Dim rowSgTypes() As DataRow = dtblSgTypes.Select("", "name asc")
            For ndx As Integer = 0 To rowSgTypes.Length - 1
                segTypeRow = rowSgTypes(ndx)
                segTypeItm = New segTypeItem(segTypeRow("sg_db_site").ToString, segTypeRow("sg_db_id").ToString, segTypeRow("sg_type_code").ToString, segTypeRow("name").ToString, segTypeRow("UUID").ToString)
                cboSegmentType.Items.Add(segTypeItm)
                If segTypeRow("name").ToString.ToLower = defaultSegmentTypeName.ToLower Then
                    segTypeIndx = ndx
                End If
                segTypeRow = Nothing
            Next
            If cboSegmentType.Items.Count > 0 Then
                cboSegmentType.SelectedIndex = segTypeIndx
            End If
            If _setUpSegmentType = 1 Then 'this is only done if we are setting up a FOLDER
                cboSegmentType.Enabled = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Combo item holding the keys of a segment type; FillOutSegment copies them into the new row,
    ''' and ToString supplies the displayed name.
    ''' </summary>
    Public Class segTypeItem
        Public _sgDBSite As String
        Public _sgDBID As String
        Public _sgTypeCode As String
        Public _name As String
        Public _UUID As String

        Public Sub New(ByVal sg_db_site As String, ByVal sg_db_id As String, ByVal sg_type_code As String, ByVal name_val As String, ByVal uuid_val As String)
            _sgDBSite = sg_db_site
            _sgDBID = sg_db_id
            _sgTypeCode = sg_type_code
            _name = name_val
            _UUID = uuid_val
        End Sub

        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    ''' <summary>
    ''' Pairs an identifier with a display name for a combo list; ToString shows the name.
    ''' </summary>
    Public Class eamCBItem
        Public _eamName As String
        Public _eamUUID As String

        Public Sub New(ByVal eam_UUID As String, ByVal eam_name As String)
            _eamName = eam_name
            _eamUUID = eam_UUID
        End Sub

        Public Overrides Function ToString() As String
            Return _eamName
        End Function
    End Class

    ''' <summary>
    ''' General combo item: _itemName is displayed, and _itemTag is the value written to the bound
    ''' field and, for the drive type list, passed to AddDriveTab.
    ''' </summary>
    Public Class dynamicCBItem
        Public _itemName As String
        Public _itemTag As Object

        Public Sub New(ByVal item_name As String, ByVal item_tag As Object)
            _itemName = item_name
            _itemTag = item_tag
        End Sub

        Public Overrides Function ToString() As String
            Return _itemName
        End Function
    End Class

    ''' <summary>
    ''' Name goes in the first row, required and limited to 100 characters, followed by the
    ''' read-only Location box. Segments add Has Drive at 90 and the type list at 120, pushing the
    ''' radio panel to 180; folders put the panel at 90.
    ''' </summary>
    Private Sub AddStaticTabs()

        Dim tabIdent As New TabPage(MultiLang.Translate("Identification"))
        AddTextBoxControlsToTab(MultiLang.Translate("Name"), "", "", "user_tag_ident", _dsNewSegment.Tables("q_belmemex_sg_tmp").Rows(0), tabIdent, 30, True, True, False, 2, 100)
        AddTextBoxControlsToTab(MultiLang.Translate("Location"), _parentName, "", "Location", _dsNewSegment.Tables("q_belmemex_sg_tmp").Rows(0), tabIdent, 60, False, False, False)
        Dim nextPosition As Integer = 90
        If _setUpSegmentType = 0 Then 'NOTE: 1 means setup a folder and drives are not on folders
            AddHasDriveCBToStaticTab(tabIdent, nextPosition)
            nextPosition = 180
        End If
        AddLocationRadialsToStaticTabs(tabIdent, nextPosition)

        TabControl1.Controls.Add(tabIdent)

    End Sub

    ''' <summary>
    ''' The drive type id picks the sections: 1 adds stator (height 550), 2 adds stator, field and
    ''' regulator (750), 4 adds armature, field and regulator (750). Each helper advances
    ''' nextPosition by reference. Example for 2: manufacturer ends at 150, the border moves to 180,
    ''' stator to 360, border 390, field 450, border 480, regulator 570. The bottom label lands
    ''' there, extending the scroll area. Other ids get only the manufacturer rows.
    ''' </summary>
    Private Sub AddDriveTab(ByVal belmemex_as_type_id As Integer)

        Dim tabDriveOn As New TabPage(MultiLang.Translate("Drive"))

        Dim nextPosition As Integer = 30
        AddDriveManufactureToTab(tabDriveOn, nextPosition)
        TabControl1.Controls.Add(tabDriveOn)
        Select Case belmemex_as_type_id
            Case 1
                AddBorderControlsToTab(tabDriveOn, nextPosition) 'this puts a gray line in to separate the information visually
                AddDriveStatorToTab(tabDriveOn, nextPosition)
                _formHeight = 550
            Case 2
                AddBorderControlsToTab(tabDriveOn, nextPosition) 'this puts a gray line in to separate the information visually
                AddDriveStatorToTab(tabDriveOn, nextPosition)
                AddBorderControlsToTab(tabDriveOn, nextPosition) 'this puts a gray line in to separate the information visually
                AddDriveFieldToTab(tabDriveOn, nextPosition)
                AddBorderControlsToTab(tabDriveOn, nextPosition) 'this puts a gray line in to separate the information visually
                AddDriveFieldRegulatorInputToTab(tabDriveOn, nextPosition)
                _formHeight = 750
            Case 4
                AddBorderControlsToTab(tabDriveOn, nextPosition) 'this puts a gray line in to separate the information visually
                AddDriveArmatureToTab(tabDriveOn, nextPosition)
                AddBorderControlsToTab(tabDriveOn, nextPosition) 'this puts a gray line in to separate the information visually
                AddDriveFieldToTab(tabDriveOn, nextPosition)
                AddBorderControlsToTab(tabDriveOn, nextPosition) 'this puts a gray line in to separate the information visually
                AddDriveFieldRegulatorInputToTab(tabDriveOn, nextPosition)
                _formHeight = 750
        End Select

        AddTitleControlsToTab(tabDriveOn, " ", nextPosition)
        tabDriveOn.AutoScroll = True


    End Sub

    ''' <summary>
    ''' Keeps only tab 0 (Identification). Removing from the end keeps earlier indices valid while
    ''' the loop runs. Height and range-box references are reset so a rebuild starts clean.
    ''' </summary>
    Private Sub removeDriveTabs()
        Try
            For ndx As Integer = TabControl1.Controls.Count - 1 To 1 Step -1
                TabControl1.Controls.RemoveAt(ndx)
            Next
            _formHeight = _initialFormHeight
            _driveMaxFreqTB = Nothing
            _driveMinFreqTB = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Four plain text rows, optional and limited to 32 characters; each row advances the shared
    ''' position by 30 so the next section starts below.
    ''' </summary>
    Private Sub AddDriveManufactureToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer)

        AddTextBoxControlsToTab(MultiLang.Translate("Manufacturer"), "", "", "manufacturer", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, False, 2, 32)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Model"), "", "", "model", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, False, 2, 32)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Serial"), "", "", "serial", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, False, 2, 32)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Drive Asset ID"), "", "", "asset_identification", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, False, 2, 32)
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Voltage (whole numbers), current and horsepower are required. V/F Mode starts with nothing
    ''' selected and writes nothing until chosen. The frequency range uses two rows because its Min
    ''' and Max captions sit below the boxes.
    ''' </summary>
    Private Sub AddDriveStatorToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer)

        AddTextBoxControlsToTab(MultiLang.Translate("Output Voltage"), "", "V", "stator_voltage", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 0, 32)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Output Current"), "", "A", "stator_current", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 2, 32)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Horsepower"), "", "HP", "stator_horse_power", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 2, 32)
        return_next_control_row_position += 30

        Dim driveVFModeNames As New List(Of String) From {"Constant Torque", "Variable Torque", "Constant HP"}
        Dim driveVFModeValues As New List(Of String) From {"1", "2", "3"}

        AddDropDownControlsToTab(MultiLang.Translate("V/F Mode"), -1, "vf_mode", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, driveVFModeNames, driveVFModeValues)
        return_next_control_row_position += 30
        ' The range helper already advances 30; this extra 30 clears the caption row it draws
        ' beneath the boxes.
        AddTextBoxRangeControlsToTab(MultiLang.Translate("Output Frequency Range"), "", "Hz", "stator_min_frequency", "stator_max_frequency", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True)
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Voltage and current are required; kilowatts and horsepower are optional, with two decimals.
    ''' </summary>
    Private Sub AddDriveArmatureToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer)

        AddTextBoxControlsToTab(MultiLang.Translate("Armature Voltage"), "", "VDC", "armature_voltage", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 0, 32)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Armature Current"), "", "ADC", "armature_current", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 2, 32)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("kilowatts"), "", "KW", "armature_kilowatts", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, True, 2, 32)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Horsepower"), "", "HP", "armature_horse_power", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, True, 2, 32)
        return_next_control_row_position += 30
    End Sub

    ''' <summary>
    ''' Both field rows are required, with two decimals.
    ''' </summary>
    Private Sub AddDriveFieldToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer)

        AddTextBoxControlsToTab(MultiLang.Translate("Field Voltage"), "", "VDC", "field_voltage", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 2, 32)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Field Current"), "", "ADC", "field_current", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, True, True, True, 2, 32)
        return_next_control_row_position += 30

    End Sub

    ''' <summary>
    ''' The voltage and current rows are optional. The type list offers three choices and stores
    ''' "1", "2" or "3".
    ''' </summary>
    Private Sub AddDriveFieldRegulatorInputToTab(ByVal tab_to_add_controls_to As TabPage, ByRef return_next_control_row_position As Integer)

        AddTextBoxControlsToTab(MultiLang.Translate("Field Regulator Voltage"), "", "V", "field_reg_voltage", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, True, 2, 32)
        return_next_control_row_position += 30
        AddTextBoxControlsToTab(MultiLang.Translate("Field Regulator Current"), "", "A", "field_reg_current", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, True, 2, 32)
        return_next_control_row_position += 30

        Dim driveVFModeNames As New List(Of String) From {"Full Wave", "Half Wave", "PWM"}
        Dim driveVFModeValues As New List(Of String) From {"1", "2", "3"}

        AddDropDownControlsToTab(MultiLang.Translate("Field Regulator Type"), -1, "field_reg_type", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), tab_to_add_controls_to, return_next_control_row_position, False, True, driveVFModeNames, driveVFModeValues)
        return_next_control_row_position += 30

    End Sub

    ''' <summary>
    ''' Position is passed by value, so the caller's row does not advance.
    ''' </summary>
    Private Sub AddTitleControlsToTab(ByVal current_tab_page As TabPage, ByVal label_text As String, ByVal row_position As Integer)
        Dim newLabel As New Label
        newLabel.Text = label_text
        newLabel.Location = New Point(30, row_position)
        newLabel.Size = New Size(150, 16)
        newLabel.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold)
        current_tab_page.Controls.Add(newLabel)
    End Sub

    ''' <summary>
    ''' A 2-pixel label with a 3D border draws the separator line; the row advances 30 unless the
    ''' caller passes False.
    ''' </summary>
    Private Sub AddBorderControlsToTab(ByVal current_tab_page As TabPage, ByRef row_position As Integer, Optional ByRef increase_row_position As Boolean = True)

        Dim newBorderLabel As New Label
        newBorderLabel.Location = New Point(30, row_position)
        newBorderLabel.Size = New Size(350, 16)
        newBorderLabel.BorderStyle = BorderStyle.Fixed3D
        newBorderLabel.AutoSize = False
        newBorderLabel.Height = 2
        current_tab_page.Controls.Add(newBorderLabel)
        If increase_row_position Then
            row_position += 30
        End If
    End Sub

    ''' <summary>
    ''' Lays out label, box and units in one row: label at x 30 ending at 180, box at 190 ending at
    ''' 340, units at 350. The tag ties the box to its row and field and carries the required flag,
    ''' decimals and length limit used by the handlers and CheckRequired. data_val only sets the
    ''' text; the row changes when a handler writes it.
    ''' </summary>
    Private Sub AddTextBoxControlsToTab(ByVal label_text As String, ByVal data_val As String, ByVal units_text As String, ByVal field_name As String, ByVal tag_datarow As DataRow, ByVal current_tab_page As TabPage, ByVal row_position As Integer, ByVal is_required As Boolean, ByVal is_updateable As Boolean, Optional ByVal is_numeric As Boolean = True, Optional ByVal decimal_point As Integer = 2, Optional ByVal maximum_text_length As Integer = 32)
        Dim newLabel As New Label
        newLabel.Text = label_text
        newLabel.Location = New Point(30, row_position)
        newLabel.Size = New Size(150, 16)

        Dim valTB As New TextBox
        valTB.Location = New Point(newLabel.Right + 10, row_position)
        valTB.Text = data_val
        valTB.Size = New Size(150, 16)

        Dim newUnitLabel As New Label
        newUnitLabel.Text = units_text
        newUnitLabel.Location = New Point(valTB.Right + 10, row_position)
        newUnitLabel.Size = New Size(40, 16)
        ' Compared with the translated captions, since callers pass label_text already translated.
        If label_text = MultiLang.Translate("Location") Then
            ' The tooltip shows the parent's full display path, since the box itself shows only
            ' the parent name.
            _toolTip1 = New ToolTip()
            _toolTip1.SetToolTip(valTB, General.GetDisplayPathIncludingSegment(PdO, _siteCode, _parentSegmentUUID, ""))
            _toolTip1.AutoPopDelay = 3276
        Else
            If label_text = MultiLang.Translate("Name") Then
                TxtBoxProvider.SetError(valTB, MultiLang.Translate("Invalid characters: ' "" < > | "))
            End If
        End If
        ' Every generated text box gets a NamePlateTag; UpdateLocation, FocusToTextBox and
        ' CheckRequired read .field or .required from any TextBox on a tab through late binding.
        valTB.Tag = New NamePlateTag() With {.row = tag_datarow, .field = field_name, .required = is_required, .decimalPoint = decimal_point, .maximumTextLength = maximum_text_length}
        ' Required editable boxes are tinted salmon; non-updateable boxes become read-only, which
        ' the plain text handlers treat as do not write.
        If is_updateable Then
            If is_required Then
                valTB.BackColor = Color.Salmon
            End If
        Else
            valTB.ReadOnly = True
        End If
        current_tab_page.Controls.Add(newLabel)
        ' is_numeric picks the numeric handlers (range 0 to 99999, Double storage) or the plain
        ' text handlers (length limit, string storage).
        If is_numeric Then
            AddHandler valTB.KeyUp, AddressOf NumericTextBoxNumData_KeyUp
            AddHandler valTB.KeyPress, AddressOf NumericTextBoxNumData_KeyPress
            AddHandler valTB.LostFocus, AddressOf NumericTextBoxNumData_LostFocus
        Else
            AddHandler valTB.KeyUp, AddressOf TextBoxSegment_KeyUp
            AddHandler valTB.KeyPress, AddressOf TextBoxSegment_KeyPress
            AddHandler valTB.LostFocus, AddressOf TextBoxSegment_LostFocus
        End If
        current_tab_page.Controls.Add(valTB)
        current_tab_page.Controls.Add(newUnitLabel)
    End Sub

    ''' <summary>
    ''' Two 50-wide boxes bound to the min and max fields of the same row: min at 190, a dash at
    ''' 250, max at 290, units at 350, with captions one row below. Storing the boxes in fields lets
    ''' compareFrequencyBoxRange find them; a later call replaces the references. Row position
    ''' advances by 30 by reference.
    ''' </summary>
    Private Sub AddTextBoxRangeControlsToTab(ByVal label_text As String, ByVal data_val As String, ByVal units_text As String, ByVal field_name_min As String, ByVal field_name_max As String, ByVal tag_datarow As DataRow, ByVal current_tab_page As TabPage, ByRef row_position As Integer, ByVal is_required As Boolean, ByVal is_updateable As Boolean)
        Dim newLabel As New Label
        newLabel.Text = label_text
        newLabel.Location = New Point(30, row_position)
        newLabel.Size = New Size(150, 16)

        Dim buffSize As New Size(50, 16)

        _driveMinFreqTB = New TextBox
        _driveMinFreqTB.Location = New Point(newLabel.Right + 10, row_position)
        _driveMinFreqTB.Text = data_val
        _driveMinFreqTB.Size = buffSize
        _driveMinFreqTB.Name = "driveMinFreqTB"

        _driveMinFreqTB.Tag = New NamePlateTag() With {.row = tag_datarow, .field = field_name_min, .required = is_required}

        If is_updateable Then
            If is_required Then
                _driveMinFreqTB.BackColor = Color.Salmon
            End If
        Else
            _driveMinFreqTB.ReadOnly = True
        End If
        Dim minLabel As New Label
        minLabel.Text = "Min"
        minLabel.Location = New Point(newLabel.Right + 10, row_position + 30)
        minLabel.Size = buffSize
        minLabel.TextAlign = ContentAlignment.MiddleCenter

        Dim newDashForRangeLabel As New Label
        newDashForRangeLabel.Text = "-"
        newDashForRangeLabel.Location = New Point(_driveMinFreqTB.Right + 10, row_position)
        newDashForRangeLabel.Size = New Size(30, 16)
        newDashForRangeLabel.TextAlign = ContentAlignment.MiddleCenter


        _driveMaxFreqTB = New TextBox
        _driveMaxFreqTB.Location = New Point(newDashForRangeLabel.Right + 10, row_position)
        _driveMaxFreqTB.Text = data_val
        _driveMaxFreqTB.Size = buffSize
        _driveMaxFreqTB.Name = "driveMaxFreqTB"

        _driveMaxFreqTB.Tag = New NamePlateTag() With {.row = tag_datarow, .field = field_name_max, .required = is_required}

        If is_updateable Then
            If is_required Then
                _driveMaxFreqTB.BackColor = Color.Salmon
            End If
        Else
            _driveMaxFreqTB.ReadOnly = True
        End If
        Dim maxLabel As New Label
        maxLabel.Text = "Max"
        maxLabel.Location = New Point(newDashForRangeLabel.Right + 10, row_position + 30)
        maxLabel.Size = buffSize
        maxLabel.TextAlign = ContentAlignment.MiddleCenter

        Dim newUnitLabel As New Label
        newUnitLabel.Text = units_text
        newUnitLabel.Location = New Point(_driveMaxFreqTB.Right + 10, row_position)
        newUnitLabel.Size = New Size(40, 16)

        AddHandler _driveMinFreqTB.KeyUp, AddressOf NumericTextBoxRange_KeyUp
        AddHandler _driveMinFreqTB.KeyPress, AddressOf NumericTextBoxRange_KeyPress
        AddHandler _driveMinFreqTB.LostFocus, AddressOf NumericTextBoxRange_LostFocus

        AddHandler _driveMaxFreqTB.KeyUp, AddressOf NumericTextBoxRange_KeyUp
        AddHandler _driveMaxFreqTB.KeyPress, AddressOf NumericTextBoxRange_KeyPress
        AddHandler _driveMaxFreqTB.LostFocus, AddressOf NumericTextBoxRange_LostFocus

        current_tab_page.Controls.Add(newLabel)
        current_tab_page.Controls.Add(_driveMinFreqTB)
        current_tab_page.Controls.Add(newDashForRangeLabel)
        current_tab_page.Controls.Add(_driveMaxFreqTB)
        current_tab_page.Controls.Add(newUnitLabel)
        current_tab_page.Controls.Add(minLabel)
        current_tab_page.Controls.Add(maxLabel)

        row_position += 30

    End Sub

    ''' <summary>
    ''' Items pair names and values by index, so the values list must be at least as long as the
    ''' names list. The handler is attached before the initial selection, so a selected_index of 0
    ''' or more writes that item's value into the row at once, while -1 leaves the field untouched.
    ''' The combo is returned so callers can add handlers.
    ''' </summary>
    Private Function AddDropDownControlsToTab(ByVal label_text As String, ByVal selected_index As Integer, ByVal field_name As String, ByVal tag_datarow As DataRow, ByVal current_tab_page As TabPage, ByVal row_position As Integer, ByVal is_required As Boolean, ByVal is_updateable As Boolean, ByVal drop_down_list_names As List(Of String), ByVal drop_down_list_values As List(Of String)) As ComboBox
        Dim newLabel As New Label
        newLabel.Text = label_text
        newLabel.Location = New Point(30, row_position)
        newLabel.Size = New Size(150, 16)

        Dim newFreqCB As New ComboBox
        newFreqCB.Location = New Point(newLabel.Right + 10, row_position)
        newFreqCB.Size = New Size(150, 16)

        newFreqCB.DropDownStyle = ComboBoxStyle.DropDownList
        newFreqCB.Tag = New NamePlateTag() With {.row = tag_datarow, .field = field_name, .required = is_required}

        For ndx As Integer = 0 To drop_down_list_names.Count - 1
            Dim freqItem As New dynamicCBItem(drop_down_list_names.Item(ndx), drop_down_list_values.Item(ndx))
            newFreqCB.Items.Add(freqItem)
        Next
        AddHandler newFreqCB.SelectedIndexChanged, AddressOf dynamicDriveCBL_SelectedIndexChanged
        ' An index past the end of the list would raise an exception here; callers pass -1 or 0.
        If newFreqCB.Items.Count > 0 And selected_index >= 0 Then
            newFreqCB.SelectedIndex = selected_index
        End If

        If is_updateable Then
            If is_required Then
                newFreqCB.BackColor = Color.Salmon
            End If
        Else
            newFreqCB.Enabled = False
        End If

        current_tab_page.Controls.Add(newLabel)
        current_tab_page.Controls.Add(newFreqCB)

        Return newFreqCB

    End Function

    ''' <summary>
    ''' Builds the Has Drive checkbox and the drive type list. The checkbox starts unchecked, so its
    ''' handler runs only when the user clicks it.
    ''' </summary>
    Public Sub AddHasDriveCBToStaticTab(ByVal current_tab_page As TabPage, ByVal row_position As Integer)
        _hasDriveCB = New CheckBox
        _hasDriveCB.Text = "Has Drive"
        _hasDriveCB.Location = New Point(30, row_position)
        _hasDriveCB.Size = New Size(150, 16)
        AddHandler _hasDriveCB.CheckedChanged, AddressOf hasDriveCB_CheckedChanged

        current_tab_page.Controls.Add(_hasDriveCB)
        _driveAssetCBL = New ComboBox

        Dim driveAssetTypeNames As New List(Of String) From {"AC Induction Motor", "Synch Motor", "DC Motor"}
        Dim driveAssetTypeValues As New List(Of String) From {"1", "2", "4"}

        ' Built with is_updateable False, so the list stays disabled until Has Drive is checked.
        ' Its row is fixed at 120 whatever row_position is. Index 0 is selected inside
        ' AddDropDownControlsToTab, which writes "1" into belmemex_as_type_id. The tab-rebuild
        ' handler below is not attached yet, so no drive tab is built.
        _driveAssetCBL = AddDropDownControlsToTab(MultiLang.Translate("Drive Asset Type"), 0, "belmemex_as_type_id", _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0), current_tab_page, 120, False, False, driveAssetTypeNames, driveAssetTypeValues)
        ' Attached after the first item is selected, so the initial selection does not rebuild any
        ' tab.
        AddHandler _driveAssetCBL.SelectedIndexChanged, AddressOf driveAssetCBL_SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Always tears down before rebuilding. New drive boxes start empty, but values typed earlier
    ''' stay in the shared drive row. The height is applied last, so an unchecked box restores the
    ''' initial height.
    ''' </summary>
    Private Sub setupDriveTabsAccordingToSelections()
        removeDriveTabs()
        If _hasDriveCB.Checked Then
            Dim selectedDriveAssetType As dynamicCBItem = _driveAssetCBL.SelectedItem
            ' _itemTag holds a string such as "2", converted to the Integer parameter on the call.
            AddDriveTab(selectedDriveAssetType._itemTag) 'this value is the belmemex_as_type_id from lu_belmemex_as_type
        End If
        Size = New Size(Size.Width, _formHeight)
    End Sub

    ''' <summary>
    ''' Copies the chosen type's keys and stamps the fixed columns, with has_drive as 1 only when
    ''' the checkbox exists and is checked, and the display name copied from the typed Name. With no
    ''' type selected the exception is caught and the remaining columns stay unset.
    ''' </summary>
    Private Sub FillOutSegment()
        Try
            Dim segTypeItm As segTypeItem = cboSegmentType.SelectedItem
            Dim segRow As DataRow = _dsNewSegment.Tables("q_belmemex_sg_tmp").Rows(0)
            segRow("sg_db_site") = segTypeItm._sgDBSite
            segRow("sg_db_id") = segTypeItm._sgDBID
            segRow("sg_type_code") = segTypeItm._sgTypeCode
            segRow("is_virtual") = 0 'by definition not virtual.  It has to be directly linked to a known asset(s)
            Dim hasDrive As Integer = 0
            If Not _hasDriveCB Is Nothing Then
                If _hasDriveCB.Checked Then
                    hasDrive = 1
                End If
            End If
            segRow("has_drive") = hasDrive
            segRow("segment_group_yn") = "N"
            segRow("name") = segRow("user_tag_ident")
            segRow("rstat_type_code") = 1
            segRow("severity_rank") = -1 'allows overview to bubble up to closest segment.
            ' Pending mode is taken from the application state at save time, not at form open.
            If UI.activeSelection.appMode = AppMode.Pending Then
                segRow("lc_IsPending") = 1
            Else
                segRow("lc_IsPending") = 0
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only for segments: builds one link row from its template, with a UTC timestamp and site, and
    ''' creates it; any failure is ignored.
    ''' </summary>
    Private Sub addEAMonFolder(ByVal segment_site As String, ByVal segment_uuid As String, ByVal eam_UUID As String)
        Dim driveRow As DataRow
        Dim eamFolderDS As New DataSet

        If _setUpSegmentType = 0 Then
            Try
                eamFolderDS = PdO.getEAMOnSegmentTemplate
                driveRow = eamFolderDS.Tables(0).NewRow
                driveRow("eam_UUID") = eam_UUID
                driveRow("segment_site") = segment_site
                driveRow("segment_uuid") = segment_uuid
                driveRow("gmt_last_updated") = General.convertTestDateTime(Now.ToUniversalTime, 0)
                driveRow("last_upd_db_site") = segment_site
                driveRow("last_upd_db_id") = 1
                driveRow("rstat_type_code") = 1
                driveRow("lc_IsPending") = 0
                eamFolderDS.Tables(0).Rows.Add(driveRow)
                PdO.createEamOnSegment(eamFolderDS)
            Catch ex As Exception
            End Try
        End If

    End Sub


    ''' <summary>
    ''' The radio buttons sit in their own panel so they form an exclusive pair apart from other
    ''' controls. Their Boolean tags tell RadioButton_SelectedChanged and SetRadioButtons which is
    ''' which, and keep-current starts checked.
    ''' </summary>
    Private Sub AddLocationRadialsToStaticTabs(ByVal tab_page As TabPage, ByVal row_position As Integer)
        Dim locationPanel As New Panel
        Dim useCurrentLocationRB As New RadioButton
        Dim changeCurrentLocationRB As New RadioButton

        useCurrentLocationRB.Checked = True
        changeCurrentLocationRB.Checked = False


        locationPanel.Location = New Point(30, row_position)
        useCurrentLocationRB.Location = New Point(5, 5)
        changeCurrentLocationRB.Location = New Point(5, 35)
        locationPanel.Size = New Size(410, 67)
        useCurrentLocationRB.Size = New Size(400, 16)
        changeCurrentLocationRB.Size = New Size(400, 16)
        useCurrentLocationRB.Text = MultiLang.Translate("Click to keep current destination location")
        changeCurrentLocationRB.Text = MultiLang.Translate("Click to change destination location")
        locationPanel.BorderStyle = BorderStyle.Fixed3D

        useCurrentLocationRB.Tag = False
        changeCurrentLocationRB.Tag = True

        AddHandler useCurrentLocationRB.Click, AddressOf RadioButton_SelectedChanged
        AddHandler changeCurrentLocationRB.Click, AddressOf RadioButton_SelectedChanged

        locationPanel.Controls.Add(useCurrentLocationRB)
        locationPanel.Controls.Add(changeCurrentLocationRB)
        tab_page.Controls.Add(locationPanel)

    End Sub

    ''' <summary>
    ''' No children gives 1. With no selected id, relative mode gives count plus one, and absolute
    ''' mode gives the highest existing value plus one. With a selected id, relative mode gives its
    ''' rank among siblings and absolute mode gives its own value. Any failure, such as an unknown
    ''' id, gives 1.
    ''' </summary>
    Private Function GetSegmentOrderingSeq(ByVal site_id As String, ByVal parent_segment_uuid As String, Optional ByVal selected_segment_uuid As String = "", Optional get_relative_ordering_seq As Boolean = False) As Integer
        Dim seg_child_tbl As DataTable
        Dim dsetSegChild As DataSet
        Dim segChildRow As DataRow
        Dim orderingSeq As Integer
        Try
            dsetSegChild = PdO.getSegmentChildrenList(site_id, parent_segment_uuid)
            seg_child_tbl = dsetSegChild.Tables("segment_children")

            If seg_child_tbl.Rows.Count < 1 Then
                orderingSeq = 1
            ElseIf selected_segment_uuid = "" Then
                'This should get the last segment so that the new segment gets the last positition 
                If get_relative_ordering_seq Then
                    orderingSeq = seg_child_tbl.Rows.Count + 1
                Else
                    ' Starting from the first row, each row whose value is at least the running
                    ' result lifts it to that value plus one. With 3, 1, 5 this gives 4, stays 4,
                    ' then 6, which is the maximum plus one.
                    Dim largestSeq As Integer = CInt(seg_child_tbl.Rows(0).Item("ordering_seq"))
                    For Each segChildRow In seg_child_tbl.Rows
                        If segChildRow.Item("ordering_seq") >= largestSeq Then
                            largestSeq = segChildRow.Item("ordering_seq") + 1
                        End If
                    Next
                    orderingSeq = largestSeq
                End If
            Else
                'this picks the highest ordering sequence in the selected tree order 
                Dim selectedSegmentRow() As DataRow
                If get_relative_ordering_seq Then
                    orderingSeq = 0
                    selectedSegmentRow = seg_child_tbl.Select("segment_uuid = '" & selected_segment_uuid & "'")
                    Dim selectedOrderingSeq As Integer
                    selectedOrderingSeq = selectedSegmentRow(0).Item("ordering_seq")
                    For Each segChildRow In seg_child_tbl.Rows
                        ' Counting siblings at or below the selected value gives its 1-based
                        ' position; values 2, 4, 7 with 4 selected give 2.
                        If segChildRow.Item("ordering_seq") <= selectedOrderingSeq Then
                            orderingSeq += 1
                        End If
                    Next
                Else
                    selectedSegmentRow = seg_child_tbl.Select("segment_uuid = '" & selected_segment_uuid & "'")
                    orderingSeq = selectedSegmentRow(0).Item("ordering_seq")
                End If
            End If
        Catch ex As Exception
            orderingSeq = 1 'if for some reason it does not register a child then it should automatically take the first position
        End Try
        Return orderingSeq
    End Function

    ''' <summary>
    ''' Links the new segment under its parent at the last position. Clearing first keeps a repeated
    ''' Apply after a failure from adding a second link row.
    ''' </summary>
    Private Sub FillOutSegmentChild()
        _dsNewSegment.Tables("segment_children").Rows.Clear()
        Dim chartChildRow As DataRow = _dsNewSegment.Tables("segment_children").NewRow
        Dim seg_order_seq As Integer = GetSegmentOrderingSeq(_siteCode, _parentSegmentUUID)
        chartChildRow("segment_uuid") = _parentSegmentUUID
        chartChildRow("ordering_seq") = seg_order_seq
        chartChildRow("lc_top_sg") = 0

        chartChildRow("rstat_type_code") = 1
        If UI.activeSelection.appMode = AppMode.Pending Then
            chartChildRow("lc_ispending") = 1
        Else
            chartChildRow("lc_ispending") = 0
        End If
        _dsNewSegment.Tables("segment_children").Rows.Add(chartChildRow)
    End Sub
    ''' <summary>
    ''' Cleared first for the same reason as the child link. This row is always written as not
    ''' pending, whatever the application mode.
    ''' </summary>
    Private Sub FillOutSegmentOnSite()
        _dsNewSegment.Tables("q_belmemex_sg_on_site_tmp").Rows.Clear()
        Dim newSegmentOnSiteRow As DataRow = _dsNewSegment.Tables("q_belmemex_sg_on_site_tmp").NewRow
        newSegmentOnSiteRow("site_code") = _siteCode
        newSegmentOnSiteRow("rstat_type_code") = 1
        newSegmentOnSiteRow("lc_ispending") = 0

        _dsNewSegment.Tables("q_belmemex_sg_on_site_tmp").Rows.Add(newSegmentOnSiteRow)

    End Sub
    ''' <summary>
    ''' Keeps the drive row only for a segment with Has Drive checked, stamping it with UTC time,
    ''' the site, status and a pending flag of "1". In every other case, folders included since they
    ''' have no checkbox, the row is removed so no drive record is saved.
    ''' </summary>
    Private Sub FillOutDriveOnSegment()
        If Not _hasDriveCB Is Nothing Then
            If _hasDriveCB.Checked Then
                If _setUpSegmentType = 0 Then 'means it is not set up as folder
                    Try
                        Dim final_update_time As String = "", nowTime As DateTime = Date.Now.ToUniversalTime
                        final_update_time = General.convertTestDateTimeStandardFormat(nowTime.ToString, 0)
                        Dim selectedDriveAssetType As dynamicCBItem = _driveAssetCBL.SelectedItem
                        With _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows(0)
                            .Item("gmt_last_updated") = final_update_time
                            .Item("last_upd_db_site") = _siteCode
                            .Item("last_upd_db_id") = "1"
                            .Item("rstat_type_code") = "1"
                            .Item("lc_isPending") = "1"
                        End With
                    Catch ex As Exception

                    End Try
                End If
            Else
                _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows.Clear()
            End If
        Else
            _dsNewSegment.Tables("q_belmemex_drive_on_sg_tmp").Rows.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Does nothing without the new-asset right. Otherwise, only while change-destination is
    ''' chosen, it re-reads the parent from the current navigator selection and refreshes the
    ''' Location box text and tooltip.
    ''' </summary>
    Public Sub UpdateLocation()
        Try
            If UI.ActiveSelection.agentrights.checkRights(agentRightsEnum.newAsset, False) = False Then
                InformUser.ProgramError("Not authorized to create new assets for this site.", MultiLang.Translate("Not Authorized"))
                Exit Sub
            End If
            If _allowDesLocUpdate Then
                Select Case UI.activeselection.nodetype.ToString
                    Case "segment"
                        _parentSegmentType = UI.ActiveSelection.segment.sg_type_code
                        _parentName = UI.ActiveSelection.segment.name
                        _parentSegmentUUID = UI.ActiveSelection.segment.segment_uuid
                        _siteCode = UI.ActiveSelection.segment.segment_site
                        _parentIsSite = False

                    Case "site"
                        _parentSegmentType = 0
                        _parentName = UI.ActiveSelection.site.site_name
                        _parentSegmentUUID = UI.ActiveSelection.site.virtual_segment_uuid
                        _siteCode = UI.ActiveSelection.site.site_code
                        _parentIsSite = True

                    Case "asset"
                        _parentSegmentUUID = ActiveAsset.asset_segment_uuid
                        _siteCode = ActiveAsset.asset_segmentsite
                        _parentSegmentType = GetSegmentTypeCode(_parentSegmentUUID)
                        ' Set before GetSegmentName because a previous site selection may have
                        ' left it True, which would send the lookup to the site list.
                        _parentIsSite = False
                        _parentName = GetSegmentName(_siteCode, _parentSegmentUUID)
                End Select
                For Each csTabPage As TabPage In TabControl1.Controls
                    For Each cntrl As Object In csTabPage.Controls
                        If TypeOf cntrl Is TextBox Then
                            ' Exit For only leaves the inner loop, so later tabs are still
                            ' scanned; only the Identification tab has a Location box.
                            If cntrl.Tag.field = "Location" Then
                                If _toolTip1 IsNot Nothing Then
                                    _toolTip1.RemoveAll()
                                Else
                                    _toolTip1 = New ToolTip()
                                End If
                                ' This tooltip path includes the parent name, while the one built
                                ' with the tab passes an empty name.
                                _toolTip1.SetToolTip(cntrl, General.GetDisplayPathIncludingSegment(PdO, _siteCode, _parentSegmentUUID, _parentName))
                                cntrl.Text = _parentName
                                Exit For
                            End If
                        End If
                    Next
                Next
            End If


        Catch ex As Exception
            Debug.DisplayError(ex)
            MessageBox.Show(MultiLang.Translate("Error changing Folder location"), MultiLang.Translate("Add Segment"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Folders pass without any check, and so does a segment when the window has no PdMAEYE link box
    ''' (this window builds none; Edit Folder links one). Any exception counts as nothing selected
    ''' and is followed by the prompt.
    ''' </summary>
    Private Function CheckForEAMSelection() As Boolean
        Dim eamSelected As Boolean
        Try
            If _setUpSegmentType = 1 Then
                Return True
            End If
            ' AndAlso keeps _eamCBL from being read when no checkbox exists.
            If _eamCheckBox IsNot Nothing AndAlso _eamCheckBox.Checked Then
                If _eamCBL.SelectedIndex >= 0 Then
                    eamSelected = True
                Else
                    eamSelected = False
                End If
            Else
                eamSelected = True
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            eamSelected = False
        End Try
        If Not eamSelected Then
            Dim confirmEAM As DialogResult = MessageBox.Show(MultiLang.TranslateFormat("No PdMAEYE has been selected. Please select a PdMAEYE to link to this segment", Chr(13)), MultiLang.Translate("Select PdMAEYE"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        End If
        Return eamSelected
    End Function

    ''' <summary>
    ''' Validates the name with the sanitizer first, then looks for a sibling under the parent with
    ''' the same exact name, only when the sibling list carries that column. An empty name makes
    ''' CStr fail on DBNull, which counts as a duplicate. On a duplicate the user can keep the name
    ''' (Yes) or return to the Name box (No).
    ''' </summary>
    Private Function CheckForSameName() As Boolean
        Dim sameNameCorrect As Boolean
        Try
            Dim segmentName As String = CStr(_dsNewSegment.Tables("q_belmemex_sg_tmp").Rows(0).Item("user_tag_ident"))
            Dim validText As Boolean = stringSanitizer.IsValidString(segmentName)
            If Not validText Then
                MessageBox.Show(MultiLang.Translate("Name entry is invalid"), MultiLang.Translate("Invalid entry"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            Dim dsetSegChild As DataSet = PdO.getSegmentChildrenList(_siteCode, _parentSegmentUUID)
            Dim segNameExists As Boolean = dsetSegChild.Tables("segment_children").Columns.Contains("user_tag_ident")
            If segNameExists Then
                Dim dsetSegChildRow() As DataRow = dsetSegChild.Tables("segment_children").Select("user_tag_ident='" & segmentName & "'")
                If dsetSegChildRow.Length > 0 Then
                    sameNameCorrect = False
                Else
                    sameNameCorrect = True
                End If
            Else
                sameNameCorrect = True
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            sameNameCorrect = False
        End Try
        If Not sameNameCorrect Then
            Dim confirmName As DialogResult = MessageBox.Show(MultiLang.TranslateFormat("A Folder on this location has the same name.{0}Do you want to still keep the new Folder name?", Chr(13)), MultiLang.Translate("Duplicate Name"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If confirmName = DialogResult.Yes Then
                sameNameCorrect = True
            ElseIf confirmName = DialogResult.No Then
                FocusToTextBox("user_tag_ident")
                sameNameCorrect = False
            End If
        End If
        Return sameNameCorrect
    End Function

    ''' <summary>
    ''' Switches to the tab holding the first text box bound to the field and focuses it; if no box
    ''' matches, nothing happens.
    ''' </summary>
    Private Sub FocusToTextBox(ByVal field_name As String)
        For Each csTabPage As TabPage In TabControl1.Controls
            For Each cntrl As Object In csTabPage.Controls
                If TypeOf cntrl Is TextBox Then
                    If cntrl.Tag.field = field_name Then
                        TabControl1.SelectedTab = csTabPage
                        cntrl.Focus()
                        Exit Sub
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Result is set through the function name. For a site it fetches the site list for the id and
    ''' checks that any row came back; for a segment it fetches the segment by id. Lookup failures
    ''' count as missing, and the user is told the destination is gone.
    ''' </summary>
    Private Function CheckParentInDataBase(ByVal site_id As String, ByVal segment_uuid As String) As Boolean
        Try
            Dim dsetSegment As DataSet
            If _parentIsSite Then
                dsetSegment = PdO.getSitesList(site_id)
                Dim siteList() As DataRow = dsetSegment.Tables("site").Select("site_code = '" & site_id & "'")
                If dsetSegment.Tables("site").Rows.Count < 1 Then
                    CheckParentInDataBase = False
                Else
                    CheckParentInDataBase = True
                End If
            Else
                dsetSegment = PdO.getSegment(segment_uuid)
                If dsetSegment.Tables("segment").Rows.Count < 1 Then
                    CheckParentInDataBase = False
                Else
                    CheckParentInDataBase = True
                End If
            End If
        Catch ex As Exception
            CheckParentInDataBase = False
            Debug.DisplayError(ex, "")
        End Try
        If Not CheckParentInDataBase Then
            MessageBox.Show(MultiLang.Translate("The destination location no longer exists."), MultiLang.Translate("Invalid Location"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Function

    ''' <summary>
    ''' The source is chosen by _parentIsSite, not by the arguments, so callers must set that field
    ''' to match. A site name comes from the matching site row and a segment name from the first
    ''' returned row. Any failure returns an empty string.
    ''' </summary>
    Private Function GetSegmentName(ByVal segment_site As String, ByVal segment_uuid As String) As String
        GetSegmentName = ""
        Try
            Dim dsetSegment As DataSet
            If _parentIsSite Then
                dsetSegment = PdO.getSitesList(segment_site)
                Dim segmentRow As DataRow
                For Each segmentRow In dsetSegment.Tables("site").Rows
                    If segmentRow("site_code") = segment_site Then
                        GetSegmentName = segmentRow("user_tag_ident")
                        Exit For
                    End If
                Next
            Else
                dsetSegment = PdO.getSegment(segment_uuid)
                GetSegmentName = dsetSegment.Tables("segment").Rows(0).Item("user_tag_ident")
            End If
        Catch ex As Exception
            GetSegmentName = ""
        End Try
    End Function

    ''' <summary>
    ''' No exception handling here: a missing segment raises to the caller, whose handler reports it
    ''' (formInitialize also disables OK and Apply).
    ''' </summary>
    Private Function GetSegmentTypeCode(ByVal segment_uuid As String) As Integer
        Dim dsetSegment As DataSet = PdO.getSegment(segment_uuid)
        Dim segTypeCode As Integer = dsetSegment.Tables("segment").Rows(0).Item("sg_type_code")
        GetSegmentTypeCode = segTypeCode
    End Function

    ''' <summary>
    ''' Looks inside every panel on every tab and calls Select on each radio button whose tag is
    ''' False, the keep-current choice.
    ''' </summary>
    Private Sub SetRadioButtons()
        For Each csTabPage As TabPage In TabControl1.Controls
            For Each cntrl As Object In csTabPage.Controls
                If TypeOf cntrl Is Panel Then
                    For Each cntrlInner As Object In cntrl.Controls
                        If TypeOf cntrlInner Is RadioButton Then
                            If cntrlInner.tag = False Then
                                cntrlInner.Select()
                            End If
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Checks only the direct children of each tab, so controls inside panels are skipped. The
    ''' first required text box that is empty, or required combo with no selection and no text,
    ''' switches to its tab, warns, focuses it and returns False. Any exception also returns False.
    ''' </summary>
    Private Function CheckRequired() As Boolean
        Try
            For Each csTabPage As TabPage In TabControl1.Controls
                For Each cntrl As Object In csTabPage.Controls
                    If TypeOf cntrl Is TextBox Then
                        If cntrl.Tag.required = True And cntrl.Text = "" Then
                            TabControl1.SelectedTab = csTabPage
                            MessageBox.Show(MultiLang.Translate("Please fill out all required fields."), MultiLang.Translate("Required Field"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            cntrl.Focus()
                            Return False
                        End If
                    ElseIf TypeOf cntrl Is ComboBox Then
                        If cntrl.Tag.required = True And cntrl.SelectedItem Is Nothing Then
                            If cntrl.Text = "" Then
                                TabControl1.SelectedTab = csTabPage
                                MessageBox.Show(MultiLang.Translate("Please fill out all required fields."), MultiLang.Translate("Required Field"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                cntrl.Focus()
                                Return False
                            End If
                        End If
                    End If
                Next
            Next
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Screen.FromPoint uses the position before the move, so the form opens on whichever screen
    ''' that point falls on.
    ''' </summary>
    Private Sub FormAddSegment_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Determine the screen the form is displayed on.
        Dim currentScreen As Screen = Screen.FromPoint(Me.Location)
        ' Places the top-left corner at half the working area's width and a third of its height,
        ' offset by the working area's origin. Example at the origin: 1920 x 1040 gives (960, 347)
        ' after rounding.
        Me.Location = New Point(currentScreen.WorkingArea.Left + currentScreen.WorkingArea.Width / 2, currentScreen.WorkingArea.Top + currentScreen.WorkingArea.Height / 3)
    End Sub

End Class
End Namespace
