Imports System.IO.Compression

''' <summary>Word template reports' text fields (MicrosoftWordTemplate) filled with text as the user typed it.</summary>
Public Class WordTemplateTextFieldTests
    Implements IClassFixture(Of ReportDatabase)

    Private ReadOnly _db As ReportDatabase

    Public Sub New(db As ReportDatabase)
        _db = db
    End Sub

    ''' <summary>
    ''' A note typed with an ampersand and angle brackets ("Seal &amp; bearing &lt;2 mm&gt; checked"): Report Selection's
    ''' "Word Report Templates", Create Report for the motor; the template's message field (tag type 4) shows the note as typed.
    ''' </summary>
    <Fact>
    Public Sub NoteWithAmpersandAndAngleBrackets_ShowsAsTypedInTheWordReport()
        Dim template As String = WordTemplateTests.TemplateWrittenByTheAddIn()
        AddField(template, "4|note", "&lt;Last Note&gt;")
        PutInNote("Seal & bearing <2 mm> checked")
        Dim saved As String = Path.Combine(Path.GetTempPath(), "021_word_report_text.docx")
        If File.Exists(saved) Then File.Delete(saved)
        Try
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim report As ReportComponent = _db.Component()
                    report.Ref.methodInterface("showreportselection", Nothing)
                    WordTemplateTests.CreateReportIn(report.MainWindow.Children.Single(), template, saved, Sub() Return)
                End Sub,
                Function(caption, text) DialogResult.No)
            Assert.Equal({"Report Saved|View Report?"}, shown)
        Finally
            File.Delete(template)
        End Try

        Dim body As New Xml.XmlDocument()
        Using package As ZipArchive = ZipFile.OpenRead(saved), reader As New StreamReader(package.GetEntry("word/document.xml").Open())
            body.LoadXml(reader.ReadToEnd())
        End Using
        Dim words As New Xml.XmlNamespaceManager(body.NameTable)
        words.AddNamespace("w", "http://schemas.openxmlformats.org/wordprocessingml/2006/main")
        Dim texts As List(Of String) = body.SelectNodes("//w:t", words).Cast(Of Xml.XmlNode)().Select(Function(t) t.InnerText).ToList()
        Assert.Contains("Seal & bearing <2 mm> checked", texts)
    End Sub

    ''' <summary>A content control with the given tag put into the template's body.</summary>
    Private Shared Sub AddField(template As String, tag As String, text As String)
        Using package As ZipArchive = ZipFile.Open(template, ZipArchiveMode.Update)
            Dim entry As ZipArchiveEntry = package.GetEntry("word/document.xml")
            Dim xml As String
            Using reader As New StreamReader(entry.Open())
                xml = reader.ReadToEnd()
            End Using
            Dim start As Integer = xml.IndexOf(">", xml.IndexOf("<w:body")) + 1
            xml = xml.Insert(start, "<w:sdt><w:sdtPr><w:alias w:val=""MCEGold""/><w:id w:val=""" & (525252 + tag.Length) & """/><w:tag w:val=""" & tag & """/></w:sdtPr><w:sdtContent><w:p><w:r><w:t>" & text & "</w:t></w:r></w:p></w:sdtContent></w:sdt>")
            entry.Delete()
            Using writer As New StreamWriter(package.CreateEntry("word/document.xml").Open())
                writer.Write(xml)
            End Using
        End Using
    End Sub

    ''' <summary>A note on the motor with the given text, as the Notes window keeps it.</summary>
    Private Sub PutInNote(body As String)
        Dim note As Guid = Guid.NewGuid
        _db.Exec("insert into messages (UUID, gmt_created, msg_type_id, agent_uuid, msg_class_id, data_value, title, rstat_type_code, asset_UUID) values (@uuid, @when, 1, @agent, 1, @text, 'Seal inspection', 1, @a)",
                 "@uuid", note, "@when", New DateTime(2024, 3, 5, 9, 0, 0), "@agent", _db.AgentUuid, "@text", Text.Encoding.ASCII.GetBytes(body), "@a", _db.AssetUuid)
        _db.Exec("insert into asset_msgs (asset_UUID, msg_UUID, asset_org_site, rstat_type_code) values (@a, @uuid, @site, 1)", "@a", _db.AssetUuid, "@uuid", note, "@site", ReportDatabase.SiteCode)
    End Sub
End Class
