' Drives the asset manager's folder and segment handling through its real windows and commands,
' then checks the result in the database. Each test starts a ProgramBehindTheCheck and seeds
' rights and folders. It then runs the user's steps inside MessageBoxAnswerer.Run, which answers
' every message box with the given result and returns the boxes it recorded. The assertions read
' those boxes as "caption|text" strings. Values read from the windows are copied into locals
' declared before Run, so the assertions can check them after Run returns, together with rows read
' through program.Scalar.
Imports belmemex.util

''' <summary>Folders added, renamed and removed through the site navigator and the component's commands, saved through the data layer.</summary>
Public Class FolderTests

    ''' <summary>
    ''' Covers two steps in one run: adding the folder from the site's menu, and adding an asset
    ''' from the new folder's own menu. This proves both that the folder sits under the site root
    ''' and that its menu targets it.
    ''' </summary>
    <Fact>
    Public Sub AddFolder_FromTheSitesMenuInTheNavigator_SavesTheFolderUnderTheSite()
        Using program As New ProgramBehindTheCheck()
            ' All three rights are granted before the navigator opens, because the run goes on
            ' from adding a folder to adding an asset inside it.
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.CreateAsset)
            ' A folder already under the site, so the new one is not the site's only child and the
            ' final count must find it by name.
            program.NewFolder("Old line")
            ' Filled inside the run and asserted after it, which is why it is declared outside the
            ' lambda.
            Dim location As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ' The folder item opens FormAddSegment, the same window the segment test below
                    ' opens through its own menu item.
                    ProgramBehindTheCheck.ClickMenu(navigator, "menuItemAddFolder")
                    Dim window = ProgramBehindTheCheck.OpenForm("FormAddSegment")
                    ProgramBehindTheCheck.TypeInto(ProgramBehindTheCheck.FieldBox(window, "user_tag_ident"), "Pump house")
                    ProgramBehindTheCheck.Click(window, "btnOk")
                    ' Read straight after the folder window's OK and before the folder menu is
                    ' used; the expected value is the site's "Plant" followed by the new folder's
                    ' name.
                    location = CType(ProgramBehindTheCheck.Member(navigator, "TextLocationBar"), TextBox).Text
                    ProgramBehindTheCheck.FolderMenu(navigator, "Pump house", "Add Asset")
                    Dim asset_window = ProgramBehindTheCheck.OpenForm("FormAddAsset")
                    ProgramBehindTheCheck.ChooseInductionMotor(asset_window)
                    ' The horsepower box is found by using program.HorsepowerCode as a control
                    ' name; Single throws unless exactly one text box carries that name.
                    ProgramBehindTheCheck.TypeInto(asset_window.Controls.Find(program.HorsepowerCode, True).OfType(Of TextBox)().Single(), "250")
                    ProgramBehindTheCheck.TypeInto(ProgramBehindTheCheck.FieldBox(asset_window, "user_tag_ident"), "Motor 3")
                    ProgramBehindTheCheck.Click(asset_window, "btnOk")
                End Sub, Function(caption, text) DialogResult.OK)

            ' No message box at all during the run, so any error or confirmation prompt fails the
            ' test even though the answerer would have returned OK.
            Assert.Empty(shown)
            Assert.Equal("Plant\Pump house", location)
            ' Add Asset from the new folder's menu puts the asset in that folder.
            Assert.Equal("Pump house", program.Scalar("select s.user_tag_ident from asset a join asset_on_segment o on o.asset_UUID = a.UUID join segment s on s.segment_UUID = o.segment_uuid where a.user_tag_ident = 'Motor 3'"))
            ' Exactly one row must link the folder both as a child of the site root and to the
            ' site's code. A save that wrote the folder twice gives 2, and a missing site link
            ' gives 0.
            Assert.Equal(1, CInt(program.Scalar("select count(*) from segment s join segment_child c on c.child_segment_uuid = s.segment_UUID join segment_on_site o on o.segment_UUID = s.segment_UUID " &
                                                "where s.user_tag_ident = 'Pump house' and c.segment_uuid = @root and o.site_code = @site", "@root", program.SiteRoot, "@site", ProgramBehindTheCheck.SiteCode)))
        End Using
    End Sub

    ''' <summary>
    ''' Same window as the folder test, reached through the segment menu item; only the layout right
    ''' is granted here.
    ''' </summary>
    <Fact>
    Public Sub AddSegment_FromTheSitesMenuInTheNavigator_SavesTheSegmentAndShowsIt()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout)
            Dim tree As TreeView = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickMenu(navigator, "menuItemAddSegment")
                    Dim window = ProgramBehindTheCheck.OpenForm("FormAddSegment")
                    ProgramBehindTheCheck.TypeInto(ProgramBehindTheCheck.FieldBox(window, "user_tag_ident"), "Line A")
                    ProgramBehindTheCheck.Click(window, "btnOk")
                    ' The tree is captured inside the run, so the node check can happen after Run
                    ' returns.
                    tree = CType(ProgramBehindTheCheck.Member(navigator, "TreeViewSegment"), TreeView)
                End Sub, Function(caption, text) DialogResult.OK)

            ' The segment type (0), under the site, in the navigator's tree; no PdMAEYE asked for (this window links none).
            Assert.Empty(shown)
            Assert.Equal(0, CInt(program.Scalar("select s.sg_type_code from segment s join segment_child c on c.child_segment_uuid = s.segment_UUID where s.user_tag_ident = 'Line A' and c.segment_uuid = @root", "@root", program.SiteRoot)))
            ' Nodes(0) works because this test seeds no other folder, so the new segment is the
            ' tree's first top node.
            Assert.Equal("Line A", tree.Nodes(0).Text)
        End Using
    End Sub

    ''' <summary>
    ''' No rights are granted and the navigator is not opened; the command is called by name through
    ''' methodInterface.
    ''' </summary>
    <Fact>
    Public Sub RemoveFolder_Confirmed_RemovesTheEmptyFolder()
        Using program As New ProgramBehindTheCheck()
            Dim folder = program.NewFolder("Old store")
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    ' The folder is selected before the command is called, because the command
                    ' works on the current selection.
                    program.SelectFolder(folder)
                    program.AssetManager.methodInterface("removeSegment")
                    ' OK in the removal window brings up the confirmation box, which the answerer
                    ' answers with Yes.
                    ProgramBehindTheCheck.Click(ProgramBehindTheCheck.OpenForm("FormRemoveSegment"), "btnOK")
                End Sub, Function(caption, text) DialogResult.Yes)

            ' Exactly one box is shown: the confirmation, with its caption and text joined by "|".
            Assert.Equal({"Delete Folder|Do you want to Delete this Folder?"}, shown)
            ' Only rows that still carry status code 1 are counted. Either removing the row or
            ' changing its status passes, for the folder and for its parent link alike.
            Assert.Equal(0, CInt(program.Scalar("select count(*) from segment where segment_UUID = @uuid and rstat_type_code = 1", "@uuid", folder)))
            Assert.Equal(0, CInt(program.Scalar("select count(*) from segment_child where child_segment_uuid = @uuid and rstat_type_code = 1", "@uuid", folder)))
        End Using
    End Sub

    <Fact>
    Public Sub RemoveFolder_WithAnAssetInIt_IsRefusedAndTheFolderStays()
        Using program As New ProgramBehindTheCheck()
            ' The folder gets an asset next, so the removal must be refused.
            Dim folder = program.NewFolder("Line 2")
            program.NewAsset("Fan 1", folder)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.SelectFolder(folder)
                    program.AssetManager.methodInterface("removeSegment")
                    Dim window = ProgramBehindTheCheck.OpenForm("FormRemoveSegment")
                    ProgramBehindTheCheck.Click(window, "btnOK")
                    ' Cancel is clicked on the same window after the refused OK, so the run does
                    ' not end with the removal window still open.
                    ProgramBehindTheCheck.Click(window, "btnCancel")
                End Sub, Function(caption, text) DialogResult.Yes)

            ' Only the last box is checked. Earlier boxes, such as a confirmation answered Yes,
            ' are neither required nor ruled out.
            Assert.Equal("Delete Cancelled|This folder contains either Assets or other Folders." & Environment.NewLine & "You must delete them first.", shown.Last())
            ' The folder row still carries status code 1, so the refusal changed nothing.
            Assert.Equal(1, CInt(program.Scalar("select count(*) from segment where segment_UUID = @uuid and rstat_type_code = 1", "@uuid", folder)))
        End Using
    End Sub

    ''' <summary>A folder's new name, typed or put into its name box without a key (pasted from the box's menu) and the box left: OK saves it.</summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub EditFolder_NewNameSaved(pasted As Boolean)
        Using program As New ProgramBehindTheCheck()
            Dim folder = program.NewFolder("Boiler room")
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.SelectFolder(folder)
                    program.AssetManager.methodInterface("editSegment")
                    Dim window = ProgramBehindTheCheck.OpenForm("FormEditSegment")
                    Dim box = ProgramBehindTheCheck.FieldBox(window, "user_tag_ident")
                    ' The pasted case sets Text without any key event and then raises OnLostFocus.
                    ' The window must therefore take the name when the box is left, not only from
                    ' keystrokes.
                    If pasted Then
                        box.Text = "Boiler house"
                        ProgramBehindTheCheck.RaiseOn(box, "OnLostFocus", EventArgs.Empty)
                    Else
                        ProgramBehindTheCheck.TypeInto(box, "Boiler house")
                    End If
                    ProgramBehindTheCheck.Click(window, "btnOk")
                End Sub, Function(caption, text) DialogResult.Yes)

            ' One box only: the update confirmation. The stored name is then read back by the
            ' folder's UUID.
            Assert.Equal({"Edit Segment|Segment Information has been Updated"}, shown)
            Assert.Equal("Boiler house", program.Scalar("select user_tag_ident from segment where segment_UUID = @uuid", "@uuid", folder))
        End Using
    End Sub

    ''' <summary>A folder inside another folder, right-clicked in the navigator's folder tree, gets the folder menu (Add, Edit, Move Folder).</summary>
    <Fact>
    Public Sub FolderInAFolder_RightClicked_GetsTheFolderMenu()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
            Dim hall = program.NewFolder("Hall 4")
            Dim bay = program.NewFolder("Bay 1")
            ' Both folders come from NewFolder; this update points Bay 1's parent link at Hall 4,
            ' which makes Bay 1 a folder inside a folder.
            program.Exec("update segment_child set segment_uuid = @hall where child_segment_uuid = @bay", "@hall", hall, "@bay", bay)
            Dim items As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    Dim tree = CType(ProgramBehindTheCheck.Member(navigator, "TreeViewSegment"), TreeView)
                    Dim hall_node = tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Hall 4")
                    ' Expanding and then pumping messages lets the tree fill Hall 4's child nodes
                    ' before Bay 1 is looked up; Single throws if it is missing.
                    hall_node.Expand()
                    Application.DoEvents()
                    Dim bay_node = hall_node.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Bay 1")
                    ' A right-button mouse-down raised directly on the tree, two pixels inside Bay
                    ' 1's bounds, so the hit test lands on that node.
                    ProgramBehindTheCheck.RaiseOn(tree, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, bay_node.Bounds.X + 2, bay_node.Bounds.Y + 2, 0))
                    Application.DoEvents()
                    ' The menu texts are read after DoEvents, once the mouse handler has rebuilt
                    ' ContextMenu1 for the clicked node.
                    items = CType(ProgramBehindTheCheck.Member(navigator, "ContextMenu1"), ContextMenu).MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text).ToArray()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            ' Contains rather than equality: the menu may hold other items, but these three must
            ' be present.
            Assert.Contains("Add Folder", items)
            Assert.Contains("Edit Folder", items)
            Assert.Contains("Move Folder", items)
        End Using
    End Sub

End Class
