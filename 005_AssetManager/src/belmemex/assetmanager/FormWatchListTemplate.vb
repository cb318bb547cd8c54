' Dialog for creating, copying or editing a watch list template, driven by the caller. The caller
' fills the write-only properties and calls setUiRef, then calls formInitialize with the parent
' FormWatchList. The selected form type decides which setup routine fills the controls. Apply
' copies the control values back to the parent through its setters and closes with OK. Cancel
' closes with Cancel and leaves the parent untouched.
Namespace belmemex.assetmanager
Public Class FormWatchListTemplate
    Private pForm As FormWatchList
    Private ui As Object

    Private m_tmpName As String
    Private m_tmpIsShared As Boolean
    Private m_tmpDescription As String

    Private m_DateCreated As String
    Private m_Creator As String
    Private m_SiteName As String
    Private m_SiteCode As String
    ''' <summary>
    ''' Nothing means not yet set, because Date defaults to its minimum value. GetDateCreated fills
    ''' it on first use.
    ''' </summary>
    Dim _dateCreated As Date
    ''' <summary>
    ''' Add is the mode used when setFormType is never called.
    ''' </summary>
    Private m_FormType As selectedFormTypes = selectedFormTypes.Add
    Public Enum selectedFormTypes
        Edit
        Add
        Copy
    End Enum

    Public WriteOnly Property setName As String
        Set(value As String)
            m_tmpName = value
        End Set
    End Property
    Public WriteOnly Property setIsShared As Boolean
        Set(value As Boolean)
            m_tmpIsShared = value
        End Set
    End Property
    Public WriteOnly Property setDescription As String
        Set(value As String)
            m_tmpDescription = value
        End Set
    End Property

    Public WriteOnly Property setDateCreated As String
        Set(value As String)
            m_DateCreated = value
        End Set
    End Property

    Public WriteOnly Property setCreator As String
        Set(value As String)
            m_Creator = value
        End Set
    End Property
    Public WriteOnly Property setSiteName As String
        Set(value As String)
            m_SiteName = value
        End Set
    End Property

    Public WriteOnly Property setsitecode As String
        Set(value As String)
            m_SiteCode = value
        End Set
    End Property

    Public WriteOnly Property setFormType As selectedFormTypes
        Set(value As selectedFormTypes)
            m_FormType = value
        End Set
    End Property
    ''' <summary>
    ''' The object is late bound. Add and Copy read ui.activeSelection.agent.agent_name from it, so
    ''' it must be set before formInitialize in those modes.
    ''' </summary>
    Public Sub setUiRef(ByRef ui As Object)
        Me.ui = ui
    End Sub

    ''' <summary>
    ''' Call the setters and setUiRef first: the setup methods read them. An exception goes on to
    ''' the caller, so a failed setup opens no partly filled dialog.
    ''' </summary>
    Public Sub formInitialize(obj As Object)
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Kept for UpdateParentForm, which writes the result back when Apply is clicked.
            pForm = obj

            Select Case m_FormType
                Case selectedFormTypes.Add
                    SetUpForAdd()

                Case selectedFormTypes.Copy
                    SetUpForCopy()

                Case selectedFormTypes.Edit
                    SetUpForEdit()
            End Select

        Catch ex As Exception
            Throw
        Finally
            ' Runs on success and on a rethrown exception, so the wait cursor never stays on.
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Private Sub SetUpForAdd()
        Me.Text = Global.belmemex.util.MultiLang.Translate("Watch List Create")
        ButtonApply.Text = Global.belmemex.util.MultiLang.Translate("Create")
        PanelCopy.Visible = False

        Dim strDate As String
        ' Only the local copy is converted to UTC. The cached _dateCreated stays in local time,
        ' and that local value is what UpdateParentForm later sends to the parent.
        Dim tmpDate = GetDateCreated()
        tmpDate = tmpDate.ToUniversalTime
        strDate = tmpDate.ToString("yyyy-MM-dd HH:mm:ss")

        strDate = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(strDate)

        ' The default name embeds the same display string that the date label shows.
        textName.Text = Global.belmemex.util.MultiLang.TranslateFormat("List - {0}", strDate).Trim
        LabelDateCreatedVal.Text = strDate
        LabelCreatedByVal.Text = ui.activeSelection.agent.agent_name
        LabelSiteVal.Text = ui.activeSelection.site.site_name
        ' The Tag carries the site code beside the visible site name, and UpdateParentForm reads
        ' it back from here.
        LabelSiteVal.Tag = ui.activeSelection.site.site_code

    End Sub

    Private Sub SetUpForCopy()
        Me.Text = Global.belmemex.util.MultiLang.Translate("Watch List Copy")
        ButtonApply.Text = Global.belmemex.util.MultiLang.Translate("Create")

        Dim strDate As String
        Dim tmpDate = GetDateCreated()
        tmpDate = tmpDate.ToUniversalTime
        strDate = tmpDate.ToString("yyyy-MM-dd HH:mm:ss")

        strDate = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(strDate)

        ' Site, sharing and description come from the source list's setters, while the creator is
        ' the current agent from ui.
        LabelCopyOfVal.Text = m_tmpName
        textName.Text = Global.belmemex.util.MultiLang.TranslateFormat("Copy of {0}", m_tmpName).Trim
        LabelDateCreatedVal.Text = strDate
        LabelCreatedByVal.Text = ui.activeSelection.agent.agent_name
        LabelSiteVal.Text = m_SiteName
        LabelSiteVal.Tag = m_SiteCode
        chkIsShared.Checked = m_tmpIsShared
        rtfDescription.Text = m_tmpDescription

    End Sub
    Private Function GetDateCreated() As Date
        ' The time is fixed once, so the displayed date and the one sent on Apply match. For
        ' example, a dialog opened at 10:00:00 and applied at 10:05 still reports 10:00:00.
        If _dateCreated = Nothing Then _dateCreated = Date.Now
        Return _dateCreated
    End Function
    Private Sub SetUpForEdit()
        Me.Text = Global.belmemex.util.MultiLang.Translate("Watch List Edit")
        ButtonApply.Text = Global.belmemex.util.MultiLang.Translate("OK")
        PanelCopy.Visible = False

        ' setName must be called before Edit, because Trim on a Nothing name throws.
        textName.Text = m_tmpName.Trim
        ' The stored string is shown as given, without the UTC and display conversion used by Add
        ' and Copy.
        LabelDateCreatedVal.Text = m_DateCreated
        LabelCreatedByVal.Text = m_Creator
        LabelSiteVal.Text = m_SiteName
        LabelSiteVal.Tag = m_SiteCode
        chkIsShared.Checked = m_tmpIsShared
        rtfDescription.Text = m_tmpDescription
    End Sub

    Private Sub UpdateParentForm()
        pForm.setTemplateName = textName.Text
        pForm.setTemplateIsShared = chkIsShared.Checked
        ' Edit keeps the parent's existing creation date. Add and Copy send the cached one.
        If m_FormType <> selectedFormTypes.Edit Then pForm.setTemplateDateCreated = GetDateCreated()
        pForm.setTemplateCreatorName = LabelCreatedByVal.Text
        pForm.setTemplateDescription = rtfDescription.Text
        pForm.setTemplateSiteName = LabelSiteVal.Text
        pForm.setTemplateSiteCode = LabelSiteVal.Tag
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonApply_Click(sender As Object, e As EventArgs) Handles ButtonApply.Click
        ' The parent is updated before DialogResult is set, so a caller reading it after
        ' ShowDialog returns OK sees the new values.
        UpdateParentForm()
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
