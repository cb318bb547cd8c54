' Lets a user view and edit an agent group's rights as a categorised checklist and save them back
' as XML. FormInitialize must run first: it loads the group row (from the server by the ID given
' through SetGroupID, or from a passed DataSet), fetches the rights template, and merges the
' group's stored rights XML into the template's isAllowed values. The template's second table is
' the shared working copy: the category list filters it into the checked list, each check change
' writes back to it, and saveChanges serializes it. Check handling keeps at least one right of
' group 7 on and makes right 10 bring right 23 with it. Saving either edits the group on the
' server or, when opened from the create-group wizard, hands the XML to that wizard.
Option Explicit On

Imports System.IO
Imports System.Resources
Imports belmemex.util

Namespace belmemex.accountmanager
Public Class FormGroupRights
    Inherits clsAccountManagerUtil

    Public formid As New clsFormId
    ''' <summary>
    ''' Group data; only row 0 of the group list table is read, and its rights column is overwritten
    ''' on save.
    ''' </summary>
    Private _agentGroupDS As DataSet
    ''' <summary>
    ''' Table 0 holds the right categories, shown by position in rightsGroupLB; table 1 holds every
    ''' right with right_id, right_group_id, ordering_seq and the isAllowed flag this form edits.
    ''' </summary>
    Private _rightsTemplateDS As DataSet
    Private _loadingList As Boolean                                                                     'Flag to control when the list is loading do not update data set
    ''' <summary>
    ''' Set by every handled check change and cleared once saveChanges completes without an
    ''' exception.
    ''' </summary>
    Private _rightsChanged As Boolean = False
    Private _groupID As String = ""
    Private _isGlobalGroup As Boolean = False
    ''' <summary>
    ''' When True, saving sends the XML to _groupWizardRef instead of updating the server, and no
    ''' success message is shown.
    ''' </summary>
    Private _editFromCreateGroupWizard As Boolean = False
    Private _groupWizardRef As frmCreateGroupWizard

    Public WriteOnly Property SetGroupWizardRef As frmCreateGroupWizard
        Set(groupWizardRef As frmCreateGroupWizard)
            _groupWizardRef = groupWizardRef
        End Set
    End Property

    Public WriteOnly Property SetEditRightsFromExternalForm As Boolean
        Set(value As Boolean)
            _editFromCreateGroupWizard = value
        End Set
    End Property

    ''' <summary>
    ''' FormInitialize uses this ID only when it is given no DataSet, so it has to be set before
    ''' that call.
    ''' </summary>
    Public WriteOnly Property SetGroupID As String
        Set(ByVal groupid As String)
            _groupID = groupid
        End Set
    End Property

    Public Class clsFormId
        Public NoIdentification As Byte
    End Class

    ''' <summary>
    ''' Entry point that has to run before the form is used; every later handler reads _agentGroupDS
    ''' and _rightsTemplateDS, which are filled here.
    ''' </summary>
    Public Sub FormInitialize(Optional agent_group_dataset As DataSet = Nothing, Optional enable_interface As Boolean = True)
        Try
            If (agent_group_dataset Is Nothing) Then
                _agentGroupDS = pdo.getAgentGroupList(_groupID)
            Else
                _agentGroupDS = agent_group_dataset
            End If

            ' Only the first row is checked; a type id of "1" sets the global flag, and nothing
            ' here clears it again.
            If (_agentGroupDS.Tables(0).Rows(0).Item("belmemex_agent_group_type_id") = "1") Then
                _isGlobalGroup = True
            End If

            'Get rights templates from server
            'if DS contains no records then create dataset list
            setRightsTemplate()

            ' The template has to be loaded first, because GetGroupRights writes the stored values
            ' into it and loadRightsGroupList reads its categories.
            GetGroupRights()

            loadRightsGroupList()

            'Load default group in the Rights Category list
            If (rightsGroupLB.Items.Count > 1) Then
                ' Index 1 is the first real category, since index 0 is "Show All"; changing the
                ' selection raises SelectedIndexChanged, which fills the checked list.
                rightsGroupLB.SelectedIndex = 1
            Else
                rightsGroupLB.SelectedIndex = 0
            End If

            'Initial state apply button should be disabled
            If (agent_group_dataset Is Nothing) Then
                ButtonApply.Enabled = False
            Else
                ButtonApply.Enabled = True
            End If

            ' With enable_interface False both save buttons start disabled, though any later check
            ' change re-enables Apply.
            ButtonApply.Enabled = enable_interface
            ButtonOK.Enabled = enable_interface

        Catch ex As Exception
            ' On any failure the error is reported and the form stays open with whatever was
            ' loaded up to that point.
            Debug.DisplayError(ex, Label2.Text)
            MessageBox.Show(MultiLang.TranslateFormat("There was an error in intializing the group rights form.{0}Please try again later", Environment.NewLine), MultiLang.Translate("Initialize error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub setRightsTemplate()
        _rightsTemplateDS = New DataSet
        _rightsTemplateDS = pdo.getGroupRightsSetUp()
    End Sub

    ''' <summary>
    ''' Copies the group's stored rights into the template's isAllowed column as 1 or 0. When the
    ''' rights column is DBNull or empty, the template keeps the values the server returned and
    ''' rightsDS stays Nothing, so the right-10 block below is skipped as well.
    ''' </summary>
    Private Sub GetGroupRights()
        Dim readstr As StringReader
        Dim groupRightsString As String = ""
        Dim rightsDS As DataSet = Nothing
        Dim rows As DataRow()

        If _agentGroupDS.Tables("q_belmemex_agent_group_list").Rows.Item(0).Item("rights") IsNot DBNull.Value Then
            groupRightsString = _agentGroupDS.Tables("q_belmemex_agent_group_list").Rows.Item(0).Item("rights")
        End If

        If groupRightsString <> "" Then
            'Deserialize dataset
            readstr = New StringReader(groupRightsString)
            rightsDS = New DataSet
            rightsDS.ReadXml(readstr)

            'Merge rights with template so if this is current then all rights will have a value
            For n As Integer = 0 To _rightsTemplateDS.Tables(1).Rows.Count - 1
                Try
                    'Get row data based on active selection
                    rows = rightsDS.Tables("user_right_def").Select("right_id='" & _rightsTemplateDS.Tables(1).Rows(n).Item("right_id") & "'")

                    ' Matching is by right_id; for example a stored isAllowed of "True" lowercases
                    ' to "true" and becomes 1, while "False" or "0" becomes 0. A row that throws
                    ' keeps its template value because the exception is swallowed.
                    If (rows.Length > 0) Then
                        If (rows(0).Item("isAllowed").ToString.ToLower = "true") Or (rows(0).Item("isAllowed").ToString.ToLower = "1") Then
                            _rightsTemplateDS.Tables(1).Rows(n).Item("isAllowed") = 1
                        Else
                            _rightsTemplateDS.Tables(1).Rows(n).Item("isAllowed") = 0
                        End If
                    Else
                        'select default rights
                        If (_rightsTemplateDS.Tables(1).Rows(n).Item("right_id") = "22") Then
                            ' A right that the stored XML lacks (such as one added to the template
                            ' later) defaults to off, except right 22, which defaults to on.
                            _rightsTemplateDS.Tables(1).Rows(n).Item("isAllowed") = 1
                        Else
                            _rightsTemplateDS.Tables(1).Rows(n).Item("isAllowed") = 0
                        End If
                    End If

                Catch ex As Exception

                End Try
            Next
        End If

        ' Keeps the 10-requires-23 pairing for stored rights: if right 10 was saved as allowed
        ' ("1" or "true"), right 23 is turned on in the template.
        If rightsDS IsNot Nothing Then
            rows = rightsDS.Tables("user_right_def").Select("right_id='10'")
            If (rows.Length > 0) Then
                Dim right_10_value As String

                right_10_value = rows(0).Item("isAllowed").ToString.ToLower

                Select Case right_10_value
                    Case "1", "true"
                        rows = _rightsTemplateDS.Tables(1).Select("right_id='23'")
                        If (rows.Length > 0) Then
                            rows(0).Item("isAllowed") = 1
                        End If
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Item positions must line up with category rows: position 0 is "Show All" and position i is
    ''' row i-1 of table 0, and the event handler passes that position on as the group id.
    ''' </summary>
    Private Sub loadRightsGroupList()
        Try
            rightsGroupLB.Items.Clear()
            rightsGroupLB.Items.Add(MultiLang.Translate("Show All"))
            For i As Integer = 0 To (_rightsTemplateDS.Tables(0).Rows.Count - 1)
                rightsGroupLB.Items.Add(_rightsTemplateDS.Tables(0).Rows(i).Item("name"))
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the checked list from the template rows of one category, ordered by ordering_seq,
    ''' with each item's check state taken from isAllowed.
    ''' </summary>
    Private Sub loadRightsList(ByVal group_id As String)
        Dim selected_rights As DataRow()
        Dim select_str As String
        Dim rightItem As rightsListBoxItem
        Dim isAllowed As Boolean


        ' Adding checked items raises ItemCheck; this flag makes the handler ignore those events
        ' so loading does not mark the rights as changed.
        _loadingList = True

        ' "0" comes from the "Show All" position and gives an empty filter, so every right is
        ' listed; for example position 2 gives the filter right_group_id='2'.
        If group_id = "0" Then
            select_str = ""
        Else
            select_str = "right_group_id='" & group_id & "'"
        End If

        'Get list of rights if for group with group_id
        selected_rights = _rightsTemplateDS.Tables(1).Select(select_str, "ordering_seq ASC")

        rightsCLB.Items.Clear()

        For i As Integer = 0 To selected_rights.Length - 1
            isAllowed = False
            Try
                rightItem = New rightsListBoxItem
                rightItem.tag = selected_rights(i).Item("right_id")
                rightItem.text = selected_rights(i).Item("name").ToString.Trim
                rightItem.description = selected_rights(i).Item("description").ToString.Trim

                ' isAllowed holds 1 or 0, as set by GetGroupRights and updateRightsDS.
                If (selected_rights(i).Item("isAllowed") = 1) Then
                    isAllowed = True
                End If

                rightsCLB.Items.Add(rightItem, isAllowed)
            Catch ex As Exception

            End Try
        Next
        _loadingList = False
    End Sub


    ''' <summary>
    ''' Checked-list entry: ToString returns text so the list shows the right's name, tag carries
    ''' right_id for lookups in the template, and description holds the trimmed template
    ''' description.
    ''' </summary>
    Public Class rightsListBoxItem
        Public tag As Object
        Public text As String
        Public description As String

        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class


    ''' <summary>
    ''' Maps a list position back to its right_id through the item's tag, converted implicitly to
    ''' String.
    ''' </summary>
    Private Function getSelectedTagID(ByVal row_index As Integer) As String
        Dim selectedItem As rightsListBoxItem
        selectedItem = rightsCLB.Items(row_index)
        Return selectedItem.tag
    End Function

    ''' <summary>
    ''' Writes one right's flag into the template. An unknown id gives an empty array, and the index
    ''' error that follows is swallowed, so nothing changes.
    ''' </summary>
    Private Sub updateRightsDS(ByVal rights_id As String, ByVal enable_right As Boolean)
        Dim selected_rights As DataRow()

        Try
            selected_rights = _rightsTemplateDS.Tables(1).Select("right_id='" & rights_id & "'")
            If (enable_right = True) Then
                selected_rights(0).Item("isAllowed") = 1
            Else
                selected_rights(0).Item("isAllowed") = 0
            End If
        Catch ex As Exception: End Try
    End Sub

    Private Sub saveChanges()
        Dim editedDS As New DataSet
        Dim dr As DataRow
        ' Every template right is saved, not only those in the visible category, in ordering_seq
        ' order.
        Dim rightsTemplateSelected As DataRow() = _rightsTemplateDS.Tables(1).Select("", "ordering_seq ASC")
        Dim columnName As String
        Dim xmlDS As String

        Try
            'get dataset containing user rights
            editedDS = ui.activeselection.agentrights.GetGroupRightsDataset()

            'Add rows to editedDS
            For x As Integer = 0 To rightsTemplateSelected.Length - 1
                ' Rows are appended to whatever table GetGroupRightsDataset returns; only columns
                ' found in both that table and the template are copied, so the others stay at
                ' their defaults.
                dr = editedDS.Tables("user_right_def").NewRow

                'Add existing columns if exists
                For i As Integer = 0 To editedDS.Tables("user_right_def").Columns.Count - 1
                    columnName = editedDS.Tables("user_right_def").Columns(i).ColumnName
                    If _rightsTemplateDS.Tables(1).Columns.Contains(columnName) Then
                        dr.Item(columnName) = rightsTemplateSelected(x).Item(columnName)
                    End If
                Next
                editedDS.Tables("user_right_def").Rows.Add(dr)
            Next

            'Serialize dataset
            xmlDS = editedDS.GetXml()

            ' The server path stores the XML in the group row and sends the whole group DataSet
            ' for the active site.
            If _editFromCreateGroupWizard = False Then
                'Update dataset here
                _agentGroupDS.Tables("q_belmemex_agent_group_list").Rows(0).Item("rights") = xmlDS

                'Update dataset on remote server
                pdo.editAgentGroup(_agentGroupDS, ui.activeSelection.site.site_code)

                'Update dataset on remote server
                'In the future if pdm needs to span across sites centralize this method so it does not use the active site
                If (ASI.dsAgentGroupOnSiteList IsNot Nothing) Then
                    ' The cached on-site list is refreshed only when it has already been loaded.
                    ASI.dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList
                End If
            Else
                If _groupWizardRef IsNot Nothing Then
                    ' In wizard mode the XML only goes to the wizard, and nothing happens if no
                    ' wizard reference was set.
                    _groupWizardRef.rights = xmlDS
                End If
            End If

            'Reset flags
            _rightsChanged = False

            Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FormGroupRights))

            ' The success message is skipped in wizard mode; a failure anywhere above jumps to the
            ' error message, and _rightsChanged stays set.
            If _editFromCreateGroupWizard = False Then
                MessageBox.Show(MultiLang.Translate("Group rights updated successfully"), MultiLang.Translate("Rights Update Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "Save rights error")
            MessageBox.Show(MultiLang.Translate("Group rights failed to update"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each SetItemChecked raises ItemCheck, so the handler's rules still apply, for example
    ''' checking right 10 also checks right 23.
    ''' </summary>
    Private Sub ButtonAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAll.Click
        For i As Integer = 0 To rightsCLB.Items.Count - 1
            Try
                rightsCLB.SetItemChecked(i, True)
            Catch ex As Exception

            End Try
        Next
    End Sub

    Private Sub ButtonNone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonNone.Click
        For i As Integer = 0 To rightsCLB.Items.Count - 1
            Try
                ' Right 22 is kept as it is; the tag is compared to the number 22 through late
                ' binding. Unchecking still runs through ItemCheck, so the last group-7 right is
                ' refused with a message.
                If rightsCLB.Items(i).tag <> 22 Then
                    rightsCLB.SetItemChecked(i, False)
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' The selected position becomes the category id passed to loadRightsList.
    ''' </summary>
    Private Sub rightsGroupLB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rightsGroupLB.SelectedIndexChanged
        loadRightsList(CStr(rightsGroupLB.SelectedIndex))
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so the new value is read from e.NewValue,
    ''' and setting e.NewValue back to Checked cancels an uncheck.
    ''' </summary>
    Private Sub rightsCLB_SelectedValueChanged(sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles rightsCLB.ItemCheck
        Dim right_enabled As Boolean
        Dim right_tag As String

        ' Ignores events raised while loadRightsList fills the list.
        If _loadingList = True Then Exit Sub

        If e.Index >= 0 Then
            Try
                ' Unchecked converts to False and Checked to True.
                right_enabled = CBool(e.NewValue)

                right_tag = getSelectedTagID(e.Index)

                Dim selected_rights As DataRow() = _rightsTemplateDS.Tables(1).Select("right_id='" & right_tag & "'")
                Dim rights_group As Integer = CInt(selected_rights(0).Item("right_group_id"))

                'Check to make sure that at least one user interface is selected
                If (rights_group = 7) Then
                    ' The count includes the right being unchecked, because the template still
                    ' holds its old value; when it is the only allowed right in group 7, the
                    ' uncheck is reverted.
                    If (e.NewValue = CheckState.Unchecked) Then
                        Dim selected_rights_filtered As DataRow()
                        selected_rights_filtered = _rightsTemplateDS.Tables(1).Select("right_group_id='7' and isAllowed='1'")
                        If (selected_rights_filtered.Length - 1 = 0) Then
                            e.NewValue = CheckState.Checked
                            MessageBox.Show(MultiLang.Translate("You must have at least one User Interface selected"), MultiLang.Translate("Minimum User Interface"), MessageBoxButtons.OK)
                            Exit Sub
                        End If
                    End If
                End If
                Select Case right_tag
                    Case "10"
                        ' Checking right 10 also checks right 23 if it is in the visible list,
                        ' which raises ItemCheck again for 23; the second update covers the case
                        ' where 23 belongs to another category and is not listed.
                        If (e.NewValue = CheckState.Checked) Then
                            Dim isAllowed As String
                            For i As Integer = 0 To rightsCLB.Items.Count - 1
                                isAllowed = getSelectedTagID(i)
                                If (isAllowed = "23") Then
                                    rightsCLB.SetItemChecked(i, True)
                                    updateRightsDS("23", right_enabled)
                                    Exit For
                                End If
                            Next
                            updateRightsDS("23", right_enabled)
                        End If
                    Case "23"
                        If (e.NewValue = CheckState.Unchecked) Then
                            Dim selected_rights_filtered As DataRow()
                            selected_rights_filtered = _rightsTemplateDS.Tables(1).Select("right_id='10' and isAllowed='1'")
                            ' Right 23 cannot be unchecked while the template still marks right 10
                            ' as allowed.
                            If (selected_rights_filtered.Length = 1) Then
                                e.NewValue = CheckState.Checked
                                MessageBox.Show(MultiLang.Translate("You cannot uncheck this right unless the ""Add Asset"" right is also unchecked"), MultiLang.Translate("Rights Checked"), MessageBoxButtons.OK)
                                Exit Sub
                            End If
                        End If

                End Select

                ' Records the new state of the right the user actually toggled in the template, so
                ' saving and category switches keep it.
                updateRightsDS(right_tag, right_enabled)
            Catch ex As Exception
            End Try
        End If

        ' Reached also when an exception was swallowed above, so Apply is re-enabled after any
        ' check event outside loading.
        _rightsChanged = True

        ButtonApply.Enabled = True
    End Sub


    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Apply is disabled after the save attempt, even if saving failed.
    ''' </summary>
    Private Sub ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        saveChanges()
        ButtonApply.Enabled = False
    End Sub

    ''' <summary>
    ''' The form closes even when saving failed, after the error message.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        saveChanges()
        Close()
    End Sub
End Class
End Namespace
