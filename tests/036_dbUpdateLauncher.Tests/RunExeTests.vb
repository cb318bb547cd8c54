''' <summary>
''' Writes a shell script as files/DBUpdate.exe without setting its execute bit, loads
''' ModStart.runExe from the built launcher by reflection, and checks that runExe lets the start
''' failure out as a Win32Exception, which Invoke wraps in a TargetInvocationException. The
''' temporary folder is deleted through its parent, since dir is its files subfolder.
''' </summary>
Public Class RunExeTests

    ' A files/DBUpdate.exe that may not be run (no execute right): Main's Catch is to say "Could not run file".
    <Fact>
    Public Sub RunExePassesOnAToolThatCannotBeStarted()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "dbUpdateLauncher.Tests." & Guid.NewGuid().ToString("N"), "files")
        Directory.CreateDirectory(dir)
        Dim tool As String = Path.Combine(dir, "DBUpdate.exe")
        File.WriteAllText(tool, "#!/bin/sh" & vbLf & "exit 3" & vbLf)
        Dim runExe As MethodInfo = Assembly.LoadFrom(Path.Combine(Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(RunExeTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Utility")), "dbUpdateLauncher.exe")).GetType("dbUpdateLauncher.ModStart").GetMethod("runExe")

        Dim thrown = Assert.Throws(Of TargetInvocationException)(Function() runExe.Invoke(Nothing, New Object() {tool, ""}))

        Assert.IsType(Of ComponentModel.Win32Exception)(thrown.InnerException)
        Directory.Delete(Path.GetDirectoryName(dir), True)
    End Sub

End Class
