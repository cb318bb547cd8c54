' Drives the Messaging component late-bound through its methodInterface entry point, inside a
' MainWindow fixture with a seeded site, agent and selected asset. Windows the component opens,
' modal ones included, are handled by FormsOnScreen handlers registered before the call that opens
' them, with Watch called inside MessageBoxAnswerer.Run on the thread that shows them. Message
' boxes are answered by Answer and come back as "caption|text" strings, so an empty result means
' none appeared. Outcomes are checked by reading the database back through Scalar or the data
' layer. Only one Message Center may be open at a time, so each test closes the one it opened.
Imports UI.belmemex.ui

''' <summary>
''' Component "Messaging" as the main program loads it (Req\mcegold.reg), behind the licence check,
''' over the data layer and the SQL Server stand-in.
''' </summary>
Public Class MessagingTests

    ''' <summary>
    ''' A confirmation, such as "Are you sure you want to send this message to the trash can.", gets
    ''' Yes so the action goes ahead; any other box, such as a refusal, gets OK.
    ''' </summary>
    Private Shared Function Answer(caption As String, text As String) As DialogResult
        Return If(text.Contains("Are you sure") OrElse text.Contains("permanently"), DialogResult.Yes, DialogResult.OK)
    End Function

    ''' <summary>The open Message Center (clsFormRef.MessageForm of the loaded component).</summary>
    Private Shared Function MessageCenter(messaging As Object) As Form
        ' Read by reflection on the component's own assembly, because the component is loaded at
        ' run time; the shared field holds Nothing until a Message Center sets it, and
        ' MainWindow.Dispose resets it.
        Return messaging.GetType.Assembly.GetType("Messaging.belmemex.Messaging.clsFormRef").GetField("MessageForm").GetValue(Nothing)
    End Function

    Private Shared Sub ClickFolder(notes As Form, name As String)
        Dim folders As ListView = MainWindow.Member(notes, "MenuListView")
        ' Folders are matched on their tooltip, not their displayed text; First throws when no
        ' folder has that tooltip.
        Dim folder = folders.Items.Cast(Of ListViewItem).First(Function(i) i.ToolTipText = name)
        ' Clearing first leaves the wanted folder as the only selection, which the click handler
        ' then reads.
        folders.SelectedItems.Clear()
        folder.Selected = True
        folder.Focused = True
        ' The private click handler is called directly because no real mouse click reaches the
        ' list.
        MainWindow.Invoke(notes, "MenuListView_Click1", folders, EventArgs.Empty)
    End Sub

    Private Shared Sub ClickMenu(notes As Form, top As String, item As String)
        Dim strip As MenuStrip = MainWindow.Member(notes, "messageMenuStrip")
        ' OfType keeps only menu items, so other strip items are skipped; First throws when the
        ' menu or item is missing.
        Dim menu = strip.Items.Cast(Of ToolStripItem).OfType(Of ToolStripMenuItem).First(Function(m) m.Text = top)
        menu.DropDownItems.Cast(Of ToolStripItem).First(Function(m) m.Text = item).PerformClick()
    End Sub

    <Fact>
    Public Sub DiagnosticMessage_IsComposedWithAnAttachment_ListedInTheMessageCenter_AndItsAttachmentFetched()
        Using w As New MainWindow
            Dim asset_uuid = w.SelectNewAsset("Pump 4")
            w.GrantRights(Global.belmemex.util.agentRightsEnum.UserCanComposeAssetMsg, Global.belmemex.util.agentRightsEnum.MessageCreate, Global.belmemex.util.agentRightsEnum.MessageDelete)
            ' A fresh GUID in the name keeps runs from reusing one another's file; the name is
            ' later compared with what the Message Center lists and copies to Temp.
            Dim attachment = Path.Combine(Path.GetTempPath, "bearing-" & Guid.NewGuid.ToString("N") & ".txt")
            File.WriteAllText(attachment, "spectrum at 3 kHz")
            Dim messaging As Object = w.Component("Messaging")
            Dim screen As New FormsOnScreen
            ' Registered before the compose window exists; the handler runs once, on the first
            ' timer tick after the window is visible.
            screen.WhenShown("FormCompose",
                Sub(compose)
                    MainWindow.Member(compose, "txtSubject").Text = "Bearing noise"
                    MainWindow.Member(compose, "rtbMessage").Text = "Noise at 3 kHz on the drive end."
                    ' The section and the test the note is about, from the asset's sections and the section's tests.
                    Dim sections As ComboBox = MainWindow.Member(compose, "cbSection")
                    ' Items are matched on their late-bound Text; Single throws unless exactly one
                    ' item is "Stator", as it does for "Power" below.
                    sections.SelectedItem = sections.Items.Cast(Of Object).Single(Function(i) i.Text = "Stator")
                    Dim test_types As ComboBox = MainWindow.Member(compose, "cbTestType")
                    test_types.SelectedItem = test_types.Items.Cast(Of Object).Single(Function(i) i.Text = "Power")
                    ' What the Add Attachment button does once its file dialog returns the file.
                    MainWindow.Member(compose, "attachbox").Items.Add(Path.GetFileName(attachment))
                    ' attach is a shared method of the component, so it is invoked with Nothing as
                    ' its target; its result and the path go to the window's private
                    ' AddDataToTEMPBlob.
                    MainWindow.Invoke(compose, "AddDataToTEMPBlob", messaging.GetType.GetMethod("attach").Invoke(Nothing, {attachment}), attachment)
                    MainWindow.Member(compose, "btnSave").PerformClick()
                End Sub)
            Dim question_asked As String = Nothing
            ' The question box appears when an attachment is chosen in the Message Center; the
            ' file name it shows is kept and Cancel is pressed so nothing is opened or saved.
            screen.WhenShown("FormQuestionBox",
                Sub(question)
                    question_asked = MainWindow.Member(question, "txtFileName").Text
                    MainWindow.Member(question, "ButtonCancel").PerformClick()
                End Sub)
            Dim listed As New List(Of String)
            Dim body As String = Nothing
            Dim section_and_test As String = Nothing
            Dim attachments As New List(Of String)
            Dim temp_copy As String = Nothing
            ' Everything runs inside Run so that every box shown is answered by Answer and
            ' recorded in shown.
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    ' Watch must run here, on the thread that will show the compose window, before
                    ' composeDiagnosticMsg shows it.
                    screen.Watch()
                    w.Form.Show()
                    Dim request As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg With {
                        .AssetOrgSite = MainWindow.Site, .AssetUUID = asset_uuid, .AssetName = "Pump 4"}
                    messaging.methodInterface("composeDiagnosticMsg", request)

                    ' The Message Center, from the main program's menu command.
                    messaging.methodInterface("showinterfaceselection", Nothing)
                    ' Only after showinterfaceselection has opened the Message Center does the
                    ' shared field refer to it.
                    Dim notes = MessageCenter(messaging)
                    Dim list As ListView = MainWindow.Member(notes, "SubjectListView")
                    ' The second column holds the subject, as "Bearing noise" shows.
                    listed.AddRange(list.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
                    list.Items(0).Selected = True
                    ' Lets the selection handler fill the reading pane before rtbMessage and the
                    ' labels are read.
                    Application.DoEvents()
                    body = MainWindow.Member(notes, "rtbMessage").Text
                    ' The two labels are joined with a space: "Stator" and "Power" give "Stator
                    ' Power".
                    section_and_test = MainWindow.Member(notes, "lblNCData1").Text & " " & MainWindow.Member(notes, "lblNCData2").Text
                    Dim files As ComboBox = MainWindow.Member(notes, "ComboBox1")
                    attachments.AddRange(files.Items.Cast(Of Object).Select(Function(i) i.Text.ToString))
                    ' Choosing the attachment fetches it from the database into the Temp folder and asks Open or Save.
                    files.SelectedIndex = 0
                    ' Setting SelectedIndex above shows the modal question box; the watching timer
                    ' cancels it, after which the copy fetched into the Temp folder is read.
                    temp_copy = File.ReadAllText(Path.Combine(MainWindow.ProgramFolder, "Temp", Path.GetFileName(attachment)))
                    ' Closed as the user closes it: one Message Center may be open at a time.
                    notes.Close()

                End Sub, AddressOf Answer)

            Assert.Empty(shown)
            Assert.Equal({"Bearing noise"}, listed)
            Assert.Equal("Noise at 3 kHz on the drive end.", body)
            ' The section and the test saved with the note (its characteristics 1 and 2, by their ids), shown by the names offered.
            Assert.Equal("Stator Power", section_and_test)
            Assert.Equal({Path.GetFileName(attachment)}, attachments)
            Assert.Equal("spectrum at 3 kHz", temp_copy)
            ' The question box named the attachment's file name, not its full path.
            Assert.Equal(Path.GetFileName(attachment), question_asked)
        End Using
    End Sub

    <Fact>
    Public Sub DiagnosticMessage_WhoseSectionIsChosenBackToBlank_IsSavedWithoutSectionOrTest()
        Using w As New MainWindow
            Dim asset_uuid = w.SelectNewAsset("Pump 11")
            w.GrantRights(Global.belmemex.util.agentRightsEnum.UserCanComposeAssetMsg, Global.belmemex.util.agentRightsEnum.MessageCreate)
            Dim screen As New FormsOnScreen
            screen.WhenShown("FormCompose",
                Sub(compose)
                    MainWindow.Member(compose, "txtSubject").Text = "General note"
                    MainWindow.Member(compose, "rtbMessage").Text = "Not about one section."
                    ' A section and a test picked, then the section set back to its blank entry.
                    Dim sections As ComboBox = MainWindow.Member(compose, "cbSection")
                    sections.SelectedItem = sections.Items.Cast(Of Object).Single(Function(i) i.Text = "Stator")
                    Dim test_types As ComboBox = MainWindow.Member(compose, "cbTestType")
                    test_types.SelectedItem = test_types.Items.Cast(Of Object).Single(Function(i) i.Text = "Power")
                    ' Index 0 is the blank entry, so the section picked just before is undone
                    ' after a test was picked for it.
                    sections.SelectedIndex = 0
                    MainWindow.Member(compose, "btnSave").PerformClick()
                End Sub)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    screen.Watch()
                    w.Form.Show()
                    w.Component("Messaging").methodInterface("composeDiagnosticMsg", New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg With {
                        .AssetOrgSite = MainWindow.Site, .AssetUUID = asset_uuid, .AssetName = "Pump 11"})
                End Sub, AddressOf Answer)
            Assert.Empty(shown)
            ' The note is found through asset_msgs by its subject, since the compose window
            ' returns no id.
            Dim note = w.Scalar("SELECT m.UUID FROM messages m JOIN asset_msgs a ON a.msg_UUID = m.UUID WHERE a.asset_UUID = @p0 AND m.title = 'General note'", asset_uuid)
            Assert.NotNull(note)
            ' Neither the section (characteristic 1) nor the test (2) is stored with the note.
            Assert.Equal(0, CInt(w.Scalar("SELECT COUNT(*) FROM msg_chr_data WHERE msg_UUID = @p0 AND belmemex_msg_nc_type_id IN (1, 2) AND data_value IS NOT NULL", note)))
        End Using
    End Sub

    <Fact>
    Public Sub Composing_IsRefusedWithoutTheRight_AndForAnAssetDeletedMeanwhile()
        Using w As New MainWindow
            Dim asset_uuid = w.SelectNewAsset("Fan 2")
            Dim messaging As Object = w.Component("Messaging")
            Dim composed As Boolean = False
            Dim screen As New FormsOnScreen
            ' The flag stays False unless a compose window is ever shown in either attempt.
            screen.WhenShown("FormCompose", Sub(compose)
                                                composed = True
                                                compose.Close()
                                            End Sub)
            Dim request As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg With {
                .AssetOrgSite = MainWindow.Site, .AssetUUID = asset_uuid, .AssetName = "Fan 2"}

            ' The agent's groups give no right to compose asset messages.
            Dim refused = MessageBoxAnswerer.Run(Sub()
                                                     screen.Watch()
                                                     messaging.methodInterface("composeDiagnosticMsg", request)
                                                 End Sub, AddressOf Answer)
            ' The refusal is the only box, in "caption|text" form, and no compose window opens.
            Assert.Equal({"Authorization Required|Not authorized to compose messages for assets in this site."}, refused)

            ' With the right, but the selected asset was deleted by someone else.
            w.GrantRights(Global.belmemex.util.agentRightsEnum.UserCanComposeAssetMsg)
            ' The segment link row is removed before the asset row it refers to.
            w.Exec("DELETE FROM asset_on_segment WHERE asset_UUID = @p0", asset_uuid)
            w.Exec("DELETE FROM asset WHERE UUID = @p0", asset_uuid)
            Dim deleted = MessageBoxAnswerer.Run(Sub()
                                                     ' A new timer is started for this second run on the
                                                     ' same thread.
                                                     screen.Watch()
                                                     messaging.methodInterface("composeDiagnosticMsg", request)
                                                 End Sub, AddressOf Answer)
            Assert.Equal({"Deleted Asset|This Asset has been deleted"}, deleted)
            Assert.False(composed)
        End Using
    End Sub

    <Fact>
    Public Sub MessageCenter_OpensFromTheMainProgramsMenu()
        Using w As New MainWindow
            w.SelectNewAsset("Pump 7")
            Dim notes As Form = Nothing
            Dim folders As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    ' The menus are built before the window is shown, so that the "Messages" menu
                    ' exists to be found.
                    w.Form.ConstructUIMenus()
                    w.Form.Show()
                    Dim messages = w.Form.Menu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Messages")
                    messages.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Message Center").PerformClick()
                    ' Lets the menu command's work finish before the shared Message Center field
                    ' is read.
                    Application.DoEvents()
                    notes = MessageCenter(w.Component("Messaging"))
                    folders.AddRange(CType(MainWindow.Member(notes, "MenuListView"), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                    notes.Close()
                End Sub, AddressOf Answer)
            Assert.Empty(shown)
            Assert.NotNull(notes)
            ' The folders of Req\MsgMenuListButtons.xml; Schedules needs the "scheduler" component, which is not installed.
            Assert.Equal({"Asset Diagnostic", "Health Level Change", "Warning Settings Change", "Pretest Notes", "Event Messages", "Trash", "Compose"}, folders)
        End Using
    End Sub

    ''' <summary>The pretest notes of a new asset, made as the asset manager makes them when it adds the asset.</summary>
    Private Shared Function MakePretestNotes(w As MainWindow, asset_uuid As String, ByRef made As Object) As List(Of String)
        ' The induction motor's tests with a pretest note: the standard test (5) and the power test (13).
        Dim result As Object = Nothing
        ' A lambda may not use a ByRef parameter in Visual Basic, so the result goes into a local
        ' first and is copied into made afterwards.
        Dim shown = MessageBoxAnswerer.Run(
            Sub() result = w.Component("Messaging").methodInterface("insertNewAssetMsgs", New Global.belmemex.util.methodInterfaceObjects.insertNewAssetMsgs With {
                .as_db_site = "BELMEMEX", .as_db_id = "1", .As_Type_Code = "1", .segment_site = MainWindow.Site, .AssetUUID = asset_uuid}), AddressOf Answer)
        made = result
        Return shown
    End Function

    <Fact>
    Public Sub PretestNotes_AreMadeForANewAsset_OneForEachOfItsTestsThatHasOne()
        Using w As New MainWindow
            Dim asset_uuid = w.SelectNewAsset("New motor")
            Dim made As Object = Nothing
            Dim shown = MakePretestNotes(w, asset_uuid, made)
            Assert.Empty(shown)
            ' The component reports success as a value that converts to True.
            Assert.True(CBool(made))
            ' Two notes, one for each of the two tests named above.
            Assert.Equal(2, CInt(w.Scalar("SELECT COUNT(*) FROM asset_msgs WHERE asset_UUID = @p0", asset_uuid)))
        End Using
    End Sub

    <Fact>
    Public Sub HealthLevelChange_IsNotedOnTheAssetWithItsNewLevel()
        Using w As New MainWindow
            Dim asset_uuid = w.SelectNewAsset("Pump 5")
            Dim made As Object = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub() made = w.Component("Messaging").methodInterface("composeHealthLevelChangeMsg", New Global.belmemex.util.methodInterfaceObjects.assethealthlevelchange With {
                    .new_HealthLevelID = "2", .new_HealthLevelName = "Severe", .old_HealthLevelID = "5", .old_HealthLevelName = "Good",
                    .asset_org_site = MainWindow.Site, .asset_UUID = asset_uuid}), AddressOf Answer)
            Assert.Empty(shown)
            Assert.True(CBool(made))
            ' The note (message type 7) and the new level as its numeric characteristic 3.
            Dim note = w.Scalar("SELECT m.UUID FROM messages m JOIN asset_msgs a ON a.msg_UUID = m.UUID WHERE a.asset_UUID = @p0 AND m.msg_type_id = 7", asset_uuid)
            ' The level name "2" sent in the request is stored as the number 2.0.
            Assert.Equal(2.0, CDbl(w.Scalar("SELECT data_value FROM msg_num_data WHERE msg_UUID = @p0 AND belmemex_msg_nc_type_id = 3", note)))
        End Using
    End Sub

    <Fact>
    Public Sub EventMessages_AreListedWithTheNameOfTheirEventType()
        Using w As New MainWindow
            Dim asset_uuid = w.SelectNewAsset("Pump 6")
            ' An alarm the controller reported an hour ago on the asset's segment (event type "Asset alarm" of the schema), and one
            ' of another motor on that segment, which the asset's list leaves out.
            Dim other_uuid = Guid.NewGuid.ToString.ToUpper
            ' A second asset on no segment of its own, used only as the owner of the other event
            ' row.
            w.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, rstat_type_code) VALUES (@p0, 1, 'BELMEMEX', 1, @p1, 'Pump 7', 1)", other_uuid, MainWindow.Site)
            ' Two rows in one insert: @p0 and @p3 are the two event UUIDs, @p1 the shared time,
            ' @p4 the selected asset's segment, @p2 this asset and @p5 the other one.
            w.Exec("INSERT INTO event_message (uuid, gmt_event, event_type_UUID, asset_uuid, segment_uuid) VALUES (@p0, @p1, 'E7E00000-0000-4000-8000-000000000003', @p2, @p4), (@p3, @p1, 'E7E00000-0000-4000-8000-000000000003', @p5, @p4)",
                   Guid.NewGuid.ToString, DateTime.UtcNow.AddHours(-1), asset_uuid, Guid.NewGuid.ToString, w.Form.activeSelection.asset.asset_segment_uuid, other_uuid)
            Dim listed As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    w.Form.Show()
                    Dim messaging As Object = w.Component("Messaging")
                    messaging.methodInterface("showinterfaceselection", Nothing)
                    Dim notes = MessageCenter(messaging)
                    ClickFolder(notes, "Event Messages")
                    listed.AddRange(CType(MainWindow.Member(notes, "SubjectListView"), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
                    notes.Close()
                End Sub, AddressOf Answer)
            Assert.Empty(shown)
            ' Only this asset's event is listed, and it is listed under its event type's name.
            Assert.Equal({"Asset alarm"}, listed)
        End Using
    End Sub

    <Fact>
    Public Sub ScheduleMessage_IsSavedOnTheAssetWithoutBeingShown()
        Using w As New MainWindow
            Dim asset_uuid = w.SelectNewAsset("Compressor 3")
            Dim saved As Object = Nothing
            ' With show set to False the schedule message is saved without opening a window, so no
            ' FormsOnScreen is needed.
            Dim shown = MessageBoxAnswerer.Run(
                Sub() saved = w.Component("Messaging").methodInterface("composeScheduleMsg", New Global.belmemex.util.methodInterfaceObjects.composeScheduleMsg With {
                    .TestsDS = New DataSet, .Subject = "Power test due", .Body = "Scheduled for the next shutdown.", .AgentID = w.AgentUuid,
                    .AssetOrgSite = MainWindow.Site, .AssetUUID = asset_uuid, .MsgTypeId = "9", .show = False}), AddressOf Answer)
            Assert.Empty(shown)
            Assert.NotNull(saved)
            Assert.Equal("Power test due", w.Scalar("SELECT m.title FROM messages m JOIN asset_msgs a ON a.msg_UUID = m.UUID WHERE a.asset_UUID = @p0", asset_uuid))
        End Using
    End Sub

    <Fact>
    Public Sub ScheduleAudit_ListsTheSchedulesTests_AndSavesItsNoteAndTheAuditOfTheSchedule()
        Using w As New MainWindow
            Dim asset_uuid = w.SelectNewAsset("Pump 9")
            ' The asset's type is the induction motor, whose stator section (1) has the EMAX (2) power test (13); the audit
            ' states of the schema, Pending and Completed.
            ' The asset's schedule: the power test, its detail stored as the data layer stores it (ASCII bytes).
            Dim detail = "<NewDataSet><actions><belmemex_tech_class_id>2</belmemex_tech_class_id><belmemex_as_sect_id>1</belmemex_as_sect_id><test_type_id>13</test_type_id></actions></NewDataSet>"
            ' The same agent is both the author and the assignee; the XML detail is passed as
            ' bytes.
            w.Exec("INSERT INTO as_schedule (asset_UUID, asset_org_site, user_tag_ident, gmt_created, gmt_scheduled, by_agent_uuid, assigned_agent_uuid, schedule_detail) VALUES (@p0, @p1, 'Quarterly', '2026-12-01', '2026-12-20', @p2, @p2, @p3)",
                   asset_uuid, MainWindow.Site, w.AgentUuid, Text.Encoding.ASCII.GetBytes(detail))
            ' The schedule's id is assigned by the database, so it is read back for the audit
            ' query below.
            Dim schedule_id = CInt(w.Scalar("SELECT as_schedule_id FROM as_schedule WHERE asset_UUID = @p0", asset_uuid))

            Dim tester As String = Nothing, asset As String = Nothing
            Dim offered As New List(Of String), tests As New List(Of String)
            Dim result As DialogResult
            Dim screen As New FormsOnScreen
            Dim failure As String = Nothing
            screen.WhenShown("FormAudit",
                Sub(audit)
                    ' A failure inside the handler is recorded and reported by
                    ' Assert.Null(failure) instead of being thrown from inside the timer's tick.
                    Try
                        tester = MainWindow.Member(audit, "lblTester").Text
                        asset = MainWindow.Member(audit, "lblAsset").Text
                        Dim states As ComboBox = MainWindow.Member(audit, "CBAuditTypes")
                        offered.AddRange(states.Items.Cast(Of Object).Select(Function(i) i.Text.ToString))
                        tests.AddRange(CType(MainWindow.Member(audit, "LBtests"), ListBox).Items.Cast(Of Object).Select(Function(i) i.Text.ToString))
                        MainWindow.Member(audit, "txtSubject").Text = "Power test done"
                        MainWindow.Member(audit, "rtbMessage").Text = "Currents balanced within 2 %."
                        ' The state is chosen by its position among the offered names; a missing
                        ' "Completed" gives -1, which leaves nothing selected.
                        states.SelectedIndex = offered.IndexOf("Completed")
                        ' The toolbar's private handler is called with event arguments carrying
                        ' the save button, which is how it tells which button was pressed.
                        MainWindow.Invoke(audit, "ToolBar1_ButtonClick", MainWindow.Member(audit, "ToolBar1"), New ToolBarButtonClickEventArgs(MainWindow.Member(audit, "savebutton")))
                        ' Read right after the save, while the window may still be open.
                        result = audit.DialogResult
                    Catch ex As Exception
                        failure = ex.ToString
                    End Try
                    ' A save that failed leaves the window open: closed here so that the test reports it.
                    If audit.Visible Then audit.Close()
                End Sub)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    screen.Watch()
                    w.Form.Show()
                    ' No request is passed; the tester and asset the window shows are compared
                    ' with the signed-in agent's name and the selected asset's name.
                    w.Component("Messaging").methodInterface("composeScheduleAudit", Nothing)
                End Sub, AddressOf Answer)

            Assert.Null(failure)
            Assert.Empty(shown)
            Assert.Equal("Ann Lee", tester)
            Assert.Equal("Pump 9", asset)
            Assert.Equal({"Pending", "Completed"}, offered)
            Assert.Equal({"Power"}, tests)
            Assert.Equal(DialogResult.OK, result)
            ' The note of the audit on the asset (message type 11, schedule audit) ...
            Dim note_uuid = w.Scalar("SELECT m.UUID FROM messages m JOIN asset_msgs a ON a.msg_UUID = m.UUID WHERE a.asset_UUID = @p0 AND m.msg_type_id = 11 AND m.title = 'Power test done'", asset_uuid)
            Assert.NotNull(note_uuid)
            ' ... and the audit of the schedule, read back through the data layer's audit list with its state's name.
            Dim audits As DataSet = w.Pdl.getAssetScheduleAuditList(CStr(schedule_id))
            Dim row = audits.Tables("q_belmemex_as_sched_audit").Rows.Cast(Of DataRow).Single
            Assert.Equal("Completed", row("name").ToString)
            ' Compared in upper case, matching the case the fixture generated the UUIDs in.
            Assert.Equal(asset_uuid, row("asset_UUID").ToString.ToUpper)
            Assert.Equal(w.AgentUuid, row("by_agent_uuid").ToString.ToUpper)
            Assert.Equal(note_uuid.ToString.ToUpper, row("msg_UUID").ToString.ToUpper)
        End Using
    End Sub

    <Fact>
    Public Sub NewWarningTemplate_GetsItsOwnCopyOfTheAssetTypesFaultZoneAndMeasurementTexts()
        Using w As New MainWindow
            ' The texts of the induction motor (asset type 1) the schema holds.
            ' What 005's new-template and copy-template windows send once the template (here id 42) is stored.
            Dim made As Object = Nothing
            ' The template id and asset type come as text in the request object, as the windows
            ' that store templates send them.
            Dim shown = MessageBoxAnswerer.Run(
                Sub() made = w.Component("Messaging").methodInterface("insertNewUserAATmpMsgs",
                    New Global.belmemex.util.methodInterfaceObjects.userAAMessageInterfaceObject With {.belmemex_as_type_id = "1", .user_g_aa_id = "42"}), AddressOf Answer)

            Assert.Empty(shown)
            Assert.True(CBool(made))
            Assert.Equal("Stator windings and their turn-to-turn insulation.", w.Scalar("SELECT description FROM user_faultzone_desc WHERE user_g_aa_id = 42 AND faultzone_id = 1"))
            ' Five description rows are copied for the template.
            Assert.Equal(5, CInt(w.Scalar("SELECT COUNT(*) FROM user_faultzone_desc WHERE user_g_aa_id = 42")))
            Assert.Equal("Check the bearings and the rotor alignment.", w.Scalar("SELECT recommendation FROM user_faultzone_rec WHERE user_g_aa_id = 42 AND faultzone_id = 5 AND severity_rank = '10'"))
            Assert.Equal("Voltage imbalance between the phases.", w.Scalar("SELECT description FROM user_mloc_base_type_desc WHERE user_g_aa_id = 42 AND belmemex_mloc_base_type_id = 82"))
            ' The copied texts are stamped with the signed-in agent.
            Assert.Equal(w.AgentUuid, w.Scalar("SELECT agent_uuid FROM user_mloc_base_type_desc WHERE user_g_aa_id = 42").ToString.ToUpper)
        End Using
    End Sub

    ''' <summary>
    ''' A pretest note made for a new asset and sent to the trash from the Message Center (opened from the main program's
    ''' menu command); then, on the same thread, and_then with the Message Center, its list and the note's UUID. The boxes shown.
    ''' </summary>
    Private Shared Function TrashPretestNote(w As MainWindow, asset_name As String, ByRef msg_uuid As String, and_then As Action(Of Form, ListView, String)) As List(Of String)
        ' Each call selects a new asset, so its pretest notes are the only ones the list can hold
        ' for it.
        Dim asset_uuid = w.SelectNewAsset(asset_name)
        w.GrantRights(Global.belmemex.util.agentRightsEnum.MessageCreate, Global.belmemex.util.agentRightsEnum.MessageDelete)
        Dim made As Object = Nothing
        ' Making the notes must show no box, or the trash steps below would start from an
        ' unexpected state.
        Assert.Empty(MakePretestNotes(w, asset_uuid, made))
        Dim uuid As String = Nothing
        Dim messaging As Object = w.Component("Messaging")
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                w.Form.Show()
                messaging.methodInterface("showinterfaceselection", Nothing)
                Dim notes = MessageCenter(messaging)
                Dim list As ListView = MainWindow.Member(notes, "SubjectListView")
                ClickFolder(notes, "Pretest Notes")
                list.Items(0).Selected = True
                ' The list item's Tag is read late-bound for the message's UUID.
                uuid = CObj(list.Items(0).Tag).msg_UUID
                ' The delete handler is called directly with no sender; its confirmation is
                ' answered Yes by Answer.
                MainWindow.Invoke(notes, "menu_deleteMsg", Nothing, EventArgs.Empty)
                ' Runs before the Message Center closes, inside Run, so boxes it causes are also
                ' recorded in shown.
                and_then(notes, list, uuid)
                notes.Close()
            End Sub, AddressOf Answer)
        ' Copied out after Run, for the same ByRef rule as in MakePretestNotes.
        msg_uuid = uuid
        Return shown
    End Function

    <Fact>
    Public Sub DeletedMessage_GoesToTheTrash_AndIsRemovedForGoodFromThere()
        Using w As New MainWindow
            Dim msg_uuid As String = Nothing
            Dim in_trash As Object = Nothing
            Dim trash_listed As New List(Of String)
            Dim shown = TrashPretestNote(w, "Old motor", msg_uuid,
                Sub(notes, list, uuid)
                    ' Read right after the first delete, while the message should only be in the
                    ' trash.
                    in_trash = w.Scalar("SELECT rstat_type_code FROM messages WHERE UUID = @p0", uuid)
                    ClickFolder(notes, "Trash")
                    trash_listed.AddRange(list.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
                    list.Items(0).Selected = True
                    ' Deleting again from the Trash asks for a permanent delete; Answer says Yes
                    ' because the text contains "permanently".
                    MainWindow.Invoke(notes, "menu_deleteMsg", Nothing, EventArgs.Empty)
                End Sub)
            Assert.Equal({"Delete Message|Are you sure you want to send this message to the trash can.",
                          "Delete Message|This will permanently delete this message." & Environment.NewLine & "Are you sure you want to continue?"}, shown)
            ' A trashed message keeps its row, with status 3.
            Assert.Equal(3, CInt(in_trash))
            Assert.Contains("Pretest Note", trash_listed)
            ' The second delete removed the row itself.
            Assert.Equal(0, CInt(w.Scalar("SELECT COUNT(*) FROM messages WHERE UUID = @p0", msg_uuid)))
        End Using
    End Sub

    <Fact>
    Public Sub TrashedMessage_IsRestoredToItsFolder_FromTheEditMenu()
        Using w As New MainWindow
            Dim msg_uuid As String = Nothing
            Dim in_folder As New List(Of String)
            Dim shown = TrashPretestNote(w, "Spare motor", msg_uuid,
                Sub(notes, list, uuid)
                    ClickFolder(notes, "Trash")
                    list.Items(0).Selected = True
                    ' Restoring is confirmed by "Are you sure", so Answer says Yes.
                    ClickMenu(notes, "Edit", "Restore Message")
                    ClickFolder(notes, "Pretest Notes")
                    in_folder.AddRange(list.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
                End Sub)
            Assert.Equal({"Delete Message|Are you sure you want to send this message to the trash can.", "Restore Message|Are you sure you want to restore this message?"}, shown)
            ' A restored message goes back to status 1.
            Assert.Equal(1, CInt(w.Scalar("SELECT rstat_type_code FROM messages WHERE UUID = @p0", msg_uuid)))
            Assert.Contains("Pretest Note", in_folder)
        End Using
    End Sub

    <Fact>
    Public Sub ComposeMessage_FromTheMainProgramsMenu_OpensItsWindow_AndSavesTheNote()
        Using w As New MainWindow
            Dim asset_uuid = w.SelectNewAsset("Pump 8")
            ' This command needs only the general compose right, not the asset-message rights used
            ' above.
            w.GrantRights(Global.belmemex.util.agentRightsEnum.composeMsgs)
            Dim screen As New FormsOnScreen
            screen.WhenShown("FormCompose",
                Sub(compose)
                    MainWindow.Member(compose, "txtSubject").Text = "Oil leak"
                    MainWindow.Member(compose, "rtbMessage").Text = "Drive end seal."
                    MainWindow.Member(compose, "btnSave").PerformClick()
                End Sub)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    screen.Watch()
                    w.Form.ConstructUIMenus()
                    w.Form.Show()
                    Dim messages = w.Form.Menu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Messages")
                    ' The compose window opened by this command is filled and saved by the handler
                    ' registered above.
                    messages.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Compose Message...").PerformClick()
                End Sub, AddressOf Answer)
            Assert.Empty(shown)
            Assert.Equal("Oil leak", w.Scalar("SELECT m.title FROM messages m JOIN asset_msgs a ON a.msg_UUID = m.UUID WHERE a.asset_UUID = @p0", asset_uuid))
        End Using
    End Sub

    <Fact>
    Public Sub EventMessage_IsListedWithItsDate_AndSelectingItShowsItsTextAndAgent()
        Using w As New MainWindow
            Dim asset_uuid = w.SelectNewAsset("Pump 10")
            ' What the controller reported on the asset an hour ago, sent by the signed-in agent.
            w.Exec("INSERT INTO event_message (uuid, gmt_event, asset_uuid, segment_uuid, agent_uuid, data_value) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", Guid.NewGuid.ToString,
                   DateTime.UtcNow.AddHours(-1), asset_uuid, w.Form.activeSelection.asset.asset_segment_uuid, w.AgentUuid, Text.Encoding.ASCII.GetBytes("Phase B current above its alarm limit."))
            Dim dated As String = Nothing, body As String = Nothing, agent As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    w.Form.Show()
                    Dim messaging As Object = w.Component("Messaging")
                    messaging.methodInterface("showinterfaceselection", Nothing)
                    Dim notes = MessageCenter(messaging)
                    ClickFolder(notes, "Event Messages")
                    Dim list As ListView = MainWindow.Member(notes, "SubjectListView")
                    ' The third column holds the event's date, which is checked only for being
                    ' parseable.
                    dated = list.Items(0).SubItems(2).Text
                    list.Items(0).Selected = True
                    Application.DoEvents()
                    body = MainWindow.Member(notes, "rtbMessage").Text
                    agent = MainWindow.Member(notes, "lblAgent").Text
                    notes.Close()
                End Sub, AddressOf Answer)
            Assert.Empty(shown)
            Assert.True(Date.TryParse(dated, New Date))
            Assert.Equal("Phase B current above its alarm limit.", body)
            ' The agent label shows last name, comma, first name, from the agent rows the fixture
            ' inserted.
            Assert.Equal("Lee, Ann", agent)
        End Using
    End Sub

    <Fact>
    Public Sub ScheduleMessageWindow_ListsTheAgents()
        Using w As New MainWindow
            Dim asset_uuid = w.SelectNewAsset("Compressor 4")
            Dim agents As New List(Of String)
            Dim screen As New FormsOnScreen
            screen.WhenShown("FormComposeScheduleMessage",
                Sub(schedule)
                    Dim list As ComboBox = MainWindow.Member(schedule, "CBAgent")
                    ' Each entry's text is trimmed before comparison.
                    agents.AddRange(list.Items.Cast(Of Object).Select(Function(i) CStr(i.Text).Trim))
                    schedule.Close()
                End Sub)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    screen.Watch()
                    w.Form.Show()
                    w.Component("Messaging").methodInterface("composeScheduleMsg", New Global.belmemex.util.methodInterfaceObjects.composeScheduleMsg With {
                        .TestsDS = New DataSet, .Subject = "Power test due", .Body = "Next shutdown.", .AgentID = w.AgentUuid,
                        .AssetOrgSite = MainWindow.Site, .AssetUUID = asset_uuid, .MsgTypeId = "9", .show = True})
                End Sub, AddressOf Answer)
            Assert.Empty(shown)
            ' A blank first entry, then the one agent the fixture created.
            Assert.Equal({"", "Ann"}, agents)
        End Using
    End Sub

End Class
