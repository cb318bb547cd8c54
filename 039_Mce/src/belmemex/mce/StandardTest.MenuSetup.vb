' Builds the form's File, View and Edit menus from translated captions and routes the print
' handlers into one shared print routine. initMenu relies on _menuBar, _saveMenu, _exitMenu and
' _viewPIMenu already being constructed.
Namespace belmemex.mce
Partial Public Class StandardTest
    Inherits Global.belmemex.util.BelmemexForm

    Private Sub initMenu()
        ' The leading "&" makes the translated caption's first letter the Alt access key.
        _fileMenu = CType(_menuBar.Items.Add("&" & Global.belmemex.util.MultiLang.Translate("File")), ToolStripMenuItem)
        _fileMenu.DropDownItems.Add(_saveMenu)
        _fileMenu.DropDownItems.Add(New ToolStripSeparator)
        _fileMenu.DropDownItems.Add(_exitMenu)

        _saveMenu.Enabled = False

        _viewMenu = CType(_menuBar.Items.Add(Global.belmemex.util.MultiLang.Translate("View")), ToolStripMenuItem)
        ' The item is added hidden, so View shows no entries until its Visible flag is set.
        _viewPIMenu.Visible = False
        _viewMenu.DropDownItems.Add(_viewPIMenu)

        _editMenu = CType(_menuBar.Items.Add(Global.belmemex.util.MultiLang.Translate("Edit")), ToolStripMenuItem)

        ' Ctrl+M is registered as this item's shortcut key.
        Dim composeMessageMenu As New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.M Or Keys.Control)


        _editMenu.DropDownItems.Add(composeMessageMenu)


        ' In simplified mode the menu bar is built but not added to the form, so it is not shown.
        If UI.runningInsimplified = False Then
            Controls.Add(_menuBar)
            MainMenuStrip = _menuBar
        End If

    End Sub

    Private Sub showInClipBoardMenu_Click(sender As Object, e As EventArgs)
    End Sub

    Private Function FullPathLocation(fileName As String) As String
        ' For example, "save.png" gives AssemblyLocation\Icons\save.png.
        Dim path = System.IO.Path.Combine(AssemblyLocation, "Icons", fileName)
        Return path
    End Function

    Private Sub saveBitmapMenu_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub printMenu_Click(sender As Object, e As EventArgs)
        ' The print and preview handlers differ only in the flag passed to print.
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(sender As Object, e As EventArgs)
        print(True)
    End Sub
End Class
End Namespace
