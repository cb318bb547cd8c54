''' <summary>
''' The resistor bank test run as a user runs it: a retest of a phase-to-phase row measures the lead
''' pair its label names.
''' </summary>
Public Class ResistorBankRetestTests

    ''' <summary>
    ''' Pumps the window's messages between polls so the test window's UI-thread work keeps running.
    ''' It rechecks done() after the deadline, so a condition met on the last pass still counts.
    ''' </summary>
    Private Shared Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return done()
    End Function

    ''' <summary>
    ''' Reads the form's field named with a leading underscore by reflection. An unknown name makes
    ''' GetField return Nothing, and GetValue then throws.
    ''' </summary>
    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    <Fact>
    Public Sub ResistorBankTest_RetestsEachPhasePairInItsOwnRow()
        Using program As New MceProgram
            program.SelectNewAsset("Bank 1", 1, 8)
            Dim grid As New Dictionary(Of Integer, String)
            MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showresistorbanktest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    ' Save turning visible is taken as the end of the run; the first run gets 150
                    ' s for the whole sequence.
                    Assert.True(WaitFor(Function() CType(Control(test, "btnSave"), Button).Visible, 150), "the test did not end")
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    ' The rows 2 to 3 and 3 to 1 retested, as their grid buttons do.
                    Dim retest = test.GetType.GetMethod("Retest", BindingFlags.Instance Or BindingFlags.NonPublic)
                    ' Rows 6 and 7 are the "Ph 2 to 3" and "Ph 3 to 1" rows, as the asserts on
                    ' grid(6) and grid(7) show.
                    For Each row In {6, 7}
                        ' The cell is emptied first so the later assert sees the retest's value,
                        ' not the first run's.
                        sheet.Cells(row, 1).Text = ""
                        retest.Invoke(test, New Object() {row})
                        Assert.True(WaitFor(Function() CType(Control(test, "btnSave"), Button).Visible, 30), "the retest did not end")
                    Next
                    For r As Integer = 0 To sheet.RowCount - 1
                        ' Each row is kept as label|value|unit so it can be compared after the
                        ' window is closed.
                        grid(r) = sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text & "|" & sheet.Cells(r, 2).Text
                    Next
                    ' Closing asks "Do you want to save"; the answerer below says No to it and OK
                    ' to any other box.
                    test.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))

            ' The stand-in's readings as the AC standard test shows them: 1-2 1.305, 2-3 1.360, 3-1 1.310 ohms.
            Assert.Equal("Res. Ph 1 to 2|1.305|ohms", grid(5))
            Assert.Equal("Res. Ph 2 to 3|1.360|ohms", grid(6))
            Assert.Equal("Res. Ph 3 to 1|1.310|ohms", grid(7))
        End Using
    End Sub
End Class
