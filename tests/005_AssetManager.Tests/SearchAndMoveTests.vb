Imports belmemex.util

''' <summary>The move of a folder under another segment.</summary>
Public Class SearchAndMoveTests

    <Fact>
    Public Sub MoveFolder_UnderAnotherFolderChosenInTheNavigator_StoresTheNewParent()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
            Dim hall = program.NewFolder("Hall 3")
            Dim line = program.NewFolder("Line 30")
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 30")
                    program.AssetManager.methodInterface("moveSegment")
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormMoveSegment")
                    ProgramBehindTheCheck.ClickFolder(navigator, "Hall 3")
                    ProgramBehindTheCheck.Click(window, "btnOK")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal("", String.Join(" / ", shown))
            Assert.Equal(1, CInt(program.Scalar("select count(*) from segment_child where child_segment_uuid = @uuid and rstat_type_code = 1", "@uuid", line)))
            Assert.Equal(hall, program.Scalar("select segment_uuid from segment_child where child_segment_uuid = @uuid and rstat_type_code = 1", "@uuid", line).ToString, StringComparer.OrdinalIgnoreCase)
        End Using
    End Sub

End Class
