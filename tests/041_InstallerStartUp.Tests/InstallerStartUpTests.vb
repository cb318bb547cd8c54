''' <summary>
''' The start-up program reads HKLM\SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full, value Release:
''' here Mono's registry, which each test sets and which is put back afterwards.
''' </summary>
Public Class InstallerStartUpTests
    Implements IDisposable

    Private Const FullKey As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"
    Private ReadOnly _releaseBefore As Object

    Private Shared ReadOnly ProgramBin As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(InstallerStartUpTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "setup"))

    Public Sub New()
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(FullKey)
            _releaseBefore = key.GetValue("Release")
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(FullKey)
            If _releaseBefore Is Nothing Then key.DeleteValue("Release", False) Else key.SetValue("Release", _releaseBefore)
        End Using
    End Sub

    Private Shared Sub SetInstalledRelease(release As Integer)
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(FullKey)
            key.SetValue("Release", release, RegistryValueKind.DWord)
        End Using
    End Sub

    <Fact>
    Public Sub StartsInstallationsObroToWhenTheFrameworkIsThere()
        SetInstalledRelease(528040) ' 4.8
        Dim dir As String = Path.Combine(Path.GetTempPath(), "InstallerStartUp.Tests." & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "Installations"))
        File.Copy(Path.Combine(ProgramBin, "InstallerStartUp.exe"), Path.Combine(dir, "InstallerStartUp.exe"))
        ' A stand-in ObroTo.exe: a shell script, which Mono's Process.Start runs as it is.
        Dim started As String = Path.Combine(dir, "started.txt")
        Dim obroTo As String = Path.Combine(dir, "Installations", "ObroTo.exe")
        File.WriteAllText(obroTo, "#!/bin/sh" & vbLf & "echo started > """ & started & """" & vbLf)
        Process.Start("chmod", "+x """ & obroTo & """").WaitForExit()

        Using program As Process = Process.Start(New ProcessStartInfo(Path.Combine(dir, "InstallerStartUp.exe")) With {.UseShellExecute = False})
            Assert.True(program.WaitForExit(60000), "the start-up program did not end (a message box?)")
        End Using

        Dim deadline As DateTime = DateTime.Now.AddSeconds(20)
        Do Until File.Exists(started) OrElse DateTime.Now > deadline
            Threading.Thread.Sleep(100)
        Loop
        Assert.True(File.Exists(started), "Installations/ObroTo.exe was not started")
        Directory.Delete(dir, True)
    End Sub

    ' Run in this process, the program's folder is the test host's: no framework installer, no ObroTo there.
    Private Shared Function RunMain(answerToInstall As DialogResult) As List(Of String)
        Dim main As MethodInfo = Assembly.LoadFrom(Path.Combine(ProgramBin, "InstallerStartUp.exe")).EntryPoint
        Return MessageBoxAnswerer.Run(Sub() main.Invoke(Nothing, Nothing),
                                      Function(caption, text) If(caption = "Install framework", answerToInstall, DialogResult.OK))
    End Function

    <Fact>
    Public Sub OffersTheBundledFrameworkWhenTooOld()
        SetInstalledRelease(378389) ' 4.5

        Dim shown As List(Of String) = RunMain(DialogResult.No)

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

        Assert.Equal({"Framework|Install requires .net framework 4.6.2",
                      "Install framework|Do you want to install the 4.6.2 .net framework?",
                      "|Missing windows installer or .net version"}, shown)
    End Sub

End Class
