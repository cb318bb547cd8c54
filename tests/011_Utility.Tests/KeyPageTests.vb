''' <summary>
''' The configuration tool's licence key page (FormLicenseKey in install/Utility/Utility.exe), as the tool shows it at its
''' start without a licence file: every key is refused (028 decodes none), no licence file is written, and after the
''' third refusal the page closes, so the tool ends.
''' </summary>
Public Class KeyPageTests

    ''' <summary>The installed program folder, in one place.</summary>
    Private Shared ReadOnly ProgramFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(KeyPageTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Utility"))

    <Fact>
    Public Sub EveryKeyIsRefusedAndNoLicenceFileIsWritten()
        Dim ui_folder = Path.Combine(Path.GetTempPath(), "utility-key-" & Guid.NewGuid.ToString("N"), "UI")
        Directory.CreateDirectory(ui_folder)
        Dim dss = Path.Combine(ui_folder, "mcegold.dss")
        Dim texts As New List(Of String)
        Dim valid As Boolean = True
        Dim visible_after_two As Boolean = False
        Dim visible_after_three As Boolean = True
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                Dim program = Assembly.LoadFrom(Path.Combine(ProgramFolder, "Utility.exe"))
                Using page As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormLicenseKey")), Form)
                    CObj(page).formInitialize(dss, "")
                    CObj(page).fInitial = True
                    page.Show()
                    page.Controls.Find("TextCompanyName", True)(0).Text = "Test Company"
                    For segment = 1 To 6
                        page.Controls.Find("textSeg" & segment, True)(0).Text = "ABCDE"
                    Next
                    Dim submit = page.GetType.GetMethod("pbSubmit_Click", BindingFlags.NonPublic Or BindingFlags.Instance)
                    For attempt = 1 To 3
                        submit.Invoke(page, New Object() {page, EventArgs.Empty})
                        texts.Add(page.Controls.Find("lblLicenseKeyDiscription", True)(0).Text)
                        If attempt = 2 Then visible_after_two = page.Visible
                    Next
                    visible_after_three = page.Visible
                    valid = CBool(CObj(page).fValidKey)
                End Using
            End Sub,
            Function(caption, text) DialogResult.OK)
        Assert.Empty(shown)
        Assert.All(texts, Sub(t) Assert.Equal("Please check your License information and click the 'Submit' button again.", t))
        Assert.False(valid)
        Assert.True(visible_after_two)
        Assert.False(visible_after_three)
        Assert.False(File.Exists(dss))
        Directory.Delete(Path.GetDirectoryName(ui_folder), True)
    End Sub

End Class
