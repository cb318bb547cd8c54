''' <summary>
''' Component MCIRunM loaded from the registry as the main program loads it, driving the simulated M-series tester through
''' Req\MCI.dll.
''' </summary>
Public Class MCIRunMTests

    <Fact>
    Public Sub FindsTheTesterAndSetsItsSerialNumber()
        ' The component is created from its registry row, with True as the isMSeries flag, and is
        ' linked back to this object through setUiRef.
        Dim program As New TesterProgram(True, "MCIRunM")

        program.getComponentRef("MCIRunM").SetupTesterSerialID()

        Assert.True(program.testerfound)
        Assert.Equal("20417", program.serialid)
        ' znumber starts at -1 in TesterProgram, so 0 proves the component wrote it.
        Assert.Equal(0, program.znumber)
    End Sub

    <Fact>
    Public Sub ShowsTheBatteryStatusReadFromTheTester()
        Dim program As New TesterProgram(True, "MCIRunM")
        Dim mcirunm As Object = program.getComponentRef("MCIRunM")

        Assert.True(mcirunm.GetAndUpdateBatteryStatus(True))

        ' The monitor is filled from the status read just above, so that read must come first.
        Dim monitor As Windows.Forms.Control = mcirunm.GetModularTesterBatteryMonitor()
        Dim strip = CType(monitor.Controls("ContainerStrip"), Windows.Forms.ToolStrip)
        Assert.True(program.testerfound)
        Assert.Equal("87%", strip.Items("BatteryLabel").Text)
        Assert.Equal(87, CType(strip.Items("BatteryStatusBar"), Windows.Forms.ToolStripProgressBar).Value)
        Assert.Equal(312, mcirunm.BatteryStatus.TimeToEmpty)
    End Sub

    <Fact>
    Public Sub TheBatteryRunsOutOnlyWhenItEmptiesBeforeTheTestEnds()
        Dim program As New TesterProgram(True, "MCIRunM")
        Dim mcirunm As Object = program.getComponentRef("MCIRunM")
        Assert.True(mcirunm.GetAndUpdateBatteryStatus(True))

        ' 312 minutes (18720 s) left in the battery.
        Assert.False(mcirunm.UpdateBatteryStatus(600))
        ' 600 s fits inside 18720 s and reports False; 20000 s exceeds it and reports True.
        Assert.True(mcirunm.UpdateBatteryStatus(20000))
    End Sub

    <Fact>
    Public Sub ATesterWithABlankIdTakesItsUnitIdFromTheLicence()
        TesterProgram.WithTesterSettings(
            Function(xml) xml.Replace("<SerialNumber>20417</SerialNumber>", "<SerialNumber></SerialNumber>"),
            Sub()
                Dim program As New TesterProgram(True, "MCIRunM")
                Dim mcirunm As Object = program.getComponentRef("MCIRunM")

                mcirunm.SetupTesterSerialID()

                ' Licensing.SerialNumber defaults to "5150"; with a blank tester serial the id
                ' becomes that number with "*" appended, and the unit id is the same number as a
                ' Short.
                Assert.Equal("5150*", program.serialid)
                Assert.Equal(5150S, CShort(mcirunm.PSeriesUnitID))
            End Sub)
    End Sub

    <Fact>
    Public Sub ReportsATesterThatIsNotThere()
        TesterProgram.WithTesterSettings(
            Function(xml) xml.Replace("<Connected>true</Connected>", "<Connected>false</Connected>"),
            Sub()
                Dim program As New TesterProgram(True, "MCIRunM")
                Dim mcirunm As Object = program.getComponentRef("MCIRunM")

                ' ThrowsAny accepts any exception type; the message is expected on the inner
                ' exception of the one thrown through the late-bound call.
                Dim ex = Assert.ThrowsAny(Of Exception)(Sub() mcirunm.SetupTesterSerialID())

                Assert.Contains("No M-series tester found", ex.InnerException.Message)
                Assert.False(program.testerfound)
                ' Without a tester the battery read reports False instead of throwing.
                Assert.False(mcirunm.GetBatteryStatus(False))
            End Sub)
    End Sub

    <Fact>
    Public Sub PracticeModeNeedsNoTester()
        TesterProgram.WithTesterSettings(
            Function(xml) xml.Replace("<Connected>true</Connected>", "<Connected>false</Connected>"),
            Sub()
                Dim program As New TesterProgram(True, "MCIRunM")
                ' The component reads isPractice from this object when SetupTesterSerialID runs,
                ' so setting it after construction is enough; practice mode then gives serial "0"
                ' and a found tester although none is connected.
                program.isPractice = True

                program.getComponentRef("MCIRunM").SetupTesterSerialID()

                Assert.Equal("0", program.serialid)
                Assert.True(program.testerfound)
            End Sub)
    End Sub
End Class
