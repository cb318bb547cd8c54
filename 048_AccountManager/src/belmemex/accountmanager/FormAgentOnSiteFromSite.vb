' Presents a dialog that assigns accounts to one site through a list of check boxes, one per
' account that the current user's role level may manage. FormInitialize loads the site's current
' assignments, a template table for new assignments and the account list, then builds the boxes
' and stores each box's starting state in its Tag. On Apply or OK, applychanges compares each box
' with that starting state. It stages additions in the template dataset and removals in an empty
' copy of the assignment list's structure, sends both to pdo, then reloads every dataset and
' resets the boxes. Set siteCode before calling FormInitialize, because it reads it.
Imports System.Windows.Forms
Imports belmemex.util
Imports belmemex.util.MultiLang
Imports setodbcinterface
Imports belmemex.codes
Imports kecdsa

Imports Newtonsoft.Json

Namespace belmemex.accountmanager
Public Class FormAgentOnSiteFromSite
    Inherits clsAccountManagerUtil

    Public formid As New clsFormId
    Public Class clsFormId
        Public NoIdentification As Byte
    End Class

    ''' <summary>
    ''' Holds one check box per listed account; each Tag is a two-slot array of the account's
    ''' DataRow and a 1/0 flag recording whether the account was on the site when last loaded.
    ''' </summary>
    Private _checkBoxesSite() As CheckBox
    Private _dsAgentList As DataSet
    Private _dsBelmeMexAgentList As DataSet
    Private _dsAgentOnSiteList As DataSet
    ''' <summary>
    ''' Receives the rows to delete; it is cloned from _dsAgentOnSiteList, so it starts with the
    ''' same tables and columns but no rows.
    ''' </summary>
    Private _dsRemoveAgentOnSiteList As DataSet
    Private _dsAgentOnSiteTemplate As DataSet
    Private _orgSite As String
    Private _siteCode As String = ""
    Private _isSingleSiteSelect As Boolean
    Private _isSingleAgentEdit As Boolean
    Private _dsAgentTemplate As DataSet
    Public agentID As String = ""

    Public WriteOnly Property setdsBelmeMexAgentList As DataSet
        Set(ByVal value As DataSet)
            _dsBelmeMexAgentList = value
        End Set
    End Property

    Public Property siteCode() As String
        Get
            Return _siteCode
        End Get
        Set(ByVal value As String)
            _siteCode = value
        End Set
    End Property

    ''' <summary>
    ''' An empty site code or "0" falls back to the session's site code. Initialization must finish
    ''' in this order because UpdateCheckBoxSite reads the assignment list and the boxes that
    ''' LoadAgentsList builds. Any exception is shown to the user and stops the remaining steps.
    ''' </summary>
    Public Sub FormInitialize(Optional single_site_select As Boolean = False)
        Try

            Me.DialogResult = DialogResult.None
            If (_siteCode = "" Or _siteCode = "0") Then
                _siteCode = ASI.sSiteCode
            End If

            getPanelLabel()
            _dsAgentOnSiteList = pdo.getAgentOnSiteList()
            ' Clone copies only the structure, so the removal list is empty until
            ' datasetEditOrInsert imports rows into it.
            _dsRemoveAgentOnSiteList = _dsAgentOnSiteList.Clone()

            _dsAgentOnSiteTemplate = pdo.getAgentOnSiteTemplate()
            _dsAgentList = pdo.getAgentList()
            _dsAgentList = filterDeletedAgents(_dsAgentList)
            LoadAgentsList()
            AddEventHandlers()
            UpdateCheckBoxSite()
            Me.TopLevel = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the singular or plural wording depending on whether a single account is being edited.
    ''' </summary>
    Private Sub setLabelsAndMessages()
        Try
            If _isSingleAgentEdit Then
                LabelTopMessage.Text = Translate("Assign the account to any of the available sites.")
            Else
                LabelTopMessage.Text = Translate("Assign the accounts to any of the available sites.")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub getPanelLabel()
        Try
            ' Keeps whatever height PanelTop has beyond the description and label panels. For
            ' example, with PanelTop 120, description 40 and label 30, the extra is 50; a 60-high
            ' agent panel then makes PanelTop 40+60+50=150, and with no agent panel it becomes 90.
            Dim panelHeight = PanelTop.Height - PanelTopDescription.Height - PanelLabel.Height
            Dim descHeight = PanelTopDescription.Height
            Dim aPanel As Panel = Nothing

            If _isSingleAgentEdit Then
                aPanel = BuildAgentLabelPanel(_dsBelmeMexAgentList, LabelTopMessage)
            End If

            If aPanel IsNot Nothing Then
                PanelLabel.Height = aPanel.Height
                PanelTop.Height = descHeight + aPanel.Height + panelHeight
                PanelLabel.Controls.Add(aPanel)
                aPanel.Dock = DockStyle.Fill

            Else
                PanelLabel.Height = 0
                PanelTop.Height = descHeight + panelHeight
            End If

            Dim panelBar = BuildBarPanel()
            PanelTop.Controls.Add(panelBar)
            panelBar.Dock = DockStyle.Bottom

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Lists accounts by name, skipping the one whose uuid is the empty Guid. An account gets a box
    ''' only if it has a role row that passes the role-level test. The array is sized again at the
    ''' end, because some rows get no box.
    ''' </summary>
    Private Sub LoadAgentsList()
        Try
            Dim i As Integer = 0
            Dim myCheckBox As New CheckBox
            Dim myRows() As DataRow
            Dim myTable As DataTable
            myTable = _dsAgentList.Tables("q_belmemex_agent_list")
            myRows = myTable.Select("agent_uuid<>'" & Guid.Empty.ToString & "'", "name ASC")
            ReDim _checkBoxesSite(myRows.GetUpperBound(0))

            Dim measureCheckBox As CheckBox = myCheckBox
            ' The first CheckBox only provides a Graphics object for measuring text and is
            ' disposed afterwards; it is never added to the panel.
            Dim graphics As Drawing.Graphics = myCheckBox.CreateGraphics()
            Dim aList As New ArrayList
            For Each row In myRows
                Dim _dsAgentRole As DataSet = pdo.getAgentRoleList("", row("agent_uuid").ToString)

                If _dsAgentRole.Tables("q_belmemex_agent_role_list").Rows.Count > 0 Then

                    Dim r = _dsAgentRole.Tables("q_belmemex_agent_role_list").Rows(0)
                    ' With role codes compared numerically and the current user's code at 2, a
                    ' code-2 account is shown only without global admin rights, a code-3 account
                    ' is always shown, and a current code of 0 shows every account.
                    If (Not ASI.hasGlobalAdmin And r("ag_role_type_code") >= ui.activeselection.agent.agent_role_type_code) Or
                        r("ag_role_type_code") > ui.activeselection.agent.agent_role_type_code Or ui.activeselection.agent.agent_role_type_code = 0 Then

                        myCheckBox = New CheckBox
                        myCheckBox.CheckState = CheckState.Unchecked
                        myCheckBox.Text = row("name")

                        Dim textSize = General.MeasureDisplayStringWidth(graphics, myCheckBox.Text, myCheckBox.Font)
                        ' Adds 25 for the box glyph plus 5% slack; for example, a 100-pixel name
                        ' gives 25+100+5 = 130.
                        myCheckBox.Width = 25 + textSize.Width + (textSize.Width * 0.05)

                        myCheckBox.Height = 5 + textSize.Height
                        Dim tagObjects(1) As Object
                        tagObjects(0) = row
                        myCheckBox.Tag = tagObjects
                        PanelSitesList.Controls.Add(myCheckBox)
                        myCheckBox.Left = 10
                        ' Boxes share one height, so multiplying by the visible index stacks them
                        ' without gaps.
                        myCheckBox.Top = i * myCheckBox.Height
                        aList.Add(myCheckBox)

                        i += 1
                    End If
                End If
            Next
            graphics.Dispose()
            measureCheckBox.Dispose()

            ReDim _checkBoxesSite(aList.Count - 1)
            For i = 0 To _checkBoxesSite.Length - 1
                _checkBoxesSite(i) = aList(i)
            Next

        Catch ex As Exception
        End Try
    End Sub

    Private Sub AddEventHandlers()
        Try
            AddHandler ButtonApply.Click, AddressOf buttonApply_Click
            AddHandler ButtonOK.Click, AddressOf buttonOK_Click
            AddHandler ButtonCancel.Click, AddressOf buttonCancel_Click
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets each box and its Tag flag from the loaded assignments for the current site.
    ''' applychanges treats any box whose state differs from this flag as changed.
    ''' </summary>
    Private Sub UpdateCheckBoxSite()
        Try
            For Each cb As CheckBox In _checkBoxesSite
                Dim drAgent As DataRow = cb.Tag(0)
                Dim strFilter = "site_code='" & _siteCode & "' AND agent_uuid='" & drAgent("agent_uuid").ToString & "'"
                Dim rows() = _dsAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").Select(strFilter)
                If rows.Length > 0 Then
                    cb.Checked = True
                    cb.Tag(1) = 1
                Else
                    cb.Checked = False
                    cb.Tag(1) = 0
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub buttonApply_Click(ByVal sender As Object, ByVal e As EventArgs)
        applychanges()
    End Sub

    Private Sub buttonOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        If applychanges() Then
            Me.Close()
        End If
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only boxes whose state differs from their Tag flag are staged, so unchanged boxes cause no
    ''' database calls. Additions are committed before removals are checked. The result is True
    ''' after a save or after the last-Administrator message, and False when an exception is caught.
    ''' </summary>
    Private Function applychanges() As Boolean
        Try
            Dim cb As CheckBox
            Dim checkedSite As Integer = 0
            For Each cb In _checkBoxesSite

                ' And binds tighter than Or, so this reads as (checked and flag not 1) or
                ' (unchecked and flag not 0).
                If cb.CheckState = CheckState.Checked And cb.Tag(1) <> 1 Or cb.CheckState = CheckState.Unchecked And cb.Tag(1) <> 0 Then
                    Select Case cb.CheckState
                        Case CheckState.Unchecked
                            datasetEditOrInsert(cb.Tag(0), 0)
                        Case CheckState.Checked
                            datasetEditOrInsert(cb.Tag(0))
                    End Select
                End If

                If cb.CheckState = CheckState.Checked Then
                    checkedSite += 1
                End If
            Next
            If _dsAgentOnSiteTemplate.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then
                pdo.createAgentOnSite(_dsAgentOnSiteTemplate, ui.activeSelection.site.site_code)
            End If

            If _dsRemoveAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then
                Dim _dsAgentRole As DataSet = pdo.getAgentRoleList("", "")
                Dim sum As Integer = 0
                ' Counts the accounts with the Administrator role that appear anywhere in the
                ' assignment list. If that count is one and no box is checked, the removals are
                ' not sent.
                For Each i In _dsAgentRole.Tables("q_belmemex_agent_role_list").Select("name='Administrator'")
                    Dim row = _dsAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").Select("agent_uuid='" & i("agent_uuid").ToString & "'")
                    If row.Length > 0 Then
                        sum += 1
                    End If
                Next
                If sum = 1 And checkedSite = 0 Then
                    MessageBox.Show(Translate("Operation incomplete. Cannot delete all sites from last Administrator."))
                    Return True
                End If

                pdo.removeAgentOnSite(_dsRemoveAgentOnSiteList)
            End If
            ' Reloading and cloning again clears the staged rows, and UpdateCheckBoxSite makes the
            ' new state the baseline for the next Apply.
            _dsAgentOnSiteTemplate = pdo.getAgentOnSiteTemplate
            _dsAgentOnSiteList = pdo.getAgentOnSiteList()
            _dsRemoveAgentOnSiteList = _dsAgentOnSiteList.Clone()

            _dsAgentTemplate = pdo.getAgentTemplate
            UpdateCheckBoxSite()
            Dim aAi As New accountInterfaceObject
            aAi.refreshInterfaceName = "agent"
            Dim aAm As New AccountManager
            ' Asks the AccountManager to refresh its agent view so that it shows the new
            ' assignments.
            aAm.internalMethodInterface("refresh", aAi)

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' is_insert 0 stages a removal and 1 stages an addition. Either only happens when it matches
    ''' the existing data: a removal needs an existing assignment for this site, and an addition
    ''' needs none. Any exception is swallowed, so that account is simply left unstaged.
    ''' </summary>
    Private Sub datasetEditOrInsert(ByVal belmemex_agent_datarow As DataRow, Optional ByVal is_insert As Int16 = 1)
        Try
            Dim _dsAgent As DataSet = pdo.getBelmemexAgent(belmemex_agent_datarow("agent_uuid").ToString)
            Dim drAgent = _dsAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").Select("site_code='" & _siteCode &
                                                                                         "' AND agent_uuid='" & belmemex_agent_datarow("agent_uuid").ToString & "'")
            If drAgent.Length > 0 Then
                If is_insert = 0 Then
                    _dsRemoveAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").ImportRow(drAgent(0))
                End If
            Else
                If is_insert = 1 Then
                    Dim drAgentList = _dsAgentList.Tables("q_belmemex_agent_list").Select("agent_uuid='" & belmemex_agent_datarow("agent_uuid").ToString & "'")
                    If drAgentList.Length > 0 Then
                        ' The account's original site comes from the filtered account list, and
                        ' falls back to the row passed in when the account is not found there.
                        _orgSite = drAgentList(0)("org_agent_site")
                    Else
                        _orgSite = belmemex_agent_datarow("org_agent_site")
                    End If
                    With _dsAgentOnSiteTemplate.Tables("q_belmemex_agent_on_site_list")
                        Dim drNew = .NewRow()
                        ' Name and logon come from a fresh pdo lookup of the account, while
                        ' site_code is the dialog's site.
                        drNew("agent_uuid") = _dsAgent.Tables("q_belmemex_belmemex_agent").Rows(0)("agent_uuid").ToString
                        drNew("first_name") = _dsAgent.Tables("q_belmemex_belmemex_agent").Rows(0)("first_name")
                        drNew("last_name") = _dsAgent.Tables("q_belmemex_belmemex_agent").Rows(0)("last_name")
                        drNew("logon") = _dsAgent.Tables("q_belmemex_belmemex_agent").Rows(0)("logon")
                        drNew("org_agent_site") = _orgSite
                        drNew("site_code") = _siteCode
                        drNew("lc_status") = drAgentList(0)("lc_status")
                        .Rows.Add(drNew)
                    End With

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
