''' <summary>A power capture that cannot run: the user is told, and no test comes of it.</summary>
Public Class CaptureErrorTests
    Private Shared ReadOnly Test As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.ClsTest")
    Private Shared ReadOnly TestData As Type = ProgramComponents.LibraryType("ZenroLin.belmemex", "ZenroLin.belmemex.emax.ActiveTestData")

    Private Shared Function PowerTestData() As Object
        Dim atd As Object = Activator.CreateInstance(TestData)
        atd.com.m_TestTypeId = 13
        atd.com.m_TestName = "Power"
        atd.power.CarrierFreq = 60
        Return atd
    End Function

    <Fact>
    Public Sub WithoutTheBoardTypeTheLicenceGives_TheCaptureIsRefused()
        Dim program = ProgramComponents.WithPSeriesBoard()
        program.activeSelection.AppSecurity = New DataSet   ' no "emax" licence information
        Dim refs As Object = program.References()
        Dim atd = PowerTestData()
        Dim captured As Boolean = True
        Dim boxes = MessageBoxAnswerer.Run(Sub() captured = Activator.CreateInstance(Test, refs).PowerCapture(atd, CShort(1)), Function(caption, text) System.Windows.Forms.DialogResult.OK)
        Assert.False(captured)
        Assert.Contains(boxes, Function(b) b.EndsWith("|Invalid CD Key EMAX Info"))
        Assert.Null(atd.power.RawData)
    End Sub

    <Fact>
    Public Sub WithNoBoardConnected_TheCaptureFails_WithInvalidTestData()
        Dim program As New ProgramComponents(ProgramComponents.EmaxRow)   ' no EmaxRun component
        program.activeSelection.TechComponent = ProgramComponents.OneRow("emax", "Modular", 0)
        program.activeSelection.AppSecurity = ProgramComponents.OneRow("emax", "BoardType", 214)
        Dim refs As Object = program.References()
        Dim atd = PowerTestData()
        Dim captured As Boolean = True
        Dim boxes = MessageBoxAnswerer.Run(Sub() captured = Activator.CreateInstance(Test, refs).PowerCapture(atd, CShort(1)), Function(caption, text) System.Windows.Forms.DialogResult.OK)
        Assert.False(captured)
        Assert.Contains(boxes, Function(b) b.EndsWith("|Invalid Test Data"))
    End Sub

    <Fact>
    Public Sub OnAnMSeriesTester_CancelPressedWhileTheCaptureIsLogged_NoTestComesOfIt()
        Using program As New ProgramBehindTheCheck
            ' Behind the check as an M-series EMAX (as MSeriesPowerTests), a motor set up for its power test.
            BehindTheCheck.PassCheck(program.Form, Global.belmemex.util.AppMode.NetworkDesktop, ProgramComponents.OneRow("emax", "Modular", 1, "Hybrid", 0))
            program.Form.activeSelection.TechComponent = ProgramComponents.OneRow("emax", "Modular", 1, "Hybrid", 0)
            BehindTheCheck.SetField(program.Form, "_isMSeries", program.Form.Licensing.isMSeries)
            PowerRetestTests.NewPowerTestAsset(program, "Motor 9", 5)
            program.Emax.testSelection()
            Dim atd As Object = Nothing
            ' The capture's "Logging Power Data" window: its Cancel pressed as soon as it shows (its logging of the 4096
            ' samples ends within the answerer's 100 ms look for windows, so a timer of its own looks).
            Dim boxes = MessageBoxAnswerer.Run(
                Sub()
                    Using look As New Timer With {.Interval = 1, .Enabled = True}
                        AddHandler look.Tick, Sub()
                                                  Dim window = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "LogDataForm")
                                                  If window IsNot Nothing Then look.Stop() : CType(window.Controls.Find("Cancel", True).Single, Button).PerformClick()
                                              End Sub
                        atd = program.Emax.methodInterface("testpower")
                    End Using
                End Sub, Function(caption, text) DialogResult.OK)
            Assert.Equal({"Power Capture|Data Logging Cancelled by User"}, boxes)
            Assert.Null(atd)
            Assert.Empty(program.Form.MdiChildren)
        End Using
    End Sub

    <Fact>
    Public Sub ThreePhaseMotorSetUpAsSinglePhase_ThePowerTestWarnsOfAnInvalidCapture()
        Using program As New ProgramBehindTheCheck
            Dim uuid = PowerRetestTests.NewPowerTestAsset(program, "Motor 10", 2)
            ' The set-up's phase configuration (item 5) single phase, on the board's three-phase motor.
            program.Exec("update ts_asset_num_data set data_value = 1 where ts_id = 5 and asset_UUID = @asset", "@asset", New Guid(uuid))
            Dim kept As Boolean = True
            ' Component "2"'s pre-EMAX power test (RunPreEmaxPowerTest, the simplified GUI's): its Quick Power window answered Cancel.
            Dim boxes = MessageBoxAnswerer.Run(Sub() kept = program.Emax.RunPreEmaxPowerTest(program.Emax.testSelection(), True, program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid)),
                                               Function(caption, text) DialogResult.OK,
                                               Sub(window) If window.GetType.Name = "FormQuickPower" Then CType(window.Controls.Find("btnCancel", True).Single, Button).PerformClick())
            ' Phases 2 and 3 read as 0 V: the voltage imbalance is 200 %.
            Assert.Single(boxes, Function(b) b.StartsWith("Invalid Data Capture|Voltage Imbalance is > 30%"))
            Assert.False(kept)
        End Using
    End Sub
End Class
