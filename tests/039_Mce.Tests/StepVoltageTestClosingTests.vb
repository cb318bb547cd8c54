''' <summary>
''' The step voltage test window of component "1" closed by the user while its run is still going: closing the test
''' screen de-energizes the motor (its closing handler, over MCERunNet and the P-series tester stand-in).
''' </summary>
Public Class StepVoltageTestClosingTests

    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    Private Shared Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return done()
    End Function

    <Fact>
    Public Sub StepVoltageTest_ClosedDuringItsRun_DeEnergizesTheMotor()
        Using program As New MceProgram
            Dim uuid = program.SelectNewAsset("Motor 9", 1, 9)
            program.Part.Component.testSelection.test_setup = program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid)
            Dim before As New List(Of String), after As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showstepvoltagetest", Nothing)
                    Dim window As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StepVoltageTest")
                    Dim test As Form = CType(window.GetType.GetProperty("TestForm").GetValue(window), Form)
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    Assert.True(WaitFor(Function() sheet.Cells(2, 2).Text <> "", 20), "no second reading")
                    SyncLock program.TesterCommands : before.AddRange(program.TesterCommands) : End SyncLock
                    window.Close()
                    Assert.True(window.IsDisposed, "the window did not close")
                    WaitFor(Function() False, 8)
                    SyncLock program.TesterCommands : after.AddRange(program.TesterCommands.Skip(before.Count)) : End SyncLock
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))
            ' Running at the start voltage (500 V) when closed; closing stops the supply and the motor reads 0 V, and the run
            ' ends with the window: no reading after it, no error of a run that goes on.
            Assert.Contains("STATUS?  < STATUS;000002200000000, 0000000500.0", before)
            Assert.Contains("STOP  < OK", after)
            Assert.Equal("STATUS?  < STATUS;000002200000000, 0000000000.0", after.Last(Function(c) c.StartsWith("STATUS?")))
            Assert.Equal({"Save Test Data|Do you want to save the test data?"}, shown.ToArray)
        End Using
    End Sub

End Class
