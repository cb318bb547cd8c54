' Lets the user filter watch lists by agent and site, switch each list on or off with a check box,
' and save the changes. FormInitialize loads the site, watch-list and agent data sets and fills
' the two filter combo boxes. Only then does it clear _initializing, so that loadWLList can build
' the check boxes. Each check box carries its DataRow in Tag, so toggling it writes
' rstat_type_code straight into _dsWLList and sets _isModifed, and hovering shows a summary built
' by getWLDescription. applychanges posts the whole watch-list data set, and the Apply, OK and
' Cancel buttons decide around it whether the form closes.
Namespace belmemex.accountmanager
Public Class FormWatchListManagment
    Inherits clsAccountManagerUtil

#Region "Private class member variables"

    ''' <summary>
    ''' Check boxes now shown in PanelWLList, one per filtered watch-list row and in the same order;
    ''' loadWLList disposes and rebuilds them on every call.
    ''' </summary>
    Private _CheckBoxesWL() As CheckBox
    Private _dsSitesList As DataSet
    Private _dsWLList As DataSet
    Private _dsBelmeMexAgentList As DataSet
    ''' <summary>
    ''' Set by any check-box toggle and cleared only after a successful post; it drives the asterisk
    ''' in the title and the save prompt on Cancel.
    ''' </summary>
    Private _isModifed As Boolean = False
    ''' <summary>
    ''' Stays True while the combo boxes are filled, because setting their SelectedIndex raises
    ''' SelectedIndexChanged, which would otherwise build the list before both filters exist.
    ''' </summary>
    Private _initializing As Boolean = True

    Public formid As New clsFormId

#End Region
    Public WriteOnly Property setdsSiteList As DataSet
        Set(value As DataSet)
            _dsSitesList = value
        End Set
    End Property


    Public Sub FormInitialize()
        Try
            DialogResult = System.Windows.Forms.DialogResult.None

            ' Reuses the shared site list when one is already loaded and queries for it only
            ' otherwise.
            If belmemex.accountmanager.clsAccountManagerUtil.ASI.dsSiteList Is Nothing Then
                _dsSitesList = pdo.getSitesList()
            Else
                _dsSitesList = belmemex.accountmanager.clsAccountManagerUtil.ASI.dsSiteList
            End If
            _dsWLList = pdo.getWatchList
            _dsBelmeMexAgentList = pdo.getBelmeMexAgentList(, False)

            loadAgentCB()
            loadSiteCB()
            _initializing = False

            ' Called explicitly because the guard in loadWLList swallowed the selection events
            ' raised while the combos were filled.
            loadWLList()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub loadAgentCB()

        Dim agentsDRs() As DataRow
        Dim wateAgentCB As New ComboBox
        Try
            cbAgent.Items.Clear()

            ' Every agent except the one whose uuid is the empty Guid, sorted by first name.
            agentsDRs = _dsBelmeMexAgentList.Tables("q_belmemex_belmemex_agent").Select("agent_uuid <>'" & System.Guid.Empty.ToString & "'", "first_name ASC")

            ' The items are ComboBox objects used only as carriers: DisplayMember shows their
            ' Text, and Tag holds the filter key, with "0" for the leading All entry.
            wateAgentCB.Visible = True
            wateAgentCB.Text = Global.belmemex.util.MultiLang.Translate("All")
            wateAgentCB.Tag = "0"
            wateAgentCB.DisplayMember = "Text"
            cbAgent.Items.Add(wateAgentCB)
            For Each DR As DataRow In agentsDRs
                wateAgentCB = New ComboBox
                wateAgentCB.Visible = True

                wateAgentCB.Text = DR("first_name")
                ' Administrator rows show the first name alone; every other agent shows first and
                ' last name joined by a space.
                If DR("first_name").tolower <> "administrator" Then
                    wateAgentCB.Text = wateAgentCB.Text + " " + DR("last_name")
                End If
                wateAgentCB.Tag = DR("agent_uuid").ToString
                wateAgentCB.DisplayMember = "Text"
                ' Agents whose rstat_type_code is not 1 are still listed but get a grey
                ' background.
                If DR("rstat_type_code") <> 1 Then
                    wateAgentCB.BackColor = Color.LightGray
                End If
                cbAgent.Items.Add(wateAgentCB)
                wateAgentCB.Width = 100
            Next

            ' Selecting All raises SelectedIndexChanged, which loadWLList ignores while
            ' _initializing is True.
            cbAgent.SelectedIndex = 0
            cbAgent.DisplayMember = "Text"
        Catch ex As Exception

        End Try

    End Sub

    Private Sub loadSiteCB()

        Dim siteDRs() As DataRow
        Dim wateSiteCB As New ComboBox
        Try
            cbSite.Items.Clear()

            siteDRs = _dsSitesList.Tables("site").Select("", "user_tag_ident ASC")

            wateSiteCB.Visible = True
            wateSiteCB.Text = Global.belmemex.util.MultiLang.Translate("All")
            wateSiteCB.Tag = "0"
            wateSiteCB.DisplayMember = "Text"
            cbSite.Items.Add(wateSiteCB)
            For Each DR As DataRow In siteDRs
                ' Only sites with a non-null lc_virtual_sg and rstat_type_code 1 are offered as
                ' filters.
                If DR("lc_virtual_sg") IsNot DBNull.Value And DR("rstat_type_code") = 1 Then
                    wateSiteCB = New ComboBox
                    wateSiteCB.Visible = True

                    wateSiteCB.Text = DR("user_tag_ident")
                    wateSiteCB.Tag = DR("site_code")
                    wateSiteCB.DisplayMember = "Text"
                    cbSite.Items.Add(wateSiteCB)
                End If
            Next

            cbSite.SelectedIndex = 0
            cbSite.DisplayMember = "Text"
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the check-box list from _dsWLList using the current filters; an empty qualifier
    ''' selects every row.
    ''' </summary>
    Private Sub loadWLList()
        Try
            If _initializing = True Then
                Return
            End If
            Dim qualifier As String = ""
            If _CheckBoxesWL IsNot Nothing Then
                ' The previous boxes are disposed before the panel is cleared, so the old set
                ' releases its window handles.
                For Each old_cb As CheckBox In _CheckBoxesWL
                    If old_cb IsNot Nothing Then
                        old_cb.Dispose()
                    End If
                Next
            End If
            Me.PanelWLList.Controls.Clear()
            PanelWLList.Tag = Nothing

            ' Index 0 is All and adds no condition. With both filters set, the expression becomes
            ' belmemex_agent_uuid='<agent tag>' and site_code='<site tag>'.
            If cbAgent.SelectedIndex <> 0 Then
                qualifier = "belmemex_agent_uuid='" + cbAgent.SelectedItem.Tag.ToString + "'"
            End If
            If cbSite.SelectedIndex <> 0 Then
                If qualifier.Length <> 0 Then
                    qualifier += " and "
                End If
                qualifier += "site_code='" + cbSite.SelectedItem.Tag + "'"
            End If
            Dim WLDRs() As DataRow = _dsWLList.Tables("q_belmemex_watch_list").Select(qualifier, "watch_list_name ASC")

            ' With no matching rows the upper bound is -1, which gives an empty array and skips
            ' the loop.
            ReDim _CheckBoxesWL(WLDRs.GetUpperBound(0))

            For i As Integer = 0 To WLDRs.GetUpperBound(0)
                Dim wl_cb As New CheckBox
                wl_cb.CheckState = CheckState.Unchecked
                ' The checked state mirrors rstat_type_code = 1. It is set before the handlers are
                ' attached, so building the list does not mark the form modified.
                If WLDRs(i)("rstat_type_code") = 1 Then
                    wl_cb.Checked = True
                End If
                wl_cb.Text = WLDRs(i)("watch_list_name")
                ' The DataRow itself is the Tag, which is how the event handlers reach the row to
                ' edit or describe.
                wl_cb.Tag = WLDRs(i)
                Me.PanelWLList.Controls.Add(wl_cb)
                wl_cb.Left = 10
                ' Stacks the boxes one height apart: if Height is 24, the third box (i = 2) sits
                ' at Top 48.
                wl_cb.Top = i * wl_cb.Height
                Using g As Graphics = wl_cb.CreateGraphics()
                    ' Widens the box to the measured text width plus 25 pixels.
                    wl_cb.Width = (g.MeasureString(wl_cb.Text, wl_cb.Font).Width + 25)
                End Using
                _CheckBoxesWL(i) = wl_cb
                AddHandler wl_cb.CheckedChanged, AddressOf CheckBoxesSite_CheckedChanged
                AddHandler wl_cb.MouseLeave, AddressOf CheckBoxesSite_MouseLeave
                AddHandler wl_cb.MouseEnter, AddressOf CheckBoxesSite_MouseEnter
            Next
            PanelWLList.Tag = _dsWLList

        Catch ex As Exception

        End Try
    End Sub
    Private Sub CheckBoxesSite_CheckedChanged(sender As Object, e As EventArgs)

        Try
            ' Writes 1 when checked and 3 when unchecked into the bound row of _dsWLList; nothing
            ' is sent until applychanges runs.
            If sender.checked = True Then
                sender.tag.item("rstat_type_code") = 1
            Else
                sender.tag.item("rstat_type_code") = 3
            End If
            _isModifed = True
            Me.Text = Global.belmemex.util.MultiLang.Translate("Watch List Manager *")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub CheckBoxesSite_MouseLeave(sender As Object, e As EventArgs)
        Try
            rtf.Text = ""
        Catch ex As Exception
        End Try

    End Sub
    Private Sub CheckBoxesSite_MouseEnter(sender As Object, e As EventArgs)
        Try
            ' Tag holds the watch-list DataRow set in loadWLList.
            getWLDescription(sender.tag)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub buttonApply_Click(sender As Object, e As EventArgs) Handles ButtonApply.Click

        applychanges()

    End Sub
    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click

        If applychanges() Then
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Posts the full _dsWLList with the site code of the active selection, but only when something
    ''' changed. Returns True on success or when nothing changed. On an exception it shows the
    ''' message and falls through to the default False, so OK and Cancel-Yes keep the form open.
    ''' </summary>
    Private Function applychanges() As Boolean

        Try
            If _isModifed Then
                belmemex.accountmanager.clsAccountManagerUtil.pdo.PostWatchListChanges(_dsWLList, belmemex.accountmanager.clsAccountManagerUtil.ui.activeSelection.site.site_code)

                _isModifed = False
                Me.Text = Global.belmemex.util.MultiLang.Translate("Watch List Manager")
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Function
    Private Sub ButtonCancel_Click_1(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        If _isModifed = True Then
            Dim result As DialogResult
            ' Yes saves and closes only if the save succeeds, No closes without posting, and
            ' Cancel leaves the form open.
            result = MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Save changes to watchlists?"), Global.belmemex.util.MultiLang.Translate("Watchlists Modified"), MessageBoxButtons.YesNoCancel)
            If result = Windows.Forms.DialogResult.Yes Then
                If applychanges() Then
                    Me.Close()
                End If
            ElseIf result = Windows.Forms.DialogResult.No Then
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub cbAgent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbAgent.SelectedIndexChanged
        loadWLList()
    End Sub

    Private Sub cbSite_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSite.SelectedIndexChanged
        loadWLList()
    End Sub

    ''' <summary>
    ''' Fills rtf with a summary of the hovered watch list; any exception stops the summary at the
    ''' point reached.
    ''' </summary>
    Private Sub getWLDescription(watchlist_row As DataRow)

        Dim items_count As String = "0"

        Try
            rtf.Text = ""

            ' Fetches the list again by id because the item count comes from its data_value XML.
            Dim dsWL As DataSet = belmemex.accountmanager.clsAccountManagerUtil.pdo.getWatchList(watchlist_row.Item("watch_list_id"))
            Dim query_item As DataRow()
            Dim ds As DataSet
            Dim doc As System.Xml.XmlDocument
            query_item = dsWL.Tables("q_belmemex_watch_list").Select("watch_list_id = " & watchlist_row.Item("watch_list_id"))
            If query_item.Length > 0 Then
                ds = New DataSet
                doc = New System.Xml.XmlDocument
                doc.LoadXml(query_item(0).Item("data_value"))
                ' The XML is read through a reader with no resolver, so external resources it
                ' refers to are not loaded.
                Dim xmlReader As New System.Xml.XmlTextReader(doc.InnerXml, System.Xml.XmlNodeType.Document, Nothing)
                xmlReader.XmlResolver = Nothing
                ds.ReadXml(xmlReader)
                ' Each row of the item table counts as one item; without that table the count
                ' stays "0".
                If ds.Tables.Contains("item") Then
                    items_count = ds.Tables("item").Rows.Count.ToString
                End If
            End If

            formattingRTFString(rtf, Global.belmemex.util.MultiLang.Translate("Name : "), rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Bold)
            formattingRTFString(rtf, watchlist_row.Item("watch_list_name").ToString.Trim, rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Regular)
            rtf.SelectedText &= vbCr
            formattingRTFString(rtf, Global.belmemex.util.MultiLang.Translate("Date Created : "), rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Bold)
            ' Has its own Try so a failing gmt_created value skips only the date and the summary
            ' continues.
            Try
                Dim afoDateTime As String
                afoDateTime = watchlist_row.Item("gmt_created").ToString.Trim
                formattingRTFString(rtf, afoDateTime, rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Regular)
            Catch ex As Exception

            End Try
            rtf.SelectedText &= vbCr
            Dim DRsBelmeMexAgents() As DataRow = _dsBelmeMexAgentList.Tables("q_belmemex_belmemex_agent").Select("agent_uuid='" & watchlist_row.Item("belmemex_agent_uuid").ToString & "'")
            Dim belmeMex_Agent_Name As String
            ' The creator name is used only when exactly one agent row matches; none or several
            ' give the translated Unknown.
            If DRsBelmeMexAgents.Length = 1 Then
                belmeMex_Agent_Name = DRsBelmeMexAgents(0)("first_name")
                If DRsBelmeMexAgents(0)("first_name").tolower <> "administrator" Then
                    belmeMex_Agent_Name = belmeMex_Agent_Name + " " + DRsBelmeMexAgents(0)("last_name")
                End If
            Else
                belmeMex_Agent_Name = Global.belmemex.util.MultiLang.Translate("Unknown")
            End If
            formattingRTFString(rtf, Global.belmemex.util.MultiLang.Translate("Created By : "), rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Bold)
            formattingRTFString(rtf, belmeMex_Agent_Name.Trim, rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Regular)
            rtf.SelectedText &= vbCr

            ' Likewise the site name is taken only from a single matching site row, otherwise
            ' Unknown is shown.
            Dim DRsSite() As DataRow = _dsSitesList.Tables("site").Select("site_code='" + watchlist_row.Item("site_code") + "'")
            Dim siteName As String
            If DRsSite.Length = 1 Then
                siteName = DRsSite(0)("user_tag_ident").ToString
            Else
                siteName = "Unknown"
            End If
            formattingRTFString(rtf, Global.belmemex.util.MultiLang.Translate("Site Name : "), rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Bold)
            formattingRTFString(rtf, siteName.Trim, rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Regular)
            rtf.SelectedText &= vbCr

            formattingRTFString(rtf, Global.belmemex.util.MultiLang.Translate("Is shared? : "), rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Bold)
            formattingRTFString(rtf, watchlist_row.Item("Is_Shared").ToString.Trim, rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Regular)
            rtf.SelectedText &= vbCr

            formattingRTFString(rtf, Global.belmemex.util.MultiLang.Translate("Items Count : "), rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Bold)
            formattingRTFString(rtf, items_count.Trim, rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Regular)
            rtf.SelectedText &= vbCr

            formattingRTFString(rtf, Global.belmemex.util.MultiLang.Translate("Description : "), rtf.Font.FontFamily, rtf.Font.Size, FontStyle.Bold)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Appends at the caret: the selection font is set first, so the following SelectedText
    ''' assignment takes that family, size and style. Every value, including names and dates, passes
    ''' through Translate, and an empty string becomes a single space before that.
    ''' </summary>
    Private Sub formattingRTFString(rich_text_box As RichTextBox, ByVal str_value As String, font_family As FontFamily, em_size As Single, font_style As FontStyle)
        Try

            rich_text_box.SelectionFont = New Drawing.Font(font_family, em_size, font_style)
            If str_value = "" Then
                str_value = " "
            End If
            rich_text_box.SelectedText = Global.belmemex.util.MultiLang.Translate(str_value)
        Catch ex As Exception

        End Try
    End Sub

    Public Class clsFormId
        Public NoIdentification As Byte
    End Class

End Class
End Namespace
