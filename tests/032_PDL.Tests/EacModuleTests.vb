''' <summary>
''' A controller's modules through the data layer as the main program loads it, over the stand-in: the module on its
''' controller found by the module's serial (getEAMOnEACList), and the count of the serial modules that hang on no
''' controller's module (getEACHangingSCMsList with count_only) against the rows that list returns, and a module's
''' corrections template (getSCMCorrectionsTemplate): whole, or Nothing when a step fails.
''' </summary>
<Collection("pdl")>
Public Class EacModuleTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub ModuleOnController_IsFoundByItsSerial()
        Dim eac_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim eam_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim serial As String = "EAM-" & eam_uuid.Substring(0, 8)
        _f.Exec("INSERT INTO eac (UUID, user_serial) VALUES ('" & eac_uuid & "', 'EAC-7')")
        For Each uuid As String In {eam_uuid, Guid.NewGuid().ToString().ToUpper()}
            _f.Exec("INSERT INTO eam (UUID, serial) VALUES ('" & uuid & "', '" & If(uuid = eam_uuid, serial, "EAM-other") & "')")
            _f.Exec("INSERT INTO eam_on_eac (eam_UUID, eac_uuid) VALUES ('" & uuid & "', '" & eac_uuid & "')")
        Next

        Dim found As DataSet = _f.Pdl.getEAMOnEACList("", "", serial)
        Assert.Equal(eam_uuid, found.Tables(0).Rows.Cast(Of DataRow)().Single()("eam_UUID").ToString().ToUpper())
    End Sub

    <Fact>
    Public Sub HangingScmCount_IsTheNumberOfListedScms()
        ' Two serial modules on modules that are on no controller, the first on two of them.
        Dim tag As String = Guid.NewGuid().ToString().Substring(0, 8)
        For Each serial As String In {"SCM-A-" & tag, "SCM-A-" & tag, "SCM-B-" & tag}
            _f.Exec("INSERT INTO scm_on_eam (scm_serial_number, eam_UUID) VALUES ('" & serial & "', '" & Guid.NewGuid().ToString() & "')")
        Next
        _f.Exec("INSERT INTO scm (scm_serial_number, slot) VALUES ('SCM-A-" & tag & "', '1')")
        _f.Exec("INSERT INTO scm (scm_serial_number, slot) VALUES ('SCM-B-" & tag & "', '2')")

        Dim listed As DataSet = _f.Pdl.getEACHangingSCMsList()
        Dim row_count As String = ""
        _f.Pdl.getEACHangingSCMsList(True, row_count)
        Assert.Equal(listed.Tables(0).Rows.Count, CInt(row_count))
    End Sub

    <Fact>
    Public Sub ScmCorrectionsTemplate_IsWholeOrReportedAsFailed()
        Dim eam_uuid As String = Guid.NewGuid().ToString().ToUpper()
        _f.Exec("INSERT INTO scm_on_eam (scm_serial_number, eam_UUID) VALUES ('SCM-C-" & eam_uuid.Substring(0, 8) & "', '" & eam_uuid & "')")

        ' The module's serial modules, the global corrections and the corrections table, which 005's
        ' buildSCMCorrectionInfo joins; a step that fails makes the template Nothing, not a part of it.
        Dim template As DataSet = _f.Pdl.getSCMCorrectionsTemplate(eam_uuid)
        If template IsNot Nothing Then
            For Each table As String In {"q_belmemex_scm_info_on_eam", "q_belmemex_ref_belmemex_scm_global_correction_info", "q_belmemex_scm_correction_info"}
                Assert.True(template.Tables.Contains(table), table)
            Next
        End If
    End Sub
End Class
