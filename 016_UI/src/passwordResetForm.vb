' Lets a user change an agent's password in a small dialog. formInitialize stores the requirements
' object, the agent UUID and the stored password from the passed DataSet, and setPDORef must
' supply the data object before Update is clicked. Typing in either password box enables Update
' only while both match. The click checks the current password when that box is enabled and runs
' the requirements check. It then reloads the agent, writes the trimmed new password and an XML
' history into data_value, and saves. passwordUpdated tells the caller whether that save
' succeeded.
Imports System.IO
Imports belmemex.util

Public Class passwordResetForm
    ''' <summary>
    ''' Declared without a type, so every call made on it, such as getBelmeMexAgent and
    ''' editBelmeMexAgent, is late-bound and resolved at run time.
    ''' </summary>
    Private _PDO
    Private _assemblyLocation As String
    Private _passwordReq As passwordRequirements
    ''' <summary>
    ''' Set True only when editBelmeMexAgent returns True and never reset, so callers can read it
    ''' after the form closes.
    ''' </summary>
    Private _passwordWasUpdated As Boolean = False
    Private _belmemexAgentUUID As String = ""
    ''' <summary>
    ''' Compared against the trimmed text of the current password box; holds an empty string when
    ''' the stored value is empty or null.
    ''' </summary>
    Private _oldPassword As String


    Public Sub setPDORef(ByRef PDO)
        _PDO = PDO
    End Sub

    Public ReadOnly Property passwordUpdated() As Boolean
        Get
            Return _passwordWasUpdated
        End Get
    End Property

    Public Property assemblyLocation() As String
        Get
            Return _assemblyLocation
        End Get
        Set(ByVal value As String)
            _assemblyLocation = value
        End Set
    End Property

#Region "public functions"

    ''' <summary>
    ''' Reads only Tables(0).Rows(0), so a DataSet without a first table or row throws here. Update
    ''' starts disabled until a TextChanged event finds matching boxes.
    ''' </summary>
    Public Sub formInitialize(ByVal belmemex_agent_dataset As DataSet, ByVal password_req As passwordRequirements)
        Me.CenterToParent()
        Me.TopMost = True


        Me.updateBtn.Enabled = False
        Me._passwordReq = password_req


        ' A DBNull field gives an empty string from ToString, so null and empty stored passwords
        ' both become "".
        If String.IsNullOrEmpty(belmemex_agent_dataset.Tables(0).Rows(0)("password").ToString()) Then
            Me._oldPassword = ""
        Else
            Me._oldPassword = belmemex_agent_dataset.Tables(0).Rows(0)("password")
        End If

        Me._belmemexAgentUUID = belmemex_agent_dataset.Tables(0).Rows(0)("agent_uuid").ToString()

    End Sub
#End Region
#Region "private functions"

    Private Function doesNewPasswordMatchConfirmPassword() As Boolean
        If Me.newPasswordTB.Text = Me.confPasswordTB.Text Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' return_message is filled by the requirements object; the data object and agent UUID are
    ''' passed along so that check can consult stored data for this agent.
    ''' </summary>
    Private Function doesPasswordFitRequirements(ByRef return_message As String) As Boolean

        If Me._passwordReq.doesPasswordFitRequirementsANDPrevPassword(Me.newPasswordTB.Text, return_message, _PDO, Me._belmemexAgentUUID) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub showRequirementsTooltip()
        Dim password_req As String = Me._passwordReq.getPasswordReqList()

        ' Places the tooltip at the label's right edge, one label height above its top; a label at
        ' (10, 50) sized 80 by 15 puts it at (90, 35).
        Dim pointX As Integer = LinkLabel1.Location.X + LinkLabel1.Width
        Dim pointY As Integer = LinkLabel1.Location.Y - LinkLabel1.Height
        passwordToolTip.IsBalloon = False
        Me.passwordToolTip.Active = True
        Me.passwordToolTip.Show(password_req, Me, pointX, pointY)
    End Sub

    Private Sub hideRequirementsToolTip()
        Me.passwordToolTip.Active = False
    End Sub

    ''' <summary>
    ''' Reloads the agent by UUID rather than reusing the DataSet from formInitialize. A status box
    ''' appears whether the save succeeds or fails, and any exception is shown and yields False.
    ''' </summary>
    Private Function updatePassword() As Boolean
        Dim belmemex_agent_dataset As DataSet
        Dim result_message As String = MultiLang.Translate("Password updated successfully")
        Dim is_successful As Boolean = False

        Try
            belmemex_agent_dataset = CType(Me._PDO.getBelmeMexAgent(Me._belmemexAgentUUID), DataSet)

            belmemex_agent_dataset.Tables("q_belmemex_belmemex_agent").Rows(0)("Password") = Me.newPasswordTB.Text.Trim()
            ' Must follow the assignment above, because the history entry copies the Password
            ' value already written to this row.
            Me.setBelmemexAgentDataValue(belmemex_agent_dataset, Me._PDO.getDBServerTimeAsString())

            If Me._PDO.editBelmeMexAgent(belmemex_agent_dataset) = True Then
                Me._passwordWasUpdated = True
            Else
                result_message = MultiLang.Translate("Password failed to update")
            End If


            MessageBox.Show(result_message, MultiLang.Translate("Password Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            is_successful = Me._passwordWasUpdated

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to update the password") & " - " & Environment.NewLine & ex.Message, MultiLang.Translate("Password Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            is_successful = False
        End Try

        Return is_successful
    End Function

    ''' <summary>
    ''' data_value holds XML. If it fails to parse or lacks a password_info table, a fresh structure
    ''' is built; password_info keeps one row with the last update time.
    ''' </summary>
    Private Sub setBelmemexAgentDataValue(ByRef belmemex_agent_dataset As DataSet, ByVal current_gmt_time As String)

        Dim data_info As DataSet = New DataSet
        Dim is_data_info_null As Boolean = False
        Dim row As DataRow

        Try
            data_info.ReadXml(New System.IO.StringReader(belmemex_agent_dataset.Tables(0).Rows(0)("data_value")))
            If Not data_info.Tables.Contains("password_info") Then
                is_data_info_null = True
            End If
        Catch ex As Exception
            ' Anything that was in data_value is discarded when parsing fails.
            data_info = New DataSet("data_info")
            is_data_info_null = True
        End Try
        If is_data_info_null = True Then
            'This is the 1st time this script was create so we need to create the data table.
            Dim data_table_1 As DataTable = New DataTable("password_info")

            data_table_1.Columns.Add("last_updated_gmt")

            data_info.Tables.Add(data_table_1)
            data_info.AcceptChanges()
        End If

        If data_info.Tables("password_info").Rows.Count > 0 Then
            data_info.Tables("password_info").Rows(0)("last_updated_gmt") = current_gmt_time
        Else
            row = data_info.Tables("password_info").NewRow
            row("last_updated_gmt") = current_gmt_time
            data_info.Tables("password_info").Rows.Add(row)
        End If

        row = data_info.Tables("password_info").NewRow

        If data_info.Tables.Contains("password_history") Then
            ' Only when exactly 12 entries exist is the one with the smallest gmt_event, sorted as
            ' text, removed, so adding the new entry keeps the count at 12.
            If data_info.Tables("password_history").Rows.Count = 12 Then
                ' there will always be 12 passwords in this table so grab the 1st one and remove it.
                Dim foundRows = data_info.Tables("password_history").Select("", "gmt_event asc")

                data_info.Tables("password_history").Rows.Remove(foundRows(0))
            End If
        Else
            Dim data_table_2 As DataTable = New DataTable("password_history")
            data_table_2.Columns.Add("password")
            data_table_2.Columns.Add("gmt_event")

            data_info.Tables.Add(data_table_2)
        End If

        row = data_info.Tables("password_history").NewRow()
        row("password") = belmemex_agent_dataset.Tables("q_belmemex_belmemex_agent").Rows(0)("Password")
        row("gmt_event") = current_gmt_time
        data_info.Tables("password_history").Rows.Add(row)


        data_info.AcceptChanges()
        ' The rebuilt XML, now including the new password entry, replaces data_value on the agent
        ' row that editBelmeMexAgent will save.
        belmemex_agent_dataset.Tables(0).Rows(0)("data_value") = data_info.GetXml()
    End Sub

#End Region
#Region "events"
    ''' <summary>
    ''' Handles both boxes, so editing either one re-evaluates the match and the Update button
    ''' state.
    ''' </summary>
    Private Sub confPasswordTB_TextChanged(sender As Object, e As EventArgs) Handles confPasswordTB.TextChanged, newPasswordTB.TextChanged

        If Me.doesNewPasswordMatchConfirmPassword() = False Then
            Me.mismatchPasswordErrorProvider.SetError(Me.confPasswordTB, MultiLang.Translate("Passwords Do Not Match"))
            Me.updateBtn.Enabled = False
        Else
            Me.mismatchPasswordErrorProvider.SetError(Me.confPasswordTB, "")
            Me.updateBtn.Enabled = True
        End If
    End Sub

    Private Sub ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updateBtn.Click
        Dim return_message As String = ""

        ' The current password is checked only when its box is enabled, comparing its trimmed text
        ' with the value stored by formInitialize.
        If Me.currentPasswordTB.Enabled AndAlso Me.currentPasswordTB.Text.Trim() <> Me._oldPassword Then
            MessageBox.Show(MultiLang.Translate("Current password is incorrect"), MultiLang.Translate("Password Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        If Me.doesPasswordFitRequirements(return_message) = True Then
            ' The form closes only after a successful save; on failure it stays open so the user
            ' can retry.
            If Me.updatePassword() = True Then
                Me.Close()
            End If
        Else
            Dim message_title As String = MultiLang.Translate("Password does not match requirements")

            MessageBox.Show(return_message, message_title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        showRequirementsTooltip()
    End Sub

    ''' <summary>
    ''' Despite its name, this runs on MouseLeave, hiding the tooltip once the pointer leaves the
    ''' link.
    ''' </summary>
    Private Sub LinkLabel1_LostFocus(sender As Object, e As EventArgs) Handles LinkLabel1.MouseLeave
        hideRequirementsToolTip()
    End Sub

    Private Sub passwordResetForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form is shown first because a control can take focus only once it is visible, which
        ' is not yet true during Load.
        Me.Show()
        If Me.currentPasswordTB.Enabled Then
            Me.currentPasswordTB.Focus()
        End If

    End Sub

#End Region
End Class
