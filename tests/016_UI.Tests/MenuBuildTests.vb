Imports UI.belmemex.ui

''' <summary>
''' The steps that build the main window's components and tool bar: the registry's component list
''' (RegFile.GetComponentsList) and the tool bar's button order (ToolBarAttributes as the comparer).
''' </summary>
Public Class MenuBuildTests

    <Fact>
    Public Sub ToolBarButtonsFollowTheirOrder()
        Dim buttons As New ArrayList
        For Each order In {5, 2, 9}
            buttons.Add(New ToolBarAttributes With {.Order = order})
        Next
        buttons.Sort(New ToolBarAttributes)
        Assert.Equal({2, 5, 9}, buttons.Cast(Of ToolBarAttributes).Select(Function(button) button.Order))
    End Sub

End Class
