''' <summary>
''' A power test run from component "2" (methodInterface "testpower") with the main program behind the licence check as an
''' M-series tester: the licence's modular EMAX that is no hybrid (emax Modular 1, Hybrid 0), which the main program takes
''' for an M-series (isMSeries) after the check; captured through component "MCIRunM"'s Online on the simulated tester.
''' </summary>
Public Class MSeriesPowerTests

    <Fact>
    Public Sub PowerTest_OnAnMSeriesTester_IsCalculatedAsAnMSeriesTest()
        Using program As New ProgramBehindTheCheck
            ' What the licence check gives for an M-series EMAX: its licence's and its selection's EMAX row; then the
            ' program's step after the check that reads the tester kind from the licence.
            Dim licence = ProgramComponents.OneRow("emax", "Modular", 1, "Hybrid", 0)
            BehindTheCheck.PassCheck(program.Form, Global.belmemex.util.AppMode.NetworkDesktop, licence)
            program.Form.activeSelection.TechComponent = ProgramComponents.OneRow("emax", "Modular", 1, "Hybrid", 0)
            BehindTheCheck.SetField(program.Form, "_isMSeries", program.Form.Licensing.isMSeries)
            Assert.True(program.Form.isMSeries)
            Dim uuid = PowerRetestTests.NewPowerTestAsset(program, "Motor 8", 5)

            program.Emax.testSelection()
            Dim atd As Object = Nothing
            Dim boxes = MessageBoxAnswerer.Run(Sub() atd = program.Emax.methodInterface("testpower"), Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            Assert.NotNull(atd)
            ' The M-series tester's capabilities: its engineering log names the test on the tester's Online (the graph's).
            Dim capabilities As Object = CType(program.Emax, Object).GetType().GetMethod("GetHadwareCapabilities").Invoke(Nothing, Nothing)
            Assert.True(CBool(capabilities.SupportsExtendedEngineeringLog()))
            Assert.Equal("Power Graph", CStr(program.Form.getComponentRef("MCIRunM").Online.TestName))
            Dim r As Object = atd.com.vType
            Assert.Equal(480.0, r.VoltLtLFundRMS1_0, 0)
            Assert.InRange(CDbl(r.CurrentFundRMS1_31), 21.9, 22.1)
            For Each form As Form In Application.OpenForms.Cast(Of Form).ToList
                form.Close()
            Next
        End Using
    End Sub
End Class
