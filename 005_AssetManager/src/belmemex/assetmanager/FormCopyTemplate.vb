' Takes a new name and writes one user warning template row built from the selected tree row.
' Callers set the data object, the tree row, the agent fields, the app mode and ui, and call init
' before showing the dialog. okButton_Click then fills a new row of the data layer's template
' dataset, creates it, and passes the new key from the returned keys dataset to Messaging. The
' dialog closes with OK only after every step succeeds; an invalid name or any exception leaves it
' open.
Imports belmemex.util

Namespace belmemex.assetmanager
''' <summary>
''' Copies a user warning template under a new name (FormManageTemplates' Copy): the new template takes
''' the selected one's asset type and limits, and is written through the data layer (CreateUserAA), with
''' its messages from component "Messaging" as for a new template.
''' </summary>
Public Class FormCopyTemplate
    Inherits Form

    ''' <summary>
    ''' Late-bound; okButton_Click reads the active site code and the Messaging component through
    ''' it, so it must be assigned before OK is pressed.
    ''' </summary>
    Public ui As Object
    Private _pdo As Object
    Private _treeSelectedRow As DataRow
    Private _agentID As String = ""
    Private _agentOrgSite As String = ""
    Private _appMode As Integer
    Private ReadOnly _nameBox As New TextBox With {.Left = 12, .Top = 32, .Width = 300}
    ''' <summary>
    ''' DialogResult.None stops the button from closing the dialog on its own; okButton_Click sets
    ''' OK only after a successful copy.
    ''' </summary>
    Private ReadOnly _okButton As New Button With {.Text = MultiLang.Translate("OK"), .Left = 156, .Top = 66, .DialogResult = DialogResult.None}
    Private ReadOnly _cancelButton As New Button With {.Text = MultiLang.Translate("Cancel"), .Left = 237, .Top = 66, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = MultiLang.Translate("Copy Template")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(326, 100)
        Controls.Add(New Label With {.Left = 12, .Top = 10, .Width = 300, .Text = MultiLang.Translate("New template name:")})
        Controls.AddRange(New Control() {_nameBox, _okButton, _cancelButton})
        AcceptButton = _okButton
        CancelButton = _cancelButton
        AddHandler _okButton.Click, AddressOf okButton_Click
    End Sub

    Public Sub setpdoRef(ByRef pdo_ref As Object)
        _pdo = pdo_ref
    End Sub

    Public Sub setTreeSelectedRow(ByVal row As DataRow)
        _treeSelectedRow = row
    End Sub

    Public Sub setAgentID(ByVal agent_id As String)
        _agentID = agent_id
    End Sub

    Public Sub setAgentOrgSite(ByVal agent_org_site As String)
        _agentOrgSite = agent_org_site
    End Sub

    Public Sub setAppMode(ByVal app_mode As Integer)
        _appMode = app_mode
    End Sub

    ''' <summary>Proposes "Copy of" the selected template's name.</summary>
    Public Sub init()
        ' With no row, or a row without tmp_name, the name box stays empty.
        If _treeSelectedRow IsNot Nothing AndAlso _treeSelectedRow.Table.Columns.Contains("tmp_name") Then
            ' For a selected template named "Pump A" this proposes the translated form of "Copy of
            ' Pump A".
            _nameBox.Text = MultiLang.TranslateFormat("Copy of {0}", _treeSelectedRow("tmp_name"))
        End If
    End Sub

    Private Sub okButton_Click(sender As Object, e As EventArgs)
        Dim name As String = _nameBox.Text.Trim
        ' An invalid name returns before anything is written, and the dialog stays open for
        ' correction.
        If Not stringSanitizer.IsValidString(name) Then
            MessageBox.Show(MultiLang.Translate("Name entry is invalid"), MultiLang.Translate("Invalid entry"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Try
            Dim gmt As String = General.GetNowGMT()
            Dim template As DataSet = _pdo.GetUserAATemplate()
            Dim new_rec As DataRow = template.Tables(0).NewRow
            For Each column As DataColumn In template.Tables(0).Columns
                ' Only columns present in both tables are copied, compared without regard to case.
                ' The source's id is skipped so the copy doesn't reuse it; the new id is read from
                ' keys below.
                If _treeSelectedRow.Table.Columns.Contains(column.ColumnName) AndAlso column.ColumnName.ToLower <> "user_g_aa_id" Then
                    new_rec(column.ColumnName) = _treeSelectedRow(column.ColumnName)
                End If
            Next
            new_rec("tmp_name") = name
            new_rec("user_defined") = 1
            new_rec("by_agent_site") = _agentOrgSite
            new_rec("by_agent_uuid") = _agentID
            new_rec("date_created") = gmt
            new_rec("gmt_last_updated") = gmt
            ' The pending flag is 1 only in userQA mode and 0 in every other mode.
            new_rec("lc_ispending") = If(_appMode = appMgrModeOptionsEnum.userQA, 1, 0)
            template.Tables(0).Rows.Add(new_rec)
            Dim keys As New DataSet
            ' CreateUserAA fills keys; the next lines expect a "keys" table whose first row's
            ' "value" column holds the new template's id.
            _pdo.CreateUserAA(template, keys, ui.activeSelection.site.site_code)

            Dim messages As New methodInterfaceObjects.userAAMessageInterfaceObject
            ' The asset type id is read from the new row, so it is the one copied from the source
            ' template.
            messages.belmemex_as_type_id = new_rec("belmemex_as_type_id").ToString
            messages.user_g_aa_id = keys.Tables("keys").Rows(0).Item("value").ToString
            ui.getComponentRef("Messaging").methodInterface("insertNewUserAATmpMsgs", messages)
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            ' DialogResult is not set here, so the dialog stays open and the user can retry or
            ' cancel.
            Debug.DisplayError(ex, "FormCopyTemplate")
            MessageBox.Show(MultiLang.Translate("The template could not be copied."), Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
End Namespace
