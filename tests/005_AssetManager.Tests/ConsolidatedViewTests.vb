''' <summary>The Consolidated View (Assets menu): the selected assets' model and warning assignment, one row each.</summary>
Public Class ConsolidatedViewTests

    <Fact>
    Public Sub ConsolidatedView_ListsTheSelectedAssetWithItsWarningAssignment()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.procstruct_layout, Global.belmemex.util.agentRightsEnum.asset_maint)
            Dim folder = program.NewFolder("Line 5")
            Dim asset_uuid = program.NewAsset("Motor 3", folder)
            program.NewAsset("Motor 4", folder)
            ' Motor 3 takes its warnings from the site's template "Plant motors", not its own (lc_aa_local_as 0).
            program.Exec("insert into aa_user_global (user_g_aa_id, belmemex_as_type_id, tmp_name, rstat_type_code) values (7, 1, 'Plant motors', 1)")
            program.Exec("update asset set lc_aa_tmp_id = 7, lc_aa_local_as = '0' where UUID = @a", "@a", Guid.Parse(asset_uuid))
            Dim listed As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.OpenNavigatorAtSite()
                    ' The user chooses the motor (the selection event the navigator's list and the Analyst GUI raise).
                    ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                        .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
                    Application.DoEvents()
                    ' Assets > Consolidated View, as the main window's menu runs it.
                    program.Form.executeMethod("showConsolidatedView", "AssetManager")
                    Application.DoEvents()
                    Dim view = ProgramBehindTheCheck.OpenForm("FormConsolidatedView")
                    Dim spread = ProgramBehindTheCheck.Member(view, "fpList")
                    Dim sheet = spread.ActiveSheet
                    Dim rows As New List(Of String)
                    For row = 0 To sheet.RowCount - 1
                        Dim cells As New List(Of String)
                        For column = 0 To 4
                            cells.Add(CStr(sheet.Cells(row, column).Text))
                        Next
                        rows.Add(String.Join("|", cells))
                    Next
                    listed = rows.ToArray
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            ' The selected motor only, with its template, how its warnings are assigned and its type.
            Assert.Equal({"Motor 3|Plant motors|Template|Global|Induction Motor"}, listed)
        End Using
    End Sub

    ''' <summary>
    ''' Both motors of a folder selected in the navigator, the view opened from the menu and opened again (which lists the
    ''' active selection anew), then one motor removed from the view's list: the active selection keeps both.
    ''' </summary>
    <Fact>
    Public Sub ConsolidatedView_AssetRemovedAfterRefresh_LeavesTheActiveSelection()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.procstruct_layout, Global.belmemex.util.agentRightsEnum.asset_maint)
            Dim folder = program.NewFolder("Line 5")
            program.NewAsset("Motor 3", folder)
            program.NewAsset("Motor 4", folder)
            Dim listed As Integer
            MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 5")
                    ' Edit > Select All in the navigator: both motors become the selection.
                    CType(ProgramBehindTheCheck.Member(navigator, "SelectAllToolStripMenuItem"), ToolStripMenuItem).PerformClick()
                    Application.DoEvents()
                    program.Form.executeMethod("showConsolidatedView", "AssetManager")
                    Application.DoEvents()
                    program.Form.executeMethod("showConsolidatedView", "AssetManager")
                    Application.DoEvents()
                    ' The user selects the first row of the list, then Remove.
                    Dim view = ProgramBehindTheCheck.OpenForm("FormConsolidatedView")
                    ProgramBehindTheCheck.Member(view, "fpList").ActiveSheet.AddSelection(0, 0, 1, 1)
                    ProgramBehindTheCheck.Click(view, "btnRemoveFromSelection")
                    listed = ProgramBehindTheCheck.Member(view, "fpList").ActiveSheet.RowCount
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal(1, listed)
            Assert.Equal(2, program.Form.activeSelection.UIMultiSelectionDataSet.Tables(0).Rows.Count)
        End Using
    End Sub

End Class
