' Dialog for setting the active status of one or more selected accounts or groups, either globally
' or on one site. The caller fills the selection datasets through the write-only properties and
' then calls forminitialize with "account" or "group". forminitialize sizes the header through
' getPanelLabel and fills the texts and the checkbox through LoadText. The checkbox starts at the
' status shared by every selected row, or at Indeterminate when they differ, and its Tag keeps
' that starting state as the baseline for enabling Apply. Apply and OK both go through
' selectAction, and _actionFailed tells them whether to reload or to close.
Imports belmemex.util

Namespace belmemex.accountmanager
Public Class formChangeStatusPrompt

    ''' <summary>
    ''' Holds "account" or "group" and steers every Select Case; any other value leaves the texts
    ''' empty and the checkbox Indeterminate.
    ''' </summary>
    Private _selectionType As String
    ''' <summary>
    ''' Set in forminitialize when the account selection has exactly one row; getPanelLabel builds a
    ''' label panel only when this is True.
    ''' </summary>
    Private _isSingleItemEdit As Boolean
    Private _siteSelectionDS As DataSet
    Private _gentSelectionDS As DataSet
    Private _agentGroupSelectionDS As DataSet
    ''' <summary>
    ''' True when a site dataset was supplied; LoadText clears it again if site_list has no rows, so
    ''' later code treats a site as present only when its first row exists.
    ''' </summary>
    Private _siteFound As Boolean
    Private _siteCode As String
    ''' <summary>
    ''' Kept as a string but compared with 1 through Visual Basic's implicit conversion, so a single
    ''' selection gets an empty top message.
    ''' </summary>
    Private _itemCount As String
    ''' <summary>
    ''' Reset at the start of each selectAction and set only in its catch; Apply and OK read it
    ''' right after the call.
    ''' </summary>
    Private _actionFailed As Boolean

    Public formid As New clsFormId

    Public Class clsFormId
        Public NoIdentification As Byte
    End Class

    ''' <summary>
    ''' Handlers are attached here rather than with Handles clauses, once per form instance.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        AddHandler buttonClose.Click, AddressOf buttonClose_click
        AddHandler ButtonApply.Click, AddressOf buttonApply_click
        AddHandler ButtonOK.Click, AddressOf buttonOK_click
        AddHandler CheckBoxActive.CheckStateChanged, AddressOf CheckBoxActive_CheckStateChanged

    End Sub

    ''' <summary>
    ''' The three selection properties must be set before forminitialize, because it and LoadText
    ''' read the datasets directly; a missing dataset raises inside their empty catches and leaves
    ''' the form partly initialised.
    ''' </summary>
    Public WriteOnly Property setdsAgentGroupList_Selection() As DataSet
        Set(ByVal value As DataSet)
            _agentGroupSelectionDS = value
        End Set
    End Property

    Public WriteOnly Property setdsBelmeMexAgentList_Selection() As DataSet
        Set(ByVal value As DataSet)
            _gentSelectionDS = value
        End Set
    End Property

    Public WriteOnly Property setdsSiteList_Selection() As DataSet
        Set(ByVal value As DataSet)
            _siteSelectionDS = value
        End Set
    End Property
    ''' <summary>
    ''' DialogResult is preset to No, and only a successful edit method changes it to Yes.
    ''' _isSingleItemEdit and _siteFound must be set before getPanelLabel and LoadText run, because
    ''' both read them.
    ''' </summary>
    Public Function forminitialize(selection_type As String) As Boolean
        Try

            _selectionType = selection_type

            MyBase.DialogResult = DialogResult.No

            Select Case _selectionType
                Case "account"
                    If _gentSelectionDS.Tables("q_belmemex_belmemex_agent").Rows.Count = 1 Then
                        _isSingleItemEdit = True
                    End If
                Case "group"
                Case Else
            End Select

            If _siteSelectionDS IsNot Nothing Then
                _siteFound = True
            End If

            Call getPanelLabel()

            LoadText()

            MyBase.TopLevel = True
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Resizes the form so only PanelTop grows or shrinks with the label panel. Example: form 300,
    ''' PanelTop 80, PanelMain 150, PanelLabel 30 gives a fixed part of 70 and a top without label
    ''' of 50. A 45-high label panel makes PanelTop 95 and the form 70 + 150 + 95 = 315.
    ''' panelMain_Width holds PanelMain's height.
    ''' </summary>
    Private Sub getPanelLabel()
        Try
            Dim originalForm_Height As Integer = MyBase.Height - PanelTop.Height - PanelMain.Height
            Dim adaptedPanelButtom_Height As Integer = PanelTop.Height - PanelLabel.Height
            Dim panelMain_Width As Integer = PanelMain.Height

            'Create Label Panel
            Dim labelPanel As Panel = Nothing
            If _isSingleItemEdit = True Then

                Select Case _selectionType
                    Case "account"
                        labelPanel = BuildAgentLabelPanel(_gentSelectionDS, LabelTopDescription)
                    Case "group"
                        labelPanel = BuildAgentGroupLabelPanel(_agentGroupSelectionDS, LabelTopDescription)
                End Select

            End If

            'Format Label Panel
            If labelPanel IsNot Nothing Then
                Me.PanelLabel.Height = labelPanel.Height
                Me.PanelTop.Height = adaptedPanelButtom_Height + labelPanel.Height
                Me.PanelLabel.Controls.Add(labelPanel)
                labelPanel.Dock = DockStyle.Fill
            Else
                Me.PanelLabel.Height = 0
                Me.PanelTop.Height = adaptedPanelButtom_Height
            End If

            Me.Height = originalForm_Height + panelMain_Width + Me.PanelTop.Height


            'Form border
            Dim barPanel As Panel = BuildBarPanel()
            Me.PanelTop.Controls.Add(barPanel)
            barPanel.Dock = DockStyle.Bottom


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' After a successful Apply, re-reads the status, which for a site means one lookup per row
    ''' again. It makes that state the new Tag baseline, so the checkbox matches its baseline and
    ''' Apply is disabled until the next change.
    ''' </summary>
    Private Sub reload()
        Try
            Me.CheckBoxActive.CheckState = getCheckBoxState()
            Me.CheckBoxActive.Tag = Me.CheckBoxActive.CheckState

            Me.ButtonApply.Enabled = False
        Catch ex As Exception

        End Try
    End Sub
    Private Sub LoadText()
        Try
            Dim topMessage As String = ""
            Dim topDescription As String = ""
            Dim site_name As String = ""

            ' Only the first site_list row is used for the site name and the code.
            If _siteFound Then
                If _siteSelectionDS.Tables("site_list").Rows.Count < 1 Then
                    _siteFound = False
                Else
                    site_name = _siteSelectionDS.Tables("site_list").Rows(0).Item("site_name")
                    _siteCode = _siteSelectionDS.Tables("site_list").Rows(0).Item("site_code")
                End If
            End If

            Select Case _selectionType
                Case "account"
                    _itemCount = _gentSelectionDS.Tables("q_belmemex_belmemex_agent").Rows.Count.ToString
                    If _siteFound Then
                        Me.Text = MultiLang.Translate("Account Site Status")
                        If _itemCount = 1 Then
                            topMessage = ""
                            topDescription = MultiLang.Translate("Changes will effect the selected account site status.")
                        Else
                            topMessage = MultiLang.TranslateFormat("{0} accounts on site: {1} have been selected.", _itemCount, site_name)
                            topDescription = MultiLang.Translate("Changes will effect all the selected accounts site status.")
                        End If
                    Else
                        Me.Text = MultiLang.Translate("Account Status")
                        If _itemCount = 1 Then
                            topMessage = ""
                            topDescription = MultiLang.Translate("Changes will effect the selected account status.")
                        Else
                            topMessage = MultiLang.TranslateFormat("{0} accounts has been selected.", _itemCount)
                            topDescription = MultiLang.Translate("Changes will effect all the selected accounts status.")
                        End If
                    End If
                Case "group"
                    _itemCount = _agentGroupSelectionDS.Tables("q_belmemex_agent_group_list").Rows.Count.ToString
                    If _siteFound Then
                        Me.Text = MultiLang.Translate("Group Site Status")
                        If _itemCount = 1 Then
                            topMessage = ""
                            topDescription = MultiLang.Translate("Changes will effect the selected group site status.")
                        Else
                            topMessage = MultiLang.TranslateFormat("{0} groups on site: {1} have been selected", _itemCount, site_name)
                            topDescription = MultiLang.Translate("Changes will effect all the selected groups site status.")
                        End If
                    Else
                        Me.Text = MultiLang.Translate("Group Status")
                        If _itemCount = 1 Then
                            topMessage = ""
                            topDescription = MultiLang.Translate("Changes will effect the selected group status.")
                        Else
                            topMessage = MultiLang.TranslateFormat("{0} groups have been selected.", _itemCount)
                            topDescription = MultiLang.Translate("Changes will effect all the selected groups status.")
                        End If
                    End If
                Case Else
            End Select

            Me.labelTopMessage.Text = topMessage
            Me.LabelTopDescription.Text = topDescription

            ' Setting CheckState raises CheckStateChanged, which compares against the old Tag and
            ' may enable Apply. The Tag is therefore updated afterwards, and Apply is disabled
            ' explicitly on the next lines to override that handler result.
            Me.CheckBoxActive.CheckState = getCheckBoxState()
            Me.CheckBoxActive.Tag = Me.CheckBoxActive.CheckState

            Me.ButtonApply.Enabled = False
        Catch ex As Exception

        End Try
    End Sub
    Private Sub CheckBoxActive_CheckStateChanged(sender As Object, e As EventArgs)

        Call setbuttonApply_isEnabled()

    End Sub
    Private Sub setbuttonApply_isEnabled()
        Try

            ' Apply is enabled only for a definite state that differs from the baseline. A mixed
            ' selection must first be set to Checked or Unchecked before it can be written.
            If (CheckBoxActive.CheckState = Me.CheckBoxActive.Tag) Or (CheckBoxActive.CheckState = CheckState.Indeterminate) Then
                Me.ButtonApply.Enabled = False
            Else
                Me.ButtonApply.Enabled = True
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' status starts at -2, which means no row seen yet or rows that disagree. The first row sets
    ''' it, and any later row with a different status resets it to -2 and stops the loop. Example:
    ''' statuses 1, 1, 0 give 1, then 1, then -2, which is Indeterminate. Statuses 1, 1 give
    ''' Checked, and 0 or any other value gives Unchecked. An empty selection stays at -2.
    ''' </summary>
    Private Function getCheckBoxState() As CheckState
        Dim status As Short = -2
        Try
            Dim dr As DataRow
            Dim belmemexOnSiteInfo As DataSet


            Select Case _selectionType
                Case "account"
                    If _siteFound = True Then

                        For Each r As DataRow In _gentSelectionDS.Tables("q_belmemex_belmemex_agent").Rows
                            ' This makes one site lookup per selected row. If the lookup returns
                            ' no rows, Rows(0) throws, and the catch below returns
                            ' Indeterminate.
                            belmemexOnSiteInfo = pdo.getAgentOnSiteList(_siteCode, , r("agent_uuid").ToString)
                            dr = belmemexOnSiteInfo.Tables("q_belmemex_agent_on_site_list").Rows(0)
                            If status <> -2 Then
                                If status <> dr("status") Then
                                    status = -2
                                    Exit For
                                End If
                            Else
                                status = dr("status")
                            End If
                        Next

                    Else
                        For Each rowAcct As DataRow In _gentSelectionDS.Tables("q_belmemex_belmemex_agent").Rows
                            If status <> -2 Then
                                If status <> rowAcct.Item("status") Then
                                    status = -2
                                    Exit For
                                End If
                            Else
                                status = rowAcct.Item("status")
                            End If
                        Next
                    End If
                Case "group"
                    If _siteFound = True Then
                        For Each r As DataRow In _agentGroupSelectionDS.Tables("q_belmemex_agent_group_list").Rows
                            ' Same per-row lookup as the account branch, keyed by group_id and
                            ' read from q_agent_group_on_site_list. An empty result also falls
                            ' through to the catch.
                            belmemexOnSiteInfo = pdo.getAgentOnSiteList(_siteCode, , r("group_id"))
                            dr = belmemexOnSiteInfo.Tables("q_agent_group_on_site_list").Rows(0)
                            If status <> -2 Then
                                If status <> dr("status") Then
                                    status = -2
                                    Exit For
                                End If
                            Else
                                status = dr("status")
                            End If
                        Next
                    Else
                        For Each rowAcct As DataRow In _agentGroupSelectionDS.Tables("q_belmemex_agent_group_list").Rows
                            If status <> -2 Then
                                If status <> rowAcct.Item("status") Then
                                    status = -2
                                    Exit For
                                End If
                            Else
                                status = rowAcct.Item("status")
                            End If
                        Next
                    End If
                Case Else
            End Select

            Select Case status
                Case -2
                    ' ThreeState is on only when the start state is Indeterminate, so a definite
                    ' starting state lets the user toggle only between Checked and Unchecked.
                    CheckBoxActive.ThreeState = True
                    getCheckBoxState = CheckState.Indeterminate

                Case 1
                    CheckBoxActive.ThreeState = False
                    getCheckBoxState = CheckState.Checked
                Case Else
                    CheckBoxActive.ThreeState = False
                    getCheckBoxState = CheckState.Unchecked
            End Select

        Catch ex As Exception
            ' Any failure, including a missing table or an empty site lookup, shows Indeterminate,
            ' which keeps Apply disabled until the user picks a state.
            CheckBoxActive.ThreeState = True
            getCheckBoxState = CheckState.Indeterminate

        End Try
    End Function

    Private Sub buttonClose_click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' A failed write skips reload, so the user's choice and the enabled Apply button remain for a
    ''' retry.
    ''' </summary>
    Private Sub buttonApply_click(sender As Object, e As EventArgs)

        Call selectAction()
        If Not _actionFailed Then
            Call reload()
        End If

    End Sub
    Private Sub buttonOK_click(sender As Object, e As EventArgs)

        ' OK writes only when there is a pending change, then closes unless that write failed.
        If ButtonApply.Enabled = True Then
            Call selectAction()
            If _actionFailed Then Exit Sub
        End If

        Me.Close()

    End Sub
    ''' <summary>
    ''' Site presence picks the on-site edit or the global edit. The list refresh runs only if the
    ''' edit did not throw. Any exception from either is shown in a message box and flags the action
    ''' as failed.
    ''' </summary>
    Private Sub selectAction()
        _actionFailed = False
        Try

            Select Case _selectionType
                Case "account"
                    If _siteFound = True Then
                        editAgentOnSiteStatus()
                    Else
                        editBelmeMexAgentStatus()
                    End If
                    ' Passes "refresh" with the interface name "agent" to a new AccountManager
                    ' instance after each account edit.
                    Dim UIObject As New accountInterfaceObject
                    UIObject.refreshInterfaceName = "agent"
                    Dim AM As New AccountManager
                    AM.internalMethodInterface("refresh", UIObject)

                Case "group"
                    If _siteFound = True Then
                        editAgentgroupOnSiteStatus()
                    Else
                        editAgentGroupStatus()
                    End If
                    Dim UIObject As New accountInterfaceObject
                    UIObject.refreshInterfaceName = "group"
                    Dim AM As New AccountManager
                    AM.internalMethodInterface("refresh", UIObject)

                Case Else
            End Select

        Catch ex As Exception
            _actionFailed = True
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    ''' <summary>
    ''' Each edit method writes the current CheckState for the whole selection and sets DialogResult
    ''' to Yes only after the change call returns without an exception.
    ''' </summary>
    Private Sub editBelmeMexAgentStatus()
        changeBelmeMexAgentAccountStatus(_gentSelectionDS, CheckBoxActive.CheckState)
        DialogResult = vbYes
    End Sub
    Private Sub editAgentOnSiteStatus()
        changeAgentOnSiteAccountStatus(_gentSelectionDS, _siteSelectionDS, CheckBoxActive.CheckState)
        DialogResult = vbYes
    End Sub
    Private Sub editAgentGroupStatus()
        changeAgentGroupStatus(_agentGroupSelectionDS, CheckBoxActive.CheckState)
        DialogResult = vbYes
    End Sub
    Private Sub editAgentgroupOnSiteStatus()
        changeAgentGroupOnSiteStatus(_agentGroupSelectionDS, _siteSelectionDS, CheckBoxActive.CheckState)
        DialogResult = vbYes
    End Sub
End Class
End Namespace
