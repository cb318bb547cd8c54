' An edit dialog for one enterprise agent group, driven by a caller-supplied dataset whose
' "q_belmemex_agent_group_list" table row 0 is the group being edited. setAgentGroupDataset must
' be set first, then FormInitialize copies that row into the text boxes and fetches the group's
' site list. OK and Apply validate the trimmed name against that same table, write it back into
' row 0, save through pdo and, on success, reload the dataset and request a "group" refresh. The
' rights and accounts buttons open modal child forms, and closing drops this form's entry from
' clsFormRef.frmEditEnterpriseGroup.
#Region "Imports"

Imports System.ComponentModel
Imports System.Environment
Imports belmemex.util
#End Region

Namespace belmemex.accountmanager
' Group Code
Public Class formEditEnterpriseAgentGroup
    Inherits clsAccountManagerUtil

#Region "Variables"
	Private _isGroupInfoValid As Boolean
	Private _isAccountInfoChanged As Boolean
	Private _isLoaded As Boolean
    Private _dsAgentGroup As DataSet
	Private _dsBelmeMexAgentGroupOnSitesList As DataSet
	Private _groupID As String
	Private _groupTypeID As String

	Public formid As New clsFormId

	Public Class clsFormId
		Public groupid As String
	End Class

    ''' <summary>
    ''' Setting this reads row 0 of "q_belmemex_agent_group_list", so an empty table throws here. It
    ''' must be called before FormInitialize.
    ''' </summary>
    Public WriteOnly Property setAgentGroupDataset() As DataSet
        Set(ByVal Value As DataSet)
            _dsAgentGroup = Value
            ' formid.groupid is the key the Closing handler uses to find this form in the
            ' open-form registry.
            formid.groupid = _dsAgentGroup.Tables("q_belmemex_agent_group_list").Rows(0)("agent_group_id")
        End Set
    End Property

#End Region

#Region "Form Routines"
	Public Sub FormInitialize()
		Try
			_isLoaded = False

			Me.Text = "Edit Enterprise Group Wizard"
			loadGroupDetails()

            ' This relies on _groupID, which loadGroupDetails has just filled, so the two calls
            ' cannot swap order.
            Me._dsBelmeMexAgentGroupOnSitesList = pdo.getAgentGroupOnSiteList(, _groupID)

            If (ASI.loggedInAgent.agent_role_type_code <> 0) Then
				applyBtn.Enabled = False
				okBtn.Enabled = False
			End If

			' This is reached only when every earlier step succeeded, so _isLoaded stays False
			' after any failure.
			_isLoaded = True
		Catch ex As Exception
			' Any load failure leaves both save buttons disabled.
			applyBtn.Enabled = False
			okBtn.Enabled = False
		End Try
	End Sub


	Private Sub loadGroupDetails()

        Dim groupTable As DataTable = _dsAgentGroup.Tables("q_belmemex_agent_group_list")

        _groupID = getRowString(groupTable.Rows(0), "agent_group_id")
        _groupTypeID = getRowString(groupTable.Rows(0), "belmemex_agent_group_type_id")
        groupNameTB.Text = getRowString(groupTable.Rows(0), "name")
        groupDescriptionTB.Text = getRowString(groupTable.Rows(0), "group_description")

        groupTable = Nothing

    End Sub

    Private Function checkForDuplicateGroupName(ByVal intended_name As String) As Boolean

        Try
            ' Single quotes are doubled for the Select filter, so O'Neil becomes name='O''Neil'.
            Dim dr() As DataRow = _dsAgentGroup.Tables("q_belmemex_agent_group_list").Select("name='" + intended_name.Replace("'", "''") + "'")

            ' A rejection needs more than one match, because the group's own row is in the table.
            ' Renaming "Sales" to "Sales" finds one row and passes, while a second row also named
            ' "Sales" makes two and fails. If an exception is caught, the function returns the
            ' default False.
            If dr.Length > 1 Then
                MessageBox.Show(MultiLang.TranslateFormat("Sorry, the group name that you have chosen is already in use.{0}Click OK to choose another name.", Environment.NewLine),
                                MultiLang.Translate("Diplicate Name"),
                                                    System.Windows.Forms.MessageBoxButtons.OK)
                Return False
            Else
                Return True
            End If
        Catch ex As Exception


        End Try

    End Function

    Private Function isNewGroupNameValid() As Boolean
        Dim isValid As Boolean = False

		' An empty or all-whitespace name returns False without any message, so nothing is saved.
		If (groupNameTB.Text.Trim().Length > 0) Then
			isValid = checkForDuplicateGroupName(groupNameTB.Text.Trim())
		End If

        Return isValid
    End Function


    Private Sub EditAgentGroup()
        ' Reset first, so an earlier successful Apply cannot let a later failed save close the
        ' form.
        _isGroupInfoValid = False
        Try
            Dim dr As DataRow = _dsAgentGroup.Tables("q_belmemex_agent_group_list").Rows(0)

			' Trim() removes the same whitespace as validation, so the saved name matches the
			' checked one.
			dr("name") = groupNameTB.Text.Trim()
			' The description is stored as typed, without trimming.
			dr("group_Description") = groupDescriptionTB.Text

			If pdo.editAgentGroup(_dsAgentGroup, ui.activeSelection.site.site_code) = True Then
				ASI.dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList
                Me._dsAgentGroup = pdo.getAgentGroupList(dr("agent_group_id"))

				Dim iFace As New accountInterfaceObject
                iFace.refreshInterfaceName = "group"
                iFace.agentGroupID = dr("agent_group_id")
				Dim CN5 As New AccountManager
				CN5.internalMethodInterface("refresh", iFace)
				_isGroupInfoValid = True
			Else
				MessageBox.Show(MultiLang.Translate("The group could not be saved."))
			End If
        Catch ex As Exception
            ' An error leaves _isGroupInfoValid False, so OK keeps the form open.
            MessageBox.Show(ex.Message)
        End Try
	End Sub

	Private Sub okBtn_Click(sender As Object, e As EventArgs) Handles okBtn.Click
        ' The form closes only when validation and saving succeed, so unsaved edits stay open.
        If (isNewGroupNameValid() = True) Then
            EditAgentGroup()
            If _isGroupInfoValid Then
                Close()
            End If
        End If

    End Sub

	''' <summary>
	''' Same validation and save as OK, but the form stays open whatever the result.
	''' </summary>
	Private Sub applyBtn_Click(sender As Object, e As EventArgs) Handles applyBtn.Click
        If (isNewGroupNameValid() = True) Then
            EditAgentGroup()
        End If

    End Sub

    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click

        Close()

    End Sub

    Private Sub groupRightsBtn_Click(sender As Object, e As EventArgs) Handles groupRightsBtn.Click
        Try

            Using childform As New FormGroupRights
            childform.SetGroupID = _groupID
            ' Access starts as read-only and becomes editable only when the role code is nonzero.
            Dim readOnlyAccess As Boolean = True

            If (ASI.loggedInAgent.agent_role_type_code <> 0) Then
                readOnlyAccess = False
            End If

            childform.FormInitialize(Nothing, readOnlyAccess)

            childform.StartPosition = FormStartPosition.CenterScreen
            childform.ShowDialog()
            End Using

        Catch ex As Exception

        End Try

    End Sub

	Private Sub accountsBtn_Click(sender As Object, e As EventArgs) Handles accountsBtn.Click
		Try

			Using childform As New FormAgentOnGroupfromgroup
			childform.setGroupID = _groupID
			childform.setGroupTypeID = _groupTypeID
			Dim readOnlyAccess As Boolean = True

            If (ASI.loggedInAgent.agent_role_type_code <> 0) Then
                readOnlyAccess = False
            End If

            childform.FormInitialize(readOnlyAccess)

            childform.StartPosition = FormStartPosition.CenterScreen
            childform.ShowDialog()
			End Using

        Catch ex As Exception

        End Try
    End Sub

    Private Sub sitesBtn_Click(sender As Object, e As EventArgs) Handles sitesBtn.Click

        Try
            Dim iFace As New accountInterfaceObject
            ' The child receives whichever dataset is current, which is the reloaded one after a
            ' save.
            iFace.interfaceDataSet = _dsAgentGroup
            Dim CN5 As New AccountManager()
            CN5.internalMethodInterface("editgroup_sites", iFace)


        Catch ex As Exception

        End Try
            
    End Sub

	Private Sub formEditEnterpriseAgentGroup_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
		For Each cForm As Object In clsFormRef.frmEditEnterpriseGroup
            If CType(cForm, formEditEnterpriseAgentGroup).formid.groupid = formid.groupid Then
                ' Leaving the loop right after Remove avoids enumerating a collection that has
                ' just changed, and removes only the first form with this group id.
                clsFormRef.frmEditEnterpriseGroup.Remove(cForm)
                Exit For
            End If
        Next

    End Sub

#End Region

End Class
End Namespace
