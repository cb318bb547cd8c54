''' <summary>
''' Gives a Windows GUI process a console of its own through kernel32, and offers shared helpers
''' that print messages, exception details and comma-joined arrays to it. Initialize must run first,
''' or the Console output has no window to appear in.
''' </summary>
Public Class Debug
    'Allocate console so you can write to console
    <Runtime.InteropServices.DllImport("kernel32.dll")> _
    Public Shared Function AllocConsole() As Boolean
    End Function

    'Free console and release resources
    <Runtime.InteropServices.DllImport("kernel32.dll")> _
    Public Shared Function FreeConsole() As Boolean
    End Function

    ''' <summary>
    ''' AllocConsole's Boolean result is ignored, so a failure goes unnoticed, for example when the
    ''' process already has a console.
    ''' </summary>
    Public Shared Sub Initialize()
        'Creates console through allocation
        AllocConsole()
    End Sub

    Public Shared Sub DisplayError(ByVal ex As Exception, Optional ByVal message As String = "")
        Console.WriteLine(" --- Error --- " & message)
        Console.WriteLine("Message: " & ex.Message)
        Console.WriteLine("TargetSite: " & ex.TargetSite.Name)
        Console.WriteLine("StackTrace: " & ex.StackTrace & Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Joins the ToString of each item with ", " and adds no trailing separator. For example, {1,
    ''' 2, 3} prints 1, 2, 3, and an empty array prints a blank line.
    ''' </summary>
    Public Shared Sub DisplayArray(ByVal items As Object())
        Dim content As String = ""
        For i As Integer = 0 To items.Length - 1
            If i = items.Length - 1 Then
                content = content & items(i).ToString
            Else
                content = content & items(i).ToString & ", "
            End If
        Next
        Console.WriteLine(content)
    End Sub

    Public Shared Sub Write(ByVal message As String)
        Console.Write(message)
    End Sub

    Public Shared Sub WriteLine(ByVal message As String)
        Console.WriteLine(message)
    End Sub
End Class
