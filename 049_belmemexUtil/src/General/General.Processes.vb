Namespace belmemex.util

    ''' <summary>The running programs, as the program counts its own copies.</summary>
    Partial Public Class General

        ''' <summary>
        ''' The name a running program is counted under: its process name (no ".exe"), or, for a program that Mono
        ''' runs (a process named "mono..." to every other process), the .exe its command line names. "" for a
        ''' process that has ended since the list was taken.
        ''' </summary>
        Public Shared Function GetProgramName(ByVal running As System.Diagnostics.Process) As String
            Try
                Dim name As String = running.ProcessName
                Dim command_line As String = IO.Path.Combine("/proc", running.Id.ToString, "cmdline")
                If name.StartsWith("mono", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(command_line) Then
                    For Each argument In IO.File.ReadAllText(command_line).Split(ChrW(0))
                        If argument.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then Return IO.Path.GetFileNameWithoutExtension(argument)
                    Next
                End If
                Return name
            Catch ex As InvalidOperationException
                Return ""
            Catch ex As IO.IOException
                Return ""
            End Try
        End Function

    End Class

End Namespace
