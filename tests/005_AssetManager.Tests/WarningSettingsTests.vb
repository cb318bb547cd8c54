' Tests that open an asset's own warning settings from the site navigator, change or reject an
' alarm limit, and read the result back from the database. Each test seeds a folder and an asset
' through ProgramBehindTheCheck, then calls GiveOwnLimits so the asset holds stored limits before
' any window opens. MessageBoxAnswerer.Run drives the UI in its first lambda and answers each
' message box through its second. It returns the boxes shown as "caption|text" strings, and its
' optional third lambda sees each window that opens. Saved limits are checked by reading the
' aa_asset blob back into a DataSet with ReadXml.
Imports belmemex.util

''' <summary>An asset's own warning settings opened from the site navigator's asset list, over its type's global template, changed and saved.</summary>
Public Class WarningSettingsTests

    <Fact>
    Public Sub ShowWarningSettings_ChangedAlarmLimit_IsSavedToTheAsset_AndQueuedForTheFoldersEam()
        Using program As New ProgramBehindTheCheck()
            ' The same three rights are granted in every test of this file before the navigator is
            ' opened.
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.cLO)
            Dim folder = program.NewFolder("Line 5")
            ' The folder's EAM, of an EAC, as the EAM link window keeps them.
            Dim eam_uuid = Guid.NewGuid.ToString
            ' The folder's EAM link; the last assertion finds the queued task by this eam_uuid, so
            ' the two must match.
            program.Exec("insert into eam_on_segment (segment_UUID, eam_uuid, segment_site, rstat_type_code) values (@folder, @eam, @site, 1)", "@folder", folder, "@eam", eam_uuid, "@site", ProgramBehindTheCheck.SiteCode)
            ' The EAM's EAC row gets a fresh uuid that nothing reads back.
            program.Exec("insert into eam_on_eac (eam_UUID, eac_uuid) values (@eam, @eac)", "@eam", eam_uuid, "@eac", Guid.NewGuid.ToString)
            Dim asset_uuid = program.NewAsset("Motor 9", folder)
            ' Seeded before the window opens, so it shows the stored alarm "3" rather than an
            ' empty box.
            GiveOwnLimits(program, asset_uuid)
            Dim points As String() = Nothing
            Dim shown_alarm As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 5")
                    ProgramBehindTheCheck.AssetMenu(navigator, "Motor 9", "Show Warning Settings")
                    Dim window = ProgramBehindTheCheck.OpenForm("FormAssetAA")
                    ' Taken before any tab is clicked: the texts of every ListView item in the
                    ' window, in control order.
                    points = ListedItems(window).ToArray()
                    ' The user clicks the EMAX tab: its first point, the voltage imbalance, is shown.
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    Dim alarm = CType(ProgramBehindTheCheck.Member(window, "TextBoxAlarmAbove5"), TextBox)
                    shown_alarm = alarm.Text
                    ' "4" is inside the 0 to 100 range, so no "Invalid Number" box appears and the
                    ' only message is the update notice.
                    ProgramBehindTheCheck.TypeInto(alarm, "4")
                    ProgramBehindTheCheck.Click(window, "ButtonOK")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal({"Alert Alarm|Alert Alarm Settings have been Updated"}, shown)
            ' The EMAX points come after the MCE ones.
            Assert.Equal({"VoltLtLFundRMSImbal_13", "CurrentFundRMSImbal_47"}, points.Skip(points.Length - 2))
            Assert.Equal("3", shown_alarm)
            Dim saved As New DataSet
            saved.ReadXml(New MemoryStream(CType(program.Scalar("select data_value from aa_asset where asset_UUID = @uuid", "@uuid", Guid.Parse(asset_uuid)), Byte())))
            ' Single throws unless exactly one row matches; GiveOwnLimits stored "3" in this row,
            ' so "4" proves the edit was saved.
            Assert.Equal("4", saved.Tables(0).Select("belmemex_mloc_id = '82' and calc_type_id = '5'").Single()("value"))
            ' The EAM's task to take the asset's new limits (its request time a GMT date the queue takes).
            Dim task = CType(program.Scalar("select data_value from eac_task_queue where eam_uuid = @eam", "@eam", eam_uuid), Byte())
            ' The task blob is decoded as UTF-16 (Encoding.Unicode) and searched for the quoted
            ' command name.
            Assert.Contains("""updateAssetAlertAlarm""", Text.Encoding.Unicode.GetString(task))
        End Using
    End Sub

    <Fact>
    Public Sub ShowWarningSettings_OutOfRangeLimitEntered_KeepsTheStoredLimit()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.cLO)
            Dim folder = program.NewFolder("Line 6")
            Dim asset_uuid = program.NewAsset("Motor 10", folder)
            GiveOwnLimits(program, asset_uuid)
            Dim shown_after As String = Nothing
            ' Declared outside the lambdas so the message-box answerer can raise the focus loss on
            ' the same box.
            Dim alarm As TextBox = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 6")
                    ProgramBehindTheCheck.AssetMenu(navigator, "Motor 10", "Show Warning Settings")
                    Dim window = ProgramBehindTheCheck.OpenForm("FormAssetAA")
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    alarm = CType(ProgramBehindTheCheck.Member(window, "TextBoxAlarmAbove5"), TextBox)
                    ' The voltage imbalance takes 0 to 100.
                    ProgramBehindTheCheck.TypeInto(alarm, "500")
                    ' Read right after TypeInto returns, once the range message has been answered
                    ' and the box has taken back its stored value.
                    shown_after = alarm.Text
                    ProgramBehindTheCheck.Click(window, "ButtonOK")
                End Sub,
                Function(caption, text)
                    ' The range message takes the focus from the box, as on Windows.
                    If caption = "Invalid Number" Then GetType(Control).GetMethod("OnLostFocus", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(alarm, {EventArgs.Empty})
                    ' Every box, including "Invalid Number" once its focus loss has been raised,
                    ' is answered OK.
                    Return DialogResult.OK
                End Function)

            Assert.Equal({"Invalid Number|Value must be between 0 and 100"}, shown)
            ' Typing "500" leaves the box at the stored "3" rather than the rejected text.
            Assert.Equal("3", shown_after)
            Dim saved As New DataSet
            saved.ReadXml(New MemoryStream(CType(program.Scalar("select data_value from aa_asset where asset_UUID = @uuid", "@uuid", Guid.Parse(asset_uuid)), Byte())))
            ' Clicking OK after the rejection stores nothing new; the alarm row still holds "3".
            Assert.Equal("3", saved.Tables(0).Select("belmemex_mloc_id = '82' and calc_type_id = '5'").Single()("value"))
        End Using
    End Sub

    ''' <summary>
    ''' The Warning Settings item of the navigator's list menu (as the menu key opens it before a right-click has set it
    ''' up) opens the chosen asset's warning settings and nothing else: no add, move, edit, copy or delete of folders or assets.
    ''' </summary>
    <Fact>
    Public Sub WarningSettingsItem_OfTheListMenu_OpensOnlyTheWarningSettings()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.cLO)
            Dim folder = program.NewFolder("Line 7")
            Dim asset_uuid = program.NewAsset("Motor 11", folder)
            GiveOwnLimits(program, asset_uuid)
            ' The window types allowed to open: the navigator, the warning settings and the main
            ' form itself. Any other window counts as an unwanted action.
            Dim expected = {"FormSiteNavigator", "FormAssetAA", program.Form.GetType.Name}
            Dim others As New List(Of String)
            Dim window_opened As Boolean
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 7")
                    ' The row is selected without a right-click, so the menu items are still in
                    ' the state the menu key would find them in.
                    HistorianTests.ClickListRow(navigator, "Motor 11")
                    Dim menu = CType(ProgramBehindTheCheck.Member(navigator, "ContextMenu1"), ContextMenu)
                    menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Warning Settings").PerformClick()
                    ' Pumps the message queue so that the window the click opens exists before
                    ' OpenForm looks for it.
                    Application.DoEvents()
                    window_opened = ProgramBehindTheCheck.OpenForm("FormAssetAA") IsNot Nothing
                End Sub, Function(caption, text) DialogResult.Cancel,
                Sub(window)
                    If expected.Contains(window.GetType.Name) Then Return
                    others.Add(window.GetType.Name)
                    ' Closing the stray window stops it from blocking the run; its type name is
                    ' kept for the assertion.
                    window.Close()
                End Sub)

            Assert.Empty(shown)
            Assert.Empty(others)
            Assert.True(window_opened)
        End Using
    End Sub

    ''' <summary>The asset's own limits, as the add-asset window gives them from the type's global template (voltage imbalance: alert above 2, alarm above 3).</summary>
    Friend Shared Sub GiveOwnLimits(program As ProgramBehindTheCheck, asset_uuid As String)
        ' '1' marks the asset as using its own limits; assigning a template elsewhere sets this
        ' column to '0'.
        program.Exec("update asset set lc_aa_local_as = '1' where UUID = @uuid", "@uuid", asset_uuid)
        Dim limits = BelmemexDataset.GetAssetInnerAADataset()
        limits.Tables(0).Rows.Add(82, 5, 1, 1, "2", Nothing, Nothing, 1)
        ' Two rows of the inner dataset built by GetAssetInnerAADataset; the second holds the "3"
        ' that the tests read back as the alarm.
        limits.Tables(0).Rows.Add(82, 10, 5, 1, "3", Nothing, Nothing, 1)
        ' The dataset is stored as the bytes from General.DataSetToByteArray with lc_IsPending 0,
        ' the same blob the tests later parse with ReadXml.
        program.Exec("insert into aa_asset (asset_UUID, asset_org_site, data_value, rstat_type_code, lc_IsPending) values (@uuid, @site, @data, 1, 0)",
                     "@uuid", Guid.Parse(asset_uuid), "@site", ProgramBehindTheCheck.SiteCode, "@data", General.DataSetToByteArray(limits))
    End Sub

    ''' <summary>
    ''' Depth-first walk over the control tree. A ListView's item texts come before anything found
    ''' among its own children, so the order follows each Controls collection; this is why the EMAX
    ''' points come last.
    ''' </summary>
    Private Shared Iterator Function ListedItems(parent As Control) As IEnumerable(Of String)
        For Each child As Control In parent.Controls
            If TypeOf child Is ListView Then
                For Each item As ListViewItem In CType(child, ListView).Items
                    Yield item.Text
                Next
            End If
            ' Recursion runs for every child, ListViews included, so lists nested in tab pages or
            ' panels at any depth are reached.
            For Each listed In ListedItems(child)
                Yield listed
            Next
        Next
    End Function

End Class
