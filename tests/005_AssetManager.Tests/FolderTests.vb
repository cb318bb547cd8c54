Imports belmemex.util

''' <summary>Folders added through the site navigator and the component's commands, saved through the data layer.</summary>
Public Class FolderTests

    <Fact>
    Public Sub AddFolder_FromTheSitesMenuInTheNavigator_SavesTheFolderUnderTheSite()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickMenu(navigator, "menuItemAddFolder")
                    Dim window = ProgramBehindTheCheck.OpenForm("FormAddSegment")
                    ProgramBehindTheCheck.TypeInto(ProgramBehindTheCheck.FieldBox(window, "user_tag_ident"), "Pump house")
                    ProgramBehindTheCheck.Click(window, "btnOk")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal(1, CInt(program.Scalar("select count(*) from segment s join segment_child c on c.child_segment_uuid = s.segment_UUID join segment_on_site o on o.segment_UUID = s.segment_UUID " &
                                                "where s.user_tag_ident = 'Pump house' and c.segment_uuid = @root and o.site_code = @site", "@root", program.SiteRoot, "@site", ProgramBehindTheCheck.SiteCode)))
        End Using
    End Sub

End Class
