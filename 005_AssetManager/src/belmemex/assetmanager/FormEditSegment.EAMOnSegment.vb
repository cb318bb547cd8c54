' Links or unlinks an EAM to the segment being edited, depending on the EAM checkbox.
' updateEAMOnSegment compares the selected EAM with the link stored for the segment, removes a
' differing link, and writes the new link row. It then builds a new channel test setup or reuses
' an existing one and checks the SCM configuration. Only when that check passes does it create the
' schedule, configuration history, status change, task-queue entry and EAM history; otherwise it
' removes the half-made link. The two helpers at the end are called only from that success path,
' and all the code relies on form fields such as _segmentUUID, _segmentSite, _segmentEAMUUID and
' the selected-EAM values being filled before it runs.
Imports System.Reflection
Imports C1.Win.C1FlexGrid
Imports FarPoint.Win.Spread
Imports belmemex.Interface
Imports belmemex.util
Imports SCM.PdM



Namespace belmemex.assetmanager
Partial Public Class FormEditSegment : Inherits BelmemexForm


    ''' <summary>
    ''' Returns True only when a new link row was saved and the later steps raised no exception. An
    ''' early Exit Function, the unchecked path and the case where the selected EAM is already the
    ''' stored one all leave success at its default of False.
    ''' </summary>
    Private Function updateEAMOnSegment() As Boolean


        ' Without the checkbox there is nothing to read, so nothing is changed and False is
        ' returned.
        If _eamCheckBox Is Nothing Then Return False

        Dim success As Boolean
        Dim pendingEAMCorrectionChanges As Boolean = False
        Dim pendingEAMCorrectionReset As Boolean = False
        Try
            If _eamCheckBox.Checked Then
                ' An already attached segment is left untouched here, so relinking needs the
                ' existing link removed first.
                If _segmentHasEAMAttached = True Then Exit Function

                ' All three selections are needed later: the asset type and UUID feed the
                ' test-setup builder, and the assignment text is written to the channel row.
                If _selectedEAMBelmeMexAssetTypeID = "" Or _selectedEAMUUID.ToString = "" Or _eamAssetAssignmentCBL.SelectedIndex < 0 Then
                    MessageBox.Show(MultiLang.TranslateFormat("Not all PdMAEYE Fields were selected properly.{0}No PdMAEYE will be linked.{0}Please try again", Environment.NewLine), MultiLang.Translate("Invalid Entries"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If
                ' The UUIDs used for linking come from the selected item of _eamCBL, not from
                ' _selectedEAMUUID.
                Dim eamCBItem As eamCBItem = _eamCBL.SelectedItem
                Dim _eamUUID As String = eamCBItem._eamUUID
                Dim _eacUUID As String = eamCBItem._eacUUID
                ' Looks up the link by the segment's currently stored EAM UUID, so the result
                ' describes the old link, if any.
                Dim eamOnSegmentDS As DataSet = PdO.getEAMOnSegment(, _segmentEAMUUID.ToString)
                If eamOnSegmentDS.Tables(0).Rows.Count > 0 Then
                    If _eamCheckBox.Checked Then
                        Dim eam_uuid = eamOnSegmentDS.Tables(0).Rows(0).Item("eam_UUID").ToString
                        ' Example: stored EAM A and selected EAM B set both flags, so A is removed
                        ' and B is added; stored B and selected B set neither flag, nothing is
                        ' written and False is returned.
                        If eam_uuid <> _eamUUID Then
                            pendingEAMCorrectionReset = True
                            pendingEAMCorrectionChanges = True
                        End If
                    Else
                        pendingEAMCorrectionReset = True
                    End If
                Else
                    'This will count for both adding and if the checkbox is weirdly added to the grid
                    If _eamCheckBox.Checked Then
                        ' No stored row means only the add path runs.
                        pendingEAMCorrectionChanges = True
                    End If
                End If

                ' The old link is removed before the new row is written. The removal is recorded
                ' with the old dataset's XML, and the selection flags are cleared so the navigator
                ' refresh shows no EAM in between.
                If pendingEAMCorrectionReset Then
                    removeEAMFromSegment(_segmentEAMUUID.ToString, False)
                    addToEACTaskQueue(_segmentEACUUID.ToString, "3", "", _channelUUID.ToString)
                    addToEAMHistory(_segmentEAMUUID.ToString, eamOnSegmentDS.GetXml, EAMHistoryActionCodes.REMOVED)
                    UI.activeselection.segment.hasEAMAttached = False
                    UI.activeselection.segment.eamUUID = Guid.Empty
                    _assetInterface.SegmentChange(tree_form_type.frmSiteNavigator, "")
                End If

                If pendingEAMCorrectionChanges Then
                    ' Copying keeps the table schema and any existing row, so that row is
                    ' overwritten in place. A blank row is added only when the table is empty.
                    Dim eamOnSegmentDSNew = eamOnSegmentDS.Copy
                    If eamOnSegmentDSNew.Tables(0).Rows.Count = 0 Then
                        eamOnSegmentDSNew.Tables(0).Rows.Add(eamOnSegmentDSNew.Tables(0).NewRow)
                    End If

                    With eamOnSegmentDSNew.Tables(0).Rows(0)
                        .Item("eam_UUID") = _eamUUID
                        .Item("gmt_last_updated") = General.convertTestDateTime(Now.ToUniversalTime, 0)
                        .Item("segment_uuid") = _segmentUUID
                        .Item("last_upd_db_site") = _segmentSite
                        .Item("last_upd_db_id") = 1
                        .Item("rstat_type_code") = 1
                        .Item("lc_IsPending") = 0
                    End With

                    ' Everything below depends on this save. A failed save leaves success False
                    ' and skips the test-setup work.
                    success = PdO.createEAMOnSegment(eamOnSegmentDSNew)
                    If success Then
                        Dim eamConnectionDS As DataSet = PdO.getSegmentConnectionInfo(, _eamUUID)
                        Dim newBelmemexEyeActive As Boolean = True
                        'Build recommended BelmeMex Eye TCD
                        Dim eamTS = New DataSet
                        Dim tsGUID As String = ""
                        createSegmentMeasLocationDataset()
                        ' Any connection row with a non-null channel_uuid means the EAM already
                        ' has a test setup, so the first one's UUID is reused and no new channel
                        ' is built.
                        Dim existingTestSetups = eamConnectionDS.Tables(0).Select("channel_uuid is not null")
                        If existingTestSetups.Length > 0 Then
                            tsGUID = existingTestSetups(0).Item("channel_uuid").ToString
                            newBelmemexEyeActive = False
                        End If
                        If newBelmemexEyeActive Then
                            Dim scm As New SCMInterfaces(PdO, UI)
                            '2. Format a ChannelTestSetup list with corresponding SCMs
                            '   filling in default configs and locations
                            '   additionally, update the correction scm on the EAM
                            eamTS = scm.buildChannelEAMTSAndSCM(_selectedEAMBelmeMexAssetTypeID, _selectedEAMMultiMode, _selectedEAMUUID.ToString, _eamAssetAssignmentCBL.SelectedItem.ToString.Trim, _segmentSite, _segmentUUID, _segmentHasDrive)

                            '3. Save to database
                            success = PdO.createChannelEAMTSAndSCM(eamTS, , _segmentSite)

                            ' Site messages and correction linking run only after the channel data
                            ' is saved. The resulting flag is not used to decide whether linking
                            ' continues; the validity check further down decides that.
                            If success Then
                                '4. Send create msgs at each site
                                PdO.createMultipleChannelMsgs(eamTS, , UI.activeSelection.site.site_code)

                                '5. Link SCM Corrections to BelmeMex Eye
                                ''''Needs to be called after the ChannelTestSetup query has returned
                                ''''15516 Fix - Empty Correction will pass as successful so as to not affect creation of TCD
                                success = scm.SCMCorrectionChangeRoutine(_eamUUID)
                            End If
                        Else
                            ' For a reused setup, the segment's channel rows are reloaded and
                            ' filtered by the reused channel UUID. When none match, the segment's
                            ' existing channel rows are removed and one row pointing at that
                            ' channel is added.
                            eamTS = PdO.getChannelOnSegment(_segmentUUID)
                            existingTestSetups = eamTS.Tables(0).Select("channel_uuid ='" & tsGUID & "'")
                            If existingTestSetups.Length = 0 Then
                                'existing ts, check types, load old UUID for the ones that match and remove
                                'leftover ones will generate errors
                                PdO.removeChannelOnSegment(eamTS)
                                Dim newCh As DataRow = eamTS.Tables("q_belmemex_channel_on_segment").NewRow
                                newCh.Item("channel_UUID") = tsGUID
                                newCh.Item("segment_uuid") = _segmentUUID
                                newCh.Item("asset_assignment") = _eamAssetAssignmentCBL.SelectedItem.ToString.Trim
                                eamTS.Tables("q_belmemex_channel_on_segment").Rows.Add(newCh)
                                PdO.CreateChannelOnSegment(eamTS)
                            End If
                        End If

                        'Only continue if the BelmeMexEye Linked correctly
                        Dim scmconfigsmatch As Boolean
                        Dim recScm As Boolean
                        ' The two Boolean arguments are read afterwards as this check's results:
                        ' whether the SCM configurations match, and whether they match the
                        ' recommended values.
                        General.doesEAMHaveValidSCMAndChannelTestSetup(PdO, _eamUUID, _segmentSite, _segmentUUID, scmconfigsmatch, recScm)
                        If scmconfigsmatch Then
                            'Create Schedule and load it
                            Call createEAMScheduleRoutine(_eamUUID, _segmentUUID, eamConnectionDS, _selectedEAMBelmeMexAssetTypeID)

                            'Create Test Configuration History
                            If newBelmemexEyeActive Then
                                ' For a new channel, history is recorded only for the first row of
                                ' q_belmemex_channel.
                                tsGUID = eamTS.Tables("q_belmemex_channel").Rows(0)("UUID").ToString
                                addEAMConfigurationHistory(_eamUUID, tsGUID)
                            Else
                                ' For a reused channel, configuration history is written only when
                                ' the selected multi-mode value is "3".
                                If _selectedEAMMultiMode = "3" Then
                                    addEAMConfigurationHistory(_eamUUID, tsGUID)
                                End If
                            End If

                            'Bad Recommendations
                            If Not recScm Then
                                ' A mismatch with the recommended values only warns the user; the
                                ' link is still kept.
                                MessageBox.Show(MultiLang.TranslateFormat("The PdMAEYE SCM Configurations do not match the recommended values.{0}Please check the SCM Configuration", Environment.NewLine), MultiLang.Translate("SCM Application Type Mismatch"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                            'Set EAMStatus if Pending Setup
                            setlocalDBEAMStatus(_eamUUID)

                            'Set EAM to load configuration
                            addToEACTaskQueue(_eacUUID, "2", _eamUUID, "")

                            ' The selection flags and navigator are updated only after the link is
                            ' confirmed, so a failed check never shows the EAM as attached.
                            UI.activeselection.segment.hasEAMAttached = True
                            UI.activeselection.segment.eamUUID = [Guid].Parse(_eamUUID)
                            _assetInterface.SegmentChange(tree_form_type.frmSiteNavigator, "")

                            'Create EAM History
                            addToEAMHistory(_eamUUID, eamOnSegmentDSNew.GetXml, EAMHistoryActionCodes.INSERT)
                        Else
                            ' The code starts at "0"; if it still reads "0" after the SCM lookup,
                            ' the missing-SCM message is shown, and any other value gives the
                            ' general error message.
                            Dim pdmLinkErrorCode As String = "0"
                            Dim multiMode As Boolean = True
                            PdO.getSCMOnEAM(_eamUUID, True, pdmLinkErrorCode)
                            If pdmLinkErrorCode = "0" Then
                                MessageBox.Show(MultiLang.TranslateFormat("PdMAEYE Test Configurations could not be created as there no registered SCM's.{0}Please check the PdMAEYE before trying to link again", Environment.NewLine), MultiLang.Translate("Missing SCM's"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                MessageBox.Show(MultiLang.TranslateFormat("An error occurred while trying to create PdMAEYE Test Configurations.{0}Please unlink the PdMAEYE and try linking again", Environment.NewLine), MultiLang.Translate("Test Setup Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                            'remove the PdMAEYE to loused up configuration
                            eamConnectionDS = PdO.getSegmentConnectionInfo(, _eamUUID)
                            If eamConnectionDS.Tables(0).Rows.Count > 0 Then
                                ' Example: two connection rows whose first has multi_mode "3" give
                                ' False, so the removal below is told not to delete SCM
                                ' configurations that the other connection still uses.
                                If eamConnectionDS.Tables(0).Rows(0)("multi_mode").ToString.Trim = "3" And eamConnectionDS.Tables(0).Rows.Count > 1 Then
                                    multiMode = False
                                End If
                            End If
                            ' Undoes the link just created, so a failed configuration does not
                            ' stay attached.
                            removeEAMFromSegment(_eamUUID, multiMode)
                        End If
                    End If
                End If
            Else
                If _segmentHasEAMAttached Then
                    Dim deleteScmConfig As Boolean = True
                    ' The user is asked about deleting SCM configurations only when this EAM has
                    ' exactly one connection row. With several rows they are kept without asking,
                    ' and the question defaults to No.
                    Dim eamConnectionDS As DataSet = PdO.getSegmentConnectionInfo(, _segmentEAMUUID.ToString)
                    If eamConnectionDS.Tables(0).Rows.Count = 1 Then
                        If MessageBox.Show(MultiLang.Translate("Do you want to delete the SCM Configurations?"), MultiLang.Translate("SCM Configurations"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                            deleteScmConfig = False
                        End If
                    Else
                        deleteScmConfig = False
                    End If
                    removeEAMFromSegment(_segmentEAMUUID.ToString, deleteScmConfig)
                    ' The queue entries follow the removal, using the segment's EAC UUID and
                    ' channel UUID.
                    addToEACTaskQueue(_segmentEACUUID.ToString, "4", "", "")
                    addToEACTaskQueue(_segmentEACUUID.ToString, "3", "", _channelUUID.ToString)
                End If
                ' These flags are cleared even when no EAM was attached, so the selection always
                ' reflects the unchecked box.
                UI.activeselection.segment.hasEAMAttached = False
                UI.activeselection.segment.eamUUID = Guid.Empty
                _assetInterface.SegmentChange(tree_form_type.frmSiteNavigator, "")
            End If
        Catch ex As Exception
            ' Any exception ends in False; steps that finished before it are not undone here.
            success = False
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Stores one history row holding the XML of the channel's SCM and correction configuration,
    ''' tagged with the EAM, the active agent and the segment. Errors are swallowed, so the caller
    ''' continues whatever happens.
    ''' </summary>
    Private Sub addEAMConfigurationHistory(eam_uuid As String, channel_uuid As String)
        Try
            Dim eamConfigHistDS As New DataSet
            Dim arDS As New DataSet
            Dim eamConfigHistdRow As DataRow
            Dim eamConfigurationDataDS As New DataSet

            'Get appropriate config history upload values
            eamConfigurationDataDS = PdO.getChannelSCMAndCorrectionsConfigDatasetByChannel(channel_uuid)
            ' The template supplies the table schema the new row must match.
            eamConfigHistDS = PdO.getEAMConfigurationHistoryTemplate()

            'Fill in info
            eamConfigHistdRow = eamConfigHistDS.Tables(0).NewRow
            eamConfigHistdRow.Item("eam_uuid") = eam_uuid
            eamConfigHistdRow.Item("agent_uuid") = UI.activeSelection.Agent.agent_uuid
            eamConfigHistdRow.Item("segment_uuid") = _segmentUUID
            eamConfigHistdRow.Item("data_value") = eamConfigurationDataDS.GetXml
            eamConfigHistDS.Tables(0).Rows.Add(eamConfigHistdRow)

            'Save to local db
            PdO.createEAMConfigurationHistory(eamConfigHistDS, arDS)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when no change is needed, returns the result of editEAM when an edit is made,
    ''' and returns False on an exception. The caller ignores the result.
    ''' </summary>
    Private Function setlocalDBEAMStatus(eam_uuid As String) As Boolean
        setlocalDBEAMStatus = True
        Dim addEAMConfigHistDS As New DataSet
        Try
            addEAMConfigHistDS = PdO.getEAMList(eam_uuid)
            If addEAMConfigHistDS.Tables(0).Rows.Count > 0 Then
                ' Only the first EAM row is checked, and only a status of "9" is changed, to "0";
                ' any other status is left as it is.
                If addEAMConfigHistDS.Tables(0).Rows(0).Item("eam_status") = "9" Then
                    addEAMConfigHistDS.Tables(0).Rows(0).Item("eam_status") = "0"
                    setlocalDBEAMStatus = PdO.editEAM(addEAMConfigHistDS)
                End If
            End If
        Catch ex As Exception
            setlocalDBEAMStatus = False
        End Try
    End Function



End Class
End Namespace
