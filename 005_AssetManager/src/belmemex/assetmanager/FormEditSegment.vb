' A Windows Forms dialog for editing a segment. Its controls carry a Tag object holding a DataRow
' and a field name, and the key, focus and selection handlers write each edit straight back into
' that row and set _dataChanged. Text edits also mark the row pending and, on KeyUp, stamp its
' audit columns. Numeric boxes filter keystrokes through the late-bound _charting object and
' accept only values from 0 to 99999. OK calls UpdateSegment and closes only when it succeeds,
' Apply calls it and then rebuilds the EAM combo items, and Cancel closes without calling it.
Imports ZenroLin
Imports belmemex.util
Imports Newtonsoft.Json

Namespace belmemex.assetmanager
Partial Public Class FormEditSegment
    Inherits BelmemexForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents PanelTabs As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl

    '********************************************************************************
    ' Segment variables
    Private _segmentUUID As String
    Private _segmentSite As String
    Private _segmentHasEAMAttached As Boolean
    Private _segmentEAMUUID As Guid
    Private _segmentEACUUID As Guid
    Private _initializing As Boolean 'to turn off samvar Combo Selectedindexchanged events
    Private _parentSegmentUUID As String
    Private _dsSegment As DataSet
    ''' <summary>
    ''' Set to True when the user_tag_ident field is edited in either text handler; nothing in this
    ''' class resets it.
    ''' </summary>
    Private _nameChange As Boolean
    ''' <summary>
    ''' Set by the edit handlers below, in some of them even when the value did not change; nothing
    ''' in this class resets it.
    ''' </summary>
    Private _dataChanged As Boolean
    Private _assetInterface As AssetInterface

    '********************************************************************************
    ' EAM Tab
    Private _allowJCCRTCode As Boolean = False
    Private _eamCheckBox As CheckBox
    Private _eamCBL As ComboBox
    Private _belmemexAssetTypeCBL As ComboBox
    Private _eamAssetAssignmentCBL As ComboBox
    Private _informedUser As Boolean = False

    '********************************************************************************
    ' EAM Tab

    Private _selectedEAMUUID As Guid
    Private _selectedEAMMultiMode As String
    Private _selectedEAMBelmeMexAssetTypeID As String
    Private _channelUUID As String = ""    'used as a tag value for channelCBL, the rest are item values.
    Private _eamOnSiteDS As DataSet

    '********************************************************************************
    ' Channel to measloc Tab

    Private _channepMappingDS As DataSet
    Private _segmentMeasLocationDS As DataSet

    ' Drive asset variables
    Private _segmentHasAsset As Boolean = False
    Private _assetHasDrive As Integer = 0
    Private _segmentHasDrive As Boolean = False
    Private _isSegment As Boolean = False
    Private _hasDriveCB As CheckBox
    Private _driveAssetCBL As ComboBox
    ''' <summary>
    ''' Stays Nothing until assigned, and compareFrequencyBoxRange passes without checking while
    ''' either frequency box is Nothing.
    ''' </summary>
    Private _driveMaxFreqTB As TextBox = Nothing
    Private _driveMinFreqTB As TextBox = Nothing
    ''' <summary>
    ''' Starts False, so the first out-of-range entry is rejected silently; each range handler then
    ''' sets it to True, so every later out-of-range entry shows the message box.
    ''' </summary>
    Private _showOutOfRangePopUp As Boolean
    Private _util As New Util
    ''' <summary>
    ''' Declared As Object, so TextBox_ComboBox_NumbersOnly is resolved at run time; calling a
    ''' numeric KeyPress handler while this is Nothing throws.
    ''' </summary>
    Private _charting As Object
    Private _formHeight As Integer
    Private WithEvents _txtBoxProvider As System.Windows.Forms.ErrorProvider = New System.Windows.Forms.ErrorProvider()

    ''' <summary>
    ''' Only builds the designer controls; all segment, EAM and drive fields keep their declared
    ''' defaults after construction.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is disposed only when disposing is True, which is the call from Dispose()
        ' rather than from the finalizer.
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEditSegment))
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.PanelTabs = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.PanelBottom.SuspendLayout()
        Me.PanelTabs.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBottom
        '
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.btnOk)
        Me.PanelBottom.Controls.Add(Me.btnCancel)
        Me.PanelBottom.Controls.Add(Me.btnApply)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Name = "btnApply"
        '
        'PanelTabs
        '
        Me.PanelTabs.Controls.Add(Me.TabControl1)
        resources.ApplyResources(Me.PanelTabs, "PanelTabs")
        Me.PanelTabs.Name = "PanelTabs"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'FormEditSegment
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelTabs)
        Me.Controls.Add(Me.PanelBottom)
        Me.Name = "FormEditSegment"
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelTabs.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#Region "Control and Tab Events -------------------------------------------------------------"

    '********************************************************************************
    ' Global buttons: Save then close
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim success As Boolean
        ' A False result leaves the dialog open so the user can correct the entry.
        success = UpdateSegment()
        If success Then Me.Close()
    End Sub

    '********************************************************************************
    ' Global buttons: Close (without saving)
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Edits already written into the tagged DataRows by the handlers stay in those rows.
        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' The result of UpdateSegment is ignored here, so the EAM combo items are rebuilt even
        ' when saving fails.
        UpdateSegment()
        buildEamCBItems(_selectedEAMBelmeMexAssetTypeID)
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only for combo boxes it is attached to at run time. It
    ''' copies the selected item's _itemTag into the row field named by the sender's NamePlateTag. A
    ''' missing tag or empty selection throws inside the Try and is swallowed, yet _dataChanged is
    ''' still set.
    ''' </summary>
    Private Sub dynamicDriveCBL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim tagData As NamePlateTag = sender.Tag
            Dim cbi As dynamicCBItem = sender.selectedItem
            tagData.row(tagData.field) = cbi._itemTag
        Catch ex As Exception
        End Try
        _dataChanged = True
    End Sub


    Private Sub TextBoxSegment_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Default limit when the sender's Tag has no maximumTextLength; the late-bound read then
        ' throws and the 32 stays.
        Dim maxLen As Integer = 32
        Try
            maxLen = sender.Tag.maximumTextLength
        Catch ex As Exception
        End Try
        ' At the limit every key except Backspace is rejected. Example: with maxLen 32 and 32
        ' characters typed, "a" is dropped and Backspace still works.
        If sender.Text.Length >= maxLen Then
            If e.KeyChar <> Convert.ToChar(Keys.Back) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub TextBoxSegment_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The update of the table is handled here but the screen display is handled in the
        '  updateSiteDisplayData and updateSegmentDisplayData. Changing the screen displays
        '  causes a KeyUp event and this code would see it as a change and update the table.
        Dim newValue As String
        Dim currentValue As String
        newValue = sender.Text
        Dim row As DataRow = sender.Tag.row
        Dim field As String = sender.Tag.field ' using field prevents a double mapping to the same field 
        ' To help prevent NU-528 Windows Explorer crash
        If sender.ReadOnly Then
            Return
        End If

        ' A DBNull row value counts as "", so an empty box over a null field is not seen as a
        ' change.
        If row(field) Is DBNull.Value Then
            currentValue = ""
        Else
            currentValue = row(field)
        End If

        If currentValue <> newValue Then
            ' Clearing the box stores DBNull, not an empty string.
            If newValue = "" Then
                row(field) = DBNull.Value
            Else
                row(field) = newValue
            End If
            If field = "user_tag_ident" Then
                ' This is the Node/Segment Name. Set both the COMPONENT_SHORT_DESC.user_tag_ident and the SYSLOC_SHORT_DESC.name
                ' In SQL the syntax would be:  UPDATE cs.comp_short_desc, cs.sysloc_short_desc SET cs.comp_short_desc.user_tag_ident = @tb_Segment, cs.sysloc_short_desc.name = @tb_Segment
                _nameChange = True
                ' The segment name is mirrored into "name" only when the row's table has that
                ' column.
                If row.Table.Columns.Contains("name") Then
                    row("name") = row(field)
                End If
            End If
            If row.Table.Columns.Contains("lc_IsPending") Then
                ' Pending flag is 2 in project editing mode and 0 otherwise.
                If UI.activeSelection.appMode = AppMode.projectEditing Then
                    row("lc_IsPending") = 2
                Else
                    row("lc_IsPending") = 0
                End If
            End If

            Try
                Dim NewAssetTimeInstalled As String = ""
                ' The audit time is taken in UTC and formatted by
                ' General.convertTestDateTimeStandardFormat. If any audit column is missing, its
                ' assignment throws and the rest are skipped, but the edit above is kept and
                ' _dataChanged is still set.
                Dim timeNow As DateTime = Date.Now.ToUniversalTime
                NewAssetTimeInstalled = General.convertTestDateTimeStandardFormat(timeNow.ToString, 0)

                row("gmt_last_updated") = NewAssetTimeInstalled
                row("last_upd_db_site") = _segmentSite
                row("last_upd_db_id") = "1"
                row("rstat_type_code") = "1"
                'set gmt_last_updated, last_upd_db_site, last_upd_db_id, & rstat_type_code
            Catch ex As Exception
            End Try
            _dataChanged = True
            btnApply.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Repeats the KeyUp comparison. Because KeyUp normally has already copied the text into the
    ''' row, this usually finds no difference. Unlike KeyUp, it does not write the audit columns.
    ''' </summary>
    Private Sub TextBoxSegment_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim newValue As String
        Dim currentValue As String
        newValue = sender.Text
        Dim row As DataRow = sender.Tag.row
        Dim field As String = sender.Tag.field ' using field prevents a double mapping to the same field 

        If sender.ReadOnly Then
            Return
        End If

        If row(field) Is DBNull.Value Then
            currentValue = ""
        Else
            currentValue = row(field)
        End If

        If currentValue <> newValue Then
            If newValue = "" Then
                row(field) = DBNull.Value
            Else
                row(field) = newValue
            End If

            If field = "user_tag_ident" Then
                ' This is the Node/Segment Name. Set both the COMPONENT_SHORT_DESC.user_tag_ident and the SYSLOC_SHORT_DESC.name
                ' In SQL the syntax would be:  UPDATE cs.comp_short_desc, cs.sysloc_short_desc SET cs.comp_short_desc.user_tag_ident = @tb_Segment, cs.sysloc_short_desc.name = @tb_Segment
                _nameChange = True
                row("name") = row(field)
            End If

            If row.Table.Columns.Contains("lc_IsPending") Then
                If UI.activeSelection.appMode = AppMode.projectEditing Then
                    row("lc_IsPending") = 2
                Else
                    row("lc_IsPending") = 0
                End If
            End If
            _dataChanged = True
            btnApply.Enabled = True
        End If

    End Sub

    Private Sub NumericTextBoxRange_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tagData As NamePlateTag = sender.tag
        ' e.Handled is the inverse of the filter result, so a key is rejected when the filter
        ' returns False. The third argument is left to its default and 2 is passed as the fourth.
        ' _dataChanged is set even for rejected keys.
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , 2)
        _dataChanged = True
    End Sub

    Private Sub NumericTextBoxRange_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        formatNumValue(sender)
    End Sub

    Private Sub NumericTextBoxRange_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Runs the range check after every key, so the row follows the text while it is typed.
        checkMaxNumValue(sender)
        _dataChanged = True
    End Sub

    ''' <summary>
    ''' Here maxValue holds the lower bound, 0, and minValue holds the upper bound, 99999. An
    ''' out-of-range value leaves the row unchanged but keeps the typed text in the box. Example:
    ''' typing 1,2,3,4,5,6 stores "1" through "12345"; at "123456" the row keeps "12345".
    ''' </summary>
    Private Sub checkMaxNumValue(ByVal sender As Object)
        Dim datum As NamePlateTag = sender.tag
        Dim newText As String = sender.Text
        Dim row As DataRow = datum.row
        Dim field As String = datum.field
        Dim oldValue As String
        Dim maxValue As Integer = 0
        Dim minValue As Integer = 99999
        If row(field) Is DBNull.Value Then
            oldValue = ""
        Else
            oldValue = row(field)
        End If
        If newText = "" Then
            If row(field) IsNot DBNull.Value Then
                row(field) = DBNull.Value
            End If
        Else
            If _util.isNumeric(newText) Then
                ' The parse is used only for the range test; the row receives the raw text, not
                ' the parsed number.
                Dim dv As Double = MultiLang.ParseNumberToInvariantCulture(newText)
                If dv < maxValue Or dv > minValue Then
                    If _showOutOfRangePopUp = True Then
                        MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", maxValue, minValue), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    _showOutOfRangePopUp = True
                Else
                    row(field) = newText
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
                ' Non-numeric text is reverted to the row's current value, or to "" when the field
                ' is null.
                sender.Text = oldValue
                Return
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reformats the box to the tag's decimalPoint places when its text is numeric; the row is not
    ''' touched.
    ''' </summary>
    Private Sub formatNumValue(ByVal sender As Object)
        If _util.isNumeric(sender.Text) Then
            Dim datum As NamePlateTag = sender.tag
            Dim decimalPlaces As Integer = datum.decimalPoint
            sender.text = General.convertStringToDoubleString(sender.Text, decimalPlaces)
        End If
    End Sub

    ''' <summary>
    ''' Returns False and shows a message when min is set without max, or when min exceeds max.
    ''' Equal values pass. Example: min 50 and max 60 returns True; min 70 and max 60 returns False
    ''' with the first message.
    ''' </summary>
    Public Function compareFrequencyBoxRange() As Boolean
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

    Private Sub NumericTextBoxNumData_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , 2)
        _dataChanged = True
    End Sub

    Private Sub NumericTextBoxNumData_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim datum As NamePlateTag = sender.tag
        Dim newText As String = sender.Text
        Dim row As DataRow = datum.row
        Dim field As String = datum.field
        Dim oldValue As String
        ' Accepted range is 0 to 99999 inclusive.
        Dim minValue As Integer = 0
        Dim maxValue As Integer
        Dim decimalPlaces As Integer = datum.decimalPoint
        Dim dv As Double
        If row(field) Is DBNull.Value Then
            oldValue = ""
        Else
            oldValue = row(field)
        End If
        maxValue = 99999
        If newText = "" Then
            If row(field) IsNot DBNull.Value Then
                row(field) = DBNull.Value
            End If
        Else

            If _util.isNumeric(sender.Text) Then
                ' The formatted text goes back into the box, and the range test uses dv as left by
                ' this call.
                sender.text = General.convertStringToDoubleString(newText, decimalPlaces, True, dv)
                If dv < minValue Or dv > maxValue Then
                    If _showOutOfRangePopUp = True Then
                        MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", minValue, maxValue), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    _showOutOfRangePopUp = True
                    ' With a previous value, dv becomes that value, so the branch below writes the
                    ' old value back to the row. Example: old "12.5" and typed 100000 restores
                    ' 12.5. With no previous value, dv stays out of range and the box is emptied.
                    If oldValue <> "" Then
                        dv = FormatNumber(oldValue, decimalPlaces)
                        sender.text = dv
                    End If
                End If

                If dv < minValue Then
                    sender.text = oldValue
                ElseIf dv > maxValue Then
                    sender.text = oldValue
                Else
                    ' Stores the parsed Double, not the text, so the row value follows dv rather
                    ' than the box's formatting.
                    row(field) = dv
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
                sender.Text = oldValue
                Return
            End If

        End If
        _dataChanged = True
    End Sub

    Private Sub NumericTextBoxNumData_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
        End If
    End Sub

    ''' <summary>
    ''' Typed As Object but stored into an AssetInterface field, so a value of another type fails at
    ''' the implicit conversion.
    ''' </summary>
    Public WriteOnly Property setAssetInterface As Object
        Set(ByVal value As Object)
            _assetInterface = value
        End Set
    End Property

#End Region

End Class

End Namespace
