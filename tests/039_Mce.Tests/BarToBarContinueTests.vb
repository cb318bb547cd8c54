''' <summary>
''' The simplified bar-to-bar test once every recommended bar is read: ContinueTest (as the worker calls it when the last
''' bar is read) adds one bar to the grid and makes that new row the row under test.
''' </summary>
Public Class BarToBarContinueTests

    <Fact>
    Public Sub SimplifiedBarToBarTest_PastTheRecommendedBars_AddsARowAndMakesItTheRowUnderTest()
        Using program As New MceProgram
            ProgramFixture.SetField(program.Part.Form, "_isMSeries", True)
            program.Part.Form.getComponentRef("MCERunNet").methodinterface("setup", Nothing)
            Dim uuid = program.SelectNewAsset("Motor 12", 4, 1, 4)
            Dim setupData As DataSet = program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid)
            Dim setup As New ZenroLin.Mce.Test.BarToBarTestSetup(setupData, ZenroLin.BelmemexSectionType.Armature, 4, 1)
            Dim seen As New List(Of String)
            MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    Dim window As Form = CType(program.Part.Component.ShowDataCapture(setup), Form)
                    window.Show()
                    Dim sheet = CType(ProgramFixture.Member(window, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    window.GetType.GetMethod("ContinueTest", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, Nothing)
                    seen.Add(sheet.RowCount & "|" & sheet.ActiveRowIndex & "|" & sheet.Cells(sheet.ActiveRowIndex, 0).Text)
                    window.Dispose()
                End Sub,
                Function(caption, text) DialogResult.OK)
            ' 1000 bars (rows 1 to 1000 under the heading row), span 12: bar 1001 is added as row 1001 and is the row under
            ' test (was row 1002, past the last row: no row to highlight, an error box).
            Assert.Equal({"1002|1001|1001 to 1013"}, seen.ToArray)
        End Using
    End Sub

End Class
