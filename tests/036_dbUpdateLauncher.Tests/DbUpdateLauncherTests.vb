Public Class DbUpdateLauncherTests

    Private Shared ReadOnly ProgramBin As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(DbUpdateLauncherTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "bin"))

    Private Shared Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "dbUpdateLauncher.Tests." & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ' A stand-in DBUpdate.exe: a shell script, which Mono's Process.Start runs as it is.
    Private Shared Sub WriteScript(path As String, body As String)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        File.WriteAllText(path, "#!/bin/sh" & vbLf & body & vbLf)
        Process.Start("chmod", "+x """ & path & """").WaitForExit()
    End Sub

    <Fact>
    Public Sub StartsFilesDBUpdateBesideItAndWaitsForIt()
        Dim dir As String = NewFolder()
        File.Copy(Path.Combine(ProgramBin, "dbUpdateLauncher.exe"), Path.Combine(dir, "dbUpdateLauncher.exe"))
        Dim done As String = Path.Combine(dir, "done.txt")
        WriteScript(Path.Combine(dir, "files", "DBUpdate.exe"), "sleep 2; echo finished > """ & done & """")

        Using launcher As Process = Process.Start(New ProcessStartInfo(Path.Combine(dir, "dbUpdateLauncher.exe")) With {.UseShellExecute = False})
            Assert.True(launcher.WaitForExit(60000), "launcher did not end")
        End Using

        ' The tool writes its file only after 2 s, so it is there only if the launcher waited.
        Assert.True(File.Exists(done), "files/DBUpdate.exe was not run to its end")
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub RunExeReturnsTheToolsExitCode()
        Dim dir As String = NewFolder()
        Dim tool As String = Path.Combine(dir, "files", "DBUpdate.exe")
        WriteScript(tool, "sleep 1; exit 3")
        Dim runExe As MethodInfo = Assembly.LoadFrom(Path.Combine(ProgramBin, "dbUpdateLauncher.exe")).GetType("dbUpdateLauncher.ModStart").GetMethod("runExe")

        Dim code As Object = Nothing
        MessageBoxAnswerer.Run(Sub() code = runExe.Invoke(Nothing, New Object() {tool, ""}), Function(c, t) DialogResult.OK)

        Assert.Equal(3, code)
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub SaysSoWhenTheToolIsMissing()
        ' Run in this process, the launcher's own folder is the test host's, which holds no files/DBUpdate.exe.
        Dim main As MethodInfo = Assembly.LoadFrom(Path.Combine(ProgramBin, "dbUpdateLauncher.exe")).EntryPoint
        Dim expected As String = Path.Combine(Application.StartupPath, "files", "DBUpdate.exe")
        Assert.False(File.Exists(expected))

        Dim shown As List(Of String) = MessageBoxAnswerer.Run(Sub() main.Invoke(Nothing, Nothing), Function(c, t) DialogResult.OK)

        Assert.Equal({"File not found|File could not be found : " & expected}, shown)
    End Sub

End Class
