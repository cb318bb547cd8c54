''' <summary>
''' Checks, in a spectrum window's Window Functions menu, the item of the stored window code (1 to 13,
''' in menu order: WindowFunction) and unchecks the others. The items are the form's func...Menu fields.
''' </summary>
Public Class SpectrumWindowSetup
    Private Shared ReadOnly MenuNames As String() = {"funcRectangleMenu", "funcTriangularMenu", "funcSineMenu", "funcSineCubedMenu",
        "funcSineFourthMenu", "funcHammingMenu", "funcHanningMenu", "funcBlackmanMenu", "funcBlackmanHarris3aMenu",
        "funcBlackmanHarris3bMenu", "funcBlackmanHarris4aMenu", "funcBlackmanHarris4bMenu", "funcGuassianMenu"}

    Public Shared Sub initWindowsFunction(ByVal form As Object, ByVal window_code As Integer)
        Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        For i As Integer = 0 To MenuNames.Length - 1
            Dim item As ToolStripMenuItem = Nothing
            For Each field_name In {MenuNames(i), "_" & MenuNames(i)}
                Dim t As Type = form.GetType()
                While t IsNot Nothing AndAlso item Is Nothing
                    Dim field = t.GetField(field_name, flags)
                    If field IsNot Nothing Then item = TryCast(field.GetValue(form), ToolStripMenuItem)
                    t = t.BaseType
                End While
            Next
            If item IsNot Nothing Then item.Checked = (i + 1 = window_code)
        Next
    End Sub
End Class
