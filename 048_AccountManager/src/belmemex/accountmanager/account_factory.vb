' Opens the account manager's group, site and watch-list windows. Each public method creates a
' form, gives it a dataset or id taken from the caller, initialises it, centres it and shows it,
' either modeless or as a blocking dialog. The group and site editors share lists in clsFormRef: a
' request for a group or site that already has a live editor focuses that window, and a newly
' opened editor is added to the list. Before opening the site wizard, a licensed-site count read
' from XML stored in the database is checked, except when the UI is in new-enterprise mode.
' UserRoles only passes role names through the translator.
Namespace belmemex.accountmanager

    Public Class GroupInterface
        ''' <summary>
        ''' Reference set from the constructor; createSiteWizard reads the UI mode, the data
        ''' provider and the active agent from it.
        ''' </summary>
        Private _refs As ReferenceObjects
        Sub New(ByRef refs As ReferenceObjects)
            _refs = refs
        End Sub
        ''' <summary>
        ''' The argument is late-bound. The group id is read from row 0, column group_id of
        ''' q_belmemex_agent_group_list, and an open editor with that id is focused in place of a
        ''' new one.
        ''' </summary>
        Public Sub editGroup_details(agent_group_dataset)
            For Each existingForm As formEditAgentGroup In clsFormRef.frmEditGroup
                If (existingForm.formid.groupid = agent_group_dataset.tables("q_belmemex_agent_group_list").rows(0)("group_id")) Then
                    existingForm.Select()
                    Exit Sub
                End If
            Next
            Dim frmNewAgentGroup As New formEditAgentGroup
            frmNewAgentGroup.setdsAgentGroup = agent_group_dataset.interfaceDataSet
            frmNewAgentGroup.FormInitialize()
            frmNewAgentGroup.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            frmNewAgentGroup.Show()
            ' Adding the form after Show lets later calls for the same group find it instead of
            ' opening a duplicate.
            clsFormRef.frmEditGroup.Add(frmNewAgentGroup)
        End Sub

        ''' <summary>
        ''' Matches on agent_group_id, not group_id. A matching form that was already disposed is
        ''' dropped from the list and a fresh editor is opened for that group.
        ''' </summary>
        Public Sub editEnterpriseGroup_details(ByVal incoming_account_interface_object As accountInterfaceObject)

            For Each existingForm As formEditEnterpriseAgentGroup In clsFormRef.frmEditEnterpriseGroup
                If existingForm.formid.groupid = incoming_account_interface_object.interfaceDataSet.Tables("q_belmemex_agent_group_list").Rows(0).Item("agent_group_id") Then
                    If existingForm.IsDisposed = True Then
                        clsFormRef.frmEditEnterpriseGroup.Remove(existingForm)
                        ' Leaving the loop right after Remove stops the enumeration from
                        ' continuing over a list that has just changed.
                        Exit For
                    Else
                        existingForm.Select()
                        Exit Sub
                    End If
                End If
            Next
            Dim frmEditEnterpriseAgentGroup As New formEditEnterpriseAgentGroup
            frmEditEnterpriseAgentGroup.setAgentGroupDataset = incoming_account_interface_object.interfaceDataSet
            frmEditEnterpriseAgentGroup.FormInitialize()
            frmEditEnterpriseAgentGroup.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            frmEditEnterpriseAgentGroup.Show()
            clsFormRef.frmEditEnterpriseGroup.Add(frmEditEnterpriseAgentGroup)
        End Sub

        ''' <summary>
        ''' Modal: ShowDialog blocks until the wizard closes, so the form is not tracked in
        ''' clsFormRef.
        ''' </summary>
        Public Sub createGroupWizard(Optional ByVal disable_local_groups = Nothing)
            Dim frmCGWiz As New frmCreateGroupWizard
            frmCGWiz.FormInitialize(disable_local_groups)
            frmCGWiz.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            frmCGWiz.ShowDialog()
        End Sub
        ''' <summary>
        ''' Modal and untracked, like createGroupWizard.
        ''' </summary>
        Public Sub editGroup_sites(incoming_account_interface_object As accountInterfaceObject)
            Dim frmEditGroupSites As New FormSiteOnGroup
            frmEditGroupSites.setdsAgentGroupList = incoming_account_interface_object.interfaceDataSet
            frmEditGroupSites.FormInitialize()
            frmEditGroupSites.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            frmEditGroupSites.ShowDialog()
        End Sub

        ''' <summary>
        ''' Sends o to cloneGroup as its second argument when o is a DataSet and as its first
        ''' otherwise. The match is on the exact type name, so a DataSet subclass takes the
        ''' first-argument path. Unlike createGroupWizard, FormInitialize always gets False here.
        ''' </summary>
        Public Sub copyGroup_createnew(o)
            Dim frmCGWiz As New frmCreateGroupWizard
            frmCGWiz.FormInitialize(False)

            frmCGWiz.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            ' Created only to supply the DataSet type name for the comparison.
            Dim ds As New DataSet
            If o.GetType().ToString() = ds.GetType().ToString() Then
                frmCGWiz.cloneGroup(Nothing, o)
            Else
                frmCGWiz.cloneGroup(o, Nothing)
            End If
            frmCGWiz.ShowDialog()
        End Sub
        ''' <summary>
        ''' Shows a translated notice and returns without opening any form.
        ''' </summary>
        Public Sub editGroup_rights(incoming_account_interface_object As accountInterfaceObject)
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("This feature is not available at this time"), Global.belmemex.util.MultiLang.Translate("Feature"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Sub
        ''' <summary>
        ''' Modeless and not tracked, so each call opens another window; "group" selects the list
        ''' mode.
        ''' </summary>
        Public Sub editGroup_list(incoming_account_interface_object As accountInterfaceObject)
            Dim frmEditSelectFromList As New FormSelectFromList
            frmEditSelectFromList.setdsGroupList = incoming_account_interface_object.interfaceDataSet
            frmEditSelectFromList.FormInitialize("group")
            frmEditSelectFromList.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            frmEditSelectFromList.Show()
        End Sub

        ''' <summary>
        ''' Modeless and untracked; each call opens a new watch-list window.
        ''' </summary>
        Public Sub showwatchlistmanagment(Optional ByVal o = Nothing)
            Dim frmEditSelectFromList As New FormWatchListManagment
            frmEditSelectFromList.FormInitialize()
            frmEditSelectFromList.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            frmEditSelectFromList.Show()
        End Sub

        ''' <summary>
        ''' Outside new-enterprise mode, the wizard opens only if the active site count does not
        ''' exceed the licence; in new-enterprise mode no check is made and the caller's site id is
        ''' passed to the wizard.
        ''' </summary>
        Public Sub createSiteWizard(Optional ByVal incoming_account_interface_object As accountInterfaceObject = Nothing)
            If _refs.UI.isNewEnterprise = False Then
                Dim dsDbInfo As DataSet
                Dim infoBytes As Byte()
                Dim infoStream As New System.IO.MemoryStream
                Dim infoWriter As System.IO.BinaryWriter
                Dim dsLicense As New DataSet
                Dim licensedSites As Integer
                Dim dsSiteList As DataSet
                Dim activeSites As DataRow()
                ' Row 0, column data_value of the first table holds XML text, which is turned into
                ' ASCII bytes so it can be read as a DataSet.
                dsDbInfo = _refs.Pdo.getdbinfo
                infoBytes = System.Text.Encoding.ASCII.GetBytes(dsDbInfo.Tables(0).Rows(0)("data_value"))
                infoStream = New System.IO.MemoryStream
                infoWriter = New System.IO.BinaryWriter(infoStream)
                infoStream.Write(infoBytes, 0, infoBytes.Length)
                ' Write leaves the stream positioned at its end; without the rewind ReadXml would
                ' find no content.
                infoStream.Position = 0
                dsLicense.ReadXml(infoStream)
                licensedSites = CInt(dsLicense.Tables("sites").Rows(0)("licensed"))
                dsSiteList = _refs.Pdo.getsiteslist
                ' A site counts as active when rstat_type_code is 1 and lc_virtual_sg is set. With
                ' 5 licensed: 6 active rows gives the error, while 5 rows still opens the wizard
                ' because the test is strictly greater.
                activeSites = dsSiteList.Tables("site").Select("rstat_type_code=1 and not (lc_virtual_sg is null)")
                If activeSites.Length > licensedSites Then
                    MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Site license limit has been reached."), Global.belmemex.util.MultiLang.Translate("Site Creation Error"), MessageBoxButtons.OK)
                Else
                    Dim frmCSWiz As New frmCreateSiteWizard
                    ' The wizard starts from the currently selected agent's org site and uuid.
                    frmCSWiz.FormInitialize(_refs.ActiveSelection.agent.agent_org_site, _refs.ActiveSelection.agent.agent_uuid)
                    frmCSWiz.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
                    frmCSWiz.Show()
                End If
            Else
                Dim frmNewSiteWiz As New frmCreateSiteWizard
                frmNewSiteWiz.FormInitialize(_refs.ActiveSelection.agent.agent_org_site, _refs.ActiveSelection.agent.agent_uuid)
                If incoming_account_interface_object IsNot Nothing Then
                    ' CInt throws if siteID is not numeric; siteCode receives the same value
                    ' unconverted.
                    frmNewSiteWiz.siteID = CInt(incoming_account_interface_object.siteID)
                    frmNewSiteWiz.siteCode = incoming_account_interface_object.siteID
                End If
                frmNewSiteWiz.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
                frmNewSiteWiz.Show()
            End If
        End Sub

    End Class

    Public Class SiteInterface
        Private _refs As ReferenceObjects
        ''' <summary>
        ''' Selection whose sSiteCode is used when the caller gives no site code.
        ''' </summary>
        Private ASI As ActiveSelection
        Sub New(ByRef refs As ReferenceObjects, ByRef asiRef As ActiveSelection)
            _refs = refs
            ASI = asiRef
        End Sub

        ''' <summary>
        ''' If the argument is Nothing, the duplicate check is skipped and a new editor always
        ''' opens.
        ''' </summary>
        Public Sub editsite(ByVal incoming_account_interface_object As accountInterfaceObject)
            Dim frmNewsite As New formEditSite
            If Not IsNothing(incoming_account_interface_object) Then
                ' In VB, = treats a Nothing string as "", so a missing siteCode also falls through
                ' to ASI.sSiteCode.
                If (Not incoming_account_interface_object.siteCode = "") Then
                    frmNewsite.siteCode = incoming_account_interface_object.siteCode
                ElseIf incoming_account_interface_object.siteCode = "" Then
                    frmNewsite.siteCode = ASI.sSiteCode
                End If
                ' Pruning first means the search below mostly sees live forms; IsDisposed is still
                ' checked for each match.
                clearDisposedEntryFromEditSiteList()
                For Each existingForm As formEditSite In clsFormRef.frmEditSite
                    If Not IsNothing(existingForm.siteCode) Then
                        If (existingForm.siteCode = frmNewsite.siteCode) Then
                            If Not existingForm.IsDisposed Then
                                existingForm.Select()
                                Exit Sub
                            End If
                        End If
                    End If
                Next
            End If
            ' Reached when no argument was given or no live editor has this site code; the new
            ' form is then registered for later lookups.
            frmNewsite.FormInitialize()
            frmNewsite.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            frmNewsite.Show()
            clsFormRef.frmEditSite.Add(frmNewsite)
        End Sub

        Private Sub clearDisposedEntryFromEditSiteList()
            Try
                ' Walking backwards keeps RemoveAt from shifting indices not yet visited: with 3
                ' entries, removing index 2 leaves 0 and 1 in place. Errors are swallowed, and
                ' DoEvents handles pending window messages on each pass.
                For i = clsFormRef.frmEditSite.Count - 1 To 0 Step -1
                    If clsFormRef.frmEditSite(i).IsDisposed Then
                        clsFormRef.frmEditSite.RemoveAt(i)
                    End If
                    Application.DoEvents()
                Next
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Public Class UserRoles
        ''' <summary>
        ''' No value is assigned, so it returns False; it only routes the four role names through
        ''' Translate.
        ''' </summary>
        Public Function ForTranslationPurposesOnlyAndNothingElse() As Boolean
            Dim user As String = Global.belmemex.util.MultiLang.Translate("User")
            Dim admin As String = Global.belmemex.util.MultiLang.Translate("Administrator")
            Dim guest As String = Global.belmemex.util.MultiLang.Translate("Guest")
            Dim ga As String = Global.belmemex.util.MultiLang.Translate("Global Administrator")
        End Function
    End Class
End Namespace
