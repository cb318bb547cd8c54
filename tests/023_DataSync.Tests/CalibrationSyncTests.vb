''' <summary>
''' The MCE testers' calibration file synchronised with the database, as component 1 hands its local file (Mce's
''' MceLocalCalibrationFile, Req\MCECal.xml) to DataSync at a station tester's start.
''' </summary>
Public Class CalibrationSyncTests

    <Fact>
    Public Sub TheNewerCalibrationOfEachTesterWinsBetweenTheFileAndTheDatabase()
        Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
            ' A fresh folder per run, named with a GUID in the "N" format, keeps MCECal.xml from
            ' clashing with other runs; the Mce file object is later pointed at this folder.
            Dim folder = Path.Combine(Path.GetTempPath(), "mcecal-" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(folder)
            ' The local file holds tester Z100's calibration; the database holds tester Z200's.
            Dim local As New DataSet("MCECal")
            Dim values = local.Tables.Add("Cal_Values")
            For Each column In {"TesterID", "DATE_TIME", "Cal_Val_1"}
                values.Columns.Add(column)
            Next
            values.Rows.Add("Z100", "2024-05-06 07:08:09", "1.02")
            local.WriteXml(Path.Combine(folder, "MCECal.xml"))
            ' DataSet.Clone copies the schema but no rows, so the second set holds only Z200's
            ' row, keeping the two testers' calibrations on opposite sides.
            Dim other As DataSet = local.Clone()
            other.Tables(0).Rows.Add("Z200", "2024-06-01 10:00:00", "0.98")
            Dim template As DataSet = program.Pdl.getCalibrationValuesTemplate()
            template.Tables(0).Rows.Add(template.Tables(0).NewRow)
            template.Tables(0).Rows(0)("tester_id") = "Z200"
            template.Tables(0).Rows(0)("date_calibrated") = "2024-06-01 10:00:00"
            ' The database row stores the whole calibration set as an XML string in data_value, in
            ' the same Cal_Values shape as the local file.
            template.Tables(0).Rows(0)("data_value") = other.GetXml()
            program.Pdl.createCalibrationValues(template, New DataSet)

            ' Mce.dll is loaded by path from the program folder, and the file object is built by
            ' reflection with the folder as its constructor argument, as component 1 would create
            ' it.
            Dim mce = Assembly.LoadFrom(Path.Combine(ProgramBehindTheCheck.ProgramFolder, "Mce.dll"))
            Dim file = Activator.CreateInstance(mce.GetType("Mce.belmemex.mce.calibraton.MceLocalCalibrationFile"), folder)
            ' The component's method is called by name with the file object; it must push Z100 up
            ' to the database and write Z200 into the file.
            program.Form.getComponentRef("DataSync").methodInterface("SynchMceCalFileWithDatabase", file)

            ' Exactly one row for Z100 shows the local calibration reached the network database
            ' and was not stored twice.
            Assert.Equal(1L, CLng(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select count(*) from belmemex_calibration_values where tester_id = 'Z100'")))
            Dim synced As New DataSet
            synced.ReadXml(Path.Combine(folder, "MCECal.xml"))
            ' Rows are sorted as "tester value" strings, so the check does not depend on the order
            ' the sync writes them to the file.
            Assert.Equal({"Z100 1.02", "Z200 0.98"}, synced.Tables("Cal_Values").Rows.Cast(Of DataRow).Select(Function(r) r("TesterID").ToString & " " & r("Cal_Val_1").ToString).OrderBy(Function(s) s))
        End Using
    End Sub

    <Fact>
    Public Sub ACalibrationFileUploadedInTheCalibrationFilesWindowShowsItsTestersUploadAndHistory()
        Dim cal_file = Path.Combine(Path.GetTempPath(), "mcecal-" & Guid.NewGuid.ToString("N") & ".xml")
        Dim file As New DataSet("MCECal")
        Dim values = file.Tables.Add("Cal_Values")
        For Each column In {"TesterID", "DATE_TIME", "Cal_Val_1"}
            values.Columns.Add(column)
        Next
        values.Rows.Add("Z300", "2024-05-06 07:08:09", "1.02")
        ' The path first holds plain text, so the first upload must fail; the valid XML is written
        ' only between the two clicks.
        IO.File.WriteAllText(cal_file, "not a calibration file")
        Try
            Using program As New ProgramBehindTheCheck()
                program.Form.ConstructUIMenus()
                Dim menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync")
                Dim item = menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Calibration Files...")
                Dim uploaded As String = Nothing, history As String() = Nothing
                ' The window from the menu on a new database; Upload Cal File with a file that is none, then with the file; the tester chosen in the list.
                Dim boxes = AssetPackageTests.WithFileDialog(program, cal_file,
                    Sub()
                        item.PerformClick()
                        Dim window = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "FormCalFileManager")
                        ' First upload reads the non-XML text and raises the error box that is
                        ' asserted later.
                        CType(ProgramBehindTheCheck.Member(window, "btnUploadCalFile"), Button).PerformClick()
                        file.WriteXml(cal_file)
                        CType(ProgramBehindTheCheck.Member(window, "btnUploadCalFile"), Button).PerformClick()
                        ' Selecting the tester in the list fills the last-uploaded label and the
                        ' history list, which are read while the window is still open.
                        CType(ProgramBehindTheCheck.Member(window, "lvTesterIds"), ListView).Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Z300").Selected = True
                        uploaded = CType(ProgramBehindTheCheck.Member(window, "lblLastUploaded"), Label).Text
                        history = CType(ProgramBehindTheCheck.Member(window, "lvHistory"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                    End Sub)

                ' Only the first upload's error appears, so the second upload succeeds without a
                ' message box.
                Assert.Equal({"Error|The file selected was not a valid calibration file."}, boxes)
                Dim stored = CDate(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select gmt_uploaded from belmemex_calibration_values where tester_id = 'Z300'"))
                ' gmt_uploaded is stored in UTC; the window allows five minutes back and one
                ' forward for clock drift during the run.
                Assert.InRange(stored, DateTime.UtcNow.AddMinutes(-5), DateTime.UtcNow.AddMinutes(1))
                ' The expected display text is the stored UTC time converted to the current time
                ' zone and formatted the way the window shows it.
                Dim shown = Global.belmemex.util.BelmemexTimeZoneInformation.FormatDisplayDateTime(Global.belmemex.util.BelmemexTimeZoneInformation.convertDateTime(True, Global.belmemex.util.BelmemexTimeZoneInformation.CurrentTimeZone, stored))
                Assert.Equal("Last Updated: " & shown, uploaded)
                Assert.Equal({shown}, history)
            End Using
        Finally
            ' The temporary file is removed even when an assertion fails.
            IO.File.Delete(cal_file)
        End Try
    End Sub

End Class
