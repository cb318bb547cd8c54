Imports belmemex.util

''' <summary>An asset linked to an M-TAP in the M-TAP configuration window (and unlinked), the link stored on the asset through the data layer.</summary>
Public Class MtapTests

    ''' <summary>
    ''' With an asset selected in the site navigator, the user opens the M-TAP configuration, presses Manual Entry, types the M-TAP's
    ''' id and presses OK, then closes the window: the asset carries the id (lc_mtap_id) and the window showed it as the asset's link.
    ''' </summary>
    <Fact>
    Public Sub MtapConfiguration_ManualEntry_LinksTheSelectedAssetToTheEnteredId()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
            ' The signed-in agent, which the login hands the data layer (the link is saved in its name).
            program.Pdl.setAgent = program.Form.activeSelection.agent
            Dim folder = program.NewFolder("Line 5")
            Dim asset_uuid = program.NewAsset("Compressor 1", folder)
            Dim shown_link As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 5")
                    SelectAsset(navigator, "Compressor 1")
                    program.AssetManager.methodInterface("showMtapConfiguration")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(window)
                    Select Case window.GetType.Name
                        Case "MtapManualEntry"
                            CType(ProgramFixture.Member(window, "tboxMtapId"), TextBox).Text = "4711"
                            ProgramBehindTheCheck.Click(window, "btnOk")
                        Case "MtapConfiguration"
                            ProgramBehindTheCheck.Click(window, "btnManual")
                            shown_link = CType(ProgramFixture.Member(window, "lblCurrentSelectedAssetMtapId"), Label).Text
                            ProgramBehindTheCheck.Click(window, "btnOkay")
                    End Select
                End Sub)

            Assert.Equal(4711, CInt(program.Scalar("select lc_mtap_id from asset where UUID = @uuid", "@uuid", asset_uuid)))
            Assert.Equal("4711", shown_link)
            Assert.Empty(shown)
        End Using
    End Sub

    ''' <summary>
    ''' The tester's M-TAP (serial 5150 in the M-series tester stand-in's settings), read by the M-TAP configuration, is linked to the
    ''' selected asset with Link; the window opened again unlinks it with Remove Link (its question answered OK) and links it again.
    ''' The asset's id follows each step and each leaves the asset a message.
    ''' </summary>
    <Fact>
    Public Sub MtapConfiguration_TestersMtap_IsUnlinkedAndRelinked()
        Dim settings = Path.GetTempFileName()
        File.WriteAllText(settings, File.ReadAllText(Path.Combine(ProgramFixture.ProgramFolder, "Req", "McTesterStandIn.xml")).Replace("<MTapSerialNumber>0<", "<MTapSerialNumber>5150<"))
        Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", settings)
        Try
            Using program As New ProgramBehindTheCheck()
                program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
                program.Pdl.setAgent = program.Form.activeSelection.agent
                Dim asset_uuid = program.NewAsset("Compressor 1", program.NewFolder("Line 5"))
                Dim ids As New List(Of Integer)
                Dim configure = Sub(window As Form)
                                    If window.GetType.Name <> "MtapConfiguration" Then Return
                                    If CType(ProgramFixture.Member(window, "btnRemoveLinkCurrentMtap"), Button).Visible Then
                                        ProgramBehindTheCheck.Click(window, "btnRemoveLinkCurrentMtap")
                                        ids.Add(CInt(program.Scalar("select lc_mtap_id from asset where UUID = @uuid", "@uuid", asset_uuid)))
                                    End If
                                    ProgramBehindTheCheck.Click(window, "btnLinkCurrentSelectedAsset")
                                    ids.Add(CInt(program.Scalar("select lc_mtap_id from asset where UUID = @uuid", "@uuid", asset_uuid)))
                                    ProgramBehindTheCheck.Click(window, "btnOkay")
                                End Sub
                Dim shown = MessageBoxAnswerer.Run(
                    Sub()
                        Dim navigator = program.OpenNavigatorAtSite()
                        ProgramBehindTheCheck.ClickFolder(navigator, "Line 5")
                        SelectAsset(navigator, "Compressor 1")
                        program.AssetManager.methodInterface("showMtapConfiguration")
                    End Sub, Function(caption, text) DialogResult.OK, configure)
                shown.AddRange(MessageBoxAnswerer.Run(Sub() program.AssetManager.methodInterface("showMtapConfiguration"), Function(caption, text) DialogResult.OK, configure))

                Assert.Equal({5150, 0, 5150}, ids)
                Assert.Equal({"Remove Link|Unlink MTAP #5150 from Compressor 1?"}, shown)
                Assert.Equal(3, CInt(program.Scalar("select count(*) from asset_msgs where asset_UUID = @uuid", "@uuid", asset_uuid)))
            End Using
        Finally
            Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", Nothing)
            File.Delete(settings)
        End Try
    End Sub

    ''' <summary>
    ''' The tester's M-TAP (serial 5150), linked to the selected asset with Link, is unlinked with Remove Link in the same window
    ''' (failed before: Remove Link stayed hidden until the window was opened again).
    ''' </summary>
    <Fact>
    Public Sub MtapConfiguration_TestersMtap_LinkedThenRemovedInTheSameWindow()
        Dim settings = Path.GetTempFileName()
        File.WriteAllText(settings, File.ReadAllText(Path.Combine(ProgramFixture.ProgramFolder, "Req", "McTesterStandIn.xml")).Replace("<MTapSerialNumber>0<", "<MTapSerialNumber>5150<"))
        Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", settings)
        Try
            Using program As New ProgramBehindTheCheck()
                program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
                program.Pdl.setAgent = program.Form.activeSelection.agent
                Dim asset_uuid = program.NewAsset("Compressor 1", program.NewFolder("Line 5"))
                Dim ids As New List(Of Integer)
                Dim shown = MessageBoxAnswerer.Run(
                    Sub()
                        Dim navigator = program.OpenNavigatorAtSite()
                        ProgramBehindTheCheck.ClickFolder(navigator, "Line 5")
                        SelectAsset(navigator, "Compressor 1")
                        program.AssetManager.methodInterface("showMtapConfiguration")
                    End Sub, Function(caption, text) DialogResult.OK,
                    Sub(window)
                        If window.GetType.Name <> "MtapConfiguration" Then Return
                        For Each button_name In {"btnLinkCurrentSelectedAsset", "btnRemoveLinkCurrentMtap"}
                            ProgramBehindTheCheck.Click(window, button_name)
                            ids.Add(CInt(program.Scalar("select lc_mtap_id from asset where UUID = @uuid", "@uuid", asset_uuid)))
                        Next
                        ProgramBehindTheCheck.Click(window, "btnOkay")
                    End Sub)

                Assert.Equal({5150, 0}, ids)
                Assert.Equal({"Remove Link|Unlink MTAP #5150 from Compressor 1?"}, shown)
            End Using
        Finally
            Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", Nothing)
            File.Delete(settings)
        End Try
    End Sub

    ''' <summary>
    ''' Before a test on an M-series tester whose M-TAP (serial 5150) is linked to no asset, the user answers Yes to configuring it to
    ''' the selected asset: the M-TAP configuration opens, the user links it there, and the test may go on (failed before: Yes went on
    ''' at once, the window never opened and the asset stayed unlinked).
    ''' </summary>
    <Fact>
    Public Sub PreTestLinking_Yes_OpensTheMtapConfigurationAndTheAssetIsLinked()
        Dim settings = Path.GetTempFileName()
        File.WriteAllText(settings, File.ReadAllText(Path.Combine(ProgramFixture.ProgramFolder, "Req", "McTesterStandIn.xml")).Replace("<MTapSerialNumber>0<", "<MTapSerialNumber>5150<"))
        Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", settings)
        Try
            Using program As New ProgramBehindTheCheck()
                ' Write rights, which linking asks for.
                program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.User_write)
                program.Pdl.setAgent = program.Form.activeSelection.agent
                Dim asset_uuid = program.NewAsset("Compressor 1", program.NewFolder("Line 5"))
                ' An M-series tester, as its licence gives it.
                CType(ProgramFixture.Member(program.AssetManager, "_refs"), ReferenceObjects).isMSeries = True
                Dim may_test As Object = Nothing
                Dim shown = MessageBoxAnswerer.Run(
                    Sub()
                        Dim navigator = program.OpenNavigatorAtSite()
                        ProgramBehindTheCheck.ClickFolder(navigator, "Line 5")
                        SelectAsset(navigator, "Compressor 1")
                        may_test = program.AssetManager.methodInterface("mtap.setupMtapBeforeTest", New Object() {True})
                    End Sub, Function(caption, text) If(caption = "MTAP Not Linked", DialogResult.Yes, DialogResult.OK),
                    Sub(window)
                        If window.GetType.Name <> "MtapConfiguration" Then Return
                        ProgramBehindTheCheck.Click(window, "btnLinkCurrentSelectedAsset")
                        ProgramBehindTheCheck.Click(window, "btnOkay")
                    End Sub)

                Assert.Equal({"MTAP Not Linked|An un-linked MTAP has been found. Would you like to configure this MTAP to the active asset?"}, shown)
                Assert.Equal("5150", program.Scalar("select lc_mtap_id from asset where UUID = @uuid", "@uuid", asset_uuid).ToString)
                Assert.Equal(True, may_test)
            End Using
        Finally
            Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", Nothing)
            File.Delete(settings)
        End Try
    End Sub

    ''' <summary>Right-clicks an asset's row in the navigator's list: it becomes the selection (its menu that opens is left unused).</summary>
    Private Shared Sub SelectAsset(navigator As Form, asset_name As String)
        Dim spread As Control = CType(ProgramBehindTheCheck.Member(navigator, "fpsSegmentsAndAssets"), Control)
        Dim sheet = spread.GetType.GetProperty("ActiveSheet").GetValue(spread)
        For row = 0 To sheet.RowCount - 1
            For column = 0 To sheet.ColumnCount - 1
                If sheet.Cells(row, column).Text <> asset_name Then Continue For
                Dim cell = CType(ProgramBehindTheCheck.Invoke(spread, "CellRect", row, column), Drawing.Rectangle)
                ProgramBehindTheCheck.RaiseOn(spread, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, cell.X + 2, cell.Y + 2, 0))
                Application.DoEvents()
                Return
            Next
        Next
        Throw New InvalidOperationException("No row of the list shows " & asset_name)
    End Sub

End Class
