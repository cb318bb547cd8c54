' Assigns agent groups to the sites in the given site list, using a panel with one checkbox per
' agent group. setdsSiteList must be set before FormInitialize, which loads the current
' assignments, an empty removal dataset cloned from them and an insert template, then builds the
' checkboxes and sets their states. Each checkbox Tag carries the group row and the state it was
' loaded with. applychanges compares every box with that loaded state, queues inserts in the
' template and removals in the clone, passes both to pdo, then reloads everything and refreshes
' the boxes.
Namespace belmemex.accountmanager
Partial Public Class FormGroupOnSite

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

#Region "form variables"
    ''' <summary>
    ''' One checkbox per agent group row. Each Tag is a two-element array: (0) the group DataRow and
    ''' (1) the loaded state code (0 unchecked, 1 checked, 2 mixed), which UpdateCheckBoxSite
    ''' writes.
    ''' </summary>
    Private _checkBoxesSite() As Windows.Forms.CheckBox

    ''' <summary>
    ''' Only ever set to True, in FormInitialize, when the site table has zero or one rows.
    ''' </summary>
    Private _isSingleAgentGroupEdit As Boolean

    Private _dsSiteList As DataSet
    Private _dsAgentGroupOnSiteList As DataSet
    ''' <summary>
    ''' Same schema as the assignment list, filled only with rows queued for deletion.
    ''' </summary>
    Private _dsRemoveAgentGroupOnSiteList As DataSet
    ''' <summary>
    ''' New assignment rows are added here and sent for insert.
    ''' </summary>
    Private _dsAgentGroupOnSiteTemplate As DataSet

    Public formid As New clsFormId

    Public Class clsFormId
        Public NoIdentification As Byte

    End Class

#End Region

#Region "form startup"

    ''' <summary>
    ''' Must be assigned before FormInitialize. If it is Nothing, FormInitialize fails on the first
    ''' step and the error is swallowed.
    ''' </summary>
    Public WriteOnly Property setdsSiteList As DataSet
        Set(value As DataSet)
            _dsSiteList = value
        End Set
    End Property

    Public Sub FormInitialize()
        ' Any exception silently skips the remaining setup steps.
        Try

            'initialize result status
            Me.DialogResult = Windows.Forms.DialogResult.None

            'this is the single edit check if we are changing 1 agent group only
            If _dsSiteList.Tables("site").Rows.Count <= 1 Then _isSingleAgentGroupEdit = True

            ' Reuses the shared ASI dataset when present; otherwise it fetches the list and stores
            ' it there.
            If ASI.dsAgentGroupOnSiteList Is Nothing Then
                _dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList()
                ASI.dsAgentGroupOnSiteList = _dsAgentGroupOnSiteList
            Else
                _dsAgentGroupOnSiteList = ASI.dsAgentGroupOnSiteList
            End If

            ' Clone copies the schema without rows, so the removal list starts empty.
            _dsRemoveAgentGroupOnSiteList = _dsAgentGroupOnSiteList.Clone

            _dsAgentGroupOnSiteTemplate = pdo.getAgentGroupOnSiteTemplate()

            ' Must run before UpdateCheckBoxSite, which reads the _checkBoxesSite array built
            ' here.
            LoadGroupsList()

            AddEventHandlers()

            UpdateCheckBoxSite()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadGroupsList()
        Try

            Dim dsSitesList As DataSet
            dsSitesList = pdo.getAgentGroupList()

            Dim datarowsSite() As DataRow
            ' An empty filter returns every row. With no rows the upper bound is -1, so the array
            ' is empty and the loop does nothing.
            datarowsSite = dsSitesList.Tables("q_belmemex_agent_group_list").Select("")

            ReDim Me._checkBoxesSite(datarowsSite.GetUpperBound(0))

            Dim i As Integer
            For i = 0 To datarowsSite.GetUpperBound(0)
                Dim checkboxSite As New Windows.Forms.CheckBox
                checkboxSite.CheckState = CheckState.Unchecked
                ' With several sites a group can be on only some of them, so the box needs the
                ' Indeterminate state.
                If Not _isSingleAgentGroupEdit Then
                    checkboxSite.ThreeState = True
                End If
                checkboxSite.Text = datarowsSite(i).Item("name")
                ' Bound 1 gives two slots. Slot 1 is filled later by UpdateCheckBoxSite.
                Dim tagValues(1) As Object
                tagValues(0) = datarowsSite(i)
                checkboxSite.Tag = tagValues

                Me.PanelSitesList.Controls.Add(checkboxSite)

                checkboxSite.Left = 10
                ' Boxes stack vertically. For example, with a height of 24 the third box (i = 2)
                ' sits at Top 48.
                checkboxSite.Top = i * checkboxSite.Height

                Dim cbWidth As Graphics
                cbWidth = checkboxSite.CreateGraphics
                ' The width is the measured text plus 20 pixels, so the label is not clipped.
                checkboxSite.Width = cbWidth.MeasureString(checkboxSite.Text, checkboxSite.Font).Width + 20
                cbWidth.Dispose()

                Me._checkBoxesSite(i) = checkboxSite
            Next i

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

    Private Sub UpdateCheckBoxSite()
        Try
            ' Each group is checked against every selected site to decide between checked,
            ' unchecked and mixed.
            For Each groupCheckBox As CheckBox In _checkBoxesSite

                Dim isAssigned As Boolean = False
                Dim isNotAssigned As Boolean = False

                Dim agent_group_id As String = groupCheckBox.Tag(0)("agent_group_id")

                Dim n As Int16
                For Each siteRow As DataRow In _dsSiteList.Tables("site").Rows
                    n += 1

                    Dim sqlClause As String
                    sqlClause = "site_code='" & siteRow("site_code") & "' AND agent_group_id='" & agent_group_id & "'"
                    Dim datarows() As DataRow
                    datarows = _dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select(sqlClause)

                    If datarows.Length > 0 Then
                        isAssigned = True
                    Else
                        isNotAssigned = True
                    End If

                Next

                ' Below two counted site rows, only assigned or unassigned is possible. With zero
                ' sites both flags stay False and the result is Unchecked with code 0.
                If n < 2 Then
                    If isAssigned = True Then
                        groupCheckBox.CheckState = Windows.Forms.CheckState.Checked
                        groupCheckBox.Tag(1) = 1
                    Else
                        groupCheckBox.CheckState = Windows.Forms.CheckState.Unchecked
                        groupCheckBox.Tag(1) = 0
                    End If
                Else
                    ' For example, sites A and B with the group only on A set both flags, which
                    ' gives Indeterminate with code 2.
                    If isAssigned And isNotAssigned Then
                        groupCheckBox.CheckState = Windows.Forms.CheckState.Indeterminate
                        groupCheckBox.Tag(1) = 2
                    ElseIf isAssigned And Not isNotAssigned Then
                        groupCheckBox.CheckState = Windows.Forms.CheckState.Checked
                        groupCheckBox.Tag(1) = 1
                    Else
                        groupCheckBox.CheckState = Windows.Forms.CheckState.Unchecked
                        groupCheckBox.Tag(1) = 0
                    End If
                End If


            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "ui event handlers"
    Private Sub buttonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        applychanges()
    End Sub

    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The form closes only when applychanges returns True. After an error it returns the
        ' default False, so the form stays open.
        If applychanges() = True Then Me.Close()
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
#End Region

#Region "apply changes"

    Private Function applychanges() As Boolean
        Try

            For Each groupCheckBox As Windows.Forms.CheckBox In _checkBoxesSite

                ' Only boxes whose state now differs from the loaded code are processed. An
                ' Indeterminate box, or one returned to its loaded state, triggers nothing. For
                ' example, code 2 changed to Checked inserts the group on every site that lacks
                ' it.
                If (groupCheckBox.CheckState = CheckState.Checked And groupCheckBox.Tag(1) <> 1) _
                        Or (groupCheckBox.CheckState = CheckState.Unchecked And groupCheckBox.Tag(1) <> 0) Then
                    Select Case groupCheckBox.CheckState

                        Case CheckState.Unchecked
                            datasetEditOrInsert(CType(groupCheckBox.Tag(0), DataRow), 0)

                        Case CheckState.Checked
                            datasetEditOrInsert(CType(groupCheckBox.Tag(0), DataRow), 1)

                    End Select
                End If

            Next

            ' Any queued insert rows are sent together with ui.activeSelection.site.site_code. A
            ' DialogResult of Yes tells the caller that something was saved.
            If _dsAgentGroupOnSiteTemplate.Tables("q_belmemex_agent_group_on_site").Rows.Count > 0 Then
                pdo.createAgentGroupOnSite(_dsAgentGroupOnSiteTemplate, ui.activeSelection.site.site_code)
                DialogResult = Windows.Forms.DialogResult.Yes

            End If

            If _dsRemoveAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Rows.Count > 0 Then
                pdo.removeAgentGroupOnSite(_dsRemoveAgentGroupOnSiteList)
                DialogResult = Windows.Forms.DialogResult.Yes

            End If

            ' Reloads everything so the saved rows are not resent on the next apply.
            ' UpdateCheckBoxSite then recomputes the loaded codes against the stored data.
            _dsAgentGroupOnSiteTemplate = pdo.getAgentGroupOnSiteTemplate()

            _dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList()
            ASI.dsAgentGroupOnSiteList = _dsAgentGroupOnSiteList
            _dsRemoveAgentGroupOnSiteList = _dsAgentGroupOnSiteList.Clone

            UpdateCheckBoxSite()

            Return True
        Catch ex As Exception
            ' After an error the same reload runs, so the boxes show the stored state. No Return
            ' is reached, so the function yields False.
            Windows.Forms.MessageBox.Show(ex.Message)
            Try
                _dsAgentGroupOnSiteTemplate = pdo.getAgentGroupOnSiteTemplate()
                _dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList()
                ASI.dsAgentGroupOnSiteList = _dsAgentGroupOnSiteList
                _dsRemoveAgentGroupOnSiteList = _dsAgentGroupOnSiteList.Clone
                UpdateCheckBoxSite()
            Catch
            End Try
        End Try
    End Function

    ''' <summary>
    ''' An is_insert of 1 adds missing assignments for every selected site, and 0 queues existing
    ''' ones for removal. Sites already in the requested state are skipped.
    ''' </summary>
    Private Sub datasetEditOrInsert(ByVal agent_group_datarow As DataRow, ByVal is_insert As Int16)
        Try
            For Each siteRow As DataRow In _dsSiteList.Tables("site").Rows

                Dim sqlClause As String
                sqlClause = "site_code='" & siteRow("Site_code") & "' AND agent_group_id='" & agent_group_datarow("agent_group_id") & "'"
                Dim datarows() As DataRow
                datarows = _dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select(sqlClause)

                'do the has on site check to prevent double entries when multiple sites are selected
                If datarows.Length > 0 Then

                    ' Only the first matching row is imported into the removal list.
                    If is_insert = 0 Then
                        _dsRemoveAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").ImportRow(datarows(0))
                    End If

                Else

                    If is_insert = 1 Then

                        Dim dtTemplateTable As DataTable
                        dtTemplateTable = _dsAgentGroupOnSiteTemplate.Tables("q_belmemex_agent_group_on_site")

                        Dim dtnewrow As DataRow
                        dtnewrow = dtTemplateTable.NewRow

                        dtnewrow("agent_group_id") = agent_group_datarow("agent_group_id")
                        dtnewrow("agent_group_name") = agent_group_datarow("name")
                        dtnewrow("group_description") = agent_group_datarow("description")
                        dtnewrow("site_code") = siteRow("site_code")
                        dtnewrow("company_name") = siteRow("company_name")
                        dtnewrow("site_name") = siteRow("site_name")

                        'agent_group_type_name
                        Dim dsAgentGroupTypeList As DataSet
                        ' The type list is fetched once for each inserted row. If no type row
                        ' matches, datarowsType(0) throws, the exception is swallowed, and the
                        ' remaining sites are skipped.
                        dsAgentGroupTypeList = pdo.getAgentGroupTypeList()
                        Dim datarowsType() As DataRow
                        datarowsType = dsAgentGroupTypeList.Tables("q_belmemex_agent_group_type_list").Select("belmemex_agent_group_type_id='" & agent_group_datarow("belmemex_agent_group_type_id") & "'")

                        dtnewrow("belmemex_agent_group_type_id") = agent_group_datarow("belmemex_agent_group_type_id")
                        dtnewrow("agent_group_type_name") = datarowsType(0)("agent_group_type_name")

                        ' Adding the row here makes the template count nonzero, which triggers the
                        ' insert in applychanges.
                        dtTemplateTable.Rows.Add(dtnewrow)

                    End If

                End If

            Next
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
End Namespace
