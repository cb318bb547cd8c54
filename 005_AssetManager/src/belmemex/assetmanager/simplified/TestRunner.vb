' Starts a test for one technology class by looking up that class's component on the UI and
' handing it the asset's test setup data. RunTest only forwards to SetTestSelection, where the
' technology class id picks the path.
Namespace belmemex.assetmanager.simplified
    Public Class TestRunner
        Private _refs As ReferenceObjects

        Public Sub New(ByRef refs As ReferenceObjects)
            _refs = refs
        End Sub

        Public Sub RunTest(tech_summary_attrib As belmemexTechSummaryAttribs, asset_org_site As String, asset_uuid As String)
            SetTestSelection(tech_summary_attrib, asset_org_site, asset_uuid)
        End Sub

        Private Sub SetTestSelection(tech_summary_attrib As belmemexTechSummaryAttribs, asset_org_site As String, asset_uuid As String)
            Dim belmemex_component = _refs.UI.getcomponentRef(tech_summary_attrib.belmemex_tech_class_id)
            ' The setup dataset is fetched on every run, before the class is checked, so it is
            ' read even when no case below matches.
            Dim asset_setup_data = _refs.Pdo.getTestSetupDatasetByAsset(asset_org_site, asset_uuid)
            ' Classes other than rVib and rULM fall through and nothing further happens.
            Select Case tech_summary_attrib.belmemex_tech_class_id

                Case belmemexTechTypeEnum.rVib
                    belmemex_component.testselection.test_setup = asset_setup_data
                    belmemex_component.testselection.methodInterface(tech_summary_attrib.testSelectionMethodCall, New Object)

                Case belmemexTechTypeEnum.rULM
                    ' The command is the attribute's method name with "_run_and_display" appended.
                    ' It goes to the component itself, not its test selection, and only when show
                    ' returns True.
                    Dim show_command = tech_summary_attrib.testSelectionMethodCall & "_run_and_display"
                    belmemex_component.testselection.forminitialize(_refs.UI, asset_setup_data)
                    If belmemex_component.testselection.show Then
                        belmemex_component.methodInterface(show_command)
                    End If

            End Select

        End Sub
    End Class
End Namespace
