Imports UI.belmemex.ui

''' <summary>
''' The steps that build the main window's components and tool bar: the registry's component list
''' (RegFile.GetComponentsList) and the tool bar's button order (ToolBarAttributes as the comparer).
''' </summary>
Public Class MenuBuildTests

    <Fact>
    Public Sub ComponentsAfterAFullPathEntryKeepTheBaseFolder()
        Dim registry As New DataSet
        registry.Tables.Add("globals").Columns.Add("basedir")
        registry.Tables("globals").Rows.Add(Path.GetTempPath())
        Dim assembly = registry.Tables.Add("assembly")
        For Each column In {"ServiceLocation", "InterfaceLocation", "ClassName", "ComponentName", "Order"}
            assembly.Columns.Add(column)
        Next
        assembly.Rows.Add("C:\MCEGold\PDL.dll", "C:\MCEGold\PDL.xml", "PDL", "PDL", "1")
        assembly.Rows.Add("\UI\Report.dll", "\UI\Report.xml", "Report", "Report", "2")
        Dim components = New RegFile(registry).GetComponentsList()
        Assert.Equal(Path.GetTempPath() & "\UI\Report.dll", components(1).ServiceLocation)
    End Sub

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
