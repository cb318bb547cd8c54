''' <summary>
''' pjtConvert's Newdb behind its licence check, run in a process of its own started from a copy of the installed
''' Utility folder (the tool finds its Req files and the DataSync default database from the folder it starts from).
''' Arguments: server, sa password, site name [, WinVis database]. What follows the check is the tool's own: mGlobal.Main's
''' steps for "Newdb server password" (or "WinvisConvertdb server password" with the WinVis database chosen), stand-alone, a
''' new location, then the site window filled and started as a user does; a conversion's progress window, when it has
''' ended, is read (its result lines written out) and closed.
''' </summary>
Public Module NewdbRun

    <STAThread>
    Public Function Main(ByVal args() As String) As Integer
        Dim program = Assembly.LoadFrom(Path.Combine(Application.StartupPath, "pjtConvert.exe"))
        Dim globals = program.GetType("pjtConvert.mGlobal")
        ' What the licence check gives: the site and enterprise numbers and the company.
        globals.GetField("mGlobal_SiteID").SetValue(Nothing, 1234)
        globals.GetField("mGlobal_EnterpriseID").SetValue(Nothing, 77)
        globals.GetField("mGlobal_sCompanyName").SetValue(Nothing, "Test Company")
        ' Main's steps for "Newdb <server> <password>".
        globals.GetField("mGlobal_iDbId").SetValue(Nothing, 1)
        Dim winvis As Boolean = args.Length > 3
        globals.GetField("mGlobal_ConvType").SetValue(Nothing, If(winvis, 2, 0))
        If winvis Then globals.GetField("mGlobal_sOrigDB").SetValue(Nothing, args(3))
        globals.GetField("mGlobal_NewConversion").SetValue(Nothing, True)
        Dim log_folder = Path.Combine(Application.StartupPath, "LOG")
        Directory.CreateDirectory(log_folder)
        Dim convert As Object = Activator.CreateInstance(program.GetType("pjtConvert.clsconvert"))
        Dim log_path As String = ""
        Dim log_number = convert.ErrFile(log_folder, "start", log_path)
        globals.GetField("mGlobal_logFilePath").SetValue(Nothing, log_path)
        globals.GetField("_errorLogFileNumber", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, CInt(log_number))
        Dim token As New ConnectionToken(ConnectionToken.connectionType.sql, "sa", args(1), args(0), "MCEGold_Local", True, "1433", "",
                                         ConnectionToken.security_mode.None, Nothing, Nothing, 1, 15)
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                Dim progress_check As New Timer With {.Interval = 300}
                AddHandler progress_check.Tick,
                    Sub()
                        For Each progress As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Name = "frmProgress").ToArray()
                            Dim label = progress.Controls.Find("Label1", True)(0).Text
                            If label.StartsWith("Conversion ") AndAlso progress.Controls.Find("exitBtn", True)(0).Visible Then
                                progress_check.Stop()
                                Console.WriteLine(label & ": " & progress.Controls.Find("lblProgress", True)(0).Text)
                                progress.Close()
                            End If
                        Next
                    End Sub
                progress_check.Start()
                Dim site As Form = CType(Activator.CreateInstance(program.GetType("pjtConvert.frmSite")), Form)
                CObj(site).formInitalize(Nothing, token, log_number, False, True, True)
                site.Show()
                ' The user's choices: the new database's location (as the location button's dialog gives it), the site
                ' name, a time zone where the computer's own is not in the list.
                site.GetType.GetField("_dbPathName", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(site, Path.Combine(Application.StartupPath, "belmemex_db"))
                site.Controls.Find("txtSiteName", True)(0).Text = args(2)
                Dim zones = CType(site.Controls.Find("cmbTimeZone", True)(0), ComboBox)
                If zones.SelectedIndex < 0 AndAlso zones.Items.Count > 0 Then zones.SelectedIndex = 0
                site.GetType.GetMethod("Command1_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(site, New Object() {site, EventArgs.Empty})
            End Sub,
            Function(caption, text) DialogResult.OK)
        For Each box In shown
            Console.WriteLine(box)
        Next
        Return 0
    End Function

End Module
