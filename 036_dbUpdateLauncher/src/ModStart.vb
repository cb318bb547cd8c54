' Starts DBUpdate.exe from the "files" folder beside this launcher, waits until it exits, and
' reports a missing file or launch error in a message box.
Imports System.Windows.Forms

Module ModStart

    <STAThread()> _
    Sub Main()
        Dim proces As System.Diagnostics.Process
        Dim pathExe As String = Application.StartupPath & System.IO.Path.DirectorySeparatorChar & "files" & System.IO.Path.DirectorySeparatorChar & "DBUpdate.exe"
        Dim ProcName As String = "DBUpdate"
        Dim procCount As Integer
        ' The name match ignores case, and the launcher ends silently only at the second match, so
        ' one DBUpdate process already running does not stop the launch.
        For Each proces In Process.GetProcesses
            If belmemex.util.General.GetProgramName(proces).ToLower = ProcName.ToLower Then
                procCount = procCount + 1
                If procCount > 1 Then
                    End
                End If
            End If
        Next
        Try
            If System.IO.File.Exists(pathExe) Then
                runExe(pathExe)
            Else
                MessageBox.Show("File could not be found : " & pathExe, "File not found")
            End If
        Catch ex As Exception
            MessageBox.Show("Could not run file : " & ex.Message, "Error executing")

        End Try
    End Sub
    Public Function runExe(ByVal path As String, Optional ByVal cmd As String = "") As Integer
        Try
            Dim myProcess As Process

            myProcess = System.Diagnostics.Process.Start(path, cmd)
            ' DoEvents keeps window messages pumping on this STA thread while polling for exit.
            Do While (Not myProcess.HasExited)
                Application.DoEvents()
            Loop
            runExe = myProcess.ExitCode
        Catch ex As Exception
            ' Rethrown so the handler in Main shows the message; Main ignores the returned exit
            ' code.
            Throw
        End Try
    End Function

End Module
