' Acts as a single shared entry point through which the host application drives the messaging
' module: it opens the notes form, forwards selection changes to it, writes automatic asset
' messages and user template rows, and opens the compose and audit dialogs. The caller hands it a
' location and two late-bound objects. The data object does the reads and writes, and the UI
' object supplies the active selection (agent, site, asset, app mode) that stamps every record.
' These must be set through setLocation, setpdoRef and setUiRef before any other member is used.
' Selection notifications pass through a guard flag and a last-site cache before they reach the
' open notes form held in clsFormRef.MessageForm.
Imports System.Windows.Forms
Imports belmemex.util

Public Class MessagingInterface
    ''' <summary>
    ''' The three references are typed Object, so every member call on them is late-bound and
    ''' resolved at run time; a misspelled or absent member only fails when that line runs, and most
    ''' methods here catch that and report it.
    ''' </summary>
    Private pdo As Object
    Private ui As Object
    Private child As Object

    ''' <summary>
    ''' Lazily filled by GetInstance, so all callers share one instance and therefore one ui, pdo,
    ''' location and notification state.
    ''' </summary>
    Private Shared myInstance As MessagingInterface

    ''' <summary>
    ''' Root folder under which the Temp working directory and the Req schema file are looked up; it
    ''' stays Nothing until setLocation is called.
    ''' </summary>
    Friend assemblyLocation As String

    ''' <summary>
    ''' Site code of the most recent segment or site selection; SiteSelectionNotification compares
    ''' against it to drop repeated notifications for the same site.
    ''' </summary>
    Dim lastSelectedSite As String = ""
    ''' <summary>
    ''' True only while AssetUpdateOthers is calling back into the UI, so that selection
    ''' notifications raised during that call are ignored instead of being forwarded again.
    ''' </summary>
    Dim InAssetNotification As Boolean = False

    ''' <summary>
    ''' Creates the instance on the first call and returns that same object on every later call.
    ''' </summary>
    Friend Shared Function GetInstance() As MessagingInterface

        If myInstance Is Nothing Then
            myInstance = New MessagingInterface
        End If

        Return myInstance

    End Function

    ''' <summary>
    ''' Write-only; the value is only read back through assemblyLocation by the compose, audit and
    ''' temp-file helpers.
    ''' </summary>
    WriteOnly Property setLocation() As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property


    ''' <summary>
    ''' ByRef here only lets the caller pass its variable; the method keeps the reference and never
    ''' reassigns the caller's variable.
    ''' </summary>
    Sub setpdoRef(ByRef pdo As Object)
        Me.pdo = pdo
    End Sub

    Sub setUiRef(ByRef UI As Object)
        Me.ui = UI
    End Sub

    ''' <summary>
    ''' Opens the notes form only when FormNotes reports that none is open; otherwise it tells the
    ''' user it is already open, so at most one such form is created through this path.
    ''' </summary>
    Friend Sub initFormNotes(Optional ByVal IsInitialStart As Boolean = False)
        Try

            If Not FormNotes.FormOpen Then
                ' The form gets its own reference object built from ui rather than ui itself.
                child = New FormNotes(ReferenceObjects.CreateReferenceObject(ui))
                child.forminitialize()
                ' Registering the form before showing it lets the selection notifications below
                ' reach it from the moment it is visible.
                clsFormRef.MessageForm = child
                child.show()
            Else

                System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Message Center is already open"), MultiLang.Translate("Messages"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
            System.Windows.Forms.MessageBox.Show(ex.Message, MultiLang.Translate("Error loading Notes"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Forwards an asset selection to the notes form when one is registered; when no form is open
    ''' this does nothing.
    ''' </summary>
    Friend Sub AssetSelectionNotification()
        Try
            ' Suppressed while AssetUpdateOthers is running so the form does not react to the echo
            ' of its own change.
            If InAssetNotification Then Exit Sub
            If clsFormRef.MessageForm IsNot Nothing Then
                clsFormRef.MessageForm.AssetSelectionNotification()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub

    Friend Sub SegmentSelectionNotification()
        Try
            If InAssetNotification Then Exit Sub
            ' Recording the segment's site before forwarding means a following site notification
            ' for the same site is skipped: selecting a segment in site A sets the cache to A, and
            ' a site notification whose site_code is A then exits at the next method's first
            ' check.
            lastSelectedSite = ui.activeselection.segment.segment_site
            If clsFormRef.MessageForm IsNot Nothing Then
                clsFormRef.MessageForm.SegmentSelectionNotification()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub

    Friend Sub SiteSelectionNotification()
        Try
            ' Or evaluates both operands, so ui.activeselection.site is read even while the guard
            ' flag is set; if that read throws, the catch only logs it.
            If InAssetNotification Or lastSelectedSite = ui.activeselection.site.site_code Then Exit Sub
            ' The cache is updated before forwarding, so a second notification for the same site
            ' returns early even if the form was not open the first time.
            lastSelectedSite = ui.activeselection.site.site_code
            If clsFormRef.MessageForm IsNot Nothing Then
                clsFormRef.MessageForm.SiteSelectionNotification()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the guard around the call back into the UI so that any asset, segment or site
    ''' notification arriving during that call returns immediately.
    ''' </summary>
    Friend Sub AssetUpdateOthers()
        Try
            InAssetNotification = True
            ' In simplified mode the UI is not notified at all, and the flag is simply set and
            ' cleared.
            If ui.runninginsimplified = False Then
                ui.AssetSelectionNotification()
            End If
            InAssetNotification = False
        Catch ex As Exception
            Debug.DisplayError(ex)
            ' Cleared again on failure so that a thrown exception cannot leave every later
            ' notification suppressed.
            InAssetNotification = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns whatever the data object reports for deleting the asset's messages; on an exception
    ''' the user sees the error text and the result is False.
    ''' </summary>
    Friend Function removeAssetMsgs(ByVal asset_org_site As String, ByVal asset_UUID As String) As Boolean
        Dim oReturn As Boolean = False
        Try
            oReturn = pdo.removeMsgByAsset(asset_org_site, asset_UUID)
            Return oReturn
        Catch ex As Exception
            Debug.DisplayError(ex)
            System.Windows.Forms.MessageBox.Show(ex.Message, MultiLang.Translate("Error deleting asset messages."), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates one pretest message for each distinct test type enabled for the asset type, copying
    ''' its text from the pretest message list and linking it to the given asset; returns True when
    ''' the loop completes, False if any step throws.
    ''' </summary>
    Friend Function insertNewAssetMsgs(ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal asset_org_site As String, ByVal asset_UUID As String) As Boolean

        Dim temp_msg_chr_data_ds As System.Data.DataSet
        Dim msg As DataSet = New DataSet
        Dim enabled_tests_list_data_ds, msg_data As DataSet
        Dim new_row As DataRow
        Dim pretest_msg_row(), pretest_msg_row_to_copy() As DataRow
        Dim org_agent_site As String
        Dim agent_uuid As String

        Try
            ' The current agent from the UI selection is recorded as the author of every message
            ' created here.
            org_agent_site = ui.ActiveSelection.agent.agent_org_site
            agent_uuid = ui.ActiveSelection.agent.agent_uuid
            Dim DateNow As String
            Dim MessageTime As Date = Date.Now
            MessageTime = MessageTime.ToUniversalTime
            ' The "s" format gives the sortable pattern yyyy-MM-ddTHH:mm:ss, in UTC because of the
            ' conversion above, and nine zero fractional digits are appended to that text.
            DateNow = MessageTime.ToString("s") + ".000000000"


            enabled_tests_list_data_ds = pdo.getBelmeMexTechSummaryByAssetTypeList(as_db_site, as_db_id, as_type_code, True)
            msg_data = pdo.getBelmeMexPreTestMsgList()
            ' msg starts as an empty clone of the pretest list and acts as a record of which test
            ' types have already produced a message in this call.
            msg.Tables.Add(msg_data.Tables("q_belmemex_pre_test_msg_list").Clone)

            ' Fetched once; each created message works on its own copy of this template, so rows
            ' added for one test type do not carry into the next.
            temp_msg_chr_data_ds = pdo.getMsgTemplate("1", messageTypes.PreTest)

            'Add Pretest Messages
            For Each new_row In enabled_tests_list_data_ds.Tables("q_belmemex_tech_summary_by_asset_type").Rows
                ' The filter is built by concatenation, for example a test_type_id of 4 gives
                ' "test_type_id = 4". The first time a type is seen msg has no match, and the row
                ' loaded below makes a second summary row with the same type find a match and be
                ' skipped.
                pretest_msg_row = msg.Tables("q_belmemex_pre_test_msg_list").Select("test_type_id = " & new_row("test_type_id"))
                If pretest_msg_row.Length <= 0 Then
                    ' When the pretest list has no row for this test type, no message is created
                    ' for it and the loop moves on.
                    pretest_msg_row_to_copy = msg_data.Tables("q_belmemex_pre_test_msg_list").Select("test_type_id = " & new_row("test_type_id"))
                    If pretest_msg_row_to_copy.Length > 0 Then
                        'Insert pretest msgs from belmemex_pre_test_msg
                        msg.Tables("q_belmemex_pre_test_msg_list").LoadDataRow(General.copyDataRow(pretest_msg_row_to_copy(0)).ItemArray(), False)
                        'Inserts retrieved msg into belmemex_msg table
                        Dim messageDs As System.Data.DataSet = temp_msg_chr_data_ds.Copy
                        ' Text comes from the first matching pretest row and the subject is fixed;
                        ' the class "1" and numeric type 8 are passed as they stand.
                        clsMsgUtil.InsertMessageRow(messageDs, ui.activeSelection.appMode, org_agent_site, agent_uuid, "1", 8, pretest_msg_row_to_copy(0).Item("message"), "Pretest Note", DateNow)

                        'Insert Associated asset with msg in belmemex_asset_msg
                        clsMsgUtil.InsertAssetMsgRow(messageDs, ui.activeSelection.appMode, asset_org_site, asset_UUID)

                        'Insert Associated contextual info with msg in belmemex_msg_chr_data
                        clsMsgUtil.UpdateMsgChrData(messageDs, ui.activeSelection.appMode, 2, pretest_msg_row_to_copy(0).Item("test_type_id"))

                        ' Each message is written as soon as it is built, so if a later test type
                        ' throws, messages already created stay written while the method returns
                        ' False.
                        pdo.CreateAssetMsg(messageDs, , ui.activeSelection.site.site_code)
                    End If
                End If
            Next

            Return True

        Catch ex As Exception
            Debug.DisplayError(ex)
            System.Windows.Forms.MessageBox.Show(ex.Message, MultiLang.Translate("Error getting default asset messages."), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Copies the default fault zone descriptions, fault zone recommendations and measurement
    ''' location base type descriptions of an asset type into the given user's template tables,
    ''' stamped with the current agent, then writes both template datasets.
    ''' </summary>
    Friend Function insertNewUserAATmpMsgs(ByVal belmemex_as_type_id As String, ByVal user_g_aa_id As String) As Boolean
        Dim faultzone_rec_list_data_ds, faultzone_desc_list_data_ds, belmemex_mloc_base_type_desc_list_data_ds, user_mloc_base_type_desc_template_data_ds, user_faultzone_text_template_data_ds As DataSet
        Dim new_row As DataRow
        Dim user_faultzone_rec_tmp_row, user_faultzone_desc_tmp_row, user_mloc_base_type_desc_tmp_newrow, belmemex_mloc_base_type_desc_list_data_dr As DataRow
        Dim agent_uuid, org_agent_site As String

        Try
            org_agent_site = ui.ActiveSelection.agent.agent_org_site
            agent_uuid = ui.ActiveSelection.agent.agent_uuid

            ' The omitted first argument leaves that parameter at its default in the data object.
            faultzone_rec_list_data_ds = pdo.GetBelmemexFaultzoneRecList(, belmemex_as_type_id)
            faultzone_desc_list_data_ds = pdo.GetBelmemexFaultzoneDescList(, belmemex_as_type_id)
            belmemex_mloc_base_type_desc_list_data_ds = pdo.getBelmeMexMlocBaseTypeDescList(belmemex_as_type_id)


            ' The fault zone template dataset holds both the description and the recommendation
            ' tables, so both loops below fill the same dataset and one create call writes both.
            user_faultzone_text_template_data_ds = pdo.getUserFaultZoneTextTemplate(user_g_aa_id)
            user_mloc_base_type_desc_template_data_ds = pdo.getUserMlocBaseTypeDescTemplate(user_g_aa_id)

            'Insert user faultzone desc info in user_faultzone_desc template table
            For Each new_row In faultzone_desc_list_data_ds.Tables("q_belmemex_faultzone_desc_list").Rows
                user_faultzone_desc_tmp_row = user_faultzone_text_template_data_ds.Tables("q_user_faultzone_desc_tmp").NewRow
                user_faultzone_desc_tmp_row("user_g_aa_id") = user_g_aa_id
                user_faultzone_desc_tmp_row("org_agent_site") = org_agent_site
                user_faultzone_desc_tmp_row("agent_uuid") = agent_uuid
                user_faultzone_desc_tmp_row("faultzone_id") = new_row("faultzone_id")
                user_faultzone_desc_tmp_row("description") = new_row("description")
                ' Each new template row gets rstat_type_code 1; lc_ispending is 1 in
                ' AssetManagement mode and 0 in any other mode, and this rule is repeated in all
                ' three loops.
                user_faultzone_desc_tmp_row("rstat_type_code") = 1
                If ui.activeSelection.appMode = AppMode.AssetManagement Then
                    user_faultzone_desc_tmp_row("lc_ispending") = 1
                Else
                    user_faultzone_desc_tmp_row("lc_ispending") = 0
                End If
                user_faultzone_text_template_data_ds.Tables("q_user_faultzone_desc_tmp").Rows.Add(user_faultzone_desc_tmp_row)
            Next

            'Insert user faultzone rec info in user_faultzone_rec template table
            For Each new_row In faultzone_rec_list_data_ds.Tables("q_belmemex_faultzone_rec_list").Rows
                user_faultzone_rec_tmp_row = user_faultzone_text_template_data_ds.Tables("q_user_faultzone_rec_tmp").NewRow
                user_faultzone_rec_tmp_row("user_g_aa_id") = user_g_aa_id
                user_faultzone_rec_tmp_row("org_agent_site") = org_agent_site
                user_faultzone_rec_tmp_row("agent_uuid") = agent_uuid
                user_faultzone_rec_tmp_row("faultzone_id") = new_row("faultzone_id")
                ' Recommendation rows also carry severity_rank from the source; description rows
                ' do not.
                user_faultzone_rec_tmp_row("severity_rank") = new_row("severity_rank")
                user_faultzone_rec_tmp_row("recommendation") = new_row("recommendation")
                user_faultzone_rec_tmp_row("rstat_type_code") = 1
                If ui.activeSelection.appMode = AppMode.AssetManagement Then
                    user_faultzone_rec_tmp_row("lc_ispending") = 1
                Else
                    user_faultzone_rec_tmp_row("lc_ispending") = 0
                End If
                user_faultzone_text_template_data_ds.Tables("q_user_faultzone_rec_tmp").Rows.Add(user_faultzone_rec_tmp_row)
            Next

            'Create user_mloc_base_type_desc_template template table
            For Each belmemex_mloc_base_type_desc_list_data_dr In belmemex_mloc_base_type_desc_list_data_ds.Tables("q_belmemex_mloc_base_type_desc_list").Rows
                user_mloc_base_type_desc_tmp_newrow = user_mloc_base_type_desc_template_data_ds.Tables("q_user_mloc_base_type_desc_tmp").NewRow

                user_mloc_base_type_desc_tmp_newrow("user_g_aa_id") = user_g_aa_id
                user_mloc_base_type_desc_tmp_newrow("org_agent_site") = org_agent_site
                user_mloc_base_type_desc_tmp_newrow("agent_uuid") = agent_uuid
                user_mloc_base_type_desc_tmp_newrow("belmemex_mloc_base_type_id") = belmemex_mloc_base_type_desc_list_data_dr("belmemex_mloc_base_type_id")
                user_mloc_base_type_desc_tmp_newrow("description") = belmemex_mloc_base_type_desc_list_data_dr("description")
                user_mloc_base_type_desc_tmp_newrow("rstat_type_code") = 1
                If ui.activeSelection.appMode = AppMode.AssetManagement Then
                    user_mloc_base_type_desc_tmp_newrow("lc_ispending") = 1
                Else
                    user_mloc_base_type_desc_tmp_newrow("lc_ispending") = 0
                End If
                user_mloc_base_type_desc_template_data_ds.Tables("q_user_mloc_base_type_desc_tmp").Rows.Add(user_mloc_base_type_desc_tmp_newrow)
            Next

            ' Both writes happen after all three tables are filled; if the source lists are empty,
            ' the create calls are still made with no new rows. The fault zone text is written
            ' before the base type descriptions, so if the second write throws, the first has
            ' already been made.
            pdo.createUserFaultZoneText(user_faultzone_text_template_data_ds, ui.activeSelection.site.site_code)
            pdo.createUserMlocBaseTypeDesc(user_mloc_base_type_desc_template_data_ds, ui.activeSelection.site.site_code)
            Return True

        Catch ex As Exception
            Debug.DisplayError(ex)
            System.Windows.Forms.MessageBox.Show(ex.Message, MultiLang.Translate("Error getting default user template messages."), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds and writes one message recording an asset's health level change, with the translated
    ''' text naming the old and new level names, and returns True on success and False after logging
    ''' any exception.
    ''' </summary>
    Friend Function composeHealthLevelChangeMsg(ByVal new_health_level_id As String, ByVal new_health_level_name As String, ByVal old_health_level_id As String, ByVal old_health_level_name As String, ByVal asset_org_site As String, ByVal asset_UUID As String) As Boolean

        Try

            Dim org_agent_site, agent_uuid As String
            Dim temp_msg_chr_data_ds As System.Data.DataSet
            Dim messageText, subject As String

            Dim DateNow As String
            Dim MessageTime As Date = Date.Now
            MessageTime = MessageTime.ToUniversalTime
            ' Unlike the pretest messages, this timestamp has no fractional digits appended.
            DateNow = MessageTime.ToString("s")

            org_agent_site = ui.ActiveSelection.agent.agent_org_site
            agent_uuid = ui.ActiveSelection.agent.agent_uuid
            temp_msg_chr_data_ds = pdo.getMsgTemplate("1", messageTypes.HealthLevelChange)
            messageText = MultiLang.Translate("Asset Health Level changed from ") & old_health_level_name & " to " & new_health_level_name & "."
            subject = MultiLang.Translate("Health Level Change")
            ' The class "1" and numeric type 7 are passed as they stand, with the current agent as
            ' author.
            clsMsgUtil.InsertMessageRow(temp_msg_chr_data_ds, ui.activeSelection.appMode, org_agent_site, agent_uuid, "1", 7, messageText, subject, DateNow)
            clsMsgUtil.InsertAssetMsgRow(temp_msg_chr_data_ds, ui.activeSelection.appMode, asset_org_site, asset_UUID)

            ' The new level id goes into the first row of the numeric data table, so the template
            ' for this message type must already hold at least one row there; if it holds none,
            ' the index throws and the method returns False.
            temp_msg_chr_data_ds.Tables("q_belmemex_msg_num_tmp").Rows(0).Item("data_value") = new_health_level_id
            pdo.CreateAssetMsg(temp_msg_chr_data_ds, , ui.activeSelection.site.site_code)
            Return True

        Catch ex As Exception
            Debug.DisplayError(ex)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Writes one warning settings change message for an asset with the caller's text, attaching
    ''' the asset section id as character data; it returns True on success and False after logging
    ''' any exception.
    ''' </summary>
    Friend Function composeWarningLevelChangeMsg(ByVal messsage_text As String, ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal belmemex_as_sect_id As String) As Boolean

        Dim org_agent_site, agent_uuid As String
        Dim temp_msg_chr_data_ds As System.Data.DataSet
        Dim subject As String = MultiLang.Translate("Warning Settings Change")
        Try

            Dim DateNow As String
            Dim MessageTime As Date = Date.Now
            MessageTime = MessageTime.ToUniversalTime
            DateNow = MessageTime.ToString("s")

            org_agent_site = ui.ActiveSelection.agent.agent_org_site
            agent_uuid = ui.ActiveSelection.agent.agent_uuid

            temp_msg_chr_data_ds = pdo.getMsgTemplate("1", messageTypes.WarningLevelsChange)
            ' Same build order as the health level message: message row, then asset link, then
            ' character data, and only then the write.
            clsMsgUtil.InsertMessageRow(temp_msg_chr_data_ds, ui.activeSelection.appMode, org_agent_site, agent_uuid, "1", 6, messsage_text, subject, DateNow)
            clsMsgUtil.InsertAssetMsgRow(temp_msg_chr_data_ds, ui.activeSelection.appMode, asset_org_site, asset_UUID)
            ' The slot number 1 and the section id are passed as they stand; the pretest path
            ' passes slot 2 with a test type id.
            clsMsgUtil.UpdateMsgChrData(temp_msg_chr_data_ds, ui.activeSelection.appMode, 1, belmemex_as_sect_id)

            pdo.CreateAssetMsg(temp_msg_chr_data_ds, , ui.activeSelection.site.site_code)
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return False

        End Try


    End Function


    ''' <summary>
    ''' Opens the compose dialog modally either for the selected asset or for the asset described by
    ''' o, and returns True only when the dialog reports a save; every other path that reaches the
    ''' end returns the Boolean default, False.
    ''' </summary>
    Friend Function composeDiagnosticMsg(Optional ByVal o As Object = Nothing) As Boolean

        Dim msg_index As Integer = 0
        Dim FormCMD As FormCompose

        ' The form is created before the Try so the Finally block can dispose it on every path,
        ' including the early return.
        FormCMD = New FormCompose(ReferenceObjects.CreateReferenceObject(ui))
        Try

            ' Or evaluates both sides, so ui must be set even when o is supplied; with o supplied
            ' the check passes whatever node is selected.
            If ui.activeSelection.nodeType = "asset" Or o IsNot Nothing Then
                Dim directory As String = System.IO.Path.Combine(assemblyLocation, "Temp")
                Dim temp_directory As System.IO.DirectoryInfo
                Dim di As New System.IO.DirectoryInfo(directory)
                ' The Temp folder under the assembly location is created when missing so the
                ' dialog has a working directory.
                If Not di.Exists Then
                    di.Create()
                End If
                temp_directory = di

                FormCMD.msgClassID = "1"

                ' With no argument everything comes from the active asset and no message type
                ' information is preset.
                If o Is Nothing Then
                    FormCMD.asset_UUID = ui.activeselection.asset.asset_UUID
                    FormCMD.asset_org_site = ui.activeselection.asset.asset_org_site
                    FormCMD.asset_name = ui.activeselection.asset.name
                    FormCMD.setMsgInfo = False
                Else

                    ' o must be this interface object type; any other type fails the conversion
                    ' and the error is shown to the user.
                    Dim cmpos As methodInterfaceObjects.composeDiagnosticMsg = o

                    FormCMD.asset_org_site = cmpos.AssetOrgSite
                    FormCMD.asset_UUID = cmpos.AssetUUID
                    ' The message type id, section and test type are preset only when o carries a
                    ' message type id; otherwise the dialog starts without them.
                    If o.MsgTypeId IsNot Nothing Then
                        FormCMD.setMsgInfo = True
                        FormCMD.setMsgTypeId = cmpos.MsgTypeId
                        FormCMD.setAsSect = cmpos.BelmemexAssetSectionId
                        FormCMD.setTestType = cmpos.TestTypeID
                    End If
                    ' An empty asset name in o falls back to the name of the active asset, so an
                    ' asset must still be selected in that case.
                    If cmpos.AssetName = "" Then
                        FormCMD.asset_name = ui.activeselection.asset.name
                    Else
                        FormCMD.asset_name = cmpos.AssetName
                    End If
                End If

                ' The dialog is wired with ui, location, directory and pdo before forminitialize
                ' runs, and then shown modally.
                FormCMD.setUiRef(ui)
                FormCMD.setAssemblyLocation = assemblyLocation
                FormCMD.setDirectory = temp_directory
                FormCMD.setpdoRef(pdo)
                FormCMD.forminitialize()

                FormCMD.ShowDialog()

                If FormCMD.isSaved Then
                    Return True
                Else
                End If

            Else
                ' Shown when neither an asset node is selected nor o is given.
                System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Please select an asset!"), MultiLang.Translate("Asset Selection Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Cursor.Current = Cursors.AppStarting

            End If


        Catch ex As Exception

            Debug.DisplayError(ex)
            System.Windows.Forms.MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        Finally
            FormCMD.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Opens the audit dialog modally for the active asset, with the same Temp folder setup and
    ''' wiring order used by the compose dialog; errors are only logged.
    ''' </summary>
    Friend Sub composeAudit(Optional ByVal o As Object = Nothing)

        Try
            Dim directory As String = System.IO.Path.Combine(assemblyLocation, "Temp")
            Dim temp_directory As System.IO.DirectoryInfo
            ' The folder is created when missing, as in composeDiagnosticMsg.
            Dim di As New System.IO.DirectoryInfo(directory)
            If Not di.Exists Then
                di.Create()
            End If
            temp_directory = di

            Dim frm As New FormAudit()

            ' These lines read ui.activeselection.asset directly with no node type check, so they
            ' depend on an asset being present in the selection; if reading it throws, the error
            ' is only logged.
            frm.asset_UUID = ui.activeselection.asset.asset_UUID
            frm.asset_org_site = ui.activeselection.asset.asset_org_site
            frm.asset_name = ui.activeselection.asset.name
            frm.setMsgInfo = False
            frm.msgClassID = "1"

            frm.setUiRef(ui)
            frm.setAssemblyLocation = assemblyLocation
            frm.setDirectory = temp_directory
            frm.setpdoRef(pdo)
            frm.forminitialize()

            frm.ShowDialog()
            frm.Dispose()

        Catch ex As Exception

            Debug.DisplayError(ex)

        End Try


    End Sub

    ''' <summary>
    ''' Returns a DirectoryInfo for the Temp subfolder of the given location without checking or
    ''' creating it, unlike the compose and audit paths that create it.
    ''' </summary>
    Friend Function GetTemporaryDirectoryInfo(ByVal assemblyLocation As String) As System.IO.DirectoryInfo

        Try

            Dim directory As String = System.IO.Path.Combine(assemblyLocation, "Temp")
            Dim di As New System.IO.DirectoryInfo(directory)
            Return di

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

        Return New System.IO.DirectoryInfo("")

    End Function

    ''' <summary>
    ''' Opens the compose dialog for the selected asset after a rights check, then reads the
    ''' temporary notes blob data and rebuilds a copy of its item table.
    ''' </summary>
    Friend Sub ComposeAssetMessage()
        Dim hasAgentRight As Boolean
        ' The composeMsgs right is checked only outside AssetManagement mode; in that mode anyone
        ' reaching this method can compose.
        If ui.activeSelection.appMode <> AppMode.AssetManagement Then
            hasAgentRight = ui.activeselection.agentrights.checkRights(agentRightsEnum.composeMsgs)
            If hasAgentRight = False Then
                System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Not authorized to compose messages for assets in this site."), MultiLang.Translate("Authorization Required"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        End If


        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            If ui.activeSelection.nodeType = "asset" Then
                Dim FormCMD As New FormCompose(ReferenceObjects.CreateReferenceObject(ui))
                Dim data_ds As DataSet
                Dim data_ds_copy As DataSet
                Dim data_row, data_row_new As DataRow

                FormCMD.msgClassID = "1"
                FormCMD.asset_UUID = ui.activeselection.asset.asset_UUID
                FormCMD.asset_org_site = ui.activeselection.asset.asset_org_site
                FormCMD.asset_name = ui.activeselection.asset.name

                FormCMD.setUiRef(ui)
                FormCMD.setAssemblyLocation = assemblyLocation
                ' The directory comes from GetTemporaryDirectoryInfo, so unlike
                ' composeDiagnosticMsg this path does not create the Temp folder first.
                FormCMD.setDirectory = GetTemporaryDirectoryInfo(assemblyLocation)
                FormCMD.setpdoRef(pdo)
                FormCMD.forminitialize()

                FormCMD.ShowDialog()
                ' The blob data is read after the dialog closes, whether or not the user saved.
                data_ds = GetTemporaryNotesBlobDataset(assemblyLocation)
                data_ds_copy = data_ds.Copy
                If FormCMD.isSaved Then
                    ' data_ds_copy already holds every row of data_ds, so each pass appends
                    ' another row with the same four columns; for example 3 item rows end as 6
                    ' rows in the copy.
                    For Each data_row In data_ds.Tables("item").Rows
                        data_row_new = data_ds_copy.Tables("item").NewRow
                        data_row_new.Item("name") = data_row.Item("name")
                        data_row_new.Item("extension") = data_row.Item("extension")
                        data_row_new.Item("gmt_created") = data_row.Item("gmt_created")
                        data_row_new.Item("image_data") = data_row.Item("image_data")
                        data_ds_copy.Tables("item").Rows.Add(data_row_new)
                    Next
                    data_ds_copy.AcceptChanges()
                    FormCMD.Dispose()
                Else
                    ' Same rebuild as the saved branch; only this branch resets the cursor
                    ' afterwards.
                    For Each data_row In data_ds.Tables("item").Rows
                        data_row_new = data_ds_copy.Tables("item").NewRow
                        data_row_new.Item("name") = data_row.Item("name")
                        data_row_new.Item("extension") = data_row.Item("extension")
                        data_row_new.Item("gmt_created") = data_row.Item("gmt_created")
                        data_row_new.Item("image_data") = data_row.Item("image_data")
                        data_ds_copy.Tables("item").Rows.Add(data_row_new)
                    Next
                    data_ds_copy.AcceptChanges()
                    FormCMD.Dispose()
                    Cursor.Current = Cursors.AppStarting
                End If
            Else
                System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Please select an asset."), MultiLang.Translate("Compose Message"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Cursor.Current = Cursors.AppStarting
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            System.Windows.Forms.MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the blob schema file from the Req folder of the given location into a DataSet; on
    ''' failure the user sees the path and the method still returns a DataSet rather than Nothing.
    ''' </summary>
    Friend Function GetTemporaryNotesBlobDataset(ByVal assemblyLocation As String) As DataSet
        Dim ds As DataSet = New DataSet

        Try
            ds.ReadXml(System.IO.Path.Combine(assemblyLocation, "Req", "msg_blob_temp_data.xsd"))
            ' Replaces the dataset filled by ReadXml with the one built by General.ReadFileToDS
            ' from the same path; if this throws, ds still holds the ReadXml result.
            ds = General.ReadFileToDS(System.IO.Path.Combine(assemblyLocation, "Req", "msg_blob_temp_data.xsd"))
        Catch ex As Exception
            Debug.DisplayError(ex)
            System.Windows.Forms.MessageBox.Show(MultiLang.TranslateFormat("Error with loading: {0}", System.IO.Path.Combine(assemblyLocation, "Req", "msg_blob_temp_data.xsd")))
        End Try

        Return ds
    End Function
    ''' <summary>
    ''' Prepares the schedule message form from o and either shows it modally or saves directly,
    ''' returning the form's message template dataset when the result was saved and Nothing
    ''' otherwise.
    ''' </summary>
    Friend Function composeScheduleMsg(Optional ByVal o As Object = Nothing) As DataSet

        Dim msg_index As Integer = 0
        Dim FormCMD As New FormComposeScheduleMessage
        Dim show As Boolean = True
        Dim attachFile As Boolean = False

        Try

            If ui.activeSelection.nodeType = "asset" Or o IsNot Nothing Then
                ' msgClassID " must be set BEFORE UI Reference.
                Dim directory As String = System.IO.Path.Combine(assemblyLocation, "Temp")
                Dim temp_directory As System.IO.DirectoryInfo
                Dim di As New System.IO.DirectoryInfo(directory)
                If Not di.Exists Then
                    di.Create()
                End If
                temp_directory = di
                FormCMD.setMsgClassID = "1"
                ' o must be this interface object type; if o is Nothing while an asset node is
                ' selected, reading sms.TestsDS throws and the method returns Nothing after
                ' showing the error.
                Dim sms As Global.belmemex.util.methodInterfaceObjects.composeScheduleMsg = o

                FormCMD.setTestsDS = sms.TestsDS
                FormCMD.setSubject = sms.Subject
                FormCMD.setBody = sms.Body
                FormCMD.setAgentID = sms.AgentID
                FormCMD.setAssetOrgSite = sms.AssetOrgSite
                FormCMD.setAssetUUID = sms.AssetUUID
                FormCMD.setMsgTypeId = sms.MsgTypeId
                ' show and attachFile come from o; when show is False no dialog appears and
                ' SaveNotesInfo is called with the attachFile flag.
                show = sms.show
                attachFile = sms.attachFile
                FormCMD.setByAgentSite = sms.ScheduleByAgentSite
                FormCMD.setByAgentID = sms.ScheduleByAgentID
                FormCMD.setMsgInfo = True
                FormCMD.setUiRef(ui)
                FormCMD.setAssemblyLocation = assemblyLocation
                FormCMD.setDirectory = temp_directory
                FormCMD.setpdoRef(pdo)
                FormCMD.forminitialize()
                If show Then
                    FormCMD.ShowDialog()
                Else
                    FormCMD.SaveNotesInfo(attachFile)
                End If
                ' The returned dataset is read before the Finally block disposes the form.
                If FormCMD.isSaved Then
                    Return FormCMD.MsgTemplateDataSet
                Else
                    Return Nothing
                End If
            Else
                System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Please select an asset!"), MultiLang.Translate("Asset Selection Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Cursor.Current = Cursors.AppStarting
                Return Nothing

            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
            System.Windows.Forms.MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        Finally
            FormCMD.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Asks the open notes form to refresh by sending it an asset selection notification; unlike
    ''' AssetSelectionNotification this ignores the guard flag, and it returns True even when no
    ''' form is open.
    ''' </summary>
    Friend Function updateFormNotesScheduleDisplay() As Boolean
        Try
            If clsFormRef.MessageForm IsNot Nothing Then
                clsFormRef.MessageForm.AssetSelectionNotification()
            End If
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return False
        End Try
    End Function

End Class
