''' <summary>
''' The configuration tool's calibration page (FormCalibration in install/Utility/Utility.exe): its MCE button converts the
''' CalValue.txt the user chose into the MCE calibration file.
''' </summary>
Public Class CalibrationPageTests

    Private Shared ReadOnly ProgramFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(CalibrationPageTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Utility"))

    <Fact>
    Public Sub ALineStartingWithTheButWithoutAtEndsTheConversionWithItsError()
        Dim root = Path.Combine(Path.GetTempPath(), "utility-cal-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "Utility"))
        Dim cal_file = Path.Combine(root, "Calvalue.txt")
        File.WriteAllText(cal_file, "DEFAULT 1.2000 0000000 1.2000 1.0000 499.0" & vbCrLf & "The calibration values of the tester" & vbCrLf)
        Dim label = ""
        Try
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim program = Assembly.LoadFrom(Path.Combine(ProgramFolder, "Utility.exe"))
                    Using main As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormMain")), Form),
                          page As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormCalibration")), Form)
                        ' The folders FormMain's start takes from the folder it starts from (root\Utility).
                        CObj(main).MyPath = Path.Combine(root, "Utility")
                        CObj(main).StartUpPath = root
                        page.GetType.GetField("MainForm").SetValue(page, main)
                        page.GetType.GetField("MyParent").SetValue(page, main)
                        page.Show()
                        page.Controls.Find("txtMCECalLoc", True)(0).Text = cal_file
                        page.GetType.GetMethod("pdcalMCE_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(page, New Object() {page, EventArgs.Empty})
                        label = page.Controls.Find("lblMCECal", True)(0).Text
                    End Using
                End Sub,
                Function(caption, text) DialogResult.OK, Nothing, 30000)
            Assert.Equal("Error converting MCE calibration", label)
            Assert.Contains(shown, Function(box) box.StartsWith("Error converting MCE cal|"))
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub

End Class
