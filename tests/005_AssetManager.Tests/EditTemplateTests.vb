' Drives the Edit Template window end to end. Each test seeds the program's agent and one or more
' warning templates, whose limits are a dataset serialized into aa_user_global.data_value. It then
' creates an asset in a new folder, raises the asset-selected event, and opens the window through
' the editTempWarningSettingsAsset command. Inside MessageBoxAnswerer.Run, which answers every
' message box with OK and records it as caption|text, the tests bring a point's tab forward, type
' or press keys, press OK or Assign, and open the window again to read what was stored. The
' selection event must be raised before the command runs.
Imports belmemex.util

''' <summary>The Edit Template window (command editTempWarningSettingsAsset, on the selected asset): a warning template opened
''' for editing, a limit changed and saved with OK, the template opened again.</summary>
Public Class EditTemplateTests

    ''' <summary>
    ''' The alarm limit typed in the first window is read back from a second window opened by the
    ''' same command, so the final 6 reflects what OK stored.
    ''' </summary>
    <Fact>
    Public Sub EditTemplate_ChangedAlarmLimit_IsThereWhenReopened()
        Using program As New ProgramBehindTheCheck()
            ' The templates' author and his induction motor template "Pumps" (id 7): alert above 2, alarm above 4 on voltage imbalance.
            program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 0, 1, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
            ' The empty limits dataset is filled by position, so each row's values follow the
            ' column order of that dataset's table. The whole set is then stored as bytes by
            ' DataSetToByteArray.
            Dim limits = BelmemexDataset.GetUserInnerAADataset()
            limits.Tables(0).Rows.Add(82, 5, 1, 1, "2", Nothing, Nothing, 1)
            limits.Tables(0).Rows.Add(82, 10, 5, 1, "4", Nothing, Nothing, 1)
            program.Exec("insert into aa_user_global (user_g_aa_id, belmemex_as_type_id, by_agent_uuid, by_agent_site, tmp_name, tmp_id, user_defined, date_created, data_value, rstat_type_code) values (7, 1, @agent, @site, 'Pumps', 1, 1, '2026-12-01T08:00:00', @data, 1)",
                         "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode, "@data", General.DataSetToByteArray(limits))
            Dim asset_uuid = program.NewAsset("Motor 4", program.NewFolder("Line 2"))
            ' The asset-selected event is raised before any window opens. The command works on the
            ' selected asset, and this is how the test selects Motor 4 without using the tree.
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
            Dim first_shown, reopened As String()
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    Dim window = OpenEditTemplate(program)
                    ' ShowTabOfPoint brings forward the tab holding that point, so
                    ' TextBoxAlertAbove1 and TextBoxAlarmAbove5 then show its limits: 2 and 4 from
                    ' the seeded template.
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    first_shown = ShownLimits(window)
                    ProgramBehindTheCheck.TypeInto(CType(ProgramBehindTheCheck.Member(window, "TextBoxAlarmAbove5"), TextBox), "6")
                    ' OK saves the change and raises the single Template message asserted after
                    ' Run.
                    ProgramBehindTheCheck.Click(window, "ButtonOk")
                    window = OpenEditTemplate(program)
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    reopened = ShownLimits(window)
                    window.Close()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal({"Template|The Template Settings have been Updated"}, shown)
            Assert.Equal({"Pumps", "2", "4"}, first_shown)
            ' Only the alarm limit moves, from 4 to 6; the alert limit and the chosen template are
            ' unchanged.
            Assert.Equal({"Pumps", "2", "6"}, reopened)
        End Using
    End Sub

    ''' <summary>
    ''' The window opened on the DC motor's template, then the induction motor's chosen: the point whose limits are shown is the
    ''' one marked in the window's list, and a limit changed there is saved to the induction motor's template.
    ''' </summary>
    <Fact>
    Public Sub EditTemplate_OtherTemplateChosen_MarksTheShownPoint_AndSavesItsChangedLimit()
        Using program As New ProgramBehindTheCheck()
            program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 0, 1, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
            Dim limits = BelmemexDataset.GetUserInnerAADataset()
            limits.Tables(0).Rows.Add(82, 5, 1, 1, "2", Nothing, Nothing, 1)
            limits.Tables(0).Rows.Add(82, 10, 5, 1, "4", Nothing, Nothing, 1)
            ' "DC drives" of the DC motor (type 4, the window's first) and "Pumps" of the induction motor.
            For Each template In {New Object() {6, 4, "DC drives"}, New Object() {7, 1, "Pumps"}}
                program.Exec("insert into aa_user_global (user_g_aa_id, belmemex_as_type_id, by_agent_uuid, by_agent_site, tmp_name, tmp_id, user_defined, date_created, data_value, rstat_type_code) values (@id, @type, @agent, @site, @name, 1, 1, '2026-12-01T08:00:00', @data, 1)",
                             "@id", template(0), "@type", template(1), "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode, "@name", template(2), "@data", General.DataSetToByteArray(limits))
            Next
            Dim asset_uuid = program.NewAsset("Motor 4", program.NewFolder("Line 2"))
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
            Dim marked As String() = Nothing
            Dim reopened As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    Dim window = OpenEditTemplate(program)
                    ' The marked items of every list view are collected after the window has
                    ' switched to Induction Motor, so the assertion checks that exactly one point
                    ' is marked across all lists.
                    marked = ProgramBehindTheCheck.AllListViews(window).SelectMany(Function(l) l.SelectedItems.Cast(Of ListViewItem)()).Select(Function(i) i.Text).ToArray()
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    ProgramBehindTheCheck.TypeInto(CType(ProgramBehindTheCheck.Member(window, "TextBoxAlarmAbove5"), TextBox), "6")
                    ' No template is chosen before OK, so the change goes to the template the
                    ' window picked for the induction motor; the reopened window shows that this
                    ' is "Pumps".
                    ProgramBehindTheCheck.Click(window, "ButtonOk")
                    window = OpenEditTemplate(program)
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    reopened = ShownLimits(window)
                    window.Close()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal({"VoltLtLFundRMSImbal_13"}, marked)
            Assert.Equal({"Template|The Template Settings have been Updated"}, shown)
            Assert.Equal({"Pumps", "2", "6"}, reopened)
        End Using
    End Sub

    ''' <summary>
    ''' A limit of the induction motor's "Pumps" changed, then "Fans" chosen and No answered to saving the change: Assign
    ''' sends nothing, and "Pumps" keeps its limit.
    ''' </summary>
    <Fact>
    Public Sub EditTemplate_ChangeNotSavedAtTemplateChange_IsNotSentByAssign()
        Using program As New ProgramBehindTheCheck()
            program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 0, 1, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
            Dim limits = BelmemexDataset.GetUserInnerAADataset()
            limits.Tables(0).Rows.Add(82, 5, 1, 1, "2", Nothing, Nothing, 1)
            limits.Tables(0).Rows.Add(82, 10, 5, 1, "4", Nothing, Nothing, 1)
            ' Both templates share asset type 1, so each step below tells the window which one to
            ' use by name.
            For Each template In {New Object() {7, "Pumps"}, New Object() {8, "Fans"}}
                program.Exec("insert into aa_user_global (user_g_aa_id, belmemex_as_type_id, by_agent_uuid, by_agent_site, tmp_name, tmp_id, user_defined, date_created, data_value, rstat_type_code) values (@id, 1, @agent, @site, @name, 1, 1, '2026-12-01T08:00:00', @data, 1)",
                             "@id", template(0), "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode, "@name", template(1), "@data", General.DataSetToByteArray(limits))
            Next
            Dim asset_uuid = program.NewAsset("Motor 4", program.NewFolder("Line 2"))
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
            Dim reopened As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    Dim window = OpenEditTemplate(program)
                    ProgramBehindTheCheck.ChooseInCombo(window, "ComboBoxTemplate", "Pumps")
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    ProgramBehindTheCheck.TypeInto(CType(ProgramBehindTheCheck.Member(window, "TextBoxAlarmAbove5"), TextBox), "6")
                    ' Choosing "Fans" while the typed change is pending brings up
                    ' FormEditTempWarningConfirmation, which the dialog handler answers with No.
                    ProgramBehindTheCheck.ChooseInCombo(window, "ComboBoxTemplate", "Fans")
                    ' Assign is pressed on "Fans". Because No was answered, no message is raised,
                    ' which the empty shown asserts.
                    ProgramBehindTheCheck.Click(window, "ButtonAssign")
                    window.Close()
                    ' A new window is opened after Close, so the values for "Pumps" come from that
                    ' window's loading and not from the controls edited above.
                    window = OpenEditTemplate(program)
                    ProgramBehindTheCheck.ChooseInCombo(window, "ComboBoxTemplate", "Pumps")
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    reopened = ShownLimits(window)
                    window.Close()
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(dialog)
                    ' Run's third argument receives dialogs. Only the confirmation form is
                    ' answered here, by clicking its button member named No.
                    If dialog.GetType.Name = "FormEditTempWarningConfirmation" Then CType(ProgramBehindTheCheck.Member(dialog, "No"), Button).PerformClick()
                End Sub)

            Assert.Empty(shown)
            ' "Pumps" keeps 4: the 6 typed before the template change was neither saved by No nor
            ' sent by Assign.
            Assert.Equal({"Pumps", "2", "4"}, reopened)
        End Using
    End Sub

    ''' <summary>
    ''' Opens the window the way the menu command does, then sets its asset type. The window
    ''' otherwise opens on the first type, the DC motor, so this puts every caller on the induction
    ''' motor's templates.
    ''' </summary>
    Private Shared Function OpenEditTemplate(program As ProgramBehindTheCheck) As Form
        program.Form.executeMethod("editTempWarningSettingsAsset", "AssetManager")
        ' DoEvents pumps the message queue once, so messages queued while the window opens are
        ' handled before OpenForm looks it up and the type is chosen.
        Application.DoEvents()
        ' The user picks the induction motor's templates.
        Dim window = ProgramBehindTheCheck.OpenForm("FormEditTempWarningSettings")
        ProgramBehindTheCheck.ChooseInCombo(window, "ComboBoxAssetType", "Induction Motor")
        Return window
    End Function

    ''' <summary>The template shown and the alert-above and alarm-above limits of the warning point shown.</summary>
    Private Shared Function ShownLimits(window As Form) As String()
        ' The order (template text, alert-above, alarm-above) matches the expected arrays such as
        ' {"Pumps", "2", "4"}. Callers bring the point's tab forward first.
        Return {CType(ProgramBehindTheCheck.Member(window, "ComboBoxTemplate"), ComboBox).Text,
                CType(ProgramBehindTheCheck.Member(window, "TextBoxAlertAbove1"), TextBox).Text,
                CType(ProgramBehindTheCheck.Member(window, "TextBoxAlarmAbove5"), TextBox).Text}
    End Function

    ''' <summary>
    ''' Keys pressed in Edit Template's lists of the DC motor's warning points: one pressed in the field's list, where no point is
    ''' marked, changes nothing; the down arrow from the armature's voltage imbalance marks its current imbalance and shows its limits.
    ''' </summary>
    <Fact>
    Public Sub EditTemplate_KeysInAListOfPoints_ShowTheLimitsOfThePointMarked()
        Using program As New ProgramBehindTheCheck()
            program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 0, 1, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
            ' "DC drives": alert above 2, alarm above 4 on the armature's voltage imbalance; 3 and 7 on its current imbalance.
            Dim limits = BelmemexDataset.GetUserInnerAADataset()
            limits.Tables(0).Rows.Add(40082, 5, 1, 4, "2", Nothing, Nothing, 1)
            limits.Tables(0).Rows.Add(40082, 10, 5, 4, "4", Nothing, Nothing, 1)
            limits.Tables(0).Rows.Add(40019, 5, 1, 4, "3", Nothing, Nothing, 1)
            limits.Tables(0).Rows.Add(40019, 10, 5, 4, "7", Nothing, Nothing, 1)
            ' "DC drives" is the only template and is of type 4, so the window, which opens on the
            ' DC motor, shows it without a template being chosen.
            program.Exec("insert into aa_user_global (user_g_aa_id, belmemex_as_type_id, by_agent_uuid, by_agent_site, tmp_name, tmp_id, user_defined, date_created, data_value, rstat_type_code) values (6, 4, @agent, @site, 'DC drives', 1, 1, '2026-12-01T08:00:00', @data, 1)",
                         "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode, "@data", General.DataSetToByteArray(limits))
            Dim asset_uuid = program.NewAsset("Motor 4", program.NewFolder("Line 2"))
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
            Dim moved As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    ' Edit Template opens on the first type, the DC motor, its armature's voltage imbalance marked.
                    program.Form.executeMethod("editTempWarningSettingsAsset", "AssetManager")
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormEditTempWarningSettings")
                    Dim lists = ProgramBehindTheCheck.AllListViews(window).ToList()
                    ' Single requires exactly one list whose parent tab is titled Field; the same
                    ' holds for Armature below.
                    Dim field = lists.Single(Function(l) l.Parent.Text = "Field")
                    ' The list's tab is made the selected tab of its TabControl before the key is
                    ' pressed on that list.
                    CType(field.Parent.Parent, TabControl).SelectedTab = CType(field.Parent, TabPage)
                    ' Tab is pressed with no item to move to, so nothing is marked between KeyDown
                    ' and KeyUp. No message follows, as the empty shown asserts.
                    PressKey(field, Keys.Tab, Nothing)
                    Dim armature = lists.Single(Function(l) l.Parent.Text = "Armature")
                    CType(armature.Parent.Parent, TabControl).SelectedTab = CType(armature.Parent, TabPage)
                    ' Pressing Down from item 0, the marked voltage imbalance, marks item 1
                    ' between the two key events, as the list would on its own.
                    PressKey(armature, Keys.Down, armature.Items(1))
                    ' ShownLimits is read after KeyUp. Its entries 1 and 2 are the alert-above and
                    ' alarm-above limits of the point the window now shows.
                    moved = {armature.Items(1).Text, ShownLimits(window)(1), ShownLimits(window)(2)}
                    window.Close()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            ' Item 1 is the current imbalance point, and 3 and 7 are its seeded limits, not the 2
            ' and 4 of the voltage imbalance.
            Assert.Equal({"CurrentFundRMSImbal_47", "3", "7"}, moved)
        End Using
    End Sub

    ''' <summary>A key pressed and let go in a list, as the list takes it: the point it moves to (if any) is marked between the two.</summary>
    Private Shared Sub PressKey(list As ListView, key As Keys, moved_to As ListViewItem)
        ' RaiseOn calls the list's OnKeyDown by name, raising KeyDown the way the list itself
        ' would.
        ProgramBehindTheCheck.RaiseOn(list, "OnKeyDown", New KeyEventArgs(key))
        ' Nothing is marked when moved_to is Nothing, as with the Tab key above.
        If moved_to IsNot Nothing Then moved_to.Selected = True
        ProgramBehindTheCheck.RaiseOn(list, "OnKeyUp", New KeyEventArgs(key))
    End Sub

End Class
