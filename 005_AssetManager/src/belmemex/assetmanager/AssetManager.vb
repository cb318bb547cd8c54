' Routes string-named requests from other modules to the AssetInterface instance, first checking
' the current tree selection so that a request runs only when its asset or segment context makes
' sense. methodInterface derives site, segment and segment-site identifiers from the active
' selection, applies early exits for reload, segment-edit, missing-asset, deleted-asset and
' scheduler cases, and then hands the request to RunInterfaceMethods, whose Select Case calls the
' matching AssetInterface or form method. All selection state is read through _refs, so setUiRef
' must run before any request is routed. A shared asset-selection event is also wired to refresh
' AssetInterface's active selections.
Imports BelteDor.Hardware.MTAP
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects
Imports ZenroLin.belmemex.mtap
Imports AssetManager.belmemex.mtap
Imports ZenroLin.Events
Namespace belmemex.assetmanager
    Public Class AssetManager

#Region "Locals"
        ''' <summary>
        ''' Shared across every AssetManager instance; written only through setLocation, which also
        ''' copies it into AssetInterface.
        ''' </summary>
        Public Shared assemblyLocation As String
        ''' <summary>
        ''' Set only by setUiRef. Until then, activeAsset, activeSelection and every _refs.UI or
        ''' _refs.Pdo call fail with a NullReferenceException.
        ''' </summary>
        Private _refs As ReferenceObjects
#End Region

        ''' <summary>
        ''' Comes from AssetInterface.GetInstance() when the object is created, so it is usable
        ''' before setUiRef. Every routed request ends in a call on this object.
        ''' </summary>
        Private _assetInterface As AssetInterface = AssetInterface.GetInstance()

        ''' <summary>
        ''' This method responds to requests from outside the interface and translates the request into a call to the appropriate interface method.  This was
        ''' developed with BelmeMex Reflect in mind, because it requires that all of it's modules only make interface calls to other modules.
        ''' </summary>
        ''' <param name="interface_name">The name of the interface request</param>
        ''' <param name="incoming_method_interface_objects">The input argument object for the called method.  This is optional. If not included, it will be nothing.  If the called method requires this then the method(s) should handle any exceptions if it is nothing.</param>
        ''' <returns>Returns an objects required by the interface request.</returns>
        ''' <remarks></remarks>
        Public Function methodInterface(interface_name As String, Optional ByRef incoming_method_interface_objects As Object = Nothing) As Object

            ' Later checks compare the name exactly, so surrounding spaces are removed first. Case
            ' still matters everywhere except the "segment" substring test and the showeamschedule
            ' check, which both lower-case the name.
            interface_name = interface_name.Trim

            ' All three identifiers start as Nothing. They stay Nothing when the selected node is
            ' neither an asset nor a segment, and the missing-context guard further down reacts to
            ' that.
            Dim site_uuid, segment_uuid, segment_site As String
            site_uuid = Nothing
            segment_uuid = Nothing
            segment_site = Nothing


            Select Case activeSelection.NodeType
                Case "asset"
                    site_uuid = activeAsset.asset_UUID
                    segment_site = activeAsset.asset_segmentsite

                    ' An asset with no segment of its own borrows the selection's segment. If both
                    ' are Nothing, segment_uuid stays Nothing and the guard below treats the
                    ' context as incomplete.
                    If activeAsset.asset_segment_uuid Is Nothing And activeSelection.segment.segment_uuid IsNot Nothing Then
                        segment_uuid = activeSelection.segment.segment_uuid
                    Else
                        segment_uuid = activeAsset.asset_segment_uuid
                    End If
                ' For a segment node, site_uuid is never set. In non-client mode, any request that
                ' is not exempted below therefore goes through the guard's non-asset branch.
                Case "segment"
                    segment_uuid = activeSelection.segment.segment_uuid
                    segment_site = activeSelection.segment.segment_uuid
            End Select
            ' Selection-update requests can carry their own segment context. Non-empty payload
            ' values override the ones taken from the tree, and empty strings keep the tree
            ' values.
            If (interface_name = "updateAssetActiveSelections" Or interface_name = "AssetChange") And Not incoming_method_interface_objects Is Nothing Then
                Dim data As SegmentAndAssetInfo = incoming_method_interface_objects
                If data.SegmentUUID <> "" Then segment_uuid = data.SegmentUUID
                If data.SegmentSite <> "" Then segment_site = data.SegmentSite
            End If

            ' This path runs only when the name is "ReloadFolderAndDisplayAsset" and the payload
            ' is not Nothing and not a DataSet. It returns before any selection checks, and
            ' RunInterfaceMethods is never called for it.
            If IsReloadRefreshRequest(interface_name, incoming_method_interface_objects) Then
                ReloadFolderAndAssets(incoming_method_interface_objects)
                Return Nothing

            End If
            ' Listed names, and every request while multi-select mode is on, skip the segment,
            ' missing-context and deleted-asset checks. They still pass through the
            ' showeamschedule block before dispatch.
            If IsSpecialCase(interface_name) Then
                'no requests for the AssetManager currently need to be processed here
                'just fall through
            Else
                ' Example: "removeSegment" and "editSegment" run here and return Nothing, so their
                ' cases in RunInterfaceMethods are reached only through the special-case path in
                ' multi-select mode. "moveSegment" is already on the special list and never
                ' reaches this point.
                If IsSegmentRelated(interface_name) Then
                    RunSegmentModifications(interface_name)
                    ' "SegmentSelectionNotification" matches no case in RunSegmentModifications,
                    ' so it falls through and is later dispatched as a normal request.
                    If interface_name <> "SegmentSelectionNotification" Then
                        Return Nothing
                    End If
                End If

                ' The guard applies only when at least one identifier is missing. It is skipped
                ' for the watch list, the site navigator and all of client mode.
                If (site_uuid Is Nothing Or segment_uuid Is Nothing Or segment_site Is Nothing) And Not (interface_name = "showWatchList" Or _refs.UI.getAppMode = AppMode.Client Or interface_name = "showSiteNavigator") Then
                    ' Notifications, menu helpers and these viewer windows can run without a full
                    ' asset context, so they skip straight to the watch-list and deleted-asset
                    ' steps.
                    If Not (interface_name = "SiteSelectionNotification" Or
                    interface_name = "SegmentSelectionNotification" Or
                    interface_name = "AssetSelectionNotification" Or
                    interface_name = "warningsettings" Or
                    interface_name = "assignToAssetSubmenu" Or
                    interface_name = "testSelection" Or
                    interface_name = "showEACManager" Or
                    interface_name = "showEAMLiveStatus" Or
                    interface_name = "showHistorian" Or
                    interface_name = "showeamschedule") Then
                        ' Example: with a non-folder segment selected and "showTestHistory"
                        ' requested, the code reaches the connection lookup below and runs the
                        ' request only if the segment is linked.
                        If activeSelection.NodeType <> "asset" Then
                            ' A refresh with no asset selected is dropped without a message.
                            If interface_name = "RefreshAndUpdateInfo" Then Return Nothing

                            ' These requests need an actual asset, so a segment selection is
                            ' refused with the no-asset message.
                            If interface_name = "assetSummary" Or
                                interface_name = "editNamePlate" Or
                                interface_name = "showWarningSettingsButton" Then
                                InformUser.NoAssetSelected("No Asset Selected", "You must first select an asset!")
                                Return Nothing
                            End If
                            ' Folders have no connection info, so they are refused before the
                            ' database lookup.
                            If activeSelection.segment.isFolder Then
                                InformUser.NoAssetSelected("No Asset Selected", "You must first select an asset!")
                                Return Nothing
                            End If
                            ' Looks up the segment's connection data by segment UUID alone; the
                            ' other positional arguments keep their defaults.
                            Dim d_sets As System.Data.DataSet = _refs.Pdo.getSegmentConnectionInfo(segment_uuid, , , False)

                            ' The first row of the first table is read. Either a non-empty
                            ' eam_uuid or a non-empty sched_config_uuid counts as linked, and the
                            ' request is then dispatched straight away. This skips the watch-list,
                            ' deleted-asset and scheduler steps below.
                            If String.IsNullOrEmpty(d_sets.Tables(0).Rows(0)("eam_uuid").ToString()) = False Or String.IsNullOrEmpty(d_sets.Tables(0).Rows(0)("sched_config_uuid").ToString()) = False Then
                                Return RunInterfaceMethods(interface_name, incoming_method_interface_objects)
                            Else
                                Dim msg As String = MultiLang.Translate("This segment has no PdMAEYE's linked to it now or prior")
                                Dim title As String = MultiLang.Translate("PdMAEYE Connection")
                                InformUser.Info(msg, title)
                                Return Nothing
                            End If
                        End If
                        ' Reached when the selected node is an asset but one of its identifiers is
                        ' missing.
                        InformUser.NoAssetSelected(Nothing, MultiLang.Translate("Not an Asset"))
                        Return Nothing
                    End If

                End If

                ' With no asset selected, the watch list opens here instead of through
                ' RunInterfaceMethods, which would call showWatchList(False).
                If interface_name = "showWatchList" And activeSelection.NodeType <> "asset" Then

                    ' Outside client mode, the form opens with showWatchList(True) and DoEvents
                    ' lets pending window messages run before returning. Client mode uses the
                    ' local watch list instead.
                    If Not _refs.UI.getAppMode = AppMode.Client Then
                        _assetInterface.showWatchList(True)
                        System.Windows.Forms.Application.DoEvents()
                    Else
                        _assetInterface.showWatchListLocal(True)
                    End If
                    Return Nothing
                End If

                ' Names in this list skip the deleted-asset check. List.Contains compares
                ' case-sensitively, so an entry matches only a name spelled exactly the same way.
                Dim checklist As New List(Of String) From {
                    "showWatchlist",
                    "showSiteNavigator",
                    "SiteSelectionNotification",
                    "SegmentSelectionNotification",
                    "AssetSelectionNotification",
                    "showEACManager",
                    "showHistorian"
                }
                ' Client mode never runs the deleted-asset check.
                If Not (_refs.UI.getAppMode = AppMode.Client Or checklist.Contains(interface_name)) Then
                    Try

                        ' A count of zero for site_uuid means the selected asset no longer exists
                        ' on the server.
                        Dim cnt As Integer = _refs.Pdo.getAssetCount("", site_uuid)
                        ' When the asset is gone, the user is told. The site navigator folder is
                        ' reloaded if that form is open, and the request is abandoned.
                        If cnt = 0 Then
                            Dim msg As String = MultiLang.Translate("This Asset has been deleted")
                            Dim title As String = MultiLang.Translate("Deleted Asset")
                            MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            'update site navigator
                            Try
                                ' The reload uses the segment site and segment UUID worked out at
                                ' the top of methodInterface.
                                If clsFormRef.FormSiteNavigator IsNot Nothing Then
                                    msg = MultiLang.Translate("Refreshing Site Folder")
                                    title = MultiLang.Translate("Refreshing Site")
                                    MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    clsFormRef.FormSiteNavigator.ReloadFolder(segment_site, segment_uuid, False)
                                End If
                            Catch ex As Exception
                                'this is for any implementations that are using the behaviour so the selected tab is not within the AssetManager or that the Site_Navigator is not open
                                Debug.DisplayError(ex, "")
                                ' The rethrown error is caught by the outer Catch, so after
                                ' DisplayError the user also sees the server-connection warning
                                ' and Nothing is returned.
                                Throw ex
                            End Try

                            Return Nothing
                        End If
                    Catch ex As Exception
                        ' Any failure in the count query or the reload ends the request here
                        ' instead of propagating to the caller.
                        InformUser.Warning(MultiLang.Translate("Could not gather information on the Asset."), MultiLang.Translate("Server connection"))
                        Return Nothing
                    End Try

                End If
            End If

            ' Lower-cased, so any capitalisation of "showeamschedule" enters this block. This
            ' includes requests that came through the special-case path.
            If interface_name.ToLower = "showeamschedule" Then
                Dim title As String = MultiLang.Translate("Scheduler")
                ' Any appmode other than 4 gets a warning and Nothing is returned.
                If Not _refs.UI.appmode = 4 Then
                    Dim msg As String = MultiLang.Translate("Scheduler is only available on Network Desktop")
                    MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return Nothing
                End If
                ' The EAC flag is set lazily. If it is not set yet, numEAC is read back after
                ' getEACList, and a count above 0 turns the flag on for the active selection, so
                ' later calls skip this query.
                If Not _refs.ActiveSelection.isEACEnabled Then
                    Dim numEAC As String = "0"
                    _refs.Pdo.getEACList("", "", "", True, numEAC)
                    If CInt(numEAC) > 0 Then
                        _refs.ActiveSelection.isEACEnabled = True
                    End If
                End If
                ' A link counts as present when the connection uses web services or the EAC flag
                ' is set. Otherwise an information box is shown and nothing runs.
                Dim noBelmemexEyeLink As Boolean = True
                If _refs.Pdo.connectToken.isWebServices Then
                    noBelmemexEyeLink = False
                Else
                    If _refs.ActiveSelection.isEACEnabled Then
                        noBelmemexEyeLink = False
                    End If
                End If
                If noBelmemexEyeLink Then
                    MessageBox.Show(MultiLang.TranslateFormat("PdMAEYE required for this function{0}{0}https://www.vendor.example/products/eye/", Environment.NewLine), title, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, "https://www.vendor.example/products/eye/", "")
                    Return Nothing
                Else
                    ' Folders are refused. Only an asset or a segment node can pass.
                    If Not activeSelection.segment.isFolder Then

                        Dim connectionInfo As New DataSet

                        ' An asset is looked up by its UUID in the third position and a segment by
                        ' its UUID in the first. Any other node type gets a selection-mismatch
                        ' message.
                        If activeSelection.NodeType = "asset" Then
                            connectionInfo = _refs.Pdo.getSegmentConnectionInfo(, , site_uuid, False)
                        ElseIf activeSelection.NodeType = "segment" Then
                            connectionInfo = _refs.Pdo.getSegmentConnectionInfo(segment_uuid, , , False)
                        Else
                            InformUser.Info(MultiLang.Translate("Please select a segment"), MultiLang.Translate("Selection mismatch"))
                            Return Nothing
                        End If
                        ' This uses the same linked test as the guard above: the first row must
                        ' have a non-empty eam_uuid or sched_config_uuid.
                        If String.IsNullOrEmpty(connectionInfo.Tables(0).Rows(0)("eam_uuid").ToString()) = False Or String.IsNullOrEmpty(connectionInfo.Tables(0).Rows(0)("sched_config_uuid").ToString()) = False Then
                            Return RunInterfaceMethods(interface_name, incoming_method_interface_objects)
                        Else
                            Dim msg As String = MultiLang.Translate("This segment has no PdMAEYE's linked to it now or prior")
                            Dim msgTitle As String = MultiLang.Translate("PdMAEYE Connection")
                            InformUser.Info(msg, msgTitle)

                            Return Nothing
                        End If
                    Else
                        InformUser.Info(MultiLang.Translate("Please select a segment"), MultiLang.Translate("Selection mismatch"))
                        Return Nothing
                    End If
                End If
            End If
            ' Every request that passed the checks above is dispatched here, including the
            ' special-case names.
            Return RunInterfaceMethods(interface_name, incoming_method_interface_objects)
        End Function

#Region "generate UI interface"
        ''' <summary>
        ''' This method returns a FormEAC_SCMConfigurationAdvanced.
        ''' </summary>
        ''' <param name="ref_obj"></param>
        ''' <param name="channel_uuid"></param>
        ''' <param name="scm_dataset"></param>
        ''' <param name="eac_uuid"></param>
        ''' <param name="correct_displayed_data"></param>
        ''' <param name="asset_uuid"></param>
        ''' <param name="asset_org_site"></param>
        ''' <param name="has_drive"></param>
        ''' <returns></returns>
        Public Function getSCMConfigForm(ref_obj As ReferenceObjects, channel_uuid As String, scm_dataset As DataSet, eac_uuid As String, correct_displayed_data As Boolean, asset_uuid As String, asset_org_site As String, has_drive As Boolean) As FormEAC_SCMConfigurationAdvanced
            ' Passes the arguments through to the form's constructor unchanged; the CType calls
            ' convert each value to the type it already has. The final constructor argument is
            ' always Nothing.
            Return New FormEAC_SCMConfigurationAdvanced(ref_obj, CType(channel_uuid, String), CType(scm_dataset, DataSet), CType(eac_uuid, String), CType(correct_displayed_data, Boolean), CType(asset_uuid, String), CType(asset_org_site, String), CType(has_drive, Boolean), Nothing)
        End Function

        ''' <summary>
        ''' Opens the EAM test schedule form for the segment selected in the UI, but only if that
        ''' segment already has measurement locations.
        ''' </summary>
        Public Function showEAMSchedules() As Boolean
            Dim l_data As New DataSet
            Dim intLinked As String = "0"
            ' intLinked starts as "0" and is read back after the call as the number of linked
            ' measurement locations for the segment.
            l_data = _refs.Pdo.getSegmentMeasLocation(_refs.UI.activeSelection.Segment.segment_uuid, "", False, True, intLinked)
            If CInt(intLinked) > 0 Then
                Dim eac_uuid As String = ""
                Dim l_dat As New DataSet
                l_dat = _refs.Pdo.getEACEAMOnSegmentList("", _refs.UI.activeSelection.Segment.segment_uuid)
                ' Uses the first EAC found on the segment. If the list is empty, eac_uuid stays ""
                ' and the form still opens.
                If l_dat.Tables(0).Rows.Count > 0 Then eac_uuid = l_dat.Tables(0).Rows(0)("eac_UUID").ToString()

                ' init(False) runs before Show(False); the form needs its setup done before it is
                ' displayed.
                Dim form As New FormEAC_EAMTestSchedules(_refs, eac_uuid, _refs.UI.activeSelection.Segment.segment_uuid)
                form.init(False)
                form.Show(False)
            Else
                ' With no linked measurement locations, the user is asked to link one instead of
                ' seeing an empty schedule.
                MessageBox.Show(MultiLang.TranslateFormat("This segment has no pre-existing Measurement Locations.{0}Please remedy this by linking a PdMAEYE to the segment.", Environment.NewLine), MultiLang.Translate("Missing Information"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Function


#End Region


        ''' <summary>
        ''' ByRef here only lets the payload's type be inspected; the argument is not reassigned.
        ''' </summary>
        Private Function IsReloadRefreshRequest(interface_name As String, ByRef incoming_method_interface_objects As Object) As Boolean
            If incoming_method_interface_objects IsNot Nothing Then
                ' A DataSet payload never counts as a reload request, even when the name matches.
                If incoming_method_interface_objects.GetType() IsNot GetType(System.Data.DataSet) Then
                    If interface_name = "ReloadFolderAndDisplayAsset" Then
                        Return True
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' The payload is converted to SegmentAndAssetInfo. Any failure, such as a wrong type or a
        ''' throwing reload, is swallowed, and methodInterface still returns Nothing.
        ''' </summary>
        Private Sub ReloadFolderAndAssets(ByRef incoming_method_interface_objects As Object)
            Try
                Dim data As SegmentAndAssetInfo = incoming_method_interface_objects
                ' With updateSelections False nothing happens. Otherwise the folder is reloaded
                ' first, and then the active selections are set to the reloaded asset.
                If data.updateSelections Then
                    _assetInterface.ReloadFolderAndDisplayAsset(data.AssetOrgSite, data.AssetUUID, data.SegmentSite, data.SegmentUUID)
                    _assetInterface.updateAssetActiveSelections(data.AssetOrgSite, data.AssetUUID, True, tree_form_type.none, "", "")
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' This is a case-insensitive substring test. For example, "SegmentSelectionNotification"
        ''' matches and "showSiteNavigator" does not.
        ''' </summary>
        Private Function IsSegmentRelated(interface_name As String) As Boolean
            If interface_name.ToLower.Contains("segment") Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Handles only the three exact segment-edit names. Any other name that contains "segment"
        ''' does nothing here, and every call returns Nothing.
        ''' </summary>
        Private Function RunSegmentModifications(interface_name As String)
            Try
                ' Exceptions from these edits are swallowed, so the caller gets Nothing whether or
                ' not the edit succeeded.
                Select Case interface_name
                    Case "removeSegment"
                        _assetInterface.removeSegment()
                    Case "editSegment"
                        _assetInterface.editSegment()
                    Case "moveSegment"
                        _assetInterface.moveSegment()
                End Select
            Catch ex As Exception

            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' The list is built on each call and matched exactly, so capitalisation must agree.
        ''' </summary>
        Private Function IsSpecialCase(interface_name As String) As Boolean
            Dim specialMethods As New List(Of String) From {
                "addModel",
                "addAsset",
                "addAssetFromModel",
                "addSegment",
                "addFolder",
                "closecomponent",
                "getUserPrefs",
                "getDefaultSite",
                "manageTemplates",
                "moveSegment",
                "showSearch",
                "showPlant",
                "showInitialPlant",
                "siteCondition",
                "showSearchAtStartup",
                "showModelManager",
                "showCalFileManager",
                "showSearchPreferences",
                "showConsolidatedView",
                "showModelNamePlate",
                "showManualMtapOverride",
                "showMtapConfiguration",
                "mtap.setupMtapBeforeTest"
            }
            ' Multi-select mode makes every request special, whatever its name.
            If specialMethods.Contains(interface_name) Or activeSelection.isMultiSelectMode Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' This method handles the nuts and bolts of any call originating from outside this assembly.
        ''' </summary>
        ''' <param name="interface_name"></param>
        ''' <param name="argument_object"></param>
        ''' <returns></returns>
        Private Function RunInterfaceMethods(interface_name As String, Optional ByRef argument_object As Object = Nothing) As Object
            ' Each case calls one AssetInterface or form method. A name with no matching case does
            ' nothing and returns Nothing.
            Select Case interface_name
                Case "assetSummary"
                    ' The summary is opened only once; later requests bring the existing window to
                    ' the front and make it visible.
                    If clsFormRef.AssetSummary Is Nothing Then
                        _assetInterface.assetSummary(True, True)
                    Else
                        clsFormRef.AssetSummary.BringToFront()
                        clsFormRef.AssetSummary.Visible = True
                    End If
                Case "assignToAssetSubmenu"
                    _assetInterface.setAssetManagerCheckBoxes(argument_object)

                Case "showInitialPlant"
                    _assetInterface.ShowDefaultStartupForms()

                Case "showSiteNavigator"
                    _assetInterface.showSiteNavigator(False)

                Case "editNamePlate"
                    _assetInterface.editNamePlate()

                Case "editNamePlateFromReport"
                    ' The payload is converted to showTestHistoryByTestTypeAndSectionInterface,
                    ' and its site, database and type fields pick the nameplate to edit.
                    Dim args As showTestHistoryByTestTypeAndSectionInterface = argument_object
                    _assetInterface.editNamePlate(args.AssetOrgSite, args.as_db_site, args.as_db_id, args.as_Type_Code, args.AssetUUID)

                Case "showhealthlevel"
                    _assetInterface.ShowHealthLevel()

                Case "showTestHistory"
                    _assetInterface.showTestHistory()

                Case "showEACTestHistory"
                    _assetInterface.showEACTestHistory()

                Case "showCase1TrendPlot"
                    ' A segment without an attached EAM gets a message, and the request returns
                    ' False.
                    If Not activeSelection.segment.hasEAMAttached Then
                        Dim msgBoxTitle As String = MultiLang.Translate("Segment Selected")
                        Dim msg As String = MultiLang.Translate("This segment has no PdMAEYE's linked to it")

                        InformUser.Info(msg, msgBoxTitle)
                        Return False
                    End If
                    ' The open navigator (registered with the bus) queues the task and takes the EAC's answer.
                    Dim f = If(clsFormRef.FormSiteNavigator, New FormSiteNavigator(_refs))
                    ' The EAC is found through the segment's EAM: the first row of the EAM-on-EAC
                    ' list supplies eac_uuid.
                    Dim eamUUID As String = _refs.UI.activeSelection.Segment.eamUUID.ToString
                    Dim eamOnEac As DataSet = _refs.Pdo.getEAMOnEACList(eamUUID)
                    Dim eacUUID As String = eamOnEac.Tables(0).Rows(0)("eac_uuid").ToString
                    ' The task queue for that EAC is searched. Any row returned means a trend plot
                    ' is already in progress.
                    Dim ts As DataSet = _refs.Pdo.getEACTaskQueueWithNoDataValue("", eacUUID, "", "", "0", False, "", "", False, False, "10", "", False, "")
                    If ts IsNot Nothing Then
                        If ts.Tables(0).Rows.Count >= 1 Then
                            Dim agent As String = "User"
                            ' The first task's agent_uuid is used to look up a logon name. If none
                            ' is found, the label stays "User".
                            Dim ds As DataSet = _refs.Pdo.getBelmemexAgentList(ts.Tables(0).Rows(0)("agent_uuid").ToString)

                            If ds IsNot Nothing Then
                                If ds.Tables(0).Rows.Count >= 1 Then
                                    agent = "User" & " (" & ds.Tables(0).Rows(0)("Logon").ToString() & ")"
                                End If
                            End If

                            ' gmt_last_updated is parsed as a date and converted to local time for
                            ' display. The request then returns False without starting another
                            ' plot.
                            MessageBox.Show(MultiLang.TranslateFormat("{0} has already started a trend plot{1}Started: {2}{1}{1}Please wait until this trend plot is loaded and try again.", agent, Environment.NewLine, Date.Parse(ts.Tables(0).Rows(0)("gmt_last_updated").ToString).ToLocalTime.ToString()), MultiLang.Translate("Trend Plot"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return False
                        End If
                    End If
                    ' Runs on the navigator chosen at the top of this case: the open one, or a
                    ' newly constructed one.
                    f.Case1TrendPlotPackage()
                Case "get_test_history_simple"
                    ' The payload must be indexable; elements 0 and 1 go to the call, and the
                    ' history it returns is passed back to the caller.
                    Return _assetInterface.GetSimpleTestHistory(argument_object(0), argument_object(1))

                Case "getTestHistorySimpleByTestTypeAndSectionInterface"
                    ' Element 0 of the payload supplies the asset site and UUID for the identifier
                    ' and is also passed whole as the third argument.
                    Dim identifier As New ZenroLin.SelectionIdentifier With {
                        .AssetOrgSite = argument_object(0).AssetOrgSite,
                        .AssetUUID = argument_object(0).AssetUUID
                    }
                    Return _assetInterface.GetSimpleTestHistoryByTestTypeAndSection(identifier, argument_object(1), argument_object(0))

                Case "showCount"
                    _assetInterface.showCount()

                Case "showWarningSettings"
                    _assetInterface.showWarningSettings(True, "", "", "", "", "", "")

                Case "showWarningSettingsButton"
                    _assetInterface.showWarningSettingsButton()

                Case "templateWarningSettingsAsset"
                    _assetInterface.templateWarningSettingsAsset()

                Case "assignWarningsToAsset"
                    _assetInterface.assignWarningsToAsset()

                Case "testSelection"

                    ' Without a numeric argument (the menu hands its items) the selection mode
                    ' defaults to 1. The EAM variant below always uses 2.
                    If IsNumeric(argument_object) Then
                        _assetInterface.testSelection(argument_object)
                    Else
                        _assetInterface.testSelection(1)
                    End If

                Case "EAMtestSelection"
                    _assetInterface.testSelection(2)

                Case "testSelectionSkipMtap"
                    ' Any non-Nothing payload is passed as it is, without the numeric check used
                    ' for testSelection. With no payload, the mode is 1.
                    If Not argument_object Is Nothing Then
                        _assetInterface.testSelectionSkipMtap(argument_object)
                    Else
                        _assetInterface.testSelectionSkipMtap(1)
                    End If


                Case "simpleTestSelection"
                    _assetInterface.SimpleTestSelection()


                Case "editTempWarningSettingsAsset"
                    _assetInterface.editTempWarningSettingsAsset()

                Case "manageTemplates"
                    _assetInterface.manageTemplates()

                Case "showSearch"
                    _assetInterface.showSearch()

                Case "showSearchAtStartup"
                    _assetInterface.showSearchAtStartup()

                Case "showSearchPreferences"
                    _assetInterface.ShowSimpleSearchOptions()

                Case "showConsolidatedView"
                    ' Expects a two-element array holding a DataSet and a second value. Anything
                    ' else opens the view with Nothing and -1.
                    If argument_object IsNot Nothing AndAlso argument_object.length = 2 Then
                        Dim ds As DataSet = argument_object(0)
                        _assetInterface.ShowConsolidatedView(ds, argument_object(1))
                    Else
                        _assetInterface.ShowConsolidatedView(Nothing, -1)
                    End If

                Case "showAdvancedSearch"
                    _assetInterface.showAdvancedSearch()
                Case "getAssetPathFromTree"
                    _assetInterface.showAdvancedSearch()

                Case "getDefaultSite"
                    Return _assetInterface.GetDefaultSite()

                Case "siteCondition"
                    If clsFormRef.SiteCondition Is Nothing Then
                        _assetInterface.siteCondition(True)
                    Else
                        clsFormRef.SiteCondition.BringToFront()
                    End If

                Case "showMtapConfiguration"
                    _assetInterface.showMtapConfiguration()

                Case "showWatchList"
                    _assetInterface.showWatchList(False)
                Case "showWatchListLocal"
                    If clsFormRef.FormWatchList Is Nothing Then
                        _assetInterface.showWatchListLocal(True)
                    Else
                        clsFormRef.FormWatchList.BringToFront()
                    End If
                Case "updateWatchList"
                    _assetInterface.updateWatchList()
                Case "showModelManager"
                    _assetInterface.showModelManager()

                Case "addModel"
                    _assetInterface.addModel()

                Case "addAsset"
                    If argument_object IsNot Nothing Then
                        ' Only a String payload is forwarded; any other type, or none, adds the
                        ' asset with Nothing.
                        If argument_object.GetType() Is GetType(String) Then
                            _assetInterface.addAsset(argument_object)
                        Else
                            _assetInterface.addAsset(Nothing)
                        End If
                    Else
                        _assetInterface.addAsset(Nothing)
                    End If

                Case "removeAsset"
                    _assetInterface.removeAsset()

                Case "moveAsset"
                    _assetInterface.moveAsset()

                Case "copyAsset"
                    _assetInterface.copyAsset()

                Case "addSegment"
                    _assetInterface.addSegment()

                Case "addFolder"
                    _assetInterface.addFolder()

                Case "moveSegment"
                    _assetInterface.moveSegment()

                Case "removeSegment"
                    _assetInterface.removeSegment()


                Case "editSegment"
                    _assetInterface.editSegment()

                Case "editNamePlateByAssetSummary"
                    Dim sum_data As New DataSet
                    ' The asset summary is fetched for the asset currently selected in the UI and
                    ' then passed to the nameplate editor.
                    sum_data = _refs.Pdo.getBelmeMexAssetSummaryList(_refs.UI.activeselection.asset.asset_org_site, _refs.UI.activeselection.asset.asset_UUID)
                    _assetInterface.editNamePlateByAssetSummary(sum_data)

                Case "showTestHistoryByTestTypeAndSectionInterface"
                    _assetInterface.showTestHistoryByTestTypeAndSectionInterface(argument_object)

                Case "showTestRawData"
                    _assetInterface.ShowTestRawData(argument_object)

                Case "setTestHistoryActiveSelection"
                    Dim args As TestHistoryActiveSelection = argument_object
                    _assetInterface.SetTestHistoryActiveSelection(args.AssetOrgSite, args.AssetUUID, args.as_db_site, args.as_db_id, args.as_Type_Code, args.date_time, args.belmemex_as_sect_id, args.belmemex_as_sect_name, args.belmemex_class_name, args.test_name, args.test_type_id)

                Case "mergeAssetDialogBox"
                    _assetInterface.mergeAsset()

                Case "getSpreadForReport", "getSpreadForDetailReport"
                    ' "getSpreadForReport" and "getSpreadForDetailReport" share one handler, and
                    ' the result is returned to the caller.
                    Dim spread = _assetInterface.getSpreadForDetailReport(argument_object)
                    Return spread

                Case "updateAssetActiveSelections"
                    ' The segment overrides applied in methodInterface are not used here; only the
                    ' payload's asset site and UUID are forwarded.
                    Dim data As SegmentAndAssetInfo = argument_object
                    _assetInterface.updateAssetActiveSelections(data.AssetOrgSite, data.AssetUUID, True, tree_form_type.none, "", "")

                Case "AssetChange"
                    _assetInterface.AssetChange(tree_form_type.none)

                Case "AssetSelectionNotification"
                    _assetInterface.AssetSelectionNotification(argument_object)

                Case "SegmentSelectionNotification"
                    _assetInterface.SegmentSelectionNotification(tree_form_type.none, "")
                Case "SiteSelectionNotification"
                    _assetInterface.SiteSelectionNotification(tree_form_type.none)
                Case "ReloadFolderAndDisplayAsset"
                    Dim data As SegmentAndAssetInfo = argument_object
                    _assetInterface.ReloadFolderAndDisplayAsset(data.AssetOrgSite, data.AssetUUID, data.SegmentSite, data.SegmentUUID)
                Case "showTestHistoryByTestTypeInterface"
                    Dim data As showTestHistoryByTestTypeAndSectionInterface = argument_object
                    _assetInterface.showTestHistoryByTestTypeInterface(data.AssetOrgSite, data.AssetUUID, data.as_db_site, data.as_db_id, data.as_Type_Code, data.AssetName, CInt(data.techTypeId), CInt(data.test_type_id), CInt(data.belmemex_as_sect_id))
                Case "RefreshAndUpdateInfo"
                    ' Refreshes test history, the navigator's last tests and the watch list in
                    ' that order. The next case is the same but leaves out the watch list.
                    _assetInterface.RefreshTestHistory(argument_object)
                    _assetInterface.RefreshSiteNavigatorLastTestsTaken(argument_object)
                    _assetInterface.RefreshWatchlist(argument_object)
                Case "RefreshAndUpdateInfoWithoutWatchlist"
                    _assetInterface.RefreshTestHistory(argument_object)
                    _assetInterface.RefreshSiteNavigatorLastTestsTaken(argument_object)
                Case "showTestLocSelection"
                    ' Three payload elements are forwarded, and the form's answer is returned as
                    ' True or False.
                    Dim dab = _assetInterface.ShowTestLocSelectionForm(argument_object(0), argument_object(1), argument_object(2))
                    If dab Then
                        Return True
                    Else
                        Return False
                    End If
                Case "showModelWarningSettings"
                    _assetInterface.showModelWarningSettings(True, "", "", "", "", "", "", "")
                Case "showGlobalWarningSettings"
                    _assetInterface.showGlobalWarningSettings(True, "", "", "", "", "", "")
                Case "testSetupChanged"
                    _assetInterface.RefreshTestSetup(argument_object)
                Case "modelWarningSettingsAsset"
                    _assetInterface.modelWarningSettingsAsset(True, "", "", "", "", "", "")
                Case "warningsettings"
                    _assetInterface.setAssetManagerWarningSettings(argument_object)
                Case "addAssetFromModel"
                    _assetInterface.addAssetFromModel()
                Case "showModelNamePlate"
                    _assetInterface.showModelNamePlate(argument_object)
                Case "showManualMtapOverride"
                    _assetInterface.showManualMtapOverride()
                Case "mtap.setupMtapBeforeTest"
                    ' Outside the M-series the request returns False without touching MTAP
                    ' hardware.
                    If _refs.isMSeries Then
                        Dim shouldVerifyMtapLinkBeforeTest As Boolean = False
                        If argument_object IsNot Nothing Then
                            ' Element 0 of the payload, when present, decides whether linking is
                            ' verified before the test. Without a payload it defaults to False.
                            shouldVerifyMtapLinkBeforeTest = argument_object(0)
                        End If

                        Dim mtapLinker As New BelteDor.Hardware.MTAP.MtapWorkflow(_refs)
                        ' With no MTAP connected, nothing is selected and the request still
                        ' returns True.
                        If mtapLinker.IsAnMtapConnected Then
                            mtapLinker.IssueAssetSelectionForLinkedAsset()
                            ' With verification requested, its result is returned instead of True.
                            If shouldVerifyMtapLinkBeforeTest = True Then Return mtapLinker.VerifyPreTestLinking()
                        End If
                        Return True
                    Else
                        Return False
                    End If
                Case "mtap.enterMtapManually"
                    Dim mtapManual As New MtapManualEntry()
                    ' Pre-fills the dialog with element 0 of the payload when that element is not
                    ' Nothing.
                    If argument_object(0) IsNot Nothing Then
                        mtapManual.EnteredMtapId = argument_object(0)
                    End If
                    ' OK returns the entered MTAP id; any other result returns 0.
                    Dim result As DialogResult = mtapManual.ShowDialog()
                    If result = DialogResult.OK Then
                        Return mtapManual.EnteredMtapId
                    Else
                        Return 0
                    End If


                Case "mtap.Configuration"
                    ' A single MtapLinkDbInterface object is passed to the controller for both of
                    ' its link-store arguments.
                    Dim mtapLinks As IMtapLinkDataStore = New MtapLinkDbInterface(_refs)
                    Dim mtapConfig As New MtapConfigurationController(_refs, mtapLinks, mtapLinks)
                    Dim configView As New MtapConfiguration(_refs, mtapConfig, False)
                    Dim result = configView.ShowDialog()
                    ' Returns True only when the configuration dialog closes with OK.
                    If result = DialogResult.OK Then
                        Return True
                    End If
                    Return False

                Case "showEACManager"
                    _assetInterface.showEACManager()
                Case "showEAMLiveStatus"
                    _assetInterface.showEAMLiveStatus()
                Case "showHistorian"
                    _assetInterface.showHistorian()
                Case "showeamschedule"
                    showEAMSchedules()

            End Select
            Return Nothing
        End Function


        ''' <summary>
        ''' Reads through _refs on every access, so it always reflects the current selection and
        ''' requires setUiRef to have run.
        ''' </summary>
        Private ReadOnly Property activeAsset() As selection.Asset
            Get
                Return _refs.ActiveAsset
            End Get
        End Property

        ''' <summary>
        ''' Like activeAsset, this is read live from _refs. methodInterface and its helpers read the
        ''' node type, the segment and multi-select mode from it.
        ''' </summary>
        Private ReadOnly Property activeSelection() As selection.ActiveSelection
            Get
                Return _refs.ActiveSelection
            End Get
        End Property

        ''' <summary>
        ''' Updates the shared assemblyLocation and pushes it into AssetInterface; the value cannot
        ''' be read back from this property.
        ''' </summary>
        Public WriteOnly Property setLocation As String
            Set(value As String)
                assemblyLocation = value
                _assetInterface.setLocation = assemblyLocation
            End Set
        End Property

        Public Sub setPdoRef(ByRef pdo As Object)
        End Sub


        ''' <summary>
        ''' Subscribes to AssetSelectionEvents.Changed as soon as the object exists, before
        ''' setUiRef. The handler uses only _assetInterface, which is already set by then.
        ''' </summary>
        Public Sub New()
            AddHandler AssetSelectionEvents.Changed, AddressOf AssetSelectionChangedHandler
        End Sub


        ''' <summary>
        ''' Builds _refs from the UI object and gives AssetInterface the same UI reference. This
        ''' must run before methodInterface, because every selection check reads _refs.
        ''' </summary>
        Public Sub setUiRef(ByRef UI As Object)
            _refs = ReferenceObjects.CreateReferenceObject(UI)

            _assetInterface.setUiRef(UI)
        End Sub
        ''' <summary>
        ''' Each asset-selection change updates AssetInterface's active selections from the event's
        ''' asset site and UUID, using the same arguments as the "updateAssetActiveSelections"
        ''' request.
        ''' </summary>
        Private Sub AssetSelectionChangedHandler(ByVal sender As Object, ByVal args As AssetSelectedChangedEventArgs)

            ' handle event
            _assetInterface.updateAssetActiveSelections(args.Asset.AssetOrgSite, args.Asset.AssetUUID.ToString, True, tree_form_type.none, "", "")

        End Sub
        Public WriteOnly Property setReportRef
            Set(value)

            End Set
        End Property

    End Class
End Namespace
