Public Class DbUpdateLauncherTests

    Private Shared ReadOnly ProgramBin As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(DbUpdateLauncherTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Utility"))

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
        For Each file_name In {"dbUpdateLauncher.exe", "belmemex.util.dll"}
            File.Copy(Path.Combine(ProgramBin, file_name), Path.Combine(dir, file_name))
        Next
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

    <Fact>
    Public Sub WithTwoDBUpdateCopiesRunning_ItEndsWithoutStartingAThird()
        ' Two programs named DBUpdate.exe that stay open (copies of the Utility folder's connection tester under that
        ' name), run by Mono as the installed ones are.
        Dim dir As String = NewFolder()
        For Each file_path In Directory.GetFiles(ProgramBin)
            File.Copy(file_path, Path.Combine(dir, Path.GetFileName(file_path)))
        Next
        File.Copy(Path.Combine(ProgramBin, "RalneTix.exe"), Path.Combine(dir, "DBUpdate.exe"))
        Dim copies As New List(Of Process)
        Try
            For i As Integer = 1 To 2
                copies.Add(Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(dir, "DBUpdate.exe") & """") With {.UseShellExecute = False}))
            Next
            Threading.Thread.Sleep(3000)
            Assert.True(copies.All(Function(c) Not c.HasExited))

            ' The launcher counts both and ends at once: without the count it would start (or look for) a third.
            Using launcher As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(ProgramBin, "dbUpdateLauncher.exe") & """") With {.UseShellExecute = False})
                Dim ended As Boolean = launcher.WaitForExit(30000)
                If Not ended Then launcher.Kill()
                Assert.True(ended, "the launcher did not see the two running copies")
            End Using
        Finally
            For Each running In copies
                If Not running.HasExited Then running.Kill()
            Next
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
