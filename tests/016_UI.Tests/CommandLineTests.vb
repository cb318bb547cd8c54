''' <summary>
''' ParseCommandLineArgs reads the program's own command line, so the program is started with
''' the switches; it writes what it chose to its console before it reaches the licence check.
''' </summary>
Public Class CommandLineTests

    Private Shared Function StartupOutput(arguments As String) As String
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(BehindTheCheck.ProgramFolder, "MCEGold.exe") & """ " & arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = BehindTheCheck.ProgramFolder}
        Dim output As New Text.StringBuilder
        Using program = Process.Start(start)
            AddHandler program.OutputDataReceived, Sub(sender, e)
                                                       SyncLock output
                                                           If e.Data IsNot Nothing Then output.AppendLine(e.Data)
                                                       End SyncLock
                                                   End Sub
            program.BeginOutputReadLine()
            ' The program loads its components after reading its switches and then waits at the licence message.
            Dim until = DateTime.Now.AddSeconds(60)
            Do While DateTime.Now < until AndAlso Not program.HasExited
                SyncLock output
                    If output.ToString.Contains("Loaded:") Then Exit Do
                End SyncLock
                Threading.Thread.Sleep(200)
            Loop
            ' The program allows one running copy: the next start waits until this one is gone.
            If Not program.HasExited Then program.Kill()
            program.WaitForExit()
        End Using
        SyncLock output
            Return output.ToString
        End SyncLock
    End Function

    <Fact>
    Public Sub Switches_SelectAccountManagerAndAnalystModes()
        Dim both = StartupOutput("-AM -analyst")
        Assert.Contains("Setting to Account Manager mode...", both)
        Assert.Contains("Setting to analyst mode...", both)
        ' As installed, it reads its version (Utility\setup.isn) and loads its components up to the licence check.
        Assert.Contains("Loaded: PDL", both)

        Dim none = StartupOutput("-amx")
        Assert.Contains("-amx", none)
        Assert.DoesNotContain("Setting to", none)
    End Sub

    <Fact>
    Public Sub ARunningCopyIsCounted_SoASecondStartSeesIt()
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(BehindTheCheck.ProgramFolder, "MCEGold.exe") & """") With {
            .UseShellExecute = False, .WorkingDirectory = BehindTheCheck.ProgramFolder}
        Using program = Process.Start(start)
            Try
                ' While it runs (up to its licence message), the count a second start makes finds it.
                Dim counted As Integer = 0
                Dim until = DateTime.Now.AddSeconds(30)
                Do While counted = 0 AndAlso DateTime.Now < until AndAlso Not program.HasExited
                    counted = UI.belmemex.ui.MainForm.GetProcessInstanceCount("MCEGold")
                    Threading.Thread.Sleep(200)
                Loop
                Assert.Equal(1, counted)
            Finally
                If Not program.HasExited Then program.Kill()
                program.WaitForExit()
            End Try
        End Using
    End Sub

End Class
