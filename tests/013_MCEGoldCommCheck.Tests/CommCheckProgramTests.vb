''' <summary>
''' MCEGold Comm Check (install/Utility/MCEGoldCommCheck.exe): started as installed it stops at its licence check; behind the check
''' (the licence data it would have read built here) its Check button powers the P-series tester on over the serial link.
''' </summary>
Public Class CommCheckProgramTests
    Implements IClassFixture(Of PSeriesTesterStandIn)

    Private ReadOnly _pseries As PSeriesTesterStandIn

    Public Sub New(pseries As PSeriesTesterStandIn)
        _pseries = pseries
    End Sub

    ''' <summary>Window titles on the X display the tests run on.</summary>
    Private Shared Function WindowTitles() As String
        Dim start As New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using xwininfo = Process.Start(start)
            Dim text = xwininfo.StandardOutput.ReadToEnd()
            xwininfo.WaitForExit()
            Return text
        End Using
    End Function

    <Theory>
    <InlineData("Utility")>
    <InlineData("bin")>
    Public Sub StartedAsInstalledItStopsAtItsLicenceCheck(folder As String)
        ' As installed: the program in Utility\ (or a folder named bin), the main program's registry file in UI\ beside it, no MCEGold.dss.
        Dim root As String = Path.Combine(Path.GetTempPath(), "mcegold-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "UI"))
        Directory.CreateDirectory(Path.Combine(root, folder))
        File.Copy(Path.Combine(TesterProgram.ProgramBin, "mcegold.reg"), Path.Combine(root, "UI", "mcegold.reg"))
        ' With the libraries it and the component it loads use (the registry names the component by its folder and "\<file>").
        Dim utility As String = Path.Combine(TesterProgram.ProgramBin, "..", "Utility")
        For Each name In {"MCEGoldCommCheck.exe", "MCEGoldCommCheck.exe.config", "belmemex.util.dll", "ZenroLin.belmemex.dll"}.
                         Concat(Directory.GetFiles(TesterProgram.ProgramBin, "System.*.dll").Select(Function(f) Path.GetFileName(f)))
            File.Copy(Path.Combine(If(name.StartsWith("System."), TesterProgram.ProgramBin, utility), name), Path.Combine(root, folder, name))
        Next
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(root, folder, "MCEGoldCommCheck.exe") & """") With {.UseShellExecute = False}
        Using program = Process.Start(start)
            Try
                Dim titles As String = ""
                Dim until = DateTime.Now.AddSeconds(60)
                Do Until titles.Contains("""MCEGold"":") OrElse program.HasExited OrElse DateTime.Now > until
                    Threading.Thread.Sleep(300)
                    titles = WindowTitles()
                Loop
                ' The licence message (caption MCEGold) waits for the user, after the registry file and the component loaded.
                Assert.Contains("""MCEGold"":", titles)
                Assert.DoesNotContain("Communication Check Error", titles)
                Assert.False(program.HasExited)
            Finally
                If Not program.HasExited Then program.Kill()
                program.WaitForExit()
                Directory.Delete(root, True)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WhileMCEGoldRunsItAsksToTurnItOffBeforeLookingForItsFiles()
        ' The main program, started as installed, waits at its licence message (caption MCEGold).
        Dim ui_folder As String = TesterProgram.ProgramBin
        Dim root As String = Path.Combine(Path.GetTempPath(), "mcegold-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "Utility"))
        For Each name In {"MCEGoldCommCheck.exe", "MCEGoldCommCheck.exe.config", "belmemex.util.dll", "ZenroLin.belmemex.dll"}.
                         Concat(Directory.GetFiles(ui_folder, "System.*.dll").Select(Function(f) Path.GetFileName(f)))
            File.Copy(Path.Combine(If(name.StartsWith("System."), ui_folder, Path.Combine(ui_folder, "..", "Utility")), name), Path.Combine(root, "Utility", name))
        Next
        Dim count = Function() WindowTitles().Split({"""MCEGold"":"}, StringSplitOptions.None).Length - 1
        Using mcegold = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(ui_folder, "MCEGold.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = ui_folder})
            Try
                Dim until = DateTime.Now.AddSeconds(60)
                Do Until count() > 0 OrElse mcegold.HasExited OrElse DateTime.Now > until
                    Threading.Thread.Sleep(300)
                Loop
                Dim before = count()
                Assert.True(before > 0)
                Using program = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(root, "Utility", "MCEGoldCommCheck.exe") & """") With {.UseShellExecute = False})
                    Try
                        ' Its own box (caption MCEGold) comes first, before the missing registry file is looked for.
                        until = DateTime.Now.AddSeconds(60)
                        Do Until count() > before OrElse program.HasExited OrElse DateTime.Now > until
                            Threading.Thread.Sleep(300)
                        Loop
                        Assert.True(count() > before, "no box of its own with caption MCEGold")
                    Finally
                        If Not program.HasExited Then program.Kill()
                        program.WaitForExit()
                    End Try
                End Using
            Finally
                If Not mcegold.HasExited Then mcegold.Kill()
                mcegold.WaitForExit()
                Directory.Delete(root, True)
            End Try
        End Using
    End Sub

    ''' <summary>The window with what its start-up gives once the licence check has passed: the registry file read, MCERunNet
    ''' loaded from it, the licence data (a P-series MCE tester, not modular) and the component set up on the window.</summary>
    Private Function BehindTheCheck(serialPortPattern As String) As Form
        Dim program = Assembly.LoadFrom(Path.Combine(TesterProgram.ProgramBin, "..", "Utility", "MCEGoldCommCheck.exe"))
        Dim formType = program.GetType("MCEGold_Comm_Check.FormCommCheck", True)
        Dim form As Object = Activator.CreateInstance(formType)
        Dim registry As New DataSet
        Assert.True(belmemex.util.General.getEncodedXMLFile(Path.Combine(TesterProgram.ProgramBin, "mcegold.reg"), registry))
        SetField(form, "regFileDS", registry)
        Dim mceRun As Object = form.getComponentRef("MCERunNet")
        SetField(form, "MCERun", mceRun)

        Dim licence As New DataSet
        Dim mce = licence.Tables.Add("mce")
        mce.Columns.Add("Modular", GetType(Boolean))
        mce.Rows.Add(False)
        SetField(form, "dssFileDS", licence)
        SetField(form, "_isMSeries", form.DetermineIfTesterIsMSeries())

        PSeriesTesterStandIn.SetSerialPortName(mceRun, serialPortPattern)
        mceRun.setUiRef(form)
        mceRun.methodinterface("setup", Nothing)
        Return CType(form, Form)
    End Function

    Private Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    Private Shared Function Control(form As Form, name As String) As Control
        Return form.Controls.Find(name, True).Single()
    End Function

    <Fact>
    Public Sub BehindTheCheckTheCheckButtonPowersThePSeriesTesterOn_AgainAndAgain()
        Dim z8 = "", message = ""
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                Using form = BehindTheCheck(_pseries.PortPattern)
                    form.Show()
                    Application.DoEvents()
                    CType(Control(form, "ButtonCheck"), Button).PerformClick()
                    z8 = Control(form, "lblZ8Number").Text
                    ' Checked again, the tester still on from the first check.
                    Control(form, "lblZ8Number").Text = ""
                    CType(Control(form, "ButtonCheck"), Button).PerformClick()
                    z8 &= "|" & Control(form, "lblZ8Number").Text
                    message = Control(form, "lblMessage").Text
                    CObj(form).GetType().GetField("MCERun", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form).CloseCommport(False)
                End Using
            End Sub,
            Function(caption, text) DialogResult.OK)

        Assert.Empty(shown)
        Assert.Equal("Communication Check Complete.", message)
        Assert.Equal("27431|27431", z8)
    End Sub

    <Fact>
    Public Sub BehindTheCheckATesterThatDoesNotAnswerIsReported()
        Dim message = ""
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                Using form = BehindTheCheck(Path.Combine(_pseries.Folder, "missing", "COM{0}"))
                    form.Show()
                    Application.DoEvents()
                    CType(Control(form, "ButtonCheck"), Button).PerformClick()
                    message = Control(form, "lblMessage").Text
                End Using
            End Sub,
            Function(caption, text) DialogResult.OK)

        Assert.Equal("The Tester Is Not Responding", shown.Single().Split("|"c)(0))
        Assert.Equal("Communication Check Fail.", message)
    End Sub
End Class
