''' <summary>
''' Runs code that shows message boxes on its own UI thread, answers each box as it shows and
''' records "caption|text". Mono draws MessageBox as a managed form (MessageBox+MessageBoxForm,
''' text in its field msgbox_text), so a timer on that thread finds it among the open forms.
''' </summary>
Public Class MessageBoxAnswerer

    Public Shared Function Run(action As Action, answer As Func(Of String, String, DialogResult)) As List(Of String)
        Return Run(action, answer, Nothing)
    End Function

    ''' <summary>
    ''' The same, and each other window that opens meanwhile (a dialog the code waits on) is handed to windows, run from
    ''' that window's message loop so that the boxes and windows its clicks open are answered in turn.
    ''' </summary>
    Public Shared Function Run(action As Action, answer As Func(Of String, String, DialogResult), windows As Action(Of Form)) As List(Of String)
        Dim shown As New List(Of String)
        Dim failure As Exception = Nothing
        Dim ui As New Threading.Thread(
            Sub()
                Dim handled As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                Dim timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick,
                    Sub()
                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                            If handled.Contains(f) Then Continue For
                            If f.GetType().Name = "MessageBoxForm" Then
                                handled.Add(f)
                                Dim text As String = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                                shown.Add(f.Text & "|" & text)
                                f.DialogResult = answer(f.Text, text)
                            ElseIf windows IsNot Nothing AndAlso f.Visible Then
                                handled.Add(f)
                                Dim window = f
                                f.BeginInvoke(New MethodInvoker(
                                    Sub()
                                        Try
                                            windows(window)
                                        Catch ex As Exception
                                            If failure Is Nothing Then failure = ex
                                            window.Close()
                                        End Try
                                    End Sub))
                            End If
                        Next
                    End Sub
                timer.Start()
                Try
                    action()
                Catch ex As Exception
                    If failure Is Nothing Then failure = ex
                Finally
                    timer.Dispose()
                End Try
            End Sub)
        ui.IsBackground = True
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        Assert.True(ui.Join(60000), "the code under test still waits; boxes so far: " & String.Join(" / ", shown))
        If failure IsNot Nothing Then Throw New Exception("the code under test failed; boxes: " & String.Join(" / ", shown), failure)
        Return shown
    End Function

End Class
