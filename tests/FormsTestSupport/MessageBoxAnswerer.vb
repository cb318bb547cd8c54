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
    ''' that window's message loop so that the boxes and windows its clicks open are answered in turn; the code is given
    ''' wait_ms (three minutes unless told: a loaded machine's test runs take longer) to end.
    ''' </summary>
    Public Shared Function Run(action As Action, answer As Func(Of String, String, DialogResult), windows As Action(Of Form), Optional wait_ms As Integer = 180000) As List(Of String)
        Dim shown As New List(Of String)
        Dim failure As Exception = Nothing
        Dim finished As New Threading.ManualResetEvent(False)
        Dim ui As New Threading.Thread(
            Sub()
                Dim handled As New List(Of Form)(OpenWindows())
                Dim timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick,
                    Sub()
                        For Each f As Form In OpenWindows()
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
                    finished.Set()
                    If KeepLeftWindows AndAlso OwnWindows().Any() Then StayUntilClosed()
                    timer.Dispose()
                End Try
            End Sub)
        ui.IsBackground = True
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        Assert.True(finished.WaitOne(wait_ms), "the code under test still waits; boxes so far: " & String.Join(" / ", shown))
        If failure IsNot Nothing Then Throw New Exception("the code under test failed; boxes: " & String.Join(" / ", shown), failure)
        Return shown
    End Function

    ''' <summary>
    ''' Set by the fixtures that start the main program: a run whose code leaves windows open keeps its thread (pumping
    ''' nothing meanwhile, as an ended thread would not) until CloseLeftWindows, so that the windows close on their own
    ''' thread with their closing handlers, as the program's exit closes them.
    ''' </summary>
    Public Shared KeepLeftWindows As Boolean
    Private Shared ReadOnly _waiting As New List(Of Tuple(Of Threading.ManualResetEvent, Threading.ManualResetEvent))

    ''' <summary>
    ''' The open windows. Mono keeps one list of them for every thread, so a window that opens or closes on its own
    ''' thread meanwhile ends the read ("Collection was modified"); the list is then read again.
    ''' </summary>
    Public Shared Function OpenWindows() As Form()
        Do
            Try
                Return Application.OpenForms.Cast(Of Form)().ToArray()
            Catch ex As InvalidOperationException
            End Try
        Loop
    End Function

    ''' <summary>The open windows made on this thread.</summary>
    Private Shared Function OwnWindows() As List(Of Form)
        Return OpenWindows().Where(Function(f) f.IsHandleCreated AndAlso Not f.IsDisposed AndAlso Not f.InvokeRequired).ToList()
    End Function

    Private Shared Sub StayUntilClosed()
        Dim request As New Threading.ManualResetEvent(False), closed As New Threading.ManualResetEvent(False)
        SyncLock _waiting
            _waiting.Add(Tuple.Create(request, closed))
        End SyncLock
        request.WaitOne()
        Try
            ' What other threads sent these windows meanwhile (a Close) first, then the windows, the last opened first.
            Application.DoEvents()
            Dim windows = OwnWindows()
            windows.Reverse()
            For Each window In windows
                If Not window.IsDisposed Then window.Close()
            Next
            Application.DoEvents()
        Catch ex As Exception
        Finally
            closed.Set()
        End Try
    End Sub

    ''' <summary>Closes the windows the runs left open, each on its own thread, which then ends.</summary>
    Public Shared Sub CloseLeftWindows()
        Dim waiting As List(Of Tuple(Of Threading.ManualResetEvent, Threading.ManualResetEvent))
        SyncLock _waiting
            waiting = _waiting.ToList()
            _waiting.Clear()
        End SyncLock
        For Each w In waiting
            w.Item1.Set()
            w.Item2.WaitOne(15000)
        Next
    End Sub

    ''' <summary>
    ''' Mono's file dialogs open in the folder it remembers (~/.mono/mwf_config LastFolder, shared by every run and maybe
    ''' removed): it is set to folder, made where missing. A folder of the test's own, not the shared temp folder, whose
    ''' thousands of entries make Mono's file list fail to paint (GDI+ GenericError), which ends the dialog with Cancel.
    ''' </summary>
    Public Shared Sub OpenFileDialogsIn(folder As String)
        IO.Directory.CreateDirectory(folder)
        GetType(Form).Assembly.GetType("System.Windows.Forms.MWFConfig").GetMethod("SetValue", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Nothing, New Object() {"FileDialog", "LastFolder", folder})
    End Sub

End Class
