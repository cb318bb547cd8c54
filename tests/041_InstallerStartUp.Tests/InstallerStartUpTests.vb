''' <summary>
''' The start-up program reads HKLM\SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full, value Release:
''' here Mono's registry, which each test sets and which is put back afterwards.
''' </summary>
Public Class InstallerStartUpTests
    Implements IDisposable

    Private Const FullKey As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"
    ''' <summary>
    ''' This holds the Release value found before the test, or Nothing when there was none; Dispose
    ''' uses that to choose between deleting the value and writing it back.
    ''' </summary>
    Private ReadOnly _releaseBefore As Object

    ''' <summary>
    ''' This is the setup folder three levels above the test assembly's folder, turned from its
    ''' CodeBase URI into a local path; the copied media and the in-process runs both take
    ''' InstallerStartUp.exe from here.
    ''' </summary>
    Private Shared ReadOnly ProgramBin As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(InstallerStartUpTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "setup"))

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test records the Release value before it
    ''' changes it, and Dispose restores it after that same test.
    ''' </summary>
    Public Sub New()
        ' CreateSubKey opens the key, or makes it when it is missing, so the read never meets an
        ' absent key.
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(FullKey)
            _releaseBefore = key.GetValue("Release")
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(FullKey)
            ' False lets DeleteValue pass quietly when no Release value exists.
            If _releaseBefore Is Nothing Then key.DeleteValue("Release", False) Else key.SetValue("Release", _releaseBefore)
        End Using
    End Sub

    Private Shared Sub SetInstalledRelease(release As Integer)
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(FullKey)
            ' It is stored as a DWord, so it reads back as an Integer.
            key.SetValue("Release", release, RegistryValueKind.DWord)
        End Using
    End Sub

    ''' <summary>Titles of the windows on the X display the tests run on.</summary>
    Private Shared Function WindowTitles() As String
        ' xwininfo -root -tree prints the window tree with each window's name in quotes; the
        ' caller searches this text for the installer's title.
        Using xwininfo = Process.Start(New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text = xwininfo.StandardOutput.ReadToEnd()
            xwininfo.WaitForExit()
            Return text
        End Using
    End Function

    <Fact>
    Public Sub StartsInstallationsObroToWhenTheFrameworkIsThere()
        SetInstalledRelease(528040) ' 4.8
        ' A copy of the media: the start-up program, and the installer with its libraries in Installations.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "InstallerStartUp.Tests." & Guid.NewGuid().ToString("N"))
        ' Making the license folder also makes Installations, so one call lays out both.
        Directory.CreateDirectory(Path.Combine(dir, "Installations", "license"))
        File.Copy(Path.Combine(ProgramBin, "InstallerStartUp.exe"), Path.Combine(dir, "InstallerStartUp.exe"))
        For Each file_path In Directory.GetFiles(Path.Combine(ProgramBin, "Installations")).Concat(Directory.GetFiles(Path.Combine(ProgramBin, "Installations", "license")))
            ' Replace maps each source path under ProgramBin to the same relative path under dir.
            File.Copy(file_path, file_path.Replace(ProgramBin, dir))
        Next
        Dim installer = Path.Combine(dir, "Installations", "ObroTo.exe")
        Try
            Using program As Process = Process.Start(New ProcessStartInfo(Path.Combine(dir, "InstallerStartUp.exe")) With {.UseShellExecute = False})
                Assert.True(program.WaitForExit(60000), "the start-up program did not end (a message box?)")
            End Using
            ' The installer runs as when started by itself: its window shows.
            Dim deadline As DateTime = DateTime.Now.AddSeconds(60)
            ' This polls every 200 ms for up to 60 s after the start-up program has ended; the
            ' leading quote ties the match to the start of a window name.
            Do Until WindowTitles().Contains("""ObroTo - ") OrElse DateTime.Now > deadline
                Threading.Thread.Sleep(200)
            Loop
            Assert.Contains("""ObroTo - ", WindowTitles())
        Finally
            ' The installer started from the copy, found by its command line, is ended.
            For Each process_folder In Directory.GetDirectories("/proc").Where(Function(d) Path.GetFileName(d).All(AddressOf Char.IsDigit))
                Try
                    ' A process can end, or its cmdline can be unreadable, between the listing and
                    ' the read; such failures are swallowed so the loop goes on.
                    If File.ReadAllText(Path.Combine(process_folder, "cmdline")).Contains(installer) Then Process.GetProcessById(CInt(Path.GetFileName(process_folder))).Kill()
                Catch ex As Exception
                End Try
            Next
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' Run in this process, the program's folder is the test host's: no framework installer, no ObroTo there.
    Private Shared Function RunMain(answerToInstall As DialogResult) As List(Of String)
        ' EntryPoint is the program's Main; it is invoked on this thread with no arguments, so its
        ' message boxes reach the answerer.
        Dim main As MethodInfo = Assembly.LoadFrom(Path.Combine(ProgramBin, "InstallerStartUp.exe")).EntryPoint
        Return MessageBoxAnswerer.Run(Sub() main.Invoke(Nothing, Nothing),
                                      Function(caption, text) If(caption = "Install framework", answerToInstall, DialogResult.OK))
    End Function

    <Fact>
    Public Sub OffersTheBundledFrameworkWhenTooOld()
        SetInstalledRelease(378389) ' 4.5

        Dim shown As List(Of String) = RunMain(DialogResult.No)

        ' After No to the install question, the closing box comes up (caption empty), and then the
        ' requirement and not-installed boxes follow.
        Assert.Equal({"Framework|Install requires .net framework 4.6.2",
                      "Install framework|Do you want to install the 4.6.2 .net framework?",
                      "|Closing Application",
                      "Framework|Install requires .net framework 4.6.2",
                      "Framework|4.6.2 .net framework not installed"}, shown)
    End Sub

    <Fact>
    Public Sub SaysSoWhenTheBundledInstallerIsMissing()
        SetInstalledRelease(394801) ' just below 4.6.2

        Dim shown As List(Of String) = RunMain(DialogResult.Yes)

        ' After Yes, the run ends at this box, because the test host's folder has no bundled
        ' framework installer.
        Assert.Equal({"Framework|Install requires .net framework 4.6.2",
                      "Install framework|Do you want to install the 4.6.2 .net framework?",
                      "|Missing windows installer or .net version"}, shown)
    End Sub

End Class
