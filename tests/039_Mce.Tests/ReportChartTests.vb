''' <summary>
''' A report's chart of a saved test: the PI test window of component "1" holds three readings as a stopped run leaves them
''' and saves them as it closes; the report asks component "1" for the chart of the asset's last PI test (chart 100201)
''' with "getchartforreport", as the report designer does, and gets the chart with the saved readings.
''' </summary>
Public Class ReportChartTests

    Private Shared Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return done()
    End Function

    <Fact>
    Public Sub SavedPITest_ChartForReport_HoldsItsReadings()
        Using program As New MceProgram
            Dim uuid = program.SelectNewAsset("Motor 5", 1, 2)
            ' The set-up the test selection hands on, from the data layer (PI voltage 500 V, the test location).
            program.Part.Component.testSelection.test_setup = program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid)
            Dim result As Object = Nothing
            MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showpolarizationindextest", Nothing)
                    Dim test As Form = Nothing
                    Assert.True(WaitFor(Function()
                                            test = MessageBoxAnswerer.OpenWindows().FirstOrDefault(Function(f) f.GetType.Name = "PITest")
                                            Return test IsNot Nothing AndAlso test.Visible
                                        End Function, 20), "the PI test window did not open")
                    ' As a run stopped after three readings leaves the window, on its own thread; then closed (and saved).
                    test.BeginInvoke(Sub()
                                         Dim results(1, 119) As Single
                                         results(0, 0) = 1500 : results(0, 1) = 2200 : results(0, 2) = 2600
                                         SetField(test, "_testResults", results)
                                         SetField(test, "_testsCompleted", 3)
                                         For Each status In {"PIDataStatus", "DADataStatus", "PILCStatus", "DALCStatus"}
                                             Dim [property] = test.GetType.GetProperty(status, BindingFlags.Instance Or BindingFlags.NonPublic)
                                             [property].SetValue(test, [Enum].ToObject([property].PropertyType, 1))
                                         Next
                                         SetField(test, "_testEnded", True)
                                         CType(test.GetType.GetField("_ButtonTest", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(test), Button).Enabled = False
                                         test.Close()
                                     End Sub)
                    Assert.True(WaitFor(Function() Not test.Visible, 15), "the window did not close")
                    ' The report's chart of the asset's last PI test, as the report designer asks for it.
                    Dim info As New Global.belmemex.util.methodInterfaceObjects.ChartInfoForReport With {
                        .GraphID = "100201", .AssetOrgSite = MceProgram.SiteCode, .AssetUUID = uuid, .TestTypeID = "2",
                        .belmemex_as_sect_id = "1", .ComponentID = "1", .Chart_export_type = "chart", .DisplayEventType = "1",
                        .GMTTestDateTime = program.Pdl.getlasttesteventstring(MceProgram.SiteCode, uuid, "2", "1")}
                    result = program.Part.Component.methodInterface("getchartforreport", info)
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, If(text.StartsWith("Do you want to compose"), DialogResult.No, DialogResult.OK)))
            Dim chart = CType(result.ReturnObject, C1.Win.C1Chart.C1Chart)
            Dim series = chart.ChartGroups(0).ChartData.SeriesList(0)
            Assert.Equal({1500.0, 2200.0, 2600.0}, CType(series.Y.CopyDataOut(GetType(Double)), Double()))
            Assert.Equal("0", result.ReturnTypeID)
        End Using
    End Sub

End Class
