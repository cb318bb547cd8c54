''' <summary>
''' A power test run from component "2" (methodInterface "testpower", the power windows' Retest) with the main program
''' behind the licence check as a modular EMAX (emax.Modular 1): captured through component "MCIRunM"'s Online (030's
''' CalreLin driver, Req\MCI.dll) on the simulated M-series tester (stubs/McDriver), with the probe's scale factors the
''' tester's calibration gives.
''' </summary>
Public Class ModularPowerTests

    <Fact>
    Public Sub PowerRetest_OnTheModularTester_IsCalculatedFromItsCapture()
        Using program As New ProgramBehindTheCheck
            ' What the licence check gives for a modular EMAX (not a hybrid): its licence's and its selection's EMAX row.
            BehindTheCheck.PassCheck(program.Form, Global.belmemex.util.AppMode.NetworkDesktop, ProgramComponents.OneRow("emax", "Modular", 1))
            program.Form.activeSelection.TechComponent = ProgramComponents.OneRow("emax", "Modular", 1, "Hybrid", 0)
            Dim uuid = PowerRetestTests.NewPowerTestAsset(program, "Motor 6", 5)

            ' The test selection's set-up panel of component "2" (which takes the tester's capabilities), then the test.
            program.Emax.testSelection()
            Dim atd As Object = Nothing
            Dim boxes = MessageBoxAnswerer.Run(Sub() atd = program.Emax.methodInterface("testpower"), Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            Assert.NotNull(atd)
            ' The calibration the tester gives (counts a volt and an ampere of its front end, probe 1 of output 1).
            Assert.Equal(2.0F, CSng(atd.power.VoltageScaleFactorA), 5)
            Assert.Equal(40.0F, CSng(atd.power.CurrentScaleFactorC), 5)
            ' The simulated tester's motor (McTesterStandIn.xml): 480 V line to line, 22 A lagging 30 degrees.
            Dim r As Object = atd.com.vType
            Assert.Equal(480.0, r.VoltLtLFundRMS1_0, 0)
            Assert.InRange(CDbl(r.CurrentFundRMS1_31), 21.9, 22.1)
            Assert.Equal(Math.Cos(Math.PI / 6), CDbl(r.PF_Phase1_60), 3)
            For Each form As Form In Application.OpenForms.Cast(Of Form).ToList
                form.Close()
            Next
        End Using
    End Sub
End Class
