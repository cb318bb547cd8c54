Imports belmemex.util

''' <summary>The Edit Template window (command editTempWarningSettingsAsset, on the selected asset): a warning template opened
''' for editing, a limit changed and saved with OK, the template opened again.</summary>
Public Class EditTemplateTests

    <Fact>
    Public Sub EditTemplate_ChangedAlarmLimit_IsThereWhenReopened()
        Using program As New ProgramBehindTheCheck()
            ' The templates' author and his induction motor template "Pumps" (id 7): alert above 2, alarm above 4 on voltage imbalance.
            program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 0, 1, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
            Dim limits = BelmemexDataset.GetUserInnerAADataset()
            limits.Tables(0).Rows.Add(82, 5, 1, 1, "2", Nothing, Nothing, 1)
            limits.Tables(0).Rows.Add(82, 10, 5, 1, "4", Nothing, Nothing, 1)
            program.Exec("insert into aa_user_global (user_g_aa_id, belmemex_as_type_id, by_agent_uuid, by_agent_site, tmp_name, tmp_id, user_defined, date_created, data_value, rstat_type_code) values (7, 1, @agent, @site, 'Pumps', 1, 1, '2026-12-01T08:00:00', @data, 1)",
                         "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode, "@data", General.DataSetToByteArray(limits))
            Dim asset_uuid = program.NewAsset("Motor 4", program.NewFolder("Line 2"))
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
            Dim first_shown, reopened As String()
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    Dim window = OpenEditTemplate(program)
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    first_shown = ShownLimits(window)
                    ProgramBehindTheCheck.TypeInto(CType(ProgramBehindTheCheck.Member(window, "TextBoxAlarmAbove5"), TextBox), "6")
                    ProgramBehindTheCheck.Click(window, "ButtonOk")
                    window = OpenEditTemplate(program)
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    reopened = ShownLimits(window)
                    window.Close()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal({"Template|The Template Settings have been Updated"}, shown)
            Assert.Equal({"Pumps", "2", "4"}, first_shown)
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
                    marked = ProgramBehindTheCheck.AllListViews(window).SelectMany(Function(l) l.SelectedItems.Cast(Of ListViewItem)()).Select(Function(i) i.Text).ToArray()
                    ProgramBehindTheCheck.ShowTabOfPoint(window, "VoltLtLFundRMSImbal_13")
                    ProgramBehindTheCheck.TypeInto(CType(ProgramBehindTheCheck.Member(window, "TextBoxAlarmAbove5"), TextBox), "6")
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

    Private Shared Function OpenEditTemplate(program As ProgramBehindTheCheck) As Form
        program.Form.executeMethod("editTempWarningSettingsAsset", "AssetManager")
        Application.DoEvents()
        ' The user picks the induction motor's templates.
        Dim window = ProgramBehindTheCheck.OpenForm("FormEditTempWarningSettings")
        ProgramBehindTheCheck.ChooseInCombo(window, "ComboBoxAssetType", "Induction Motor")
        Return window
    End Function

    ''' <summary>The template shown and the alert-above and alarm-above limits of the warning point shown.</summary>
    Private Shared Function ShownLimits(window As Form) As String()
        Return {CType(ProgramBehindTheCheck.Member(window, "ComboBoxTemplate"), ComboBox).Text,
                CType(ProgramBehindTheCheck.Member(window, "TextBoxAlertAbove1"), TextBox).Text,
                CType(ProgramBehindTheCheck.Member(window, "TextBoxAlarmAbove5"), TextBox).Text}
    End Function

End Class
