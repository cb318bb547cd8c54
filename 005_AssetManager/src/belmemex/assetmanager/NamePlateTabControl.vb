' Provides the nameplate editing side of an asset tab control, where each combo box edits one
' field of a DataRow in the asset DataSet. Each edit handler reads its target row and column from
' the NamePlateTag in the control's Tag. Checked values are written straight into that row, and
' the row's lc_IsPending is set from the application mode held by the late-bound _ui object. Every
' accepted change sets _dataChanged, which callers read through dataChanged. Separately, the
' excitation type and the drive checkbox are compared against a stored baseline so callers can
' tell whether a test location change may be needed.
Imports belmemex.Util

Namespace belmemex.assetmanager
    Partial Public Class NamePlateTabControl
        Inherits System.Windows.Forms.TabControl

        ''' <summary>
        ''' Late-bound references supplied by the host: _pdo and _ui through the set methods, and
        ''' _charting, whose key filter is used by ComboBoxNum0_KeyPress; every handler reads
        ''' _ui.activeSelection.appMode, so _ui must be set before any edit event fires.
        ''' </summary>
        Private _pdo As Object
        Private _ui As Object
        Private _charting As Object

        Private _util As New Util
        Private _assetInterface As AssetInterface
        Private _modifyRight As Boolean

        Private _isPassed As Boolean = False
        ''' <summary>
        ''' Raised to True by each handler that writes a value into a row; no handler here ever
        ''' lowers it.
        ''' </summary>
        Private _dataChanged As Boolean = False
        Private _nameChanged As Boolean = False
        Private _modelCreated As Boolean = False
        Private _newName As String = ""

        ' set the tabs
        Private _tabPageIdentification As TabPage
        Private _tabPageManufacturer As TabPage

        Private _tabsInitialized As Boolean

        ' data sets
        Private _dataDefDS As DataSet
        ''' <summary>
        ''' Asset DataSet whose tables the public table getters and the excitation check read; it
        ''' must be loaded before those members are used.
        ''' </summary>
        Private _assetDS As DataSet

        Private _buttonApply As Button
        Private _buttonOK As Button

        Private _segmentSite As String
        Private _segmentUUID As String
        Private _assetUUIDVal As String
        Private _asDBSiteVal As String
        Private _asDBIDVal As String
        Private _asTypeCodeVal As String
        Private _assetOrgSiteVal As String
        Private _belmemexAssetTypeHasDriveOption As Boolean = False
        Private _numDataChanged As Boolean = False
        Private _isPending As String
        Private _dtpGMTReceiving As clsDateTimePicker
        Private _showOutOfRangePopUp As Boolean = True

        ' AWM-1000
        Private _osTB As TextBox
        Private _npSpeedChanged As Boolean

        Private WithEvents TxtBoxProvider As New ErrorProvider

        Public ReadOnly Property npSpeedChanged As Boolean
            Get
                Return _npSpeedChanged
            End Get
        End Property

        Public ReadOnly Property isPassed() As Boolean
            Get
                Return _isPassed
            End Get
        End Property

        Public Property newName() As String
            Get
                Return _newName
            End Get
            Set(ByVal Value As String)
                _newName = Value
            End Set
        End Property

        Public Property nameChanged() As Boolean
            Get
                Return (_nameChanged)
            End Get
            Set(ByVal Value As Boolean)
                _nameChanged = Value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the edit flag so the owner can read it after editing and clear it once changes
        ''' are saved.
        ''' </summary>
        Public Property dataChanged() As Boolean
            Get
                Return (_dataChanged)
            End Get
            Set(ByVal Value As Boolean)
                _dataChanged = Value
            End Set
        End Property

        Public Property numDataChanged() As Boolean
            Get
                Return (_numDataChanged)
            End Get
            Set(ByVal Value As Boolean)
                _numDataChanged = Value
            End Set
        End Property

        Public Sub setpdoRef(ByRef pdo As Object)
            _pdo = pdo
        End Sub

        Public Sub setUiRef(ByRef ui As Object)
            _ui = ui
        End Sub

        ''' <summary>
        ''' The Object value is converted to AssetInterface on assignment, so passing any other type
        ''' fails at run time.
        ''' </summary>
        Public WriteOnly Property setAssetInterface() As Object
            Set(ByVal value As Object)
                _assetInterface = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the "as_num_data" table by name, or Nothing if the DataSet has no such table;
        ''' _assetDS itself must already be set.
        ''' </summary>
        Public ReadOnly Property getAssetNumDataTable() As DataTable
            Get
                getAssetNumDataTable = _assetDS.Tables("as_num_data")
            End Get
        End Property

#Region "drive related functions"

        ''' <summary>
        ''' Drive state used by the change check below: _driverCB is the drive checkbox, which may
        ''' be absent.
        ''' </summary>
        Private _cbEnabledOnCheckList As New List(Of Object)
        Private _cbEnabledOnUnCheckList As New List(Of Object)
        Private _driverCB As CheckBox = Nothing
        Private _driveMaxFreqTB As TextBox = Nothing
        Private _driveMinFreqTB As TextBox = Nothing
        Private _fieldRegulatorCB As CheckBox = Nothing
        Private _fieldRegulatorConrols As List(Of Control)
        Private _parentSegmentHasDrive As Boolean = False
        Private _driveOnSegmentDS As DataSet = Nothing
        ''' <summary>
        ''' Baseline drive state that the drive checkbox is compared with and restored to.
        ''' </summary>
        Private _intHasDrive As Boolean = False
        ''' <summary>
        ''' Baseline excitation type, reset by updateFormExciteTypeAndDriveWithUpdatedAssetDS and
        ''' compared by possibleTestLocationChangeNecessary.
        ''' </summary>
        Private _initExciteType As Integer = 0

        Public ReadOnly Property getDriveOnAssetTable() As DataTable
            Get
                ' Unlike getAssetNumDataTable, this checks for the table first and returns Nothing
                ' explicitly when it is missing.
                If _assetDS.Tables.Contains("drive_on_asset") = True Then
                    getDriveOnAssetTable = _assetDS.Tables("drive_on_asset")
                Else
                    getDriveOnAssetTable = Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Reads the excitation type from the characteristic row whose ac_type_code is 14, taking
        ''' "as_chr_data" over "asset_chr_data" when both exist. It returns 0 when neither table
        ''' exists, when no row matches, or when any exception occurs, for example CInt on a DBNull
        ''' data_value. Only the first matching row counts: a row with ac_type_code 14 and
        ''' data_value "2" yields 2.
        ''' </summary>
        Private Function getAssetExcitationType(ByVal asset_dataset As DataSet) As Integer
            Dim excitationType As Integer = 0
            Dim tmpTblName As String = ""

            Try
                If asset_dataset.Tables.Contains("as_chr_data") Then
                    tmpTblName = "as_chr_data"
                ElseIf asset_dataset.Tables.Contains("asset_chr_data") Then
                    tmpTblName = "asset_chr_data"
                Else
                    Return excitationType
                End If

                Dim rows As DataRow() = asset_dataset.Tables(tmpTblName).Select("ac_type_code=14")
                If rows.Length > 0 Then
                    excitationType = CInt(rows(0)("data_value"))
                End If
            Catch ex As Exception

            End Try

            Return excitationType
        End Function

        ''' <summary>
        ''' Reports True when either the current excitation type differs from _initExciteType or the
        ''' drive checkbox differs from _intHasDrive. With no checkbox, the drive counts as
        ''' unchecked. Example: baseline 0 and False, checkbox now checked, so the result is True.
        ''' Otherwise the function falls through with its initial False.
        ''' </summary>
        Public Function possibleTestLocationChangeNecessary() As Boolean
            possibleTestLocationChangeNecessary = False

            If getAssetExcitationType(_assetDS) <> _initExciteType Then
                Return True
            End If

            Dim driveCheck As Boolean = False
            If _driverCB IsNot Nothing Then
                driveCheck = _driverCB.Checked
            End If

            If _intHasDrive <> driveCheck Then
                Return True
            End If
        End Function

        ''' <summary>
        ''' Makes the current asset data the new baseline: it re-reads the excitation type and puts
        ''' the checkbox back to _intHasDrive, so a following possibleTestLocationChangeNecessary
        ''' returns False until something changes again.
        ''' </summary>
        Public Sub updateFormExciteTypeAndDriveWithUpdatedAssetDS()
            _initExciteType = getAssetExcitationType(_assetDS)

            If _driverCB IsNot Nothing Then
                _driverCB.Checked = _intHasDrive
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Commits a typed numeric value only when Enter is released; all other keys leave the row
        ''' untouched until focus is lost. Out-of-range values revert silently to the stored text,
        ''' while non-numeric text shows a warning before reverting. Example: with min 0 and max
        ''' 100, typing 150 and pressing Enter restores the previous value, and _dataChanged does
        ''' not change.
        ''' </summary>
        Private Sub ComboBoxNum0_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
            If e.KeyCode <> Windows.Forms.Keys.Enter Then
                Exit Sub
            End If

            Dim nptag As NamePlateTag = sender.tag
            Dim rowData As DataRow = nptag.row
            Dim fieldName As String = nptag.field
            Dim preValue As String = rowData(fieldName).ToString()
            Dim text_val As String = sender.text

            If _util.isNumeric(text_val) Then
                ' The text is parsed through MultiLang before the range check, so the bounds are
                ' compared with a number and not with the raw string.
                Dim numval As Double = Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(text_val)
                If numval < rowData("min_value") Then
                    sender.text = preValue
                ElseIf numval > rowData("max_value") Then
                    sender.text = preValue
                Else
                    rowData(fieldName) = numval
                    ' In UPDATE mode the row is marked pending (YES); in any other mode it is
                    ' marked NEITHER. Every handler below repeats this rule after it writes.
                    If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.UPDATE Then
                        rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.YES
                    Else
                        rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.NEITHER
                    End If

                    _dataChanged = True
                End If

            Else
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please enter a Numeric Value"), Global.belmemex.util.MultiLang.Translate("Non-Numeric Value"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                sender.Text = preValue
            End If

        End Sub
        ''' <summary>
        ''' Character version of the Enter commit. Only the minimum length is checked here, because
        ''' ComboBoxChr0_KeyPress already stops typing at max_value characters. Any exception raised
        ''' while comparing or storing shows a warning and restores the previous text.
        ''' </summary>
        Private Sub ComboBoxChr0_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
            If e.KeyCode <> Windows.Forms.Keys.Enter Then
                Exit Sub
            End If

            Dim nptag As NamePlateTag = sender.tag
            Dim rowData As DataRow = nptag.row
            Dim fieldName As String = nptag.field
            Dim preValue As String = rowData(fieldName).ToString()
            Dim text_val As String = sender.text

            Try
                ' For character fields, min_value and max_value hold length limits, not value
                ' bounds.
                If text_val.Length < rowData("min_value") Then
                    sender.text = preValue
                Else
                    rowData(fieldName) = text_val
                    If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.UPDATE Then
                        rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.YES
                    Else
                        rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.NEITHER
                    End If
                    ' set change flag
                    _dataChanged = True

                End If
            Catch ex As Exception
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please enter a Character Value"), Global.belmemex.util.MultiLang.Translate("Non-Character Value"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                sender.Text = preValue
            End Try

        End Sub
        ''' <summary>
        ''' Stores the chosen list entry, which is a DataRow kept in the item's Tag. Its np_value_id
        ''' is converted to a number before it is written. An item whose Tag is Nothing clears the
        ''' field to DBNull.
        ''' </summary>
        Private Sub ComboBoxNum0_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim nptag As NamePlateTag = sender.tag
            Dim rowData As DataRow = nptag.row
            Dim fieldName As String = nptag.field
            Dim selectedItem As DataRow = sender.SelectedItem.Tag
            If selectedItem Is Nothing Then
                rowData(fieldName) = DBNull.Value
            Else
                rowData(fieldName) = Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(selectedItem("np_value_id"))
            End If
            If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.UPDATE Then
                rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.YES
            Else
                rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.NEITHER
            End If

            ' set change flag
            _dataChanged = True
        End Sub
        ''' <summary>
        ''' Same as the numeric list handler, except that np_value_id is stored as it is, without a
        ''' numeric conversion.
        ''' </summary>
        Private Sub ComboBoxChr0_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim nptag As NamePlateTag = sender.tag
            Dim rowData As DataRow = nptag.row
            Dim fieldName As String = nptag.field
            Dim selectedItem As DataRow = sender.SelectedItem.Tag
            If selectedItem Is Nothing Then
                rowData(fieldName) = DBNull.Value
            Else
                rowData(fieldName) = selectedItem("np_value_id")
            End If
            If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.UPDATE Then
                rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.YES
            Else
                rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.NEITHER
            End If

            ' set change flag
            _dataChanged = True
        End Sub

        ''' <summary>
        ''' Differs from ComboBoxNum0_SelectedIndexChanged in the source column: it parses the
        ''' item's np_value, not its np_value_id, so the field gets the displayed value rather than
        ''' the list key.
        ''' </summary>
        Private Sub ComboBoxNum2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim nptag As NamePlateTag = sender.tag
            Dim rowData As DataRow = nptag.row
            Dim fieldName As String = nptag.field
            Dim selectedItem As DataRow = sender.SelectedItem.Tag
            If selectedItem Is Nothing Then
                rowData(fieldName) = DBNull.Value
            Else
                rowData(fieldName) = Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(selectedItem("np_value"))

            End If
            If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.UPDATE Then
                rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.YES
            Else
                rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.NEITHER
            End If

            ' set change flag
            _dataChanged = True
        End Sub
        ''' <summary>
        ''' Stores the chosen item's np_value_id unconverted, or DBNull when the item has no Tag
        ''' row.
        ''' </summary>
        Private Sub ComboBoxChr2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim nptag As NamePlateTag = sender.tag
            Dim rowData As DataRow = nptag.row
            Dim fieldName As String = nptag.field
            Dim selectedItem As DataRow = sender.SelectedItem.Tag
            If selectedItem Is Nothing Then
                rowData(fieldName) = DBNull.Value
            Else
                rowData(fieldName) = selectedItem("np_value_id")
            End If
            If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.UPDATE Then
                rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.YES
            Else
                rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.NEITHER
            End If

            ' set change flag
            _dataChanged = True
        End Sub
        ''' <summary>
        ''' The row's decimal_point value is passed to the shared key filter. Setting Handled to the
        ''' negated result discards any key the filter rejects.
        ''' </summary>
        Private Sub ComboBoxNum0_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
            Dim nptag As NamePlateTag = sender.tag
            Dim rowData As DataRow = nptag.row
            e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , rowData.Item("decimal_point"))
        End Sub
        ''' <summary>
        ''' Blocks further characters once the text reaches max_value in length, while control keys
        ''' such as Backspace still pass. Example: with max_value 10 and ten characters typed, a
        ''' letter is dropped but Backspace works.
        ''' </summary>
        Private Sub ComboBoxChr0_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
            Dim nptag As NamePlateTag = sender.tag
            Dim txt_val As String = sender.Text
            Dim rowData As DataRow = nptag.row
            If txt_val.Length >= rowData("max_value") And Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Commits the typed text when focus leaves the box, as a fallback for edits that were not
        ''' confirmed with Enter. ContainsFocus stays True while focus is still inside the control,
        ''' such as in its own edit area, and then nothing is done.
        ''' </summary>
        Private Sub ComboBoxNum0_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
            If sender.ContainsFocus = True Then
                Exit Sub
            End If

            Dim nptag As NamePlateTag = sender.tag
            Dim text_val As String = sender.Text
            Dim rowData As DataRow = nptag.row
            Dim fieldName As String = nptag.field
            Dim tmpVal As String
            ' A DBNull field is treated as an empty string, so an empty box over a null field
            ' counts as unchanged.
            If rowData.Item(fieldName) Is DBNull.Value Then
                tmpVal = ""
            Else
                tmpVal = rowData.Item(fieldName)
            End If

            ' The comparison is textual: a stored 50 against typed "50" leaves the row and
            ' _dataChanged alone, while "50.0" counts as a change and writes the same number
            ' again.
            If tmpVal <> text_val Then
                ' Clearing the box is accepted without any range check and stores DBNull.
                If text_val = "" Then
                    rowData.Item(fieldName) = DBNull.Value
                    If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.UPDATE Then
                        rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.YES
                    Else
                        rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.NEITHER
                    End If
                    _dataChanged = True
                ElseIf _util.isNumeric(sender.Text) Then
                    Dim double_val As Double = Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(text_val)
                    ' An out-of-range number never reaches the row. The box shows the stored
                    ' value again, and _dataChanged stays as it was.
                    If double_val < rowData.Item("min_value") Then
                        sender.text = tmpVal
                    ElseIf double_val > rowData.Item("max_value") Then
                        sender.text = tmpVal

                    Else
                        rowData.Item(fieldName) = double_val

                        If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.UPDATE Then
                            rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.YES
                        Else
                            rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.NEITHER
                        End If
                        _dataChanged = True
                    End If
                Else
                    ' Non-numeric text is rejected with a warning and the stored text is put back.
                    MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please enter a Numeric Value"), Global.belmemex.util.MultiLang.Translate("Non-Numeric Value"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    sender.Text = tmpVal
                    Exit Sub
                End If
            End If

        End Sub
        ''' <summary>
        ''' Character version of the focus-loss commit. An empty box stores DBNull; text shorter
        ''' than min_value reverts to the stored text. Any exception in the comparison or the write
        ''' shows a generic warning and restores the stored text, leaving _dataChanged as it was.
        ''' </summary>
        Private Sub ComboBoxChr0_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
            If sender.ContainsFocus = True Then
                Exit Sub
            End If
            Dim nptag As NamePlateTag = sender.tag
            Dim text_val As String = sender.Text
            Dim rowData As DataRow = nptag.row
            Dim fieldName As String = nptag.field
            Dim tmpVal As String
            If rowData.Item(fieldName) Is DBNull.Value Then
                tmpVal = ""
            Else
                tmpVal = rowData.Item(fieldName)
            End If
            If tmpVal <> text_val Then
                If text_val = "" Then
                    rowData.Item(fieldName) = DBNull.Value
                    If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.UPDATE Then
                        rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.YES
                    Else
                        rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.NEITHER
                    End If
                    _dataChanged = True
                Else
                    Try

                        ' Only the minimum length is checked here; the maximum is left to the
                        ' KeyPress filter.
                        If text_val.Length < rowData.Item("min_value") Then
                            sender.text = tmpVal
                        Else
                            rowData.Item(fieldName) = text_val
                            If _ui.activeSelection.appMode = Global.belmemex.util.AppMode.UPDATE Then
                                rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.YES
                            Else
                                rowData("lc_IsPending") = Global.belmemex.util.LCIsPending.NEITHER
                            End If
                            _dataChanged = True

                        End If
                    Catch ex As Exception
                        MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Invalid Entry"), "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        sender.Text = tmpVal
                    End Try
                End If
            End If

        End Sub
    End Class

End Namespace
