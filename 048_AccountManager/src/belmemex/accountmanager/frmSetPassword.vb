' Lets a user enter a new agent password, checks it against the requirement rules and earlier
' passwords, and saves it with an updated password history. The caller assigns the agent dataset
' through setdsBelmeMexAgentList and then calls formInitialize, which loads the rules and sizes
' the header panels. Typing in either box re-runs validation without messages to enable Apply.
' Apply and OK validate with messages and then call editAgent, which reloads the agent record,
' writes the password and rebuilds its data_value XML. OK also closes the form with an OK result
' once the save succeeds.
Imports System.Security.Cryptography
Imports belmemex.data
Imports belmemex.util.MultiLang
Imports belmemex.util

Namespace belmemex.accountmanager
Public Class frmSetPassword
    Inherits clsAccountManagerUtil

    ''' <summary>
    ''' Filled only when setdsBelmeMexAgentList is assigned.
    ''' </summary>
    Public formid As New clsFormId
    Private _dsBelmeMexAgentList As DataSet
    ''' <summary>
    ''' Password rules loaded in formInitialize, used by ValidatePassword and for the text boxes'
    ''' MaxLength.
    ''' </summary>
    Private _passwordMinReq As passwordRequirements

    Public WriteOnly Property setdsBelmeMexAgentList As DataSet
        Set(ByVal value As DataSet)
            _dsBelmeMexAgentList = value
            ' Needs the table q_belmemex_belmemex_agent with at least one row, and agentid comes
            ' from its first row. Assign this before formInitialize, because getPanelLabel builds
            ' the agent header from this dataset.
            formid.agentid = _dsBelmeMexAgentList.Tables("q_belmemex_belmemex_agent").Rows(0)("agent_uuid").ToString
        End Set
    End Property

    Private Sub txtBoxSelectAllOnEnter(sender As Object, e As EventArgs) Handles txtNewPassWord.Enter, txtConfPassword.Enter
        ' Late-bound call on whichever text box raised Enter, so its whole text is selected when
        ' focus arrives.
        sender.SelectAll()
    End Sub

    Private Sub txtboxes_changes(sender As Object, e As EventArgs) Handles txtNewPassWord.TextChanged, txtConfPassword.TextChanged
        Try
            ' Validates without message boxes so that typing never pops up dialogs. Apply is
            ' enabled only while both boxes match and meet the rules.
            If ValidatePassword(False) Then
                ButtonApply.Enabled = True
            Else
                ButtonApply.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub buttonApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        If ValidatePassword() Then
            ' Apply saves but leaves the form open, and the save result is not used here.
            UpdatePassword()
        End If
    End Sub

    Private Sub buttonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        If ValidatePassword() Then
            If UpdatePassword() Then
                ' The form closes only after a successful save, so a failed save keeps the dialog
                ' open for another try.
                Me.DialogResult = vbOK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Public Sub formInitialize()
        Try
            _passwordMinReq = ui.activeSelection.MCEGoldPasswordReq
            ' Both boxes share the rules' absolute maximum length.
            txtNewPassWord.MaxLength = _passwordMinReq.absolute_maximum_length
            txtConfPassword.MaxLength = _passwordMinReq.absolute_maximum_length
            Me.Text = Translate("Edit Password")
            getPanelLabel()
            ' Apply stays disabled until a text change passes the quiet validation.
            ButtonApply.Enabled = False
            TopLevel = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub getPanelLabel()
        Try
            ' Sizes are captured before any panel is resized, so the fixed parts can be rebuilt
            ' around the new label height. Example: form 400, PanelTop 100, PanelMain 250 and
            ' PanelLabel 40 give a delta of 50 and a fixed top of 60. A 70-high agent panel then
            ' makes PanelTop 130 and the form 50+250+130 = 430.
            Dim labelHeightDelta As Integer = Me.Height - PanelTop.Height - PanelMain.Height
            Dim panelTopMinusPanelLabel As Integer = PanelTop.Height - PanelLabel.Height
            Dim mainHeight As Integer = PanelMain.Height
            Dim AgentPanel = BuildAgentLabelPanel(_dsBelmeMexAgentList, LabelTopDescription)
            If AgentPanel IsNot Nothing Then
                PanelLabel.Height = AgentPanel.Height
                PanelTop.Height = panelTopMinusPanelLabel + AgentPanel.Height
                PanelLabel.Controls.Add(AgentPanel)
                AgentPanel.Dock = DockStyle.Fill
            Else
                ' Without an agent panel, the label area collapses and PanelTop shrinks to its
                ' fixed part.
                PanelLabel.Height = 0
                PanelTop.Height = panelTopMinusPanelLabel
            End If
            Me.Height = labelHeightDelta + mainHeight + PanelTop.Height
            Dim BarPanel = BuildBarPanel()
            PanelTop.Controls.Add(BarPanel)
            BarPanel.Dock = DockStyle.Bottom
        Catch ex As Exception
        End Try
    End Sub

    Private Function UpdatePassword() As Boolean

        Return editAgent()

    End Function

    Private Function editAgent() As Boolean
        Try
            ' Reloads the agent record from the data layer rather than using the form's dataset,
            ' then edits its first row.
            Dim dsAgent As DataSet = pdo.getBelmeMexAgent(ASI.agent.agent_uuid)
            With dsAgent.Tables(0).Rows(0)
                .Item("Password") = txtNewPassWord.Text.Trim(" ")
                ' The password is trimmed of spaces, and the same value goes into the history XML.
                ' One server time stamps both the last update and the new history entry.
                .Item("data_value") = buildBelmeMexAgentDataValue(pdo.getDBServerTimeAsString, txtNewPassWord.Text.Trim(" "), .Item("data_value").ToString)
            End With
            ' A False result from the data layer shows a translated message, and an exception
            ' shows its own message. Both cases return False, so OK keeps the form open.
            If Not pdo.editBelmeMexAgent(dsAgent, Nothing, ui.activeSelection.site.site_code) Then
                MessageBox.Show(Translate("The password could not be saved."), Translate("Edit Password"), MessageBoxButtons.OK)
                Return False
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Translate("Edit Password"), MessageBoxButtons.OK)
            Return False
        End Try
    End Function

    Private Function buildBelmeMexAgentDataValue(ByVal last_updated_date As String, ByVal new_password As String, ByVal existing_data_value_string As String) As String
        Dim dsDataInfo As New DataSet
        Try
            ' Parses the stored XML. If parsing fails, a new data_info set is built holding one
            ' empty password_info row.
            dsDataInfo.ReadXml(New IO.StringReader(existing_data_value_string))
        Catch ex As Exception
            dsDataInfo = New DataSet("data_info")
            Dim DtPasswordInfo As New DataTable("password_info")
            DtPasswordInfo.Columns.Add("last_updated_gmt")
            Dim DrPasswordInfo As DataRow = DtPasswordInfo.NewRow
            DtPasswordInfo.Rows.Add(DrPasswordInfo)
            dsDataInfo.Tables.Add(DtPasswordInfo)
        End Try
        Try
            ' A stored value without password_info (the create wizard's, a Windows account's) gets it here.
            If Not dsDataInfo.Tables.Contains("password_info") Then dsDataInfo.Tables.Add("password_info")
            If Not dsDataInfo.Tables("password_info").Columns.Contains("last_updated_gmt") Then dsDataInfo.Tables("password_info").Columns.Add("last_updated_gmt")
            ' Ensures password_info has the column and at least one row, so row 0 can be written.
            If dsDataInfo.Tables("password_info").Rows.Count = 0 Then dsDataInfo.Tables("password_info").Rows.Add(dsDataInfo.Tables("password_info").NewRow)
            dsDataInfo.Tables("password_info").Rows(0).Item("last_updated_gmt") = last_updated_date
            'synchronized with mce - track a history of the passwords.
            If dsDataInfo.Tables.Contains("password_history") Then
                ' History is capped at 12. When it holds exactly 12 entries, the one with the
                ' earliest gmt_event is removed before the new entry is added, so the count stays
                ' at 12.
                If dsDataInfo.Tables("password_history").Rows.Count = 12 Then
                    Dim rowsFound As DataRow() = dsDataInfo.Tables("password_history").Select("", "gmt_event asc")
                    dsDataInfo.Tables("password_history").Rows.Remove(rowsFound(0))
                End If
            Else
                Dim DtPasswordHistory As New DataTable("password_history")
                DtPasswordHistory.Columns.Add("password")
                DtPasswordHistory.Columns.Add("gmt_event")
                dsDataInfo.Tables.Add(DtPasswordHistory)
            End If
            Dim DrPasswordHistory As DataRow = dsDataInfo.Tables("password_history").NewRow
            DrPasswordHistory.Item("password") = new_password
            DrPasswordHistory.Item("gmt_event") = last_updated_date
            dsDataInfo.Tables("password_history").Rows.Add(DrPasswordHistory)

            'end synchronize with mce - track a history of the passwords.
        Catch ex As Exception
            ' Errors while editing the XML are rethrown to editAgent, which shows them and returns
            ' False.
            Throw
        End Try
        ' The whole set is returned as XML text, to be stored back in data_value.
        Return dsDataInfo.GetXml

    End Function


    Private Function ValidatePassword(Optional show_message As Boolean = True) As Boolean
        Dim errorMessage As String = ""
        Dim passwordIsOK As Boolean = True
        ' If anything throws, the empty catch falls through and the function returns False, the
        ' Boolean default.
        Try
            ' Both error markers are cleared first so that an earlier mismatch does not linger
            ' once the boxes agree.
            PasswordErrorProvider.SetError(txtNewPassWord, "")
            PasswordErrorProvider.SetError(txtConfPassword, "")
            ' Compared untrimmed, so boxes that differ only in spaces count as a mismatch. This
            ' check runs before the rule check and never shows a message box.
            If txtNewPassWord.Text.ToString <> txtConfPassword.Text.ToString Then
                PasswordErrorProvider.SetError(txtConfPassword, Translate("Passwords Do Not Match"))
                Return False
            End If

            ' Checks the trimmed password against the rules and, through pdo and the agent uuid,
            ' against earlier passwords. On failure, errorMessage receives the reason.
            passwordIsOK = _passwordMinReq.doesPasswordFitRequirementsANDPrevPassword(txtNewPassWord.Text.Trim, errorMessage, pdo, ASI.agent.agent_uuid)
            If passwordIsOK Then
                PasswordErrorProvider.SetError(txtNewPassWord, "")
            ElseIf show_message Then
                MessageBox.Show(errorMessage, Translate("Invalid Password"), MessageBoxButtons.OK)
            End If

            Return passwordIsOK

        Catch ex As Exception

        End Try
    End Function


    Public Class clsFormId
        Public agentid As String
    End Class
End Class
End Namespace
