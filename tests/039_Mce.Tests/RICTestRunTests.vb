''' <summary>
''' The RIC (rotor influence check) test as a user runs it: the command of component "1" opens the RIC test in the
''' main window with its charts and their legend; each press of Test reads the three phase-to-phase inductances of the
''' rotor position in the selected row over MCERunNet and the P-series tester stand-in, with their imbalance.
''' </summary>
Public Class RICTestRunTests

    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    Private Shared Function Labels(chart As C1.Win.C1Chart.C1Chart, group As Integer) As String
        Return String.Join(",", chart.ChartGroups(group).ChartData.SeriesList.Cast(Of C1.Win.C1Chart.ChartDataSeries).Select(Function(s) s.Label))
    End Function

    <Fact>
    Public Sub RICTest_FromComponent1_OpensWithItsLegend_AndReadsEachRotorPosition()
        Using program As New MceProgram
            ' A motor's rotor (section 2), the RIC test (type 4).
            program.SelectNewAsset("Motor 6", 2, 4)
            Dim legend As String = ""
            Dim rows As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showrictest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "RICTest")
                    Assert.True(test.Visible)
                    Dim chart = CType(Control(test, "ChartLegend"), C1.Win.C1Chart.C1Chart)
                    legend = Labels(chart, 0) & "/" & Labels(chart, 1)
                    Assert.True(CType(Control(test, "ButtonTest"), Button).Enabled)
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To 2
                        rows.Add(String.Join("|", Enumerable.Range(0, 5).Select(Function(c) sheet.Cells(r, c).Text)))
                    Next
                    test.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))
            Assert.Equal("Ind. 1-2,Ind. 1-3,Ind. 2-3/% Imbal.", legend)
            Assert.Equal(New String() {"Save Test Data|Do you want to save test data?"}, shown.ToArray)
            ' Two presses: the rotor positions 0° and 5° read (the stand-in's winding: 1-2 17.323 mH, 2-3 18.395, 3-1
            ' 17.420); imbalance of the readings kept to two decimals (17.32, 18.40, 17.42; mean 17.7133):
            ' 0.6867 / 17.7133 = 3.88 %. The next position (10°) waits for its press.
            Assert.Equal({"0.0|17.323|18.395|17.420|3.88", "5.0|17.323|18.395|17.420|3.88", "10.0||||"}, rows.ToArray)
        End Using
    End Sub

End Class
