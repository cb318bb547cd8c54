Namespace belmemex.util

    ''' <summary>
    ''' Developer output on the console (a Windows Forms process gets one through AllocConsole),
    ''' with a level in front of each line. Errors also go to the log when one is set.
    ''' </summary>
    Public Class Debug

        <Runtime.InteropServices.DllImport("kernel32.dll")>
        Private Shared Function AllocConsoleNative() As Boolean
        End Function

        <Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint:="FreeConsole")>
        Private Shared Function FreeConsoleNative() As Boolean
        End Function

        ''' <summary>Where DisplayError also writes; Nothing writes to the console only.</summary>
        Public Shared Property ErrorLog As Logger

        Public Shared Function AllocConsole() As Boolean
            Try
                Return AllocConsoleNative()
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function FreeConsole() As Boolean
            Try
                Return FreeConsoleNative()
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Sub Write(ByVal message As String)
            Console.Write(message)
        End Sub

        Public Shared Sub WriteLine(ByVal message As String)
            Console.WriteLine(message)
        End Sub

        Public Shared Sub Info(ByVal message As String)
            Console.WriteLine("[INFO] " & message)
        End Sub

        Public Shared Sub Success(ByVal message As String)
            Console.WriteLine("[OK] " & message)
        End Sub

        Public Shared Sub Warning(ByVal message As String)
            Console.WriteLine("[WARNING] " & message)
        End Sub

        Public Shared Sub Danger(ByVal message As String)
            Console.WriteLine("[DANGER] " & message)
        End Sub

        ''' <summary>
        ''' Prints the message, the exception, the failing method and the stack trace.
        ''' </summary>
        Public Shared Sub DisplayError(ByVal ex As Exception, Optional ByVal message As String = "")
            Console.WriteLine(" --- Error --- " & message)
            If ex Is Nothing Then Exit Sub
            Console.WriteLine("Message: " & ex.Message)
            If ex.TargetSite IsNot Nothing Then Console.WriteLine("TargetSite: " & ex.TargetSite.Name)
            Console.WriteLine("StackTrace: " & ex.StackTrace & Environment.NewLine)
            If ErrorLog IsNot Nothing Then ErrorLog.logException(ex, message)
        End Sub

        ''' <summary>Prints the label with the time the stopwatch has run so far.</summary>
        Public Shared Sub DisplayTimer(ByVal label As String, ByVal timer As Diagnostics.Stopwatch)
            If timer Is Nothing Then
                Console.WriteLine(label)
            Else
                Console.WriteLine(label & ": " & timer.ElapsedMilliseconds & " ms")
            End If
        End Sub

        ''' <summary>Checks a condition in debug builds, as System.Diagnostics.Debug.Assert does.</summary>
        Public Shared Sub Assert(ByVal condition As Boolean)
            Diagnostics.Debug.Assert(condition)
        End Sub

    End Class

End Namespace
