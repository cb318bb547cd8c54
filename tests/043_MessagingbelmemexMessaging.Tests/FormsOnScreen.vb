''' <summary>
''' Acts on the forms a component opens (modal ones included) on the thread that opens them: each
''' handler runs once, with the form, when a form of its type name is shown.
''' </summary>
Public Class FormsOnScreen
    Private ReadOnly _handlers As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly _done As New List(Of Form)
    Private _timer As Timer

    Public Sub WhenShown(ByVal type_name As String, ByVal handler As Action(Of Form))
        _handlers(type_name) = handler
    End Sub

    ''' <summary>Call on the thread that will show the forms, before it shows them.</summary>
    Public Sub Watch()
        _timer = New Timer With {.Interval = 150}
        AddHandler _timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                    If _done.Contains(f) OrElse Not f.Visible OrElse Not _handlers.ContainsKey(f.GetType.Name) Then Continue For
                    _done.Add(f)
                    _handlers(f.GetType.Name)(f)
                Next
            End Sub
        _timer.Start()
    End Sub
End Class
