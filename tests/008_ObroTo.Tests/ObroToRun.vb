''' <summary>
''' The installer (ObroTo.exe) run from a copy of the installation media with this program beside it, as a user runs it:
''' its window shown (its start reads the media's Setup.isn and the installed copy from the registry, decides the
''' installation mode and shows its first page), then the user's steps. Argument "clean": accept the licence agreement,
''' Next, type a company and a key on the key page and submit it. Argument "update": click Update on the update page,
''' then Finish on the progress window when it is done. Message boxes are answered Yes; the pages, what they say and the
''' boxes are printed as they show.
''' </summary>
Public Module ObroToRun

    Private Sub Click(ByVal button As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, New Object() {EventArgs.Empty})
    End Sub

    Private Function Find(ByVal parent As Control, ByVal name As String) As Control
        Return parent.Controls.Find(name, True)(0)
    End Function

    <STAThread>
    Public Function Main(ByVal args() As String) As Integer
        Dim program = Assembly.LoadFrom(Path.Combine(Application.StartupPath, "ObroTo.exe"))
        MessageBoxAnswerer.Run(
            Sub()
                Dim installer As Form = CType(Activator.CreateInstance(program.GetType("ObroTo.ObroTo")), Form)
                installer.Show()
                ' Its start hands the first page over once its checks on a worker thread are done.
                Dim until = DateTime.Now.AddSeconds(60)
                Do While CObj(installer).currentForm Is Nothing AndAlso DateTime.Now < until
                    Application.DoEvents()
                    Threading.Thread.Sleep(50)
                Loop
                Dim next_button = Find(installer, "nextPB")
                Console.WriteLine("page: " & CObj(installer).currentForm.GetType.Name)
                If args(0) = "clean" Then
                    CType(Find(installer, "agreeRB"), RadioButton).Checked = True
                    Click(next_button)
                    Console.WriteLine("page: " & CObj(installer).currentForm.GetType.Name)
                    For segment = 1 To 6
                        Find(installer, "textSeg" & segment).Text = "ABCDE"
                    Next
                    Find(installer, "TextCompanyName").Text = "Test Company"
                    Click(Find(installer, "pbSubmit"))
                    Console.WriteLine("key page says: " & Find(installer, "lblLicenseKeyDiscription").Text.Trim)
                    Console.WriteLine("next: " & next_button.Visible)
                    Console.WriteLine("key kept: " & CObj(installer)._licenseKey)
                    installer.Close()
                Else
                    ' The progress window is modal: a timer on this thread reads it and clicks Finish once it shows.
                    Dim finish As New Timer With {.Interval = 200}
                    AddHandler finish.Tick,
                        Sub()
                            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                If f.GetType.Name = "FormUpdateProg" AndAlso Find(f, "closeButton").Visible Then
                                    finish.Stop()
                                    Console.WriteLine("progress says: " & Find(f, "statusLabel").Text.Replace(Environment.NewLine, " "))
                                    Click(Find(f, "closeButton"))
                                End If
                            Next
                        End Sub
                    finish.Start()
                    Click(Find(installer, "updateButton"))
                    finish.Dispose()
                    Console.WriteLine("installer closed: " & installer.IsDisposed)
                    If Not installer.IsDisposed Then installer.Close()
                End If
            End Sub,
            Function(caption, text)
                ' Printed as it shows: some of the installer's boxes end the program when answered.
                Console.WriteLine("box: " & caption & "|" & text.Replace(Environment.NewLine, " "))
                Return DialogResult.Yes
            End Function)
        Return 0
    End Function

End Module
