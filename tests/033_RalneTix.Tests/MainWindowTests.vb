' Shows the main window, pumps its message queue, clicks the File Exit item read by reflection
' from its private field, and checks that the window ends up disposed or hidden.
Imports System.Reflection
Imports System.Windows.Forms

' The program's window, as the tester opens it.
Public Class MainWindowTests

    <Fact>
    Public Sub FileExitClosesTheWindow()
        Dim window As New RalneTix.Main
        window.Show()
        Application.DoEvents()
        Dim exit_item = CType(GetType(RalneTix.Main).GetField("_ExitToolStripMenuItem1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(window), ToolStripMenuItem)

        exit_item.PerformClick()
        Application.DoEvents()

        Assert.True(window.IsDisposed OrElse Not window.Visible)
    End Sub

End Class
