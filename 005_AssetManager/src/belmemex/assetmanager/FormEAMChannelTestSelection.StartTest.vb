Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEAMChannelTestSelection

    ''' <summary>
    ''' Starts the chosen on-demand PdMAEYE test: the test setup is saved first, the chosen test becomes
    ''' the active test, the site navigator queues the test for the segment's controller (runEAMTest), and
    ''' the test-progress window follows the task on the bus.
    ''' </summary>
    Private Sub ButtonTest_Click(sender As Object, e As EventArgs)
        If Not SaveTestSetup() Then Exit Sub
        Try
            UI.activeSelection.test.test_type_id = _selectedTestTypeID.ToString
            UI.activeSelection.test.belmemex_as_sect_id = _selectedSectionID.ToString
            If clsFormRef.FormSiteNavigator Is Nothing Then
                InformUser.Warning(MultiLang.Translate("Please open the Site Navigator on the PdMAEYE segment first."), MultiLang.Translate("PdMAEYE Test"))
                Exit Sub
            End If
            clsFormRef.FormSiteNavigator.runEAMTest(_selectedTestTypeID)
            Dim progress As New FormEAMTestProgress(_refs)
            progress.setAssemblyLocationRef = _refs.Location
            progress.init(True)
            progress.Show()
            Close()
        Catch ex As Exception
            Debug.DisplayError(ex, "ButtonTest_Click")
            MessageBox.Show(MultiLang.Translate("The test could not be started."), MultiLang.Translate("PdMAEYE Test"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
