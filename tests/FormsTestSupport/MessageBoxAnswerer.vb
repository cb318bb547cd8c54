''' <summary>
''' Runs code that shows message boxes on its own UI thread, answers each box as it shows and
''' records "caption|text". Mono draws MessageBox as a managed form (MessageBox+MessageBoxForm,
''' text in its field msgbox_text), so a timer on that thread finds it among the open forms.
''' </summary>
Public Class MessageBoxAnswerer

    Public Shared Function Run(action As Action, answer As Func(Of String, String, DialogResult)) As List(Of String)
        Dim shown As New List(Of String)
        Dim failure As Exception = Nothing
        Dim ui As New Threading.Thread(
            Sub()
                Dim handled As New List(Of Form)
                Dim timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick,
                    Sub()
                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                            If handled.Contains(f) OrElse f.GetType().Name <> "MessageBoxForm" Then Continue For
                            handled.Add(f)
                            Dim text As String = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                            shown.Add(f.Text & "|" & text)
                            f.DialogResult = answer(f.Text, text)
                        Next
                    End Sub
                timer.Start()
                Try
                    action()
                Catch ex As Exception
                    failure = ex
                Finally
                    timer.Dispose()
                End Try
            End Sub)
        ui.IsBackground = True
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        Assert.True(ui.Join(60000), "the code under test still waits; boxes so far: " & String.Join(" / ", shown))
        If failure IsNot Nothing Then Throw New Exception("the code under test failed", failure)
        Return shown
    End Function

End Class
