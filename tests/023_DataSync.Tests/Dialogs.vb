''' <summary>
''' Runs code on the test's own thread that opens modal windows, and acts on each window as it opens: a timer on this
''' thread ticks inside the modal loop, finds the new open forms and hands each to the test's handler. Message boxes
''' (Mono draws them as forms, MessageBox+MessageBoxForm, text in msgbox_text) are recorded as "caption|text" and
''' answered Yes (the question before a job; an OK box closes on it too).
''' </summary>
Friend Module Dialogs

    Friend Function Run(action As Action, handler As Action(Of Form)) As List(Of String)
        Dim boxes As New List(Of String)
        Dim handled As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim failure As Exception = Nothing
        Dim give_up = DateTime.Now.AddSeconds(60)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                If DateTime.Now > give_up Then
                    ' A window the test left open: closed, so that the test fails instead of waiting.
                    If failure Is Nothing Then failure = New TimeoutException("windows still open")
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                        If f.Modal Then f.Close()
                    Next
                End If
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    If handled.Contains(f) OrElse Not f.Visible Then Continue For
                    handled.Add(f)
                    If f.GetType().Name = "MessageBoxForm" Then
                        boxes.Add(f.Text & "|" & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                        f.DialogResult = DialogResult.Yes
                        Continue For
                    End If
                    ' Run from the window's message loop, not inside the tick (Mono ticks a timer once at a time), so
                    ' that the boxes and windows the handler's clicks open are seen by the next ticks.
                    Dim window = f
                    f.BeginInvoke(New MethodInvoker(
                        Sub()
                            Try
                                handler(window)
                            Catch ex As Exception
                                If failure Is Nothing Then failure = ex
                                window.Close()
                            End Try
                        End Sub))
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("the window's handler failed; boxes: " & String.Join(" / ", boxes), failure)
        Return boxes
    End Function

    ''' <summary>The control of that name on the form.</summary>
    Friend Function Find(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Clicks a button as its user does (its Click handlers), on its tab page brought forward first.</summary>
    Friend Sub Click(f As Control, name As String)
        Dim button = Find(Of Button)(f, name)
        Dim parent = button.Parent
        While parent IsNot Nothing
            If TypeOf parent Is TabPage Then CType(parent.Parent, TabControl).SelectedTab = CType(parent, TabPage)
            parent = parent.Parent
        End While
        button.PerformClick()
    End Sub

    ''' <summary>Selects the node of that path in the account navigator's tree (AfterSelect follows).</summary>
    Friend Sub SelectNode(navigator As Form, ParamArray path() As String)
        Dim tree = Find(Of TreeView)(navigator, "TreeViewManager")
        Dim nodes = tree.Nodes(0).Nodes
        Dim node As TreeNode = Nothing
        For Each name In path
            node = nodes.Cast(Of TreeNode)().SingleOrDefault(Function(n) n.Text = name)
            Assert.True(node IsNot Nothing, name & " not among: " & String.Join(", ", nodes.Cast(Of TreeNode)().Select(Function(n) n.Text)))
            nodes = node.Nodes
        Next
        tree.SelectedNode = node
    End Sub

End Module
