''' <summary>
''' The simplified GUI's EMAX auto test (SimpleContainerController.RunEmaxAutoTest, in the container the main program
''' starts), behind the licence check on the P-series board's stand-in: its power test runs first through component
''' "2" (RunPreEmaxPowerTest on the auto test's set-up) and shows the capture in its verification window.
''' </summary>
Public Class SimplifiedAutoPowerTests

    <Fact>
    Public Sub EmaxAutoTest_ShowsItsPowerCaptureForVerification()
        Using program As New ProgramBehindTheCheck
            Dim uuid = PowerRetestTests.NewPowerTestAsset(program, "Motor 11", 2)
            BehindTheCheck.Invoke(program.Form, "StartAnalystGUI")
            ' The set-up the home screen's EMAX Auto Test button hands on for the selected motor.
            Dim setup As New ZenroLin.Emax.Test.EmaxAutoTestSetup(program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid)) With {
                .SelectionIdentification = New ZenroLin.SelectionIdentifier(ProgramBehindTheCheck.SiteCode, "1", uuid), .IsStandAloneAutoTest = True}
            Dim cells As New List(Of String)
            Dim boxes = MessageBoxAnswerer.Run(Sub() program.Form.SimpleContainer.RunEmaxAutoTest(Nothing, setup), Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormQuickPower" Then Return
                    Dim sheet As Object = CType(window.Controls.Find("GridPhasor", True).Single, Object).Sheets(0)
                    cells.AddRange({sheet.Cells(1, 1).Text, sheet.Cells(7, 1).Text})
                    CType(window.Controls.Find("btnCancel", True).Single, Button).PerformClick()
                End Sub)
            Assert.Empty(boxes)
            ' The board's motor: 460 V line to line, 20 A with its 5th harmonic and ripple.
            Assert.Equal({"20.02", "460.00"}, cells)
        End Using
    End Sub
End Class
