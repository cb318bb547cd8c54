''' <summary>The PdMAEYE (EAM) window's mode change, checked against the EAM's segment links (getEAMAssignments).</summary>
Public Class EamModeChangeTests

    ''' <summary>
    ''' An EAM linked to a segment is opened to edit (as the controller dashboard's "Edit PdMAEYE" opens it: set up, then shown), its mode changed
    ''' from Trio to Single and Update pressed: the window names the link ("Existing Links") and the stored mode stays Trio.
    ''' </summary>
    <Fact>
    Public Sub ChangingTheModeOfALinkedEam_IsRefusedAndNothingIsSaved()
        Using program As New ProgramBehindTheCheck()
            Dim eam_uuid = Guid.NewGuid.ToString.ToUpper
            program.Exec("insert into eam (UUID, user_tag_ident, serial, multi_mode, user_serial, conn_info, rstat_type_code) values (@uuid, 'Cooling tower EAM', 'EM-3204', '3', 'CT-04', '10.0.0.44', 1)", "@uuid", eam_uuid)
            Dim segment_uuid = program.NewFolder("Cooling tower")
            program.Exec("insert into eam_on_segment (segment_UUID, eam_uuid, rstat_type_code) values (@segment, @eam, 1)", "@segment", segment_uuid, "@eam", eam_uuid)

            Dim window_type = CObj(program.AssetManager).GetType.Assembly.GetType("AssetManager.FormEAMAddEdit", True)
            Dim captions As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim edit As Form = Activator.CreateInstance(window_type)
                    CObj(edit).formInitialize(1, program.Pdl, ProgramBehindTheCheck.SiteCode, program.AgentUuid.ToString, eam_uuid, "", "")
                    edit.Show()
                    CType(ProgramBehindTheCheck.Member(edit, "eamMultiModeCB"), ComboBox).SelectedIndex = 0
                    ProgramBehindTheCheck.Click(edit, "cmdBtn")
                    edit.Close()
                End Sub,
                Function(caption, text)
                    captions.Add(caption)
                    Return DialogResult.OK
                End Function)

            Assert.Equal({"Existing Links"}, captions)
            Assert.Equal("3", program.Scalar("select multi_mode from eam where UUID = @uuid", "@uuid", eam_uuid).ToString)
        End Using
    End Sub

End Class
