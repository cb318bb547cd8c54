''' <summary>
''' The standard tests run as a user runs them: the command of component "1" opens the test window on the
''' selected asset (in the main window, as its child), Test runs the sequence over MCERunNet and the P-series
''' tester stand-in (out/PSeriesTester) and the readings show in the grid.
''' </summary>
Public Class StandardTestRunTests

    ''' <summary>Pumps the window's messages until done() or the time is up.</summary>
    Private Shared Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return done()
    End Function

    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    <Fact>
    Public Sub ACStandardTest_FromComponent1_RunsOnTheTester_AndShowsItsReadings()
        Using program As New MceProgram
            program.SelectNewAsset("Motor 1", 1, 5)
            Dim grid As New Dictionary(Of Integer, String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showacstandardtest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    Assert.True(test.Visible)
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    Assert.True(WaitFor(Function() CType(Control(test, "btnSave"), Button).Visible, 50), "the test did not end")
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To sheet.RowCount - 1
                        grid(r) = sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text & "|" & sheet.Cells(r, 2).Text
                    Next
                    ' Closed without saving.
                    test.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))

            Assert.Equal("Start Test|You are about to apply 500 volts to the circuit. Do you wish to continue?", shown(0))
            ' The winding on the stand-in: 24.5 nF to ground (shown as the code labels it), 1.25 Ω a phase
            ' plus the leads the tester reads with it (1.305, 1.360, 1.310 Ω), 18.4 mH a phase.
            Assert.Equal("Cap. Ph 1 to Gnd|24.500|pF", grid(4))
            Assert.Equal("Res. Ph 1 to 2|1.305|ohms", grid(5))
            Assert.Equal("Res. Ph 2 to 3|1.360|ohms", grid(6))
            Assert.Equal("Res. Ph 3 to 1|1.310|ohms", grid(7))
            ' Imbalance: the largest deviation from the mean (1.325): 0.035 / 1.325 = 2.642 %.
            Assert.Equal("Res. Imbalance|2.642|%", grid(8))
            Assert.Equal("Ind. Ph 1 to 2|17.323|mH", grid(9))
            Assert.Equal("Ind. Ph 2 to 3|18.395|mH", grid(10))
            Assert.Equal("Ind. Ph 3 to 1|17.420|mH", grid(11))
            ' Mean 17.7127; largest deviation 0.6825: 3.853 %, kept to two decimals by the test: 3.85.
            Assert.Equal("Ind. Imbalance|3.850|%", grid(12))
            Assert.Equal("Lead Res. Ph 1|PASSED|", grid(13))
            Assert.Equal("Lead Res. Gnd|PASSED|", grid(16))
        End Using
    End Sub

    <Fact>
    Public Sub DCStandardTest_FromComponent1_RunsOnTheTester_AndShowsItsReadings()
        Using program As New MceProgram
            ' A DC motor's armature (section 4), the DC standard test (type 6).
            program.SelectNewAsset("DC Motor 1", 4, 6)
            Dim grid As New Dictionary(Of Integer, String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showdcstandardtest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    Assert.True(WaitFor(Function() CType(Control(test, "btnSave"), Button).Visible, 50), "the test did not end")
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To sheet.RowCount - 1
                        grid(r) = sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text & "|" & sheet.Cells(r, 2).Text
                    Next
                    test.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))
            Assert.Equal("Start Test|You are about to apply 500 volts to the circuit. Do you wish to continue?", shown(0))
            ' Two leads and ground, one winding: leads, capacitance, resistance and inductance of leads 1 to 2.
            Assert.Equal("Lead Res. Ph 2|PASSED|", grid(1))
            Assert.Equal("Lead Res. Gnd|PASSED|", grid(2))
            Assert.Equal("Cap. Ph 1 to Gnd|24.500|pF", grid(3))
            Assert.Equal("Res. Ph 1 to 2|1.305|ohms", grid(4))
            Assert.Equal("Ind. Ph 1 to 2|17.323|mH", grid(5))
        End Using
    End Sub

    <Fact>
    Public Sub StandardTest_WithTheTesterOff_TellsTheUser_AndShowsNoReading()
        Using program As New MceProgram
            program.SelectNewAsset("Motor 2", 1, 5)
            Dim grid As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showacstandardtest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    program.StopTester()
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    WaitFor(Function() False, 3)
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To sheet.RowCount - 1
                        grid.Add(sheet.Cells(r, 1).Text)
                    Next
                    Assert.False(CType(Control(test, "btnSave"), Button).Visible)
                    test.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))
            ' The tester does not answer its power-on: the test ends with the tester component's status,
            ' every reading left as none taken and nothing to save.
            Assert.Equal(New String() {"Start Test|You are about to apply 500 volts to the circuit. Do you wish to continue?",
                                       "Test Cancelled|Cancelled by application"}, shown.ToArray)
            Assert.All(grid, Sub(reading) Assert.Equal("none taken", reading))
        End Using
    End Sub

End Class
