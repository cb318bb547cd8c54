Imports UI.belmemex.ui

''' <summary>
''' The program's tester start-up behind the licence check, as a field tester on the network with an EMAX P-series licence
''' (emax.Modular 0, board type 214): it runs the start-up method component "2"'s interface file names (Req\Emax.xml), which
''' looks for the EMAX tester, here the board stand-in (component "EmaxRun"), and shows what it found on the splash.
''' </summary>
Public Class TesterFinderTests

    <Fact>
    Public Sub TesterStartup_FindsTheEmaxBoard()
        Using program As New ProgramBehindTheCheck
            ' The licence's enterprise and serial number, which the site records of a tester are made from.
            Dim licence As New DataSet
            licence.Tables.Add("enterprise_info").Columns.Add("id")
            licence.Tables(0).Rows.Add("1008")
            licence.Tables.Add("serial").Columns.Add("number")
            licence.Tables(1).Rows.Add("1234")
            BehindTheCheck.PassCheck(program.Form, Global.belmemex.util.AppMode.FieldTesterNetwork, licence)
            program.Form.activeSelection.TechComponent = ProgramComponents.OneRow("emax", "ComponentName", "2", "access_right", 1, "Modular", 0)
            Dim splash As New Global.UI.SplashScreen
            BehindTheCheck.SetField(program.Form, "_frmSplash", splash)
            ' The program runs in its folder, where the registry's interface files lie (Req\...).
            Dim folder As String = Environment.CurrentDirectory
            Environment.CurrentDirectory = ProgramFixture.ProgramFolder
            Try
                ' The tester's start-up after the login (InitializeTester): the tester found, the site records, then the
                ' calibration file's probes handed to the data layer (DataSync's updateserverprobes).
                Dim boxes = MessageBoxAnswerer.Run(Sub() BehindTheCheck.Invoke(program.Form, "InitializeTester", BehindTheCheck.RegistryStream(program.Form)),
                                                   Function(caption, text) DialogResult.OK)
                Assert.Empty(boxes)
            Finally
                Environment.CurrentDirectory = folder
            End Try
            Assert.True(program.Form.TesterFound)
            Assert.True(program.Form.TesterMatch)
            Assert.Equal("A matching tester has been found.", CStr(ProgramFixture.Member(splash, "LabelStatus").Text))
            ' The calibration file's probe (EmaxCal.xml: probe 1) is among the probes the main program lists.
            Assert.Equal("Probe 1", CStr(program.Scalar("select name from ref_belmemex_probes where probe_id = 1")))
            splash.Dispose()
        End Using
    End Sub
End Class
