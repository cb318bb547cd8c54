''' <summary>
''' The standard tests run as a user runs them: the command of component "1" opens the test window on the
''' selected asset, Test runs the sequence over MCERunNet and the P-series tester stand-in, the readings
''' show in the grid and Save writes the test through the data layer to the SQL Server stand-in.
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
    Public Sub ACStandardTest_FromComponent1_RunsOnTheTester_AndIsSaved()
        Using program As New MceProgram
            Dim asset As String = program.SelectNewAsset("Motor 1", 1, 5)
            Dim grid As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showacstandardtest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    Assert.True(test.Visible)
                    Dim button As Button = CType(Control(test, "ButtonTest"), Button)
                    button.PerformClick()
                    Assert.True(WaitFor(Function() CType(Control(test, "btnSave"), Button).Visible, 50), "the test did not end")
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To sheet.RowCount - 1
                        grid.Add(String.Join("|", Enumerable.Range(0, sheet.ColumnCount).Select(Function(c) CStr(sheet.Cells(r, c).Text))))
                    Next
                    CType(Control(test, "btnSave"), Button).PerformClick()
                    WaitFor(Function() False, 2)
                    test.Close()
                End Sub,
                Function(caption, text)
                    Console.WriteLine("BOX " & caption & "|" & text)
                    Return DialogResult.OK
                End Function)
            Console.WriteLine(String.Join(Environment.NewLine, shown))
            Console.WriteLine(String.Join(Environment.NewLine, grid))
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @a", "@a", asset)))
        End Using
    End Sub

End Class
