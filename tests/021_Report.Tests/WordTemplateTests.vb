Imports System.IO.Compression

Public Class WordTemplateTests
    Implements IClassFixture(Of ReportDatabase)

    Private ReadOnly _db As ReportDatabase

    Public Sub New(db As ReportDatabase)
        _db = db
    End Sub

    ''' <summary>
    ''' Reports > Report Selection..., "Word Report Templates": the user-defined template the Word add-in wrote is listed for
    ''' the motor's type; Create Report asks where to save and fills it for the motor: the picture with the untested-asset
    ''' image, the test date with N/A, the nameplate fields with the motor's voltage and name, the user field with the agent's first name, and a message field (tag type 4) with the
    ''' motor's last note.
    ''' </summary>
    <Fact>
    Public Sub WordTemplateWrittenByTheAddInIsFilledForTheSelectedAsset()
        Dim template As String = TemplateWrittenByTheAddIn()
        AddField(template, "4|note", "&lt;Last Note&gt;")
        AddField(template, "1|2|user_tag_ident|||", "&lt;Identification ; Asset Name&gt;")
        PutInNote()
        Dim saved As String = Path.Combine(Path.GetTempPath(), "021_word_report.docx")
        If File.Exists(saved) Then File.Delete(saved)
        Try
            Assert.Equal({"Report Saved|View Report?"}, CreateReport(template, saved, Sub() Return))
        Finally
            File.Delete(template)
        End Try

        Using package As ZipArchive = ZipFile.OpenRead(saved)
            Dim body As String
            Using reader As New StreamReader(package.GetEntry("word/document.xml").Open())
                body = reader.ReadToEnd()
            End Using
            Dim picture As ZipArchiveEntry = package.Entries.Single(Function(e) e.FullName.EndsWith(".png"))
            Using untested As New Drawing.Bitmap(Path.Combine(ReportComponent.ProgramBin, "Req", "belmemex-logo-no-text.png")),
                  stream As New MemoryStream()
                picture.Open().CopyTo(stream)
                Using filled As New Drawing.Bitmap(stream)
                    Assert.Equal(untested.GetPixel(0, 0), filled.GetPixel(0, 0))
                End Using
            End Using
            Assert.Contains("<w:t>N/A</w:t>", body)
            ' The motor has no PI test: its PI field keeps the template's text.
            Assert.Contains("&lt;Polarization Index ; PI&gt;", body)
            Assert.Contains("<w:t>Jane</w:t>", body)
            Assert.Contains("<w:t>460</w:t>", body)
            Assert.Contains("<w:t>Motor 1</w:t>", body)
            Assert.Contains("Bearing noise checked", body)
        End Using
    End Sub

    ''' <summary>A content control with the given tag (a message field, type 4, or a nameplate field the add-in's example does not insert) put into the template's body.</summary>
    Private Shared Sub AddField(template As String, tag As String, text As String)
        Using package As ZipArchive = ZipFile.Open(template, ZipArchiveMode.Update)
            Dim entry As ZipArchiveEntry = package.GetEntry("word/document.xml")
            Dim xml As String
            Using reader As New StreamReader(entry.Open())
                xml = reader.ReadToEnd()
            End Using
            Dim start As Integer = xml.IndexOf(">", xml.IndexOf("<w:body")) + 1
            xml = xml.Insert(start, "<w:sdt><w:sdtPr><w:alias w:val=""MCEGold""/><w:id w:val=""" & (424242 + tag.Length) & """/><w:tag w:val=""" & tag & """/></w:sdtPr><w:sdtContent><w:p><w:r><w:t>" & text & "</w:t></w:r></w:p></w:sdtContent></w:sdt>")
            entry.Delete()
            Using writer As New StreamWriter(package.CreateEntry("word/document.xml").Open())
                writer.Write(xml)
            End Using
        End Using
    End Sub

    ''' <summary>A note on the motor, as the Notes window keeps it.</summary>
    Private Sub PutInNote()
        Dim note As Guid = Guid.NewGuid
        _db.Exec("insert into messages (UUID, gmt_created, msg_type_id, agent_uuid, msg_class_id, data_value, title, rstat_type_code, asset_UUID) values (@uuid, @when, 1, @agent, 1, @text, 'Bearing inspection', 1, @a)",
                 "@uuid", note, "@when", New DateTime(2024, 2, 10, 14, 30, 0), "@agent", _db.AgentUuid, "@text", Text.Encoding.ASCII.GetBytes("Bearing noise checked"), "@a", _db.AssetUuid)
        _db.Exec("insert into asset_msgs (asset_UUID, msg_UUID, asset_org_site, rstat_type_code) values (@a, @uuid, @site, 1)", "@a", _db.AssetUuid, "@uuid", note, "@site", ReportDatabase.SiteCode)
    End Sub

    ''' <summary>A template gone from its folder after it was listed: the report ends with its error message and writes nothing.</summary>
    <Fact>
    Public Sub MissingTemplateEndsWithAnError()
        Dim template As String = TemplateWrittenByTheAddIn()
        Dim saved As String = Path.Combine(Path.GetTempPath(), "021_word_report_missing.docx")
        If File.Exists(saved) Then File.Delete(saved)
        Dim shown = CreateReport(template, saved, Sub() File.Delete(template))
        Assert.Equal({"Error Creating Template|Error Creating Microsoft Word Template"}, shown)
        Assert.False(File.Exists(saved))
    End Sub

    ''' <summary>"Word Report Templates" on the installed layout lists the user-defined templates' folder without an error.</summary>
    <Fact>
    Public Sub WordReportTemplates_ListTheInstalledUserDefinedFolder()
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                Dim report As ReportComponent = _db.Component()
                report.Ref.methodInterface("showreportselection", Nothing)
                Dim window As Form = report.MainWindow.Children.Single()
                Try
                    Dim list As ListBox = CType(window.Controls.Find("reportLB", True).Single(), ListBox)
                    list.SelectedIndex = list.Items.IndexOf("Word Report Templates")
                Finally
                    window.Close()
                End Try
            End Sub,
            Function(caption, text) DialogResult.OK)
        Assert.Empty(shown)
    End Sub

    ''' <summary>The template the Word add-in's example writes (Word's part), in the user-defined templates folder.</summary>
    Friend Shared Function TemplateWrittenByTheAddIn() As String
        Dim templates As String = Path.Combine(ReportComponent.ProgramBin, "Templates", "WordTemplates", "UserDefined")
        Dim template As String = Path.Combine(templates, "020_template.docx")
        Dim example As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(ReportComponent.RepoRoot, "install", "WordAddIn", "MCEGoldAddInExample.exe"))
        Assert.Equal(0, CInt(example.EntryPoint.Invoke(Nothing, New Object() {New String() {template}})))
        Return template
    End Function

    ''' <summary>Report Selection opened from the report component, CreateReportIn; the message boxes shown (answered No).</summary>
    Private Function CreateReport(template As String, saved As String, beforeCreate As Action) As List(Of String)
        Return MessageBoxAnswerer.Run(
            Sub()
                Dim report As ReportComponent = _db.Component()
                report.Ref.methodInterface("showreportselection", Nothing)
                CreateReportIn(report.MainWindow.Children.Single(), template, saved, beforeCreate)
            End Sub,
            Function(caption, text) DialogResult.No)
    End Function

    ''' <summary>
    ''' In Report Selection's window, "Word Report Templates": picks the template in the list, runs what is given, presses
    ''' Create Report and answers the save dialog with the path; the window then closed.
    ''' </summary>
    Friend Shared Sub CreateReportIn(window As Form, template As String, saved As String, beforeCreate As Action)
        Try
            Dim list As ListBox = CType(window.Controls.Find("reportLB", True).Single(), ListBox)
            list.SelectedIndex = list.Items.IndexOf("Word Report Templates")
            Dim templateList As ListView = CType(window.Controls.Find("activeTestTypeLV", True).Single(), ListView)
            templateList.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = Path.GetFileName(template)).Selected = True
            beforeCreate()
            SaveDialogAnswer(saved)
            CType(window.Controls.Find("createReportBT", True).Single(), Button).PerformClick()
        Finally
            window.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Answers the next file dialog on this thread (Mono draws it as a managed form): types the path into its file name box
    ''' and presses its Save button. The dialog opens in an empty folder of the tests' own.
    ''' </summary>
    Friend Shared Sub SaveDialogAnswer(path As String)
        MessageBoxAnswerer.OpenFileDialogsIn(IO.Path.Combine(IO.Path.GetDirectoryName(path), "021_save_dialog"))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
                If dialog Is Nothing Then Exit Sub
                timer.Stop()
                Dim all = AllControls(dialog).ToList()
                Dim nameBox As ComboBox = all.OfType(Of ComboBox)().First(Function(c) c.Text.StartsWith("Motor 1"))
                nameBox.Text = path
                all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
            End Sub
        timer.Start()
    End Sub

    Private Shared Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each child As Control In parent.Controls
            Yield child
            For Each grandChild In AllControls(child)
                Yield grandChild
            Next
        Next
    End Function
End Class
