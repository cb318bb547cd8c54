' Prepares and validates the add-asset form before an asset is placed on a segment.
' FillOutAssetOnSegment stamps the segment site, the installing agent, the UTC install time, the
' next life-cycle ordering and the pending state onto the rows of _dsAssetTemplate. The three
' destination checks show a message and return False when the segment is gone, already holds an
' asset while linked, or has drive data the asset type cannot take. The text box helpers find
' controls by matching Tag.field among each tab page's direct children. The numeric range handlers
' filter keys, check bounds and reformat values, and share the _showOutOfRangePopUp flag.
Imports belmemex.util
Namespace belmemex.assetmanager
Partial Public Class FormAddAsset
    Inherits BelmemexForm

    Private Sub FillOutAssetOnSegment()
        Dim dt As Date = Now
        ' The install time is captured once, in UTC, and turned into a string before any row is
        ' built.
        Dim strGMT As String = General.convertTestDateTime(dt.ToUniversalTime, 0)
        Dim ds As DataSet = PdO.getAssetsOnSegmentList(_segmentSite, _segmentUUID)
        ' This holds the row count, not an index. The ordering comes from the last returned row's
        ' ordering_seq plus one: with three rows whose last has ordering_seq 5, the new row gets
        ' 6; with no rows it gets 1.
        Dim lastRowIndex As Integer = ds.Tables(0).Rows.Count
        Dim maxOrderingForLifeCycle As Integer
        If lastRowIndex < 1 Then
            maxOrderingForLifeCycle = 1
        Else
            maxOrderingForLifeCycle = ds.Tables(0).Rows(lastRowIndex - 1)("ordering_seq") + 1
        End If
        ' Clearing first keeps a single asset_on_segment row even if this runs more than once.
        _dsAssetTemplate.Tables("asset_on_segment").Rows.Clear()
        Dim aos_row As DataRow = _dsAssetTemplate.Tables("asset_on_segment").NewRow
        aos_row.Item("asset_org_site") = _segmentSite
        aos_row.Item("segment_site") = _segmentSite
        aos_row.Item("segment_uuid") = _segmentUUID
        aos_row.Item("installed_by_agent_site") = UI.activeselection.agent.agent_org_site
        aos_row.Item("installed_by_agent_uuid") = UI.activeselection.agent.agent_uuid
        aos_row.Item("gmt_installed") = strGMT
        aos_row.Item("lc_ordering_seq") = maxOrderingForLifeCycle
        aos_row.Item("lc_status") = 1
        aos_row.Item("lc_install_status_id") = 1
        aos_row.Item("rstat_type_code") = 1
        ' The pending flag follows the app mode, and the chr and num tmp rows below get the same
        ' rule so all rows agree.
        If UI.activeSelection.appMode = AppMode.Pending Then
            aos_row.Item("lc_ispending") = 1
        Else
            aos_row.Item("lc_ispending") = 0
        End If

        _dsAssetTemplate.Tables("asset_on_segment").Rows.Add(aos_row)

        ' Row 0 of the asset and q_belmemex_aa_asset_tmp tables must already exist, or this
        ' throws.
        _dsAssetTemplate.Tables("asset").Rows(0).Item("asset_org_site") = _segmentSite

        For Each sc_row As DataRow In _dsAssetTemplate.Tables("asset_chr_tmp").Rows
            sc_row.Item("asset_org_site") = _segmentSite
            If UI.activeSelection.appMode = AppMode.Pending Then
                sc_row.Item("lc_IsPending") = 1
            Else
                sc_row.Item("lc_IsPending") = 0
            End If
        Next

        For Each sn_row As DataRow In _dsAssetTemplate.Tables("asset_num_tmp").Rows
            sn_row.Item("asset_org_site") = _segmentSite
            If UI.activeSelection.appMode = AppMode.Pending Then
                sn_row.Item("lc_IsPending") = 1
            Else
                sn_row.Item("lc_IsPending") = 0
            End If
        Next

        For Each sn_row As DataRow In _dsAssetTemplate.Tables("q_belmemex_ts_num_data_by_asset").Rows
            sn_row.Item("asset_org_site") = _segmentSite
        Next

        For Each sn_row As DataRow In _dsAssetTemplate.Tables("q_belmemex_ts_test_locations_by_asset_id").Rows
            sn_row.Item("asset_org_site") = _segmentSite
        Next

        For Each sn_row As DataRow In _dsAssetTemplate.Tables("q_belmemex_ts_probe").Rows
            sn_row.Item("asset_org_site") = _segmentSite
            ' Every probe row gets probe_id -1 along with the segment site.
            sn_row.Item("probe_id") = -1
        Next

        _dsAssetTemplate.Tables("q_belmemex_aa_asset_tmp").Rows(0).Item("asset_org_site") = _segmentSite

    End Sub
    ''' <summary>
    ''' Clears the shared reference in clsFormRef so it no longer points at this closing form.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        clsFormRef.FormAddAsset = Nothing
    End Sub

    ''' <summary>
    ''' The segment is looked up by uuid alone. Zero rows and any exception both count as missing,
    ''' and the user is told before False is returned.
    ''' </summary>
    Private Function CheckParentInDataBase(ByVal site_code As String, ByVal segment_uuid As String) As Boolean
        Dim parentExists As Boolean
        Dim ds As DataSet
        Try
            ds = PdO.getSegment(segment_uuid)
            If ds.Tables(0).Rows.Count < 1 Then
                parentExists = False
            Else
                parentExists = True
            End If
        Catch ex As Exception
            parentExists = False
        End Try
        If Not parentExists Then MessageBox.Show(MultiLang.Translate("The destination location no longer exists."), MultiLang.Translate("Invalid Location"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        Return parentExists
    End Function
    Private Sub HideAsClassPanel()
        PanelClass.Enabled = False
        PanelClass.Visible = False
        Me.Height = Me.Height - PanelClass.Height
    End Sub

    ''' <summary>
    ''' This only restricts segments for which getEAMOnSegment returns rows. On such a segment any
    ''' existing asset blocks the add. Errors are displayed and also give False.
    ''' </summary>
    Private Function checkForEAMRequirements() As Boolean
        Dim result = True

        Try
            Dim ds As DataSet = PdO.getEAMOnSegment(_segmentUUID)
            If ds.Tables(0).Rows.Count > 0 Then
                ds = PdO.getAssetsOnSegmentList(_segmentSite, _segmentUUID)
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim messageStr = MultiLang.TranslateFormat("An asset already exists on this PdMAEYE linked segment.{0}Please select a different location", Environment.NewLine)
                    MessageBox.Show(messageStr, MultiLang.Translate("Existing Asset"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                    result = False
                End If
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' The check applies only when the first connection-info row has both is_segment and
    ''' segment_has_drive equal to "1". The add is then refused if the asset type's first option row
    ''' has drive "0". No option rows lets it through, while an empty connection-info result throws
    ''' and gives False.
    ''' </summary>
    Private Function checkIfSegmentDriveIsCompatibleWithIntendedAssetType() As Boolean
        Dim result = True
        Try
            Dim dss As DataSet = PdO.getSegmentConnectionInfo(_segmentUUID, , , False)
            If dss.Tables(0).Rows(0).Item("is_segment").ToString = "1" And dss.Tables(0).Rows(0).Item("segment_has_drive").ToString = "1" Then
                Dim ds = PdO.getAssetTypeOptions(_belmemexAssetTypeID)
                If ds.Tables(0).Rows.Count > 0 Then
                    If ds.Tables(0).Rows(0).Item("drive") = "0" Then
                        Dim messageStr = MultiLang.TranslateFormat("The destination segment has drive information associated with it.{0}This asset type cannot have a drive.{0}Asset cannot be moved here", Environment.NewLine)
                        MessageBox.Show(messageStr, MultiLang.Translate("Asset Cannot have drive"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                        result = False
                    End If
                End If
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            result = False
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Selects each radio button, within panels one level below a tab page, whose Tag compares
    ''' equal to False. The comparison is late-bound.
    ''' </summary>
    Private Sub SetRadioButtons()
        For Each t As TabPage In TabControl1.Controls
            For Each c In t.Controls
                If TypeOf c Is Panel Then
                    For Each ct In c.Controls
                        If TypeOf ct Is RadioButton Then
                            If ct.tag = False Then
                                ct.Select()
                            End If
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Only direct children of each tab page are searched, and the first TextBox whose Tag.field
    ''' matches wins. Its tab is selected before focusing so the control is visible. Every TextBox
    ''' reached must carry a Tag with a field member.
    ''' </summary>
    Private Sub FocusToTextBox(ByVal field_name As String)
        For Each t As TabPage In TabControl1.Controls
            For Each c In t.Controls
                If TypeOf c Is TextBox Then
                    If c.Tag.field = field_name Then
                        TabControl1.SelectedTab = t
                        c.Focus()
                        Exit Sub
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Selecting the tab here also raises SelectedIndexChanged, so HighlightFirstEditable runs as a
    ''' side effect of assigning text.
    ''' </summary>
    Private Sub AssignValueToTextBox(ByVal field_name As String, ByVal text_value As String)
        For Each t As TabPage In TabControl1.Controls
            For Each c In t.Controls
                If TypeOf c Is TextBox Then
                    If c.Tag.field = field_name Then
                        TabControl1.SelectedTab = t
                        c.text = text_value
                        Exit Sub
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Unlike the two helpers above, this does not switch tabs. It only caps input length, 254 by
    ''' default.
    ''' </summary>
    Private Sub setTextBoxLength(ByVal field_name As String, Optional ByVal max_length As Integer = 254)
        For Each t As TabPage In TabControl1.Controls
            For Each c In t.Controls
                If TypeOf c Is TextBox Then
                    If c.Tag.field = field_name Then
                        c.MaxLength = max_length
                        Exit Sub
                    End If
                End If
            Next
        Next
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        HighlightFirstEditable()
    End Sub

    ''' <summary>
    ''' For a copied asset the cursor goes to user_tag_ident whenever visibility changes. Any
    ''' failure is swallowed so the form still shows.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        Try
            If _isCopy Then
                FocusToTextBox("user_tag_ident")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Centres the form horizontally on the primary screen at the top edge: a 1920-wide screen and
    ''' an 800-wide form give x = 560.
    ''' </summary>
    Private Sub FormAddAsset_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BringToFront()

        Dim primaryScreenWidth = Screen.PrimaryScreen.Bounds.Width
        Dim ourWidth = Me.Width
        Dim sizeDiff = (primaryScreenWidth - ourWidth) \ 2
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = New Point(sizeDiff, 0)
    End Sub
    ''' <summary>
    ''' A key is rejected when TextBox_ComboBox_NumbersOnly returns False for it.
    ''' </summary>
    Private Sub NumericTextBoxRange_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim tag As NamePlateTag = sender.tag
        '// Check Text box with exether Float value in 0 to 9 or period 
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , 2)
    End Sub

    Private Sub NumericTextBoxRange_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        formatNumValue(sender)
    End Sub

    ''' <summary>
    ''' The range check runs after every key release, while formatting waits until focus is lost.
    ''' </summary>
    Private Sub NumericTextBoxRange_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        checkMaxNumValue(sender)
    End Sub

    ''' <summary>
    ''' Reads bounds 0 to 99999 against the text box's bound row field. The row's current value is
    ''' kept so non-numeric text can be reverted. Numeric text is only range-checked, not written to
    ''' the row.
    ''' </summary>
    Private Sub checkMaxNumValue(ByVal sender As Object)
        Dim tag As NamePlateTag = sender.tag
        Dim txtValue As String = sender.Text
        Dim row As DataRow = tag.row
        Dim field As String = tag.field
        Dim saveValue As String
        Dim min As Integer = 0
        Dim max As Integer = 99999

        If row(field) Is DBNull.Value Then
            saveValue = ""
        Else
            saveValue = row(field)
        End If
        ' Empty text clears the field to DBNull, only if it is not already DBNull.
        If txtValue = "" Then
            If Not row(field) Is DBNull.Value Then
                row(field) = DBNull.Value
            End If
        ElseIf _util.isNumeric(txtValue) Then
            Dim testValue As Double = MultiLang.ParseNumberToInvariantCulture(txtValue)
            ' 100000 is out of range. The message appears only while _showOutOfRangePopUp is True,
            ' and the flag is then set True, so a suppressed warning is shown on the next
            ' out-of-range key.
            If testValue < min Or testValue > max Then
                If _showOutOfRangePopUp Then
                    MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", min, max), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
                _showOutOfRangePopUp = True
            End If
        Else
            MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
            sender.Text = saveValue
        End If


    End Sub

    ''' <summary>
    ''' Non-numeric text is left unchanged. Numbers are parsed invariantly and shown with two
    ''' decimals in the current culture, so 3.5 becomes 3.50.
    ''' </summary>
    Private Sub formatNumValue(ByVal sender As Object)

        If _util.isNumeric(sender.Text) Then
            Dim num As Double
            Dim decimal_places As Integer = 2
            num = MultiLang.ParseNumberToInvariantCulture(sender.Text)

            sender.text = FormatNumber(num, decimal_places)

        End If

    End Sub
    ''' <summary>
    ''' Returns True when either frequency box is absent. Both boxes are read with CInt, so
    ''' non-integer text throws here.
    ''' </summary>
    Private Function compareFrequencyBoxRange() As Boolean
        If _driveMaxFreqTB Is Nothing Or _driveMinFreqTB Is Nothing Then Return True
        ' With max "10" and min "20" this fails. An empty max is accepted only when min is also
        ' empty.
        If Not _driveMaxFreqTB.Text = "" Then
            If Not _driveMinFreqTB.Text = "" AndAlso CInt(_driveMinFreqTB.Text) > CInt(_driveMaxFreqTB.Text) Then
                MessageBox.Show(MultiLang.Translate("Minimum Range cannot be more than Maximum range"))
                Return False
            End If
        Else
            If Not _driveMinFreqTB.Text = "" Then
                MessageBox.Show(MultiLang.Translate("Please enter a Maximum range"))
                Return False
            End If
        End If
        ' Whenever min is filled, max is filled too, because the empty-max case already returned
        ' above.
        If Not _driveMinFreqTB.Text = "" Then
            If CInt(_driveMaxFreqTB.Text) < CInt(_driveMinFreqTB.Text) Then
                MessageBox.Show(MultiLang.Translate("Maximum Range cannot be less than Minimum range"))
                Return False
            End If
        End If

        Return True
    End Function


End Class
End Namespace
