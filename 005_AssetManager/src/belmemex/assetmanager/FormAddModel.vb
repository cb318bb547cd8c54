' Collects the data for a new, copied or edited equipment model in a Windows form and keeps it in
' the DataSet _dsModelTemplate, which the OK and Apply buttons hand on through AddModel. Choosing
' a class reloads the type list, and choosing a type drops the template and every tab page, after
' a warning when entered data would be lost. Each generated label, text box, combo box and date
' picker has a NamePlateTag in its Tag that names a DataRow and a column. The key, focus and
' selection handlers check input against that row's min_value, max_value and decimal_point before
' writing it back. In copy or edit mode the values come from _dsCopyModel or _dsEditModel and are
' written into the template rows as the controls are built, while CheckRequired and
' SetDefaultAAFromGlobal prepare the data for saving.
Imports belmemex.util.methodInterfaceObjects
Imports belmemex.util.BelmemexTimeZoneInformation

Imports ZenroLin.DBI
Imports ZenroLinVB

Imports C1.Win.C1Chart

Namespace belmemex.assetmanager
Partial Public Class FormAddModel
    Inherits BelmemexForm

#Region "Field Members"

    ''' <summary>
    ''' Taken once per form from AssetInterface.GetInstance when the form is constructed.
    ''' </summary>
    Private _assetInterface As AssetInterface = AssetInterface.GetInstance
    ''' <summary>
    ''' Declared with no type, so the TextBox_ComboBox_NumbersOnly calls made on it in the two
    ''' numeric KeyPress handlers are bound at run time.
    ''' </summary>
    Private _charting
    Private _parentRef As FormManageModels
    ''' <summary>
    ''' Holds the selected type's belmemex_as_type_id as a string. FillOutTSNumData passes it to
    ''' getTestSetupBelmeMexGlobal, so a type must have been chosen before that runs.
    ''' </summary>
    Private _assetType As String
    ''' <summary>
    ''' Set from the chosen type together with _assetDBSite and _assetDBID, and copied into each new
    ''' model row by AddStaticData; all three are overwritten whenever another type is picked.
    ''' </summary>
    Private _assetTypeCode As String
    Private _assetDBSite As String = ""
    Private _assetDBID As String = ""
    Private _modelDBSite As String = ""
    Private _modelDBID As String = ""
    ''' <summary>
    ''' An empty ID means the model has not been saved yet, and only then does a type change ask
    ''' before it discards entered data.
    ''' </summary>
    Private _modelID As String = ""
    ''' <summary>
    ''' The working DataSet (model, manufacturer, model_num_tmp, model_chr_tmp and the q_belmemex_ts
    ''' tables) that every bound control writes into. It is set to Nothing on each class or type
    ''' change, and its HasChanges decides whether the user is warned first.
    ''' </summary>
    Private _dsModelTemplate As DataSet
    ''' <summary>
    ''' Read only while controls are being created: it makes the static text boxes read-only and
    ''' disables the manufacturer list.
    ''' </summary>
    Private _readOnly As Boolean = False
    Private _util As Util = New Util
    Private _tabPageIdentification As TabPage
    Private _tabPageManufacturer As TabPage
    ''' <summary>
    ''' Field definitions. initializeStaticTabs reads the isupdateable and required flags of the
    ''' model-table rows named user_tag_ident, lc_model_number and lc_revision_number, and each of
    ''' those rows must be present or indexing (0) throws.
    ''' </summary>
    Private _dataDefDS As DataSet
    ''' <summary>
    ''' Both ids stay -1 until setActive stores the values passed to it.
    ''' </summary>
    Private _belmemexASClassID As Integer = -1
    Private _belmemexASTypeID As Integer = -1
    ''' <summary>
    ''' _segmentSite and _segmentUUID build the tooltip path shown on the asset_org_site box;
    ''' _segmentSite alone is also the site searched by doesSameModelNameExist.
    ''' </summary>
    Private _segmentUUID As String
    Private _segmentSite As String
    ''' <summary>
    ''' When both flags are set, copy wins in GetAssetFieldValue, numRowDataLoop, chrRowDataLoop and
    ''' addManuControlsToStaticTabs, because each of them tests _isCopy first.
    ''' </summary>
    Private _isCopy As Boolean
    Private _dsCopyModel As DataSet
    Private _isEdit As Boolean
    Private _dsEditModel As DataSet
    ''' <summary>
    ''' Searched by setTestLocationNotAssigned; its first table must hold every column named in that
    ''' method's filter.
    ''' </summary>
    Private _pdmatestLocationItems As DataSet
    ''' <summary>
    ''' HighlightFirstEditable does nothing until this flag is True.
    ''' </summary>
    Private _tabsInitialized As Boolean
    ''' <summary>
    ''' The last index whose type loaded successfully; it is put back when the user declines a type
    ''' change, so the list shows the previous choice again.
    ''' </summary>
    Private _assetTypeSelectedIndex As Integer
    Private _assetClassSelectedIndex As Integer
    ''' <summary>
    ''' Re-entry guards: putting SelectedIndex back after a refusal raises SelectedIndexChanged
    ''' again, and the set flag makes that nested call return at once.
    ''' </summary>
    Private _inAssetTypeChange As Boolean
    Private _inAssetClassChange As Boolean
    ''' <summary>
    ''' Only the most recent picker made by addGMTReceivingToStaticTabs is kept here, and the Clear
    ''' menu item acts on that one picker.
    ''' </summary>
    Private _dtpGMTReceiving As clsDateTimePicker
    ''' <summary>
    ''' Replaced by the global set returned from the "setmodelaa" call in SetDefaultAAFromGlobal
    ''' when that component is registered.
    ''' </summary>
    Private _dsGlobalAA As DataSet
    ''' <summary>
    ''' Filled by SetDefaultAAFromGlobal with one row per measurement location taken from the global
    ''' set.
    ''' </summary>
    Private _modelAA As DataSet
    ''' <summary>
    ''' TextBoxNumData_KeyUp sets this False after showing the range message, so the LostFocus that
    ''' follows the same entry does not show it again; TextBoxNumData_LostFocus sets it back to
    ''' True.
    ''' </summary>
    Private _showOutOfRangePopUp As Boolean = True
    ''' <summary>
    ''' When it holds a text box, TextBoxNumData_LostFocus copies some stored values into it and
    ''' into its row's data_value.
    ''' </summary>
    Private _osTB As TextBox = Nothing

#End Region

#Region "Add Model Form Public methods"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="FormAddModel"/> class.
    ''' </summary>
    ''' <param name="ref_objects">The ref_objects.</param>
    Public Sub New(ByRef ref_objects As ReferenceObjects)

        ' This call is required by the Windows Form Designer.
        ' ReSharper disable once RedundantBaseConstructorCall
        MyBase.New(ref_objects, True)
        InitializeComponent()
        ' In simplified mode OK and Cancel are hidden, which leaves Apply as the button that saves
        ' while the form stays open.
        If UI.RunningInSimplified Then
            btnOk.Visible = False
            btnCancel.Visible = False
        End If
        'Add any initialization after Me.InitializeComponent() call

    End Sub

    ''' <summary>
    ''' set belmemex_as_class_id and belmemex_as_type_id
    ''' </summary>
    ''' <param name="class_id"></param>
    ''' <param name="type_id"></param>
    Public Sub setActive(class_id As String, type_id As String)
        '--- store for later use in asset dataset to update
        _belmemexASClassID = CInt(class_id)
        ' CInt throws InvalidCastException for text that is not numeric and rounds decimal text to
        ' a whole number, with halves going to the even neighbour, so "2.5" is stored as 2.
        _belmemexASTypeID = CInt(type_id)

    End Sub

    ''' <summary>
    ''' The setter discards every assignment, so setting this property has no effect and the getter
    ''' always hands back the base class's value.
    ''' </summary>
    Public Overrides Property MaximumSize As Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(value As Size)
        End Set
    End Property

    Public Property setParentRef() As FormManageModels
        Get
            Return _parentRef
        End Get
        Set(value As FormManageModels)
            _parentRef = value
        End Set
    End Property

#End Region

#Region "Add Asset Form Private Methods"
    Public Property setModelID() As String
        Get
            Return _modelID
        End Get
        Set(value As String)
            _modelID = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before a type is chosen and the tabs are built; controls that already exist do
    ''' not change when it is set later.
    ''' </summary>
    Public Property setReadOnly() As Boolean
        Get
            Return _readOnly
        End Get
        Set(value As Boolean)
            _readOnly = value
        End Set
    End Property

    Public Property setModelDBSite() As String
        Get
            Return _modelDBSite
        End Get
        Set(value As String)
            _modelDBSite = value
        End Set
    End Property

    Public Property setModelDBID() As String
        Get
            Return _modelDBID
        End Get
        Set(value As String)
            _modelDBID = value
        End Set
    End Property

    Public Property setAssetDBSite() As String
        Get
            Return _assetDBSite
        End Get
        Set(value As String)
            _assetDBSite = value
        End Set
    End Property

    Public Property setAssetDBID() As String
        Get
            Return _assetDBID
        End Get
        Set(value As String)
            _assetDBID = value
        End Set
    End Property

    Public Property setAssetTypeCode() As String
        Get
            Return _assetTypeCode
        End Get
        Set(value As String)
            _assetTypeCode = value
        End Set
    End Property

    ''' <summary>
    ''' Occurs when [as type selected index changed].
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub cboAssetType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboModelType.SelectedIndexChanged
        ' The wait cursor stays up until the end of the handler, including the early returns that
        ' reset it themselves.
        Me.Cursor = Cursors.WaitCursor
        ' Defaults to Yes, so when no prompt is shown (no template yet, no changes, or an already
        ' saved model with a non-empty _modelID) the change goes ahead.
        Dim result As DialogResult = Windows.Forms.DialogResult.Yes
        Try
            ' A nested call returns here without clearing the flag; the outer call that set it
            ' clears it at the end.
            If Me._inAssetTypeChange Then
                Return
            End If
            _inAssetTypeChange = True
            If _dsModelTemplate Is Nothing = False Then
                If _dsModelTemplate.Tables.Count > 0 Then
                    If _dsModelTemplate.HasChanges Then
                        If _modelID = "" Then
                            result = MessageBox.Show(MultiLang.TranslateFormat("This will cause you to lose all information you have entered! {0}Do you wish to continue?", Chr(13)), MultiLang.Translate("New Asset Type"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                        End If
                        ' Declining restores the previous index. The SelectedIndexChanged raised
                        ' by that restore is stopped by the guard, which is cleared only after
                        ' this assignment.
                        If result = Windows.Forms.DialogResult.No Then
                            cboModelType.SelectedIndex = _assetTypeSelectedIndex
                            _inAssetTypeChange = False
                            Me.Cursor = Cursors.Default
                            Return
                        End If
                    End If
                End If
            End If

            ' Each list entry is a ComboBox used as a holder whose Tag carries an AsType; a
            ' missing Tag gives an empty AsType whose four fields are all Nothing.
            Dim as_type As AsType = If(cboModelType.SelectedItem.tag, New AsType)

            _assetTypeCode = as_type.As_Type_Code
            _assetType = as_type.belmemex_as_type_id
            _assetDBSite = as_type.as_db_site
            _assetDBID = as_type.as_db_id

            'new template stuff

            Me.TabControl1.Controls.Clear()
            ' The tab pages are removed and the template is dropped before initNPtabs is called,
            ' so the rebuild starts with an empty tab control and no template.
            _dsModelTemplate = Nothing
            ' DoEvents lets pending window messages, such as the repaint of the emptied tab
            ' control, run before initNPtabs; other queued events can also run at this point.
            Application.DoEvents()
            ' set controls
            btnOk.Enabled = True
            btnApply.Enabled = True
            initNPtabs()

            ' Stored only after everything above succeeded, so a later refusal goes back to the
            ' last type that actually loaded.
            _assetTypeSelectedIndex = cboModelType.SelectedIndex
        Catch ex As Exception
            ' An exception here is dropped without a message; the guard and the cursor are still
            ' reset after the Try block.
            _inAssetTypeChange = False
        End Try
        _inAssetTypeChange = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cboAssetClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboModelClass.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor

        Try
            Dim result As DialogResult
            ' get selected class and store value
            Dim as_class_id As String = CStr(sender.SelectedItem.tag)
            ' The Tag holds the class id and the Text the class name, as set by initCboAssetClass;
            ' both are read before the re-entry check.
            Dim as_class_code As String = CStr(sender.SelectedItem.text)
            If Me._inAssetClassChange Then
                Return
            End If
            _inAssetClassChange = True
            If _dsModelTemplate Is Nothing = False Then
                If _dsModelTemplate.Tables.Count > 0 Then
                    If _dsModelTemplate.HasChanges Then
                        ' Unlike the type handler, this asks whenever the template has changes,
                        ' whatever _modelID holds.
                        result = MessageBox.Show(MultiLang.TranslateFormat("This will cause you to lose all information you have entered! {0}Do you wish to continue?", Chr(13)), MultiLang.Translate("New Asset Class"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                        If result = Windows.Forms.DialogResult.No Then
                            cboModelClass.SelectedIndex = _assetClassSelectedIndex
                            _inAssetClassChange = False
                            Me.Cursor = Cursors.Default
                            Return
                        End If
                    End If
                End If
            End If
            ' A new class drops the template and pages, and initCboAssetTypes then reloads the
            ' type list for that class, so a type has to be chosen again.
            Me.TabControl1.Controls.Clear()
            _dsModelTemplate = Nothing
            Application.DoEvents()

            initCboAssetTypes(as_class_id)
            Me.PanelType.Enabled = True
            ' Remembered only on success, so a refused change later returns to the last class that
            ' loaded.
            _assetClassSelectedIndex = Me.cboModelClass.SelectedIndex
        Catch ex As Exception
            ' On failure the class list is shown again, the label of a chosen class is hidden and
            ' emptied, and the type panel is disabled, so the user must pick a class again.
            Call Debug.DisplayError(ex, "")
            '--- display error and reset
            MessageBox.Show(MultiLang.Translate("Error with selected class."), MultiLang.Translate("Asset Class Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.cboModelClass.Visible = True
            Me.lblClass.Enabled = True
            Me.lblAssetClass.Text = ""
            Me.lblAssetClass.Visible = False
            Me.PanelType.Enabled = False
            _inAssetClassChange = False
        End Try
        _inAssetClassChange = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        'call add model
        Dim result As Boolean
        ' The form closes only when AddModel reports success; on failure it stays open with
        ' everything the user entered.
        result = AddModel()

        'if result then close form
        If result Then
            Me.Close()
        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ' Apply saves through the same AddModel but leaves the form open whatever the result.
        AddModel()
    End Sub
    Private Sub ComboBoxNum0_KeyUp(sender As Object, e As KeyEventArgs)
        ' Only Enter commits here; other keys leave the row untouched until focus leaves.
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        ' The previous stored value, used to put the text back when the new entry is refused.
        Dim col_val As String = row(field)
        Dim text_value As String
        text_value = sender.text
        If _util.isNumeric(text_value) Then
            Dim d_val As Double
            d_val = MultiLang.ParseNumberToInvariantCulture(text_value)
            ' A value outside min_value..max_value silently reverts: with min_value 0 and
            ' max_value 100, typing 150 and pressing Enter restores the old text and leaves the
            ' row unchanged.
            If d_val < row("min_value") Then
                sender.text = col_val
            ElseIf d_val > row("max_value") Then
                sender.text = col_val
            Else
                row(field) = d_val
            End If
        Else
            ' Text that _util.isNumeric rejects gets a message, and the previous value is shown
            ' again.
            MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
            sender.Text = col_val
        End If

    End Sub
    Private Sub ComboBoxChr0_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim col_val As String = row(field)
        Dim text_value As String
        text_value = sender.text
        Try
            ' For character fields min_value is a minimum length: with min_value 3, "ab" reverts
            ' and "abc" is stored. The upper limit is enforced while typing by
            ' ComboBoxChr0_KeyPress against max_value.
            If text_value.Length < row("min_value") Then
                sender.text = col_val
            Else
                row(field) = text_value
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Please enter a Character Value"))
            sender.Text = col_val
            Exit Sub
        End Try

    End Sub

    Private Sub ComboBoxNum0_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        ' The selected holder's Tag is an np_value_list row from setupComboBox, or Nothing for the
        ' blank first entry added to optional lists, which clears the field to DBNull.
        Dim np_row As DataRow = sender.SelectedItem.Tag
        If np_row Is Nothing Then
            row(field) = DBNull.Value

        Else
            ' This numeric list stores the entry's np_value_id parsed as a number, whereas
            ' ComboBoxNum2_SelectedIndexChanged stores the parsed np_value itself.
            row(field) = MultiLang.ParseNumberToInvariantCulture(np_row("np_value_id"))

        End If

    End Sub
    Private Sub ComboBoxChr0_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim np_row As DataRow = sender.SelectedItem.Tag
        If np_row Is Nothing Then
            row(field) = DBNull.Value
        Else
            ' Character lists store the entry's np_value_id rather than the text the user sees.
            row(field) = np_row("np_value_id")
        End If

    End Sub
    Private Sub ComboBoxNum2_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim np_row As DataRow = sender.SelectedItem.Tag
        If np_row Is Nothing Then
            row(field) = DBNull.Value

        Else
            ' Here the shown value, np_value, is parsed and stored instead of its id.
            row(field) = MultiLang.ParseNumberToInvariantCulture(np_row("np_value"))


        End If
    End Sub
    Private Sub ComboBoxChr2_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim np_row As DataRow = sender.SelectedItem.Tag
        If np_row Is Nothing Then
            row(field) = DBNull.Value
        Else
            ' Stores np_value_id under the same rule as ComboBoxChr0_SelectedIndexChanged.
            row(field) = np_row("np_value_id")

        End If
    End Sub
    Private Sub ComboBoxNum0_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row

        ' The key is dropped when _charting.TextBox_ComboBox_NumbersOnly returns False; the row's
        ' decimal_point is passed in and the third argument is left at its default.
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , row("decimal_point"))

    End Sub
    Private Sub ComboBoxChr0_KeyPress(sender As Object, e As KeyPressEventArgs)

        Dim tag As NamePlateTag = sender.tag
        Dim col_val As String = sender.Text
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        ' For character fields max_value is a maximum length: once the text holds max_value
        ' characters, printable keys are dropped while control keys such as Backspace still pass,
        ' so with max_value 10 the eleventh letter is refused.
        If col_val.Length >= row("max_value") And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
        Exit Sub

    End Sub
    Private Sub ComboBoxNum0_LostFocus(sender As Object, e As EventArgs)
        ' ContainsFocus is still true when focus only moved to a child of the same control, so the
        ' value is not checked until focus really leaves.
        If sender.ContainsFocus = True Then Exit Sub
        Dim tag As NamePlateTag = sender.tag
        Dim text_value As String
        text_value = sender.Text
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim col_val As String
        ' DBNull turns into an empty string so it can be put back into the text when a new entry
        ' is refused.
        If row(field) Is DBNull.Value Then
            col_val = ""
        Else
            col_val = row(field)
        End If

        ' Emptying the text clears the field; the write is skipped when the field is already
        ' DBNull.
        If text_value = "" Then
            If Not row(field) Is DBNull.Value Then
                row(field) = DBNull.Value
            End If
        ElseIf _util.isNumeric(sender.Text) Then
            Dim d_val As Double
            d_val = MultiLang.ParseNumberToInvariantCulture(text_value)
            If d_val < row("min_value") Then
                sender.text = col_val
            ElseIf d_val > row("max_value") Then
                sender.text = col_val
            Else
                row(field) = d_val
            End If
        Else
            MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
            sender.Text = col_val
        End If

    End Sub
    Private Sub ComboBoxChr0_LostFocus(sender As Object, e As EventArgs)
        ' Same focus rule as ComboBoxNum0_LostFocus.
        If sender.ContainsFocus = True Then Exit Sub

        Dim tag As NamePlateTag = sender.tag
        Dim text_value As String
        text_value = sender.Text
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim col_val As String
        If row(field) Is DBNull.Value Then
            col_val = ""
        Else
            col_val = row(field)
        End If

        If text_value = "" Then
            If Not row(field) Is DBNull.Value Then
                row(field) = DBNull.Value
            End If

        Else
            Try

                If text_value.Length < row("min_value") Then
                    sender.text = col_val
                Else
                    ' The text is written to the row's data_value column, not to the column named
                    ' by the tag.
                    row("data_value") = text_value
                End If
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Invalid Entry"))
                sender.Text = col_val
            End Try
        End If

    End Sub

    Private Sub TextBoxAsset_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim text_value As String = sender.Text
        Dim row As DataRow = sender.Tag.row
        Dim field As String = sender.Tag.field

        ' Read-only boxes are skipped before the row is touched, so on a read-only form Enter
        ' cannot change the model row.
        If CBool(sender.ReadOnly) Then Exit Sub

        Dim col_val As String
        If row(field) Is DBNull.Value Then
            col_val = ""
        Else
            col_val = row(field)
        End If

        ' Empty text is stored as DBNull and any other text as it stands, with no length or range
        ' check.
        If text_value = "" Then
            row(field) = DBNull.Value
        Else
            row(field) = text_value
        End If
    End Sub
    Private Sub TextBoxAsset_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row

        ' Field names are compared in lower case. lc_criticality is held to four characters: once
        ' four are present, every key except Backspace (character 8) is dropped.
        If tag.field.ToLower = "lc_criticality" Then
            If sender.text.length >= 4 And e.KeyChar <> ChrW(8) Then
                e.Handled = True
            End If
        End If

        If tag.field.ToLower = "lc_revision_number" Then
            ' lc_revision_number accepts only the digits 0 to 9 (character codes 48 to 57) and
            ' Backspace.
            If ((Int(Asc(e.KeyChar)) < 48 Or Int(Asc(e.KeyChar)) > 57) And e.KeyChar <> ChrW(8)) Then
                e.Handled = True
            End If
        End If

    End Sub
    Private Sub TextBoxAsset_LostFocus(sender As Object, e As EventArgs)
        Dim text_value As String = sender.Text
        Dim row As DataRow = sender.Tag.row
        Dim field As String = sender.Tag.field

        ' Same read-only rule as TextBoxAsset_KeyUp. The event also fires for boxes the user never
        ' edited, and their unchanged text is written back to the row.
        If CBool(sender.ReadOnly) Then Exit Sub

        Dim col_val As String
        If row(field) Is DBNull.Value Then
            col_val = ""
        Else
            col_val = row(field)
        End If

        If text_value = "" Then
            If Not row(field) Is DBNull.Value Then
                row(field) = DBNull.Value

            End If
        Else
            row(field) = text_value

        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Commits a numeric nameplate box when focus leaves: empty text clears the field, non-numeric
    ''' text is refused with a message, and numbers are formatted to decimal_point places and
    ''' range-checked. Rows whose eu_type_code is 248 are first scaled by powers of ten into range,
    ''' while other rows keep the previous value when the entry is out of range.
    ''' </summary>
    Private Sub TextBoxNumData_LostFocus(sender As Object, e As EventArgs)
        Dim tag As NamePlateTag = sender.tag
        Dim text_value As String
        text_value = sender.Text
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim col_val As String
        If row(field) Is DBNull.Value Then
            col_val = ""
        Else
            col_val = row(field)
        End If

        If text_value = "" Then
            If Not row(field) Is DBNull.Value Then
                row(field) = DBNull.Value
            End If
        ElseIf _util.isNumeric(sender.Text) Then
            Dim d_val As Double
            d_val = MultiLang.ParseNumberToInvariantCulture(text_value)
            ' FormatNumber rounds only the shown text; d_val keeps every digit, so with
            ' decimal_point 2 an entry of 3.14159 shows 3.14 but stores 3.14159.
            sender.text = FormatNumber(d_val, row("decimal_point"))
            If d_val < row("min_value") Or d_val > row("max_value") Then
                ' The message is skipped when TextBoxNumData_KeyUp already showed it for this
                ' entry, and it is never shown for rows with eu_type_code 248.
                If _showOutOfRangePopUp And Not row("eu_type_code") = 248 Then
                    'PT# 157619679 - Time eu_type MM:SS does not show a pop up when out of range
                    MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", row("min_value"), row("max_value")), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' Reset here so the next out-of-range entry that leaves by focus alone shows the
                ' message again.
                _showOutOfRangePopUp = True
                If row("eu_type_code") = 248 Then
                    'PT# 157619679 - Time eu_type
                    'Suppose min value of a time value type example time_humidity_calibration is 1 and max value is 600 
                    'The user can enter 1 to 5 numbers and we will attempt to place the value in this range.
                    'Values with less than 1 whole unit will be dividing by 10 until they fall in range.
                    'A 3 digit value will be multiplied by 10 until there are at least 3 digits for the division to determine best fit 
                    If d_val > row("max_value") Then
                        ' With min_value 1 and max_value 600, 12345 becomes 1234.5 and then
                        ' 123.45, which is kept. With a narrow range such as 500..600, 1000 falls
                        ' to 100, which is below the minimum and is refused by the check further
                        ' down.
                        Do While (d_val > row("max_value"))
                            d_val /= 10
                        Loop
                    Else
                        ' Reached only when the value was below min_value. Multiplying by ten
                        ' stops at the first value not below min_value, so 0.5 with min_value 1
                        ' becomes 5. Zero or less is left as it is, and is not stored.
                        Do While (d_val > 0 AndAlso d_val < row("min_value"))
                            d_val *= 10
                        Loop
                    End If
                    sender.text = FormatNumber(d_val, row("decimal_point"))
                Else
                    ' For other unit types the box shows the previous stored value again,
                    ' formatted; nothing changes when there was no stored value.
                    If col_val <> "" Then
                        sender.text = FormatNumber(col_val, row("decimal_point"))
                    End If
                End If
            End If
            ' This second check decides what is stored: only a value inside the range, possibly
            ' after the scaling above, reaches the row; otherwise the text reverts to the previous
            ' value, unformatted.
            If d_val < row("min_value") Then
                sender.text = col_val
            ElseIf d_val > row("max_value") Then
                sender.text = col_val
            Else
                row(field) = d_val
                ' Mirroring into _osTB happens only for rows with an_type_code "16" on a model
                ' whose as_type_code is 737, and it needs a first row in the template's model
                ' table.
                If row("an_type_code") = "16" And _dsModelTemplate.Tables("model").Rows(0)("as_type_code") = 737 Then
                    If Not _osTB Is Nothing Then
                        _osTB.Text = sender.text
                        _osTB.Tag.row("data_value") = d_val
                        Application.DoEvents()

                    End If

                End If

            End If

        Else
            MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
            sender.Text = col_val
        End If

    End Sub

    Private Sub TextBoxChrData_LostFocus(sender As Object, e As EventArgs)
        ' Character counterpart of TextBoxNumData_LostFocus: empty text clears the field, text
        ' shorter than min_value reverts, and anything else goes into data_value; the upper length
        ' limit is enforced by TextBoxChrData_KeyPress.
        Dim tag As NamePlateTag = sender.tag
        Dim text_value As String
        text_value = sender.Text
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim col_val As String
        If row(field) Is DBNull.Value Then
            col_val = ""
        Else
            col_val = row(field)
        End If

        If text_value = "" Then
            If Not row(field) Is DBNull.Value Then
                row(field) = DBNull.Value
            End If
        Else
            Try
                If text_value.Length < row("min_value") Then
                    sender.text = col_val
                Else
                    row("data_value") = text_value

                End If
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Invalid Entry"))
                sender.Text = col_val
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Enter-key counterpart of TextBoxNumData_LostFocus, which also keeps two paired nameplate
    ''' rows in step after a value is stored.
    ''' </summary>
    Private Sub TextBoxNumData_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim tag As NamePlateTag = sender.tag
        Dim text_value As String
        text_value = sender.Text
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim col_val As String
        If row(field) Is DBNull.Value Then
            col_val = ""
        Else
            col_val = row(field)
        End If

        If text_value = "" Then
            row(field) = DBNull.Value
        ElseIf _util.isNumeric(sender.Text) Then
            Dim d_val As Double
            d_val = MultiLang.ParseNumberToInvariantCulture(text_value)
            sender.text = FormatNumber(d_val, row("decimal_point"))
            If d_val < row("min_value") Or d_val > row("max_value") Then
                ' Cleared here so the LostFocus that follows this Enter does not repeat the range
                ' message; it is set back to True below when the entry is in range.
                _showOutOfRangePopUp = False
                If Not row("eu_type_code") = 248 Then
                    'PT# 157619679 - Time eu_type does not show a pop up when out of range
                    MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", row("min_value"), row("max_value")), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                If row("eu_type_code") = 248 Then
                    'PT# 157619679 - Time eu_type
                    'Suppose min value of a time value type example time_humidity_calibration is 1 and max value is 600 
                    'The user can enter 1 to 5 numbers and we will attempt to place the value in this range.
                    'Values with less than 1 whole unit will be dividing by 10 until they fall in range.
                    'A 3 digit value will be multiplied by 10 until there are at least 3 digits for the division to determine best fit 
                    If d_val > row("max_value") Then
                        Do While (d_val > row("max_value"))
                            d_val /= 10
                        Loop
                    Else
                        ' With min_value 1 an entry of 0.05 becomes 0.5 and then 5; zero or a
                        ' negative number is left as it is and then refused by the check below.
                        Do While (d_val > 0 AndAlso d_val < row("min_value"))
                            d_val *= 10
                        Loop
                    End If
                    sender.text = FormatNumber(d_val, row("decimal_point"))
                Else
                    If col_val <> "" Then
                        sender.text = FormatNumber(col_val, row("decimal_point"))
                    End If
                End If
            Else
                _showOutOfRangePopUp = True
            End If
            ' Only a value that ends up inside min_value..max_value is stored; anything else puts
            ' back the previous value.
            If d_val < row("min_value") Then
                sender.text = col_val
            ElseIf d_val > row("max_value") Then
                sender.text = col_val
            Else
                row(field) = d_val
                ' Two rows with the same fixed an_db_site and an_db_id 1 are linked: a value
                ' stored for an_type_code 96 is multiplied by 0.746 and sent to the type 61 box,
                ' and one stored for 61 is multiplied by 1.341 and sent to the type 96 box. For
                ' example, 100 in the 96 box sends 74.6 to the 61 box.
                If row("an_db_site") = "0000000000000000" And row("an_db_id") = 1 And row("an_type_code") = 96 Then
                    Dim dConverted As Single = CSng(d_val * 0.746)
                    Dim dCalculatedPointer As TextBox = FindNumTextBox("0000000000000000", 1, 61)
                    ' Setting the partner's Text in code raises no KeyUp, so the update does not
                    ' bounce back into this handler.
                    Call UpdateCalculatedNamePlateField(dCalculatedPointer, dConverted)
                ElseIf row("an_db_site") = "0000000000000000" And row("an_db_id") = 1 And row("an_type_code") = 61 Then
                    Dim dConverted As Single = CSng(d_val * 1.341)
                    Dim dCalculatedPointer As TextBox = FindNumTextBox("0000000000000000", 1, 96)
                    Call UpdateCalculatedNamePlateField(dCalculatedPointer, dConverted)
                End If
            End If
        Else
            MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
            sender.Text = col_val
        End If

    End Sub
    Private Sub TextBoxChrData_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim tag As NamePlateTag = sender.tag
        Dim text_value As String
        text_value = sender.Text
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim col_val As String
        If row(field) Is DBNull.Value Then
            col_val = ""
        Else
            col_val = row(field)
        End If

        ' Unlike the LostFocus version, this writes DBNull even when the field is already null.
        If text_value = "" Then
            row(field) = DBNull.Value
        Else
            Try
                If text_value.Length < row("min_value") Then
                    sender.text = col_val
                Else
                    row("data_value") = text_value
                End If
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Invalid Entry"))
                sender.Text = col_val
            End Try
        End If

    End Sub
    Private Sub TextBoxNumData_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim tag As NamePlateTag = sender.tag
        Dim row As DataRow = tag.row

        ' Same digit filter as ComboBoxNum0_KeyPress, driven by the row's decimal_point.
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , row("decimal_point"))

    End Sub
    Private Sub TextBoxChrData_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim tag As NamePlateTag = sender.tag
        Dim col_val As String = sender.Text
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        ' Same length rule as ComboBoxChr0_KeyPress: max_value is the longest text allowed, and
        ' control keys still pass at the limit.
        If col_val.Length >= row("max_value") And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
        Exit Sub

    End Sub

#Region "Control Property changes"
    Private Sub ManuComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim selected_row As DataRow = sender.SelectedItem.Tag
        Dim tag_row As DataRow = sender.tag.row
        Dim tag_field As String = sender.tag.field
        ' The selected holder's Tag is a manufacturer row; the column named by the tag (lc_manu_id
        ' for the box built here) is copied from it into the model row.
        tag_row(tag_field) = selected_row(tag_field)

    End Sub
#End Region

#Region "Control Click Actions"
    Private Sub onClick_ctxMenuClear(sender As Object, e As EventArgs)

        ' DateTimePicker_ValueChanged clears the bound field when the picker reports DBNull.
        _dtpGMTReceiving.Value = DBNull.Value
    End Sub

#End Region


#End Region

#Region "Control Value Changed Actions"
    Private Sub DateTimePicker_ValueChanged(sender As Object, e As EventArgs)

        ' Read as Object because the picker can report DBNull as well as a date.
        Dim datevalue As Object = sender.Value
        Dim row As DataRow = sender.Tag.row
        Dim field As String = sender.Tag.field
        Dim col_val As String
        If row(field) Is DBNull.Value Then
            col_val = ""
        Else
            col_val = row(field)
        End If

        If datevalue Is DBNull.Value Then
            If Not row(field) Is DBNull.Value Then
                row(field) = DBNull.Value
            End If
        Else
            '--- if use local, convert first
            If UI.TimeZone.UseLocal Then
                ' With the local zone in use, the machine's zone converts the value to UTC;
                ' otherwise the zone named by UI.TimeZone.tzName is looked up and used.
                datevalue = BelmemexTimeZoneInformation.ConvertDateTimeToUtc(CDate(datevalue))
            Else
                Dim local_tz_info = BelmemexTimeZoneInformation.GetTimeZoneByName(UI.TimeZone.tzName)
                datevalue = BelmemexTimeZoneInformation.ConvertDateTimeToUtc(CDate(datevalue), local_tz_info)

            End If
            ' The UTC value goes to convertTestDateTime as text with 0 as the second argument, and
            ' its result, not the Date itself, is stored in the row.
            datevalue = Global.belmemex.util.General.convertTestDateTime(CStr(datevalue), 0)
            row(field) = datevalue

        End If

    End Sub
#End Region

#Region "Current Asset Functionality"


    Private Sub FillOutTSProbes(tech_summary_dataset As DataSet)
        ' Only tech summary rows with belmemex_tech_class_id '2' become probe rows. Each new probe
        ' row starts with probe_id 0 and rstat_type_code 1.
        Dim probe_list() As DataRow = tech_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_type").Select("belmemex_tech_class_id = '2'")
        Dim temp_row As DataRow
        Dim new_row As DataRow
        For Each temp_row In probe_list
            ' Rows are created from, and added to, the template's q_belmemex_ts_user_probe table,
            ' so that table must exist; the tech summary rows are only read.
            new_row = _dsModelTemplate.Tables("q_belmemex_ts_user_probe").NewRow
            new_row("probe_id") = 0
            new_row("test_type_id") = temp_row("test_type_id")
            new_row("belmemex_as_sect_id") = temp_row("belmemex_as_sect_id")
            new_row("belmemex_tech_class_id") = temp_row("belmemex_tech_class_id")
            new_row("rstat_type_code") = 1
            ' lc_IsPending is 1 only when UI.activeSelection.appMode is 2; FillOutTestLocations,
            ' FillOutTSNumData and AddStaticData apply the same rule.
            If UI.activeSelection.appMode = 2 Then
                new_row("lc_IsPending") = 1
            Else
                new_row("lc_IsPending") = 0
            End If
            _dsModelTemplate.Tables("q_belmemex_ts_user_probe").Rows.Add(new_row)
        Next

    End Sub
    ''' <summary>
    ''' Adds one test location row for every tech summary row, not only for probes. Each row starts
    ''' with test_loc_item_id 62 and rstat_type_code 1 before setTestLocationNotAssigned looks for a
    ''' better item.
    ''' </summary>
    Private Sub FillOutTestLocations(tech_summary_dataset As DataSet)
        Dim temp_row As DataRow
        Dim new_row As DataRow
        For Each temp_row In tech_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_type").Rows
            new_row = _dsModelTemplate.Tables("q_belmemex_ts_user_test_locations").NewRow
            new_row("test_type_id") = temp_row("test_type_id")
            new_row("belmemex_as_sect_id") = temp_row("belmemex_as_sect_id")
            new_row("belmemex_tech_class_id") = temp_row("belmemex_tech_class_id")
            new_row("test_loc_item_id") = 62
            new_row("rstat_type_code") = 1
            If UI.activeSelection.appMode = 2 Then
                new_row("lc_IsPending") = 1
            Else
                new_row("lc_IsPending") = 0
            End If
            _dsModelTemplate.Tables("q_belmemex_ts_user_test_locations").Rows.Add(new_row)

        Next
        ' Runs once after all rows are added, so every new row is matched, using has_drive 0.
        setTestLocationNotAssigned()
    End Sub
    Private Sub FillOutTSNumData()
        ' Reads the global test setup for the type in _assetType, so it must run after a type is
        ' chosen; each global ts_id and data_value is copied into a new
        ' q_belmemex_ts_user_global_num_data_tmp row with rstat_type_code 1.
        Dim ts_global_dataset As DataSet = PdO.getTestSetupBelmeMexGlobal(_assetType)
        Dim global_ts_row As DataRow
        Dim ts_global_row As DataRow
        For Each global_ts_row In ts_global_dataset.Tables("q_belmemex_ts_data_by_belmemex_global").Rows
            ts_global_row = _dsModelTemplate.Tables("q_belmemex_ts_user_global_num_data_tmp").NewRow
            ts_global_row("ts_id") = global_ts_row("ts_id")
            ts_global_row("data_value") = global_ts_row("data_value")
            ts_global_row("rstat_type_code") = 1
            If UI.activeSelection.appMode = 2 Then
                ts_global_row("lc_IsPending") = 1
            Else
                ts_global_row("lc_IsPending") = 0
            End If
            _dsModelTemplate.Tables("q_belmemex_ts_user_global_num_data_tmp").Rows.Add(ts_global_row)

        Next

    End Sub

#End Region

    Private Sub initCboAssetTypes(Optional ByVal belmemex_as_class_id As String = "")

        ' Clearing first means choosing another class replaces the type list instead of adding to
        ' it.
        cboModelType.Items.Clear()
        cboModelType.DisplayMember = MultiLang.Translate("Text")

        ' An empty class id is the default; the rows returned then depend on
        ' getBelmeMexAssetTypesList.
        Dim asset_type_list As DataSet = PdO.getBelmeMexAssetTypesList(belmemex_as_class_id)

        For Each temp_row As DataRow In asset_type_list.Tables("asset_type_list").Rows
            ' ComboBox objects serve only as list entries: DisplayMember shows their Text, and
            ' their Tag carries the AsType that cboAssetType_SelectedIndexChanged reads.
            Dim temp_combo_box As New ComboBox() With {
                    .Text = temp_row("name")
                }
            ' Each column is converted to String on assignment, so a DBNull in any of them throws
            ' here.
            Dim as_type As New AsType With {
                    .belmemex_as_type_id = temp_row("belmemex_as_type_id"),
                    .As_Type_Code = temp_row("as_type_code"),
                    .as_db_id = temp_row("as_db_id"),
                    .as_db_site = temp_row("as_db_site")
                }
            temp_combo_box.Tag = as_type

            cboModelType.Items.Add(temp_combo_box)
        Next


    End Sub

    Private Sub initCboAssetClass()

        'PT# 179169797 - added condition to prevent showing 'Circuit' class
        cboModelClass.Items.Clear()
        cboModelClass.DisplayMember = MultiLang.Translate("Text")

        Dim asset_class_list As DataSet = PdO.getAssetClassList

        For Each temp_row As DataRow In asset_class_list.Tables("asset_class_list").Rows
            ' The class name is trimmed and lower-cased before the comparison, so " Circuit " and
            ' "CIRCUIT" are left out as well.
            If temp_row("belmemex_as_class_name").trim.tolower <> "circuit" Then
                ' The Tag carries the class id that cboAssetClass_SelectedIndexChanged passes on
                ' to initCboAssetTypes.
                Dim temp_combo_box As New ComboBox() With {
                        .Text = temp_row("belmemex_as_class_name"),
                        .Tag = temp_row("belmemex_as_class_id")
                    }
                cboModelClass.Items.Add(temp_combo_box)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Builds the Identification and Manufacturer tab pages around one new model row: the model
    ''' name, the manufacturer list, the model number and the revision number.
    ''' </summary>
    Private Sub initializeStaticTabs()

        Dim temp_text As String
        _tabPageIdentification = New TabPage(MultiLang.Translate("Identification"))
        _tabPageManufacturer = New TabPage(MultiLang.Translate("Manufacturer"))

        ' The row is added to the model table before any field is read, because GetAssetFieldValue
        ' and the controls all work on Select()(0), the first row of that table.
        Dim temp_row As DataRow = _dsModelTemplate.Tables("model").NewRow
        AddStaticData(temp_row)
        _dsModelTemplate.Tables("model").Rows.Add(temp_row)

        'Identification
        Dim user_tag_ident_def As DataRow() = _dataDefDS.Tables("model").Select("name='user_tag_ident'")
        ' The model name is taken over only when editing; a copy starts with an empty name, so a
        ' new one has to be entered.
        If _isEdit Then
            temp_text = GetAssetFieldValue("user_tag_ident")
        Else
            temp_text = ""
        End If
        ' Rows sit at y 30, 60 and 90 on their page; the x positions come from
        ' addControlsToStaticTabs.
        addControlsToStaticTabs(_tabPageIdentification, user_tag_ident_def(0)("isupdateable"), user_tag_ident_def(0)("required"), "user_tag_ident", MultiLang.Translate("Model Name"), temp_text, 30, 1, 2, "user_tag_ident", _dsModelTemplate.Tables("model").Select()(0))


        'Manufacturer
        addManuControlsToStaticTabs(_tabPageManufacturer, "lc_manu_id", MultiLang.Translate("Manufacturer Name"), 30, 2, 1, "lc_manu_id", _dsModelTemplate.Tables("model").Select()(0))

        Dim lc_model_number_def = _dataDefDS.Tables("model").Select("name='lc_model_number'")
        ' In copy and edit mode GetAssetFieldValue also writes the value into the new model row,
        ' so it is kept even if the box is never touched.
        temp_text = GetAssetFieldValue("lc_model_number")
        addControlsToStaticTabs(_tabPageManufacturer, lc_model_number_def(0)("isupdateable"), lc_model_number_def(0)("required"), "lc_model_number", MultiLang.Translate("Manufacturer Model Number"), temp_text, 60, 2, 2, "lc_model_number", _dsModelTemplate.Tables("model").Select()(0))

        Dim lc_revision_number_def = _dataDefDS.Tables("model").Select("name='lc_revision_number'")
        temp_text = GetAssetFieldValue("lc_revision_number")
        addControlsToStaticTabs(_tabPageManufacturer, lc_revision_number_def(0)("isupdateable"), lc_revision_number_def(0)("required"), "lc_revision_number", MultiLang.Translate("Revision Number"), temp_text, 90, 2, 3, "lc_revision_number", _dsModelTemplate.Tables("model").Select()(0))


        ' The pages are added to the tab control only after all their controls exist.
        TabControl1.Controls.AddRange({_tabPageIdentification, _tabPageManufacturer})

    End Sub

    ''' <summary>
    ''' Fills the columns the user never edits: the chosen type's code, site and id, the active
    ''' agent's site and UUID, and the pending flag.
    ''' </summary>
    Private Sub AddStaticData(incoming_row As DataRow)

        'fixed values
        incoming_row("as_type_code") = _assetTypeCode
        incoming_row("as_db_site") = _assetDBSite
        incoming_row("as_db_id") = _assetDBID
        incoming_row("lc_by_agent_site") = UI.activeselection.agent.agent_org_site
        incoming_row("lc_by_agent_uuid") = UI.activeselection.agent.agent_uuid
        If UI.activeSelection.appMode = 2 Then
            incoming_row("lc_ispending") = 1
        Else
            incoming_row("lc_ispending") = 0
        End If

    End Sub

    ''' <summary>
    ''' Returns one model column from the copy source, the edit source or the template, in that
    ''' order of preference, and in the first two cases also writes it into the template's first
    ''' model row; the source used must already hold a model row.
    ''' </summary>
    Private Function GetAssetFieldValue(field_name As String) As String

        Try
            Dim field_value As String
            If _isCopy Then
                field_value = _dsCopyModel.Tables("model").Select()(0)(field_name)
                _dsModelTemplate.Tables("model").Select()(0)(field_name) = field_value
            ElseIf _isEdit Then
                field_value = _dsEditModel.Tables("model").Select()(0)(field_name)
                _dsModelTemplate.Tables("model").Select()(0)(field_name) = field_value
            Else
                field_value = _dsModelTemplate.Tables("model").Select()(0)(field_name)
            End If
            Return field_value
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Adds a label and text box pair bound through a NamePlateTag to one column of
    ''' textbox_tag_row; asset_field_name, group_id and ordering_seq are not read.
    ''' </summary>
    Private Sub addControlsToStaticTabs(ByRef tab_page As TabPage, is_updatable As String, is_required As String, asset_field_name As String, text_label_value As String, text_box_value As String, row_position As Integer, group_id As String, ordering_seq As String,
record_name As String, textbox_tag_row As DataRow)
        ' Identification is_updatable="1" is_required="1"
        Dim label_temp As New System.Windows.Forms.Label
        label_temp.Text = text_label_value

        label_temp.Location = New Drawing.Point(30, row_position)
        label_temp.Size = New Drawing.Size(165, 16)

        Dim textbox_temp As New TextBox
        ' The label spans x 30 to 195, so the box starts at x 205 on the same row.
        textbox_temp.Location = New Drawing.Point(label_temp.Right + 10, row_position)
        textbox_temp.Text = text_box_value

        textbox_temp.Size = New Drawing.Size(165, 16)

        textbox_temp.Tag = New NamePlateTag
        textbox_temp.Tag.row = textbox_tag_row
        textbox_temp.Tag.field = record_name

        ' The flags arrive as text and match "true" in any case; a Boolean passed in arrives as
        ' "True" and matches.
        If is_required.ToLower = "true" Then
            textbox_temp.Tag.required = True
        Else
            textbox_temp.Tag.required = False
        End If
        If is_updatable.ToLower = "true" Then
            textbox_temp.Tag.updateable = True
            ' Required fields that can be edited get a salmon background, and CheckRequired
            ' refuses to save while such a box is empty.
            If is_required.ToLower = "true" Then
                textbox_temp.BackColor = Color.Salmon
            End If
        Else
            textbox_temp.Tag.updateable = False
            textbox_temp.ReadOnly = True
            textbox_temp.TabStop = False
        End If
        ' A read-only form makes every box read-only; a non-updatable field stays read-only as set
        ' above.
        textbox_temp.ReadOnly = textbox_temp.ReadOnly Or _readOnly
        tab_page.Controls.Add(label_temp)
        ' KeyUp and LostFocus write the text into the row; KeyPress limits lc_criticality and
        ' lc_revision_number.
        AddHandler textbox_temp.KeyUp, AddressOf TextBoxAsset_KeyUp
        AddHandler textbox_temp.LostFocus, AddressOf TextBoxAsset_LostFocus
        AddHandler textbox_temp.KeyPress, AddressOf TextBoxAsset_KeyPress
        tab_page.Controls.Add(textbox_temp)

    End Sub

    ''' <summary>
    ''' Adds a label and date picker bound to one column; the picker is kept in _dtpGMTReceiving so
    ''' the Clear menu item can reach it.
    ''' </summary>
    Private Sub addGMTReceivingToStaticTabs(ByRef tab_page As TabPage, is_updatable As String, is_required As String, asset_field_name As String, text_label_value As String, text_box_value As String, row_position As Integer, group_id As String, ordering_seq As String,
record_name As String, date_picker_tag_row As DataRow)

        Dim label_temp As New System.Windows.Forms.Label
        label_temp.Text = text_label_value

        label_temp.Location = New Drawing.Point(30, row_position)
        label_temp.Size = New Drawing.Size(165, 16)

        _dtpGMTReceiving = New clsDateTimePicker
        _dtpGMTReceiving.Size = New Drawing.Size(165, 16)
        _dtpGMTReceiving.Location = New Drawing.Point(label_temp.Right + 10, row_position)
        _dtpGMTReceiving.Format = DateTimePickerFormat.Custom
        ' With UI.DateTimeFormat.UseLocal off, the first date and time patterns from the UI
        ' settings are used; otherwise the current culture's short date and long time patterns.
        If UI.DateTimeFormat.UseLocal = False Then
            _dtpGMTReceiving.CustomFormat = UI.DateTimeFormat.DatePattern(0) + " " + UI.DateTimeFormat.TimePattern(0)
        Else

            Dim dateFormatter As New System.Globalization.DateTimeFormatInfo
            _dtpGMTReceiving.CustomFormat = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern & " " & System.Globalization.DateTimeFormatInfo.CurrentInfo.LongTimePattern


        End If


        ' Empty text shows no date; otherwise the text must parse with CDate, and the result goes
        ' through ConvertAndFormatDisplayDateTime before it is shown.
        If text_box_value = "" Then
            _dtpGMTReceiving.Value = DBNull.Value
        Else
            _dtpGMTReceiving.Value = ConvertAndFormatDisplayDateTime(CDate(text_box_value))
        End If

        ' The context menu holds a single Clear item that empties the picker.
        Dim cm As New ContextMenu
        Dim ctxMenuItemClear As New MenuItem(MultiLang.Translate("Clear"))
        AddHandler ctxMenuItemClear.Click, AddressOf onClick_ctxMenuClear
        cm.MenuItems.Clear()
        cm.MenuItems.Add(ctxMenuItemClear)
        _dtpGMTReceiving.ContextMenu = cm

        _dtpGMTReceiving.Tag = New NamePlateTag
        _dtpGMTReceiving.Tag.row = date_picker_tag_row
        _dtpGMTReceiving.Tag.field = record_name
        _dtpGMTReceiving.Tag.required = False
        _dtpGMTReceiving.Tag.updateable = True
        _dtpGMTReceiving.TabStop = True
        ' The handler is attached only after the starting value is set, so filling the picker does
        ' not write to the row.
        AddHandler _dtpGMTReceiving.ValueChanged, AddressOf DateTimePicker_ValueChanged

        tab_page.Controls.Add(label_temp)
        tab_page.Controls.Add(_dtpGMTReceiving)


    End Sub

    ''' <summary>
    ''' Adds a read-only label and text box that show a value without binding it: the tag has no row
    ''' and an empty field, no editing handlers are attached, and FindNumTextBox and CheckRequired
    ''' pass over it.
    ''' </summary>
    Private Sub addCopyToStaticTabs(ByRef tab_page As TabPage, text_label_value As String, text_box_value As String, row_position As Integer, group_id As String, ordering_seq As String, field_name As String)
        'add as stand alone label control
        Dim label_temp As New System.Windows.Forms.Label
        label_temp.Text = text_label_value

        label_temp.Location = New Drawing.Point(30, row_position)
        label_temp.Size = New Drawing.Size(165, 16)

        Dim textbox_temp As New TextBox
        textbox_temp.Location = New Drawing.Point(label_temp.Right + 10, row_position)
        textbox_temp.Text = text_box_value
        textbox_temp.Size = New Drawing.Size(165, 16)

        If field_name = "asset_org_site" Then
            Dim tt As New ToolTip
            tt.SetToolTip(textbox_temp, Global.belmemex.util.General.GetDisplayPathIncludingSegment(PdO, _segmentSite, _segmentUUID, ""))
            ' AutoPopDelay is in milliseconds, so Short.MaxValue keeps the tip up for 32767 ms,
            ' about 33 seconds.
            tt.AutoPopDelay = Short.MaxValue
        End If

        textbox_temp.Tag = New NamePlateTag
        textbox_temp.Tag.row = Nothing
        textbox_temp.Tag.field = ""
        textbox_temp.Tag.required = False
        textbox_temp.Tag.updateable = False
        textbox_temp.ReadOnly = True
        textbox_temp.TabStop = False

        tab_page.Controls.Add(label_temp)
        tab_page.Controls.Add(textbox_temp)

    End Sub
    ''' <summary>
    ''' Adds a drop-down list of the template's manufacturers, selects the copied or edited model's
    ''' manufacturer, and keeps the model row's column in step with the choice.
    ''' </summary>
    Private Sub addManuControlsToStaticTabs(ByRef tab_page As TabPage, asset_field_name As String, text_label_value As String, row_position As Integer, group_id As String, ordering_seq As String,
record_name As String, combobox_tag_row As DataRow)

        'add as stand alone label control
        Dim label_temp As New System.Windows.Forms.Label
        label_temp.Text = text_label_value

        label_temp.Location = New Drawing.Point(30, row_position)
        label_temp.Size = New Drawing.Size(165, 16)

        Dim combobox_temp As New ComboBox
        combobox_temp.Location = New Drawing.Point(label_temp.Right + 10, row_position)
        combobox_temp.DisplayMember = "Text"
        combobox_temp.DropDownStyle = ComboBoxStyle.DropDownList


        Dim manu_rows() As DataRow
        Dim temp_combo_box As ComboBox
        Dim temp_manu_row As DataRow
        Dim index As Integer
        Dim selected_index As Integer
        Dim selected_row As DataRow = Nothing
        manu_rows = _dsModelTemplate.Tables("manufacturer").Select()
        If _isCopy Then
            selected_row = _dsCopyModel.Tables("model").Rows(0)
        ElseIf _isEdit Then
            selected_row = _dsEditModel.Tables("model").Rows(0)
        End If
        For Each temp_manu_row In manu_rows
            temp_combo_box = New ComboBox
            temp_combo_box.Tag = temp_manu_row
            temp_combo_box.Text = temp_manu_row("manuf_trade_name")
            combobox_temp.Items.Add(temp_combo_box)
            If _isCopy = True Or _isEdit = True Then
                ' Compares the manufacturer row's column (lc_manu_id in the call made here) with
                ' the source model's; the last match wins and no match leaves index 0.
                If temp_manu_row(asset_field_name) = selected_row(asset_field_name) Then
                    selected_index = index
                End If
            End If
            index += 1
        Next

        ' Index 0 requires at least one manufacturer row. It is set before the tag and handler
        ' exist, so this first selection writes nothing; the next lines seed the model row with
        ' the first manufacturer.
        combobox_temp.SelectedIndex = 0

        combobox_temp.Tag = New NamePlateTag
        combobox_tag_row(record_name) = combobox_temp.SelectedItem.Tag(record_name)
        combobox_temp.Tag.row = combobox_tag_row
        combobox_temp.Tag.field = record_name
        combobox_temp.Tag.required = False
        combobox_temp.Tag.updateable = True

        combobox_temp.Size = New Drawing.Size(165, 16)
        ' On a read-only form the whole list is disabled.
        combobox_temp.Enabled = Not _readOnly

        tab_page.Controls.Add(label_temp)
        ' The handler is attached before the final selection so that picking the matching
        ' manufacturer writes its id; when that index is also 0 no change event fires, and the
        ' seeded first id already matches.
        AddHandler combobox_temp.SelectedIndexChanged, AddressOf ManuComboBox_SelectedIndexChanged
        If _isCopy = True Or _isEdit = True Then
            combobox_temp.SelectedIndex = selected_index
        Else
            combobox_temp.SelectedIndex = 0
        End If
        tab_page.Controls.Add(combobox_temp)

    End Sub
    ''' <summary>
    ''' Fills combo_box from the reference list for belmemex_np_ref_id and, in copy or edit mode,
    ''' selects the entry matching display_value; list_count is passed by reference and not read
    ''' afterwards.
    ''' </summary>
    Private Function setupComboBox(belmemex_np_ref_id As Integer, combo_box As ComboBox, combo_type As String, is_required As Boolean, display_value As String, data_type As String) As ComboBox

        Dim list_count As Integer
        Dim ds_list As DataSet = PdO.getBelmeMexReferenceDataList(belmemex_np_ref_id, False, list_count)

        ' reference_list
        If ds_list Is Nothing Then Return combo_box

        ' A missing or empty list returns the box unchanged, with no items.
        If ds_list.Tables("np_value_list").Rows.Count < 1 Then Return combo_box

        combo_box.DisplayMember = "Text"
        Dim index As Integer = 0
        Dim selected_index As Integer = 0
        Dim new_combo As ComboBox
        Dim temp_combo As ComboBox
        Dim row As DataRow
        ' Optional fields get a blank first entry whose Tag is Nothing; the selection handlers
        ' turn that entry into DBNull.
        If is_required = False Then
            new_combo = New ComboBox
            new_combo.Text = ""
            new_combo.Tag = Nothing
            combo_box.Items.Add(new_combo)
        End If
        For Each row In ds_list.Tables("np_value_list").Rows
            temp_combo = New ComboBox
            temp_combo.Text = row("np_value")
            temp_combo.Tag = row
            combo_box.Items.Add(temp_combo)
            If _isCopy = True Or _isEdit = True Then
                ' Character fields match either the shown np_value or np_value_id, and a later
                ' match replaces an earlier one.
                If data_type = "chr" Then
                    If display_value = row("np_value") Then
                        combo_box.SelectedItem = temp_combo
                    ElseIf display_value IsNot DBNull.Value AndAlso display_value <> "" AndAlso display_value = row("np_value_id") Then
                        combo_box.SelectedItem = temp_combo
                    End If
                Else
                    ' Numeric fields are compared as Single, so "2" and "2.0" match; display_value
                    ' and every np_value in the list must convert with CSng.
                    If display_value <> "" Then
                        Dim d_val As Single
                        Dim v_val As Single
                        d_val = CSng(display_value)
                        v_val = CSng(row("np_value"))
                        If d_val = v_val Then
                            combo_box.SelectedItem = temp_combo
                        End If
                    End If
                End If
            End If
            index += 1
        Next

        If _isCopy = True Or _isEdit = True Then
            ' For the editable combo style the text is set to display_value, so a value that is
            ' not in the list still shows.
            If combo_type = "combo" Then
                combo_box.Text = display_value
            End If
        End If
        Return combo_box

    End Function

    ''' <summary>
    ''' Collects the numeric and then the character fields of one group into organized_fields,
    ''' indexed by each row's ordering_seq. recordNum counts from 1 separately for each kind, a
    ''' character row with the same ordering_seq as a numeric one replaces it because it is written
    ''' later, and the array must be long enough for the highest ordering_seq.
    ''' </summary>
    Private Function setTabFieldDataOrder(group_id As Integer, model_dataset As DataSet, organized_fields() As FieldsStructure) As FieldsStructure()
        Dim temp_fields As FieldsStructure
        Dim temp_row As DataRow
        Dim i As Integer = 0
        Dim temp_rows() As DataRow
        Dim x = 1

        ' group_id is put in quotes in the filter expression, so the match depends on how the
        ' column compares with the quoted text.
        temp_rows = model_dataset.Tables("model_num_tmp").Select("group_id='" & group_id & "'")
        For Each temp_row In temp_rows
            temp_fields = New FieldsStructure
            temp_fields.group_id = group_id
            temp_fields.upDateAble = True
            temp_fields.isRequired = temp_row("required")
            temp_fields.dataBaseDataType = "num"
            temp_fields.recordNum = x
            ' The loop helpers set list_style again, so a null list_style ends up as an empty
            ' string, not "99".
            If temp_row("list_style") Is DBNull.Value Then
                temp_fields.list_style = "99"
            Else
                temp_fields.list_style = temp_row("list_style")
            End If

            numRowDataLoop(temp_row, temp_fields, organized_fields)
            x += 1
        Next

        Dim temp_rows2 As DataRow()
        temp_rows2 = model_dataset.Tables("model_chr_tmp").Select("group_id='" & group_id & "'")
        Dim x2 As Integer = 1
        For Each temp_row In temp_rows2
            temp_fields = New FieldsStructure
            temp_fields.group_id = group_id
            temp_fields.upDateAble = True
            temp_fields.isRequired = temp_row("required")
            temp_fields.euType = ""
            temp_fields.dataBaseDataType = "chr"
            temp_fields.recordNum = x2
            If temp_row("list_style") Is DBNull.Value Then
                temp_fields.list_style = "99"
            Else
                temp_fields.list_style = temp_row("list_style")
            End If

            chrRowDataLoop(temp_row, temp_fields, organized_fields)
            x2 += 1
        Next
        Return organized_fields

    End Function
    ''' <summary>
    ''' Fills one FieldsStructure from a model_num_tmp row, taking the value from the copy or edit
    ''' source where there is one, and files it under the row's ordering_seq.
    ''' </summary>
    Private Sub numRowDataLoop(ByRef temp_row As DataRow, ByRef fields_struct As FieldsStructure, ByRef organized_fields() As FieldsStructure)
        'data_value would be set
        If temp_row("ordering_seq") Is DBNull.Value Then
            fields_struct.ordering_seq = ""
        Else
            fields_struct.ordering_seq = temp_row("ordering_seq")
        End If

        If temp_row("belmemex_point_name") Is DBNull.Value Then
            fields_struct.name = ""
        Else
            fields_struct.name = temp_row("belmemex_point_name")
        End If

        If _isCopy Then
            ' The source row is found by an_db_site, an_db_id and an_type_code, and the (0) index
            ' requires at least one match. Its data_value replaces the template row's, so copied
            ' values are saved even if the field is never edited.
            Dim copy_row As DataRow = _dsCopyModel.Tables("model_num_data").Select("an_db_site = '" & temp_row("an_db_site") & "' and an_db_id = '" & temp_row("an_db_id") & "' and an_type_code = '" & temp_row("an_type_code") & "'")(0)
            temp_row("data_value") = copy_row("data_value")
        ElseIf _isEdit Then
            Dim edit_row As DataRow = _dsEditModel.Tables("model_num_data").Select("an_db_site = '" & temp_row("an_db_site") & "' and an_db_id = '" & temp_row("an_db_id") & "' and an_type_code = '" & temp_row("an_type_code") & "'")(0)
            temp_row("data_value") = edit_row("data_value")
        End If
        If temp_row("data_value") Is DBNull.Value Then
            fields_struct.data_value = ""
        Else
            fields_struct.data_value = temp_row("data_value")
        End If


        If temp_row("belmemex_np_ref_id") Is DBNull.Value Then
            fields_struct.belmemex_np_ref_id = ""
        Else
            fields_struct.belmemex_np_ref_id = temp_row("belmemex_np_ref_id")
        End If

        If temp_row("belmemex_eu_name_abbr") Is DBNull.Value Then
            fields_struct.euType = ""
        Else
            fields_struct.euType = temp_row("belmemex_eu_name_abbr")
        End If

        ' display_value comes from the copy row's display_value column in copy mode but from
        ' data_value in edit mode; a new model starts with an empty display value.
        If _isCopy Then
            Dim copy_row As DataRow = _dsCopyModel.Tables("model_num_data").Select("an_db_site = '" & temp_row("an_db_site") & "' and an_db_id = '" & temp_row("an_db_id") & "' and an_type_code = '" & temp_row("an_type_code") & "'")(0)
            If copy_row("display_value") Is DBNull.Value Then
                fields_struct.display_value = ""
            Else
                fields_struct.display_value = copy_row("display_value")
            End If
        ElseIf _isEdit Then
            Dim edit_row As DataRow = _dsEditModel.Tables("model_num_data").Select("an_db_site = '" & temp_row("an_db_site") & "' and an_db_id = '" & temp_row("an_db_id") & "' and an_type_code = '" & temp_row("an_type_code") & "'")(0)
            If edit_row("data_value") Is DBNull.Value Then
                fields_struct.display_value = ""
            Else
                fields_struct.display_value = edit_row("data_value")
            End If
        Else
            fields_struct.display_value = ""
        End If
        If temp_row("list_style") Is DBNull.Value Then
            fields_struct.list_style = ""
        Else
            fields_struct.list_style = temp_row("list_style")
        End If

        fields_struct.row = temp_row
        ' The index is ordering_seq converted through String to the array's index type, so a row
        ' whose ordering_seq is null cannot be filed here.
        organized_fields(CStr(temp_row("ordering_seq"))) = fields_struct
    End Sub


    ''' <summary>
    ''' Character counterpart of numRowDataLoop: source rows are matched by ac_db_site, ac_db_id and
    ''' ac_type_code, and display_value comes from data_value in both copy and edit mode; euType
    ''' keeps the empty value set by setTabFieldDataOrder.
    ''' </summary>
    Private Sub chrRowDataLoop(ByRef temp_row As DataRow, ByRef fields_struct As FieldsStructure, ByRef organized_fields() As FieldsStructure)

        If temp_row("ordering_seq") Is DBNull.Value Then
            fields_struct.ordering_seq = ""
        Else
            fields_struct.ordering_seq = temp_row("ordering_seq")
        End If

        If temp_row("belmemex_point_name") Is DBNull.Value Then
            fields_struct.name = ""
        Else
            fields_struct.name = temp_row("belmemex_point_name")
        End If

        If _isCopy Then
            Dim copy_row As DataRow = _dsCopyModel.Tables("model_chr_data").Select("ac_db_site = '" & temp_row("ac_db_site") & "' and ac_db_id = '" & temp_row("ac_db_id") & "' and ac_type_code = '" & temp_row("ac_type_code") & "'")(0)
            temp_row("data_value") = copy_row("data_value")
        ElseIf _isEdit Then
            Dim edit_row As DataRow = _dsEditModel.Tables("model_chr_data").Select("ac_db_site = '" & temp_row("ac_db_site") & "' and ac_db_id = '" & temp_row("ac_db_id") & "' and ac_type_code = '" & temp_row("ac_type_code") & "'")(0)
            temp_row("data_value") = edit_row("data_value")
        End If
        If temp_row("data_value") Is DBNull.Value Then
            fields_struct.data_value = ""
        Else
            fields_struct.data_value = temp_row("data_value")
        End If


        If temp_row("belmemex_np_ref_id") Is DBNull.Value Then
            fields_struct.belmemex_np_ref_id = ""
        Else
            fields_struct.belmemex_np_ref_id = temp_row("belmemex_np_ref_id")
        End If

        If _isCopy Then
            Dim copy_row As DataRow = _dsCopyModel.Tables("model_chr_data").Select("ac_db_site = '" & temp_row("ac_db_site") & "' and ac_db_id = '" & temp_row("ac_db_id") & "' and ac_type_code = '" & temp_row("ac_type_code") & "'")(0)
            If copy_row("data_value") Is DBNull.Value Then
                fields_struct.display_value = ""
            Else
                fields_struct.display_value = copy_row("data_value")
            End If
        ElseIf _isEdit Then
            Dim edit_row As DataRow = _dsEditModel.Tables("model_chr_data").Select("ac_db_site = '" & temp_row("ac_db_site") & "' and ac_db_id = '" & temp_row("ac_db_id") & "' and ac_type_code = '" & temp_row("ac_type_code") & "'")(0)
            If edit_row("data_value") Is DBNull.Value Then
                fields_struct.display_value = ""
            Else
                fields_struct.display_value = edit_row("data_value")
            End If
        Else
            fields_struct.display_value = ""
        End If
        If temp_row("list_style") Is DBNull.Value Then
            fields_struct.list_style = ""
        Else
            fields_struct.list_style = temp_row("list_style")
        End If

        fields_struct.row = temp_row
        organized_fields(temp_row("ordering_seq")) = fields_struct

    End Sub

    ''' <summary>
    ''' Builds _modelAA, a one-table user_aa_mlocs DataSet, from the rows of _dsGlobalAA that have a
    ''' value. When component "2" is registered, the asset dataset and a copy of the global set
    ''' first go through its "setmodelaa" method interface, and the global set that comes back
    ''' replaces _dsGlobalAA.
    ''' </summary>
    Private Sub SetDefaultAAFromGlobal(ByRef asset_dataset As DataSet)
        Cursor.Current = Cursors.WaitCursor
        ' All six columns are added with no type given, so they hold strings.
        Dim new_asset_aa_dataset As DataSet = New DataSet("user_aa_mlocs")
        new_asset_aa_dataset.Tables.Add("user_aa_mlocs")
        new_asset_aa_dataset.Tables(0).Columns.Add("belmemex_mloc_id")
        new_asset_aa_dataset.Tables(0).Columns.Add("calc_type_id")
        new_asset_aa_dataset.Tables(0).Columns.Add("severity_rank_id")
        new_asset_aa_dataset.Tables(0).Columns.Add("belmemex_as_sect_id")
        new_asset_aa_dataset.Tables(0).Columns.Add("value")
        new_asset_aa_dataset.Tables(0).Columns.Add("rstat_type_code")


        ' Set global eMAX AA
        Dim eMaxEndPoint As Object = UI.getComponentRef("2")

        If eMaxEndPoint IsNot Nothing Then
            Dim modelInterfaceObj As mceEmaxInterfaceObject
            Dim eMaxInterfacDS As DataSet = New DataSet
            ' The copy goes to the external call; the original is emptied and then replaced by
            ' whatever global set comes back.
            eMaxInterfacDS = _dsGlobalAA.Copy
            _dsGlobalAA.Tables.Clear()

            modelInterfaceObj = New mceEmaxInterfaceObject
            modelInterfaceObj.asset_dataset = asset_dataset
            modelInterfaceObj.global_aa_dataSet = eMaxInterfacDS

            Dim mObject = eMaxEndPoint.methodinterface("setmodelaa", modelInterfaceObj)
            modelInterfaceObj = mObject
            _dsGlobalAA = modelInterfaceObj.global_aa_dataSet

        End If

        ' Only rows with a value are used, and each one hands its value to AddRows for every
        ' global row that shares its base type, section and calc type.
        Dim test_rows() As DataRow = _dsGlobalAA.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("(value Is Not Null)")
        Dim temp_row As DataRow
        'loop through test rows
        For Each temp_row In test_rows
            'add rows
            AddRows(temp_row("belmemex_mloc_base_type_id"), temp_row("belmemex_as_sect_id"), temp_row("calc_type"), temp_row("value"), _dsGlobalAA, new_asset_aa_dataset)
        Next
        'assign asset dataset
        _modelAA = new_asset_aa_dataset

        ' The cursor ends as AppStarting, not Default.
        Cursor.Current = Cursors.AppStarting
    End Sub
    ''' <summary>
    ''' Adds one row per global row that shares the given base type, section and calc type, all with
    ''' NewVal, and skips any mloc already present for that section and calc type. Since the caller
    ''' visits every valued row, the first valued row of a group sets the value for all of it: if
    ''' rows A (value 5) and B (value 7) share these keys, both end with 5.
    ''' </summary>
    Private Sub AddRows(belmemex_mloc_base_type_id As String, belmemex_as_sect_id As String, calc_type As String, NewVal As String, global_dataSet As DataSet, ByRef new_asset_aa_dataset As DataSet)
        ' The filter values are built into the expression as quoted text from the arguments.
        Dim copy_rows() As DataRow = global_dataSet.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'")
        Dim temp_row As DataRow
        Dim temp_new_row As DataRow
        'loop through test rows
        For Each temp_row In copy_rows
            'determine if row exists
            Dim dr() As DataRow = new_asset_aa_dataset.Tables(0).Select("belmemex_mloc_id = '" & temp_row("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id ='" & calc_type & "'")
            ' if not
            If dr.Length <= 0 Then
                'add row
                temp_new_row = new_asset_aa_dataset.Tables(0).NewRow
                temp_new_row("belmemex_mloc_id") = temp_row("belmemex_mloc_id")
                temp_new_row("calc_type_id") = temp_row("calc_type")
                temp_new_row("severity_rank_id") = temp_row("severity_rank")
                temp_new_row("belmemex_as_sect_id") = belmemex_as_sect_id
                temp_new_row("value") = NewVal
                temp_new_row("rstat_type_code") = temp_row("rstat_type_code")
                new_asset_aa_dataset.Tables(0).Rows.Add(temp_new_row)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Checks the tabs in order and stops at the first problem, where it selects that tab, shows a
    ''' message, focuses the control and returns False; an exception also returns False.
    ''' </summary>
    Private Function CheckRequired() As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor
            For Each temp_tab_page As TabPage In Me.TabControl1.Controls
                For Each ctrl As Object In temp_tab_page.Controls 'need to find out if the controls have changed

                    Select Case True
                        Case TypeOf ctrl Is TextBox
                            ' Text boxes are checked through their NamePlateTag, so every text box
                            ' on the tabs must carry one.
                            If ctrl.Tag.required = True And ctrl.Text = "" Then
                                Me.TabControl1.SelectedTab = temp_tab_page
                                Cursor.Current = Cursors.Default

                                MessageBox.Show(MultiLang.Translate("Please fill out all required fields."), MultiLang.Translate("Required Field"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ctrl.Focus()
                                Return False
                            End If

                        Case TypeOf ctrl Is ComboBox
                            ' A required combo box passes when an item is selected or, with no
                            ' selection, when its text is not empty.
                            If ctrl.Tag.required = True And (ctrl.SelectedItem Is DBNull.Value Or ctrl.SelectedItem Is Nothing) Then
                                If ctrl.Text = "" Then
                                    Me.TabControl1.SelectedTab = temp_tab_page
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(MultiLang.Translate("Please fill out all required fields."), MultiLang.Translate("Required Field"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    ctrl.Focus()
                                    Return False
                                End If
                            End If
                        Case TypeOf ctrl Is CheckBox
                            ' Any checked check box blocks saving until it is cleared.
                            If ctrl.Checked Then
                                Me.TabControl1.SelectedTab = temp_tab_page
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(MultiLang.Translate("Please make final selection on destination."), MultiLang.Translate("Location"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ctrl.Focus()
                                Return False
                            End If
                    End Select

                Next
            Next
            Return True

        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Focuses the first updatable text box or combo box on the selected tab, in control order, and
    ''' selects the text of a text box.
    ''' </summary>
    Private Sub HighlightFirstEditable()

        If _tabsInitialized Then
            Dim temp_tab As TabPage = TabControl1.SelectedTab
            Dim temp_control As Object

            For Each temp_control In temp_tab.Controls
                If TypeOf (temp_control) Is TextBox Then
                    If temp_control.Tag.updateable = True Then
                        temp_control.Focus()
                        temp_control.SelectAll()
                        Exit For
                    End If
                ElseIf TypeOf (temp_control) Is ComboBox Then
                    If temp_control.Tag.updateable = True Then
                        temp_control.Focus()
                        Exit For
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the first text box bound to a model_num_tmp row with the given keys, or Nothing when
    ''' none matches or an error occurs; boxes with no row, such as those from addCopyToStaticTabs,
    ''' are passed over.
    ''' </summary>
    Private Function FindNumTextBox(an_db_site As String, an_db_id As Integer, an_type_code As Integer) As TextBox

        Try
            For Each temp_tab As TabPage In TabControl1.Controls
                For Each temp_control As Object In temp_tab.Controls
                    If TypeOf (temp_control) Is TextBox Then
                        Dim tag_row As NamePlateTag = CType(temp_control.tag, NamePlateTag)
                        If tag_row.row IsNot Nothing AndAlso tag_row.row.Table.TableName = "model_num_tmp" Then
                            If tag_row.row("an_db_site") = an_db_site And tag_row.row("an_db_id") = an_db_id And tag_row.row("an_type_code") = an_type_code Then
                                Return CType(temp_control, TextBox)
                            End If
                        End If
                    End If
                Next
            Next
            Return Nothing
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Writes a derived value into another numeric box and its row, rounded to that row's
    ''' decimal_point, but only when it lies within min_value..max_value; otherwise the box and row
    ''' keep their values, and a Nothing box is ignored.
    ''' </summary>
    Private Sub UpdateCalculatedNamePlateField(control_ptr As TextBox, new_val As Single)

        If Not control_ptr Is Nothing Then
            Dim calculated_val As Single
            Dim min_val As Single
            Dim max_val As Single
            Dim dec_points As Integer

            Dim tag As NamePlateTag = control_ptr.Tag
            Dim field_name As String = tag.field
            dec_points = tag.row("decimal_point")
            min_val = tag.row("min_value")
            max_val = tag.row("max_value")

            ' Math.Round rounds halves to even, so with decimal_point 0, 74.5 gives 74 and 74.6
            ' gives 75.
            calculated_val = Math.Round(new_val, dec_points)
            If calculated_val >= min_val And calculated_val <= max_val Then
                tag.row(field_name) = calculated_val
                control_ptr.Text = calculated_val
            End If
        End If
    End Sub

    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        clsFormRef.FormAddAsset = Nothing
    End Sub

    Private Sub HideAsClassPanel()
        'Hide Asset Class Panel - once an asset class has been selected
        Me.PanelClass.Enabled = False
        Me.PanelClass.Visible = False
        ' The form shrinks by the panel's height so no empty band is left where the class panel
        ' was.
        Me.Height -= Me.PanelClass.Height
    End Sub

    ''' <summary>
    ''' Reports whether a model with the template's user_tag_ident already exists on _segmentSite
    ''' and can show a message. duplicate_count is filled only when the caller passes a value other
    ''' than -1, and a lookup error shows the error and returns False, the same as no duplicate.
    ''' </summary>
    Private Function doesSameModelNameExist(Optional show_message As Boolean = True, Optional ByRef duplicate_count As Integer = -1) As Boolean
        Try

            ' Reads the first model row, so a template must exist; a null name ends in the Catch.
            Dim user_tag_ident As String = _dsModelTemplate.Tables("model").Rows(0)("user_tag_ident")
            Dim ds As DataSet = PdO.getModelList(_segmentSite, 1,,,,,,,, user_tag_ident)
            If duplicate_count <> -1 Then
                duplicate_count = ds.Tables(0).Rows.Count
            End If
            If ds.Tables(0).Rows.Count > 0 Then
                'don't allow duplicate assets see PT# 88420300
                If show_message Then
                    MessageBox.Show(MultiLang.TranslateFormat("A model of the same name exists on this site.{0}You cannot have more than one model of the same name.{0}Please try another name.", Environment.NewLine), MultiLang.Translate("Duplicate Name"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks only one level deep, at panels placed directly on a tab page and at radio buttons
    ''' placed directly in those panels, and selects each whose Tag compares equal to False.
    ''' </summary>
    Private Sub SetRadioButtons()

        For Each temp_tab As TabPage In TabControl1.Controls
            For Each temp_control As Object In temp_tab.Controls
                If TypeOf (temp_control) Is Panel Then
                    For Each radio_button As Object In temp_control.Controls
                        If TypeOf radio_button Is RadioButton Then 'condition for all except templates
                            If radio_button.tag = False Then  ' checks for ringing sources
                                radio_button.Select()
                            End If

                        End If
                    Next
                End If
            Next
        Next
    End Sub

    Private Sub FocusToTextBox(field_name As String)
        'depending upon when the event is that attempts to focus on a textbox
        'there may be a race condition where an earlier event is trying to 
        'focus on a textbox that has a higher tab index than what the current
        'focus should go to.  In this case, we are changing the tab index of
        'the textbox for user_aa_criticality in the model_aa_tab loader
        'so that the focus goes to the user tag identification instead
        For Each temp_tab As TabPage In TabControl1.Controls
            For Each temp_control As Object In temp_tab.Controls
                If TypeOf (temp_control) Is TextBox Then
                    ' Only the first box bound to field_name gets focus, with its tab selected; no
                    ' match does nothing.
                    If temp_control.Tag.field = field_name Then
                        TabControl1.SelectedTab = temp_tab
                        temp_control.Focus()
                        Exit Sub
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sets MaxLength on the first text box bound to field_name, 254 when no length is given; any
    ''' later box for the same field is unchanged.
    ''' </summary>
    Private Sub setTextBoxLength(field_name As String, Optional max_length As Integer = 254)

        For Each temp_tab As TabPage In TabControl1.Controls
            For Each temp_control As Object In temp_tab.Controls
                If TypeOf (temp_control) Is TextBox Then
                    If temp_control.Tag.field = field_name Then
                        temp_control.MaxLength = max_length
                        Exit Sub
                    End If
                End If
            Next
        Next
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Each tab switch moves focus to the first editable field of the new tab.
        HighlightFirstEditable()
    End Sub
    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        Try
            ' In copy and edit mode focus goes to the model name box whenever visibility changes;
            ' any error is ignored.
            If _isCopy = True Or _isEdit = True Then
                FocusToTextBox("user_tag_ident")
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub onDispose(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Clears the shared reference to this form once it is disposed.
        clsFormRef.FormAddModel = Nothing
    End Sub
    Private Sub setTestLocationNotAssigned(Optional has_drive As Integer = 0)
        Try
            Dim ll() As DataRow
            For Each temp_row As DataRow In _dsModelTemplate.Tables("q_belmemex_ts_user_test_locations").Rows
                ' Section and tech class ids are inserted unquoted, so they must be numeric. Only
                ' the first matching item is used; no match leaves the row unchanged, and any
                ' error ends the whole pass with a message.
                ll = _pdmatestLocationItems.Tables(0).Select("display=1 and test_loc_type_id=0 and excite_type=0 and ordering_seq=-1 and has_drive=" & has_drive & " and belmemex_as_sect_id=" & temp_row("belmemex_as_sect_id") & " and belmemex_tech_class_id=" & temp_row("belmemex_tech_class_id"))
                ' With no matching item the row keeps its earlier test_loc_item_id, which is 62
                ' for rows from FillOutTestLocations.
                If ll.Length > 0 Then
                    temp_row("test_loc_item_id") = ll(0)("test_loc_item_id")
                Else
                    Dim ff As String = ""
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Holds one asset type's code, id, db id and db site as strings in the Tag of each type list
    ''' entry.
    ''' </summary>
    Private Structure AsType
        Dim As_Type_Code As String
        Dim belmemex_as_type_id As String
        Dim as_db_id As String
        Dim as_db_site As String
    End Structure

End Class
End Namespace
