' Decides whether a test-selection window may open for the current selection, then opens the
' matching one. Display and SkipMTapAndDisplay work out whether the selection is a segment with an
' EAM attached and ask AbilityToTest for permission. They then route either to the EAM channel
' selection or to the asset test selection. Each opening path loads two datasets through Pdo,
' stops with a message when either is Nothing, and stores the built form in
' clsFormRef.TestSelection before registering it. DisplaySimple skips AbilityToTest, applies its
' own rights check and opens the simplified form.
Imports belmemex.util
Imports belmemex.util.selection
Imports BelteDor
Namespace belmemex.assetmanager.tests
Public Class TestSelection

    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Created once in the constructor from the same references and reused by both Display and
    ''' SkipMTapAndDisplay.
    ''' </summary>
    Private testAbility As BelteDor.AbilityToTest

    Public Sub New(ByRef references As ReferenceObjects)
        _refs = references
        testAbility = New AbilityToTest(references)
    End Sub

    Public Sub DisplaySimple()

        Dim ds_test_selection_temp As DataSet
        Dim asset_org_site As String
        Dim asset_UUID As String
        Dim ds_setup As DataSet
        Dim test_sel As simplified.FormTestSelectionSimple
        ' In View mode the rights check is skipped; in every other mode checkRights(1, "") must
        ' pass or the method stops.
        If ActiveSelection.appMode = AppMode.View Then
        Else
            If Not ActiveSelection.agentrights.checkRights(1, "") Then
                InformUser.Info(MultiLang.Translate("You do not have sufficient rights to perform tests."), MultiLang.Translate("Insufficient Rights"))
                Exit Sub
            End If
        End If
        asset_UUID = ActiveAsset.asset_UUID
        asset_org_site = ActiveAsset.asset_org_site
        ' This path has no selected-asset check and uses the active asset's UUID as it is.
        ds_test_selection_temp = _refs.Pdo.getBelmeMexTechSummaryByAssetList(asset_UUID, True)
        If ds_test_selection_temp Is Nothing Then
            InformUser.ProgramError(MultiLang.Translate("No Test Selection data."), MultiLang.Translate("Test Selection"))
            Exit Sub
        End If
        ds_setup = _refs.Pdo.getTestSetupDatasetByAsset(asset_org_site, asset_UUID)
        If ds_setup Is Nothing Then
            InformUser.ProgramError(MultiLang.Translate("No Test Selection data."), MultiLang.Translate("Test Selection"))
            Exit Sub
        End If
        ' AcceptChanges marks the setup rows as unchanged, so only edits made in the form
        ' afterwards count as pending changes.
        ds_setup.AcceptChanges()
        test_sel = New simplified.FormTestSelectionSimple(_refs)
        test_sel.References = _refs
        test_sel.FormInitialize(ds_test_selection_temp, ds_setup)
        clsFormRef.TestSelection = test_sel
        _refs.UI.addform(test_sel)
        ' The form is shown modeless and added to the UI host; this path makes no openFormData
        ' entry.
        test_sel.Show(False)
        test_sel.BringToFront()

    End Sub

    Private Sub OpenTestSelection(ByRef tech_type_to_load As Integer)

        Dim ds_test_selection_temp As DataSet
        Dim ds_setup As DataSet
        Dim test_sel_ As FormTestSelection

        Try


            Dim asset_org_site As String = ActiveAsset.asset_org_site
            Dim asset_UUID As String = ActiveAsset.asset_UUID

            ' Because of And, both conditions must hold for the method to stop. An empty UUID
            ' equals Nothing in VB, so "" with NodeType "folder" stops here, but "" with NodeType
            ' "asset" continues.
            If asset_UUID = Nothing And ActiveSelection.NodeType <> "asset" Then
                InformUser.NoAssetSelected(MultiLang.Translate("Test Selection"), "You must first select an asset!")
                Exit Sub
            End If
            ds_test_selection_temp = _refs.Pdo.getBelmeMexTechSummaryByAssetList(asset_UUID, True)

            If ds_test_selection_temp Is Nothing Then
                InformUser.ProgramError(MultiLang.Translate("No Test Selection data."), MultiLang.Translate("Test Selection"))
                Exit Sub
            End If

            ds_setup = _refs.Pdo.getTestSetupDatasetByAsset(asset_org_site, asset_UUID)

            If ds_setup Is Nothing Then
                InformUser.ProgramError(MultiLang.Translate("No Test Selection data."), MultiLang.Translate("Test Selection"))
                Exit Sub
            End If
            ds_setup.AcceptChanges()


            test_sel_ = New FormTestSelection(_refs)
            With test_sel_
                .asset_org_site = asset_org_site
                .asset_UUID = asset_UUID
                ' The caption becomes the form's existing text followed by the asset name, three
                ' spaces, the site, " : " and the UUID.
                .Text = .Text + ActiveAsset.name + "   " + asset_org_site + " : " + asset_UUID
                .FormInitialize(ds_test_selection_temp, ds_setup, tech_type_to_load)
            End With
            clsFormRef.TestSelection = test_sel_
            ' ShowDialog blocks, so the form is added to openFormData only after the dialog
            ' closes, under the title "Test History".
            clsFormRef.TestSelection.Showdialog()
            _refs.UI.openFormData.addForm(clsFormRef.TestSelection.GetHashCode, "Test History", clsFormRef.TestSelection)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.ProgramError(MultiLang.Translate("Error setting up test selection"), MultiLang.Translate("Test Selection"))
        End Try
    End Sub

    Private Sub OpenEAMTestSelection()
        Try
            Dim segment_site As String
            Dim segment_UUID As String
            Dim eam_uuid As String
            segment_site = ActiveSelection.segment.segment_site
            segment_UUID = ActiveSelection.segment.segment_uuid
            eam_uuid = ActiveSelection.segment.eamUUID.ToString

            ' The same And rule applies as in OpenTestSelection: the method stops only when the
            ' UUID is empty or Nothing and the node is not a segment.
            If segment_UUID = Nothing And ActiveSelection.NodeType <> "segment" Then
                InformUser.Info(MultiLang.Translate("No Segment selected"), MultiLang.Translate("PdMAEYE Test Selection"))
                Exit Sub
            End If

            Dim ds As DataSet = _refs.Pdo.getEAMList(eam_uuid)
            If Not ds Is Nothing Then
                If ds.Tables(0).Rows.Count > 0 Then
                    ' Only the first row of the first table is checked. A trimmed eam_status other
                    ' than "0", such as " 1 ", stops the method; a Nothing dataset or an empty
                    ' table lets it continue.
                    If ds.Tables(0).Rows(0).Item("eam_status").ToString.Trim <> "0" Then
                        InformUser.Info(MultiLang.TranslateFormat("The PdMAEYE Setup has been changed since last configuration.{0}Please check the PdMAEYE using the Controller Dashboard", Environment.NewLine),
                                        MultiLang.Translate("PdMAEYE Test Selection"))
                        Exit Sub
                    End If
                End If
            End If

            Dim ds_test_selection_temp As DataSet = _refs.Pdo.getChannelTestSetupDatasetBySegment(segment_UUID)
            If ds_test_selection_temp Is Nothing Then
                InformUser.ProgramError(MultiLang.Translate("No PdMAEYE Test Selection data."), MultiLang.Translate("PdMAEYE Test Selection"))
                Exit Sub
            End If
            ds_test_selection_temp.AcceptChanges()

            ' The asset type is read from the first row of this table; if the table has no rows,
            ' Rows(0) throws and the catch below reports the generic error.
            Dim asset_type_id As String = CStr(ds_test_selection_temp.Tables("q_belmemex_ts_channel_num_data_by_channel").Rows(0).Item("belmemex_as_type_id"))

            Dim ds_channel_setup As DataSet = _refs.Pdo.getBelmeMexChannelTechSummaryByAssetTypeList(asset_type_id)
            If ds_channel_setup Is Nothing Then
                InformUser.ProgramError(MultiLang.Translate("No PdMAEYE Test Selection data."), MultiLang.Translate("PdMAEYE Test Selection"))
                Exit Sub
            End If

            Dim test_sel As New FormEAMChannelTestSelection(_refs)
            With test_sel
                .segment_site = segment_site
                .segment_UUID = segment_UUID
                .Text = .Text + "   " + segment_UUID + " : " + segment_site
                ' The tech summary goes first and the setup second, the same order as the asset
                ' path, with the tech type fixed at 1.
                .FormInitialize(ds_channel_setup, ds_test_selection_temp, 1)
            End With
            clsFormRef.TestSelection = test_sel
            ' Shown modeless, so it is registered in openFormData at once, unlike the dialog in
            ' OpenTestSelection.
            clsFormRef.TestSelection.Show()
            _refs.UI.openFormData.addForm(clsFormRef.TestSelection.GetHashCode, "Test History", clsFormRef.TestSelection)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.ProgramError(MultiLang.Translate("Error setting up PdMAEYE Test selection"), MultiLang.Translate("PdMAEYE Test Selection"))
        End Try
    End Sub

    ''' <summary>
    ''' Passes True as the second argument to AbleToOpenTestSelection where Display passes False,
    ''' and applies neither the testing-mode check nor an outer Try. Both opening routines catch
    ''' their own errors.
    ''' </summary>
    Public Sub SkipMTapAndDisplay(Optional tech_type_to_load As Integer = 1) 'This is only called form MTap -> 5 Circles

        Dim hasEAMAttached As Boolean = False

        ' And evaluates both sides; an EAM flag counts only when the selected node is a segment.
        If ActiveSelection.segment.hasEAMAttached And ActiveSelection.NodeType = "segment" Then
            hasEAMAttached = True
        End If

        ' When AbleToOpenTestSelection returns False, nothing more happens here.
        If (testAbility.AbleToOpenTestSelection(tech_type_to_load, True, _refs.UI.isMSeries, _refs.UI.AllowedToRunTests, hasEAMAttached)) Then
            If hasEAMAttached Then
                OpenEAMTestSelection()
            Else
                OpenTestSelection(tech_type_to_load)
            End If
        End If

    End Sub

    Public Sub Display(Optional tech_type_to_load As Integer = 1)
        Try
            Dim hasEAMAttached As Boolean = False

            If ActiveSelection.segment.hasEAMAttached And ActiveSelection.NodeType = "segment" Then
                hasEAMAttached = True
            End If

            If (testAbility.AbleToOpenTestSelection(tech_type_to_load, False, _refs.UI.isMseries, _refs.UI.AllowedToRunTests, hasEAMAttached)) Then
                If hasEAMAttached Then

                    ' Only the EAM route requires testing mode; the asset route opens in any mode
                    ' the ability check accepts.
                    If ActiveSelection.appMode <> AppMode.testing Then
                        InformUser.Warning("Testing on BelmeMexEye is only available on Network Desktop", "BelmeMexEye Not allowed")
                        Exit Sub
                    End If

                    OpenEAMTestSelection()
                Else
                    OpenTestSelection(tech_type_to_load)
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.ProgramError(MultiLang.Translate("Error setting up test selection"), MultiLang.Translate("Test Selection"))
        End Try
    End Sub

    Private ReadOnly Property ActiveSelection As ActiveSelection
        Get
            Return _refs.ActiveSelection
        End Get
    End Property

    Private ReadOnly Property ActiveAsset As Global.belmemex.util.selection.Asset
        Get
            Return _refs.ActiveAsset
        End Get
    End Property

End Class
End Namespace
