Imports FarPoint.Win.Spread

Public Class TemplateDesignerTests
    Implements IClassFixture(Of ReportDatabase)

    Private ReadOnly _db As ReportDatabase

    Public Sub New(db As ReportDatabase)
        _db = db
    End Sub

    ''' <summary>
    ''' Report Selection, "Detailed": Create New and Design open the designer on a blank template; File > Save Layout As,
    ''' answered with a name, saves it. The saved reports' list then shows it for the motor's type, and Edit on it opens
    ''' the designer on the saved template.
    ''' </summary>
    <Fact>
    Public Sub TemplateSavedInTheDesignerIsListedAndOpensAgain()
        ' The templates' list as it was (made from its seed when Report Selection first opens), put back afterwards.
        Dim definitions As String = TemplatesList()
        Dim name As String = "Layout " & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim captions As New List(Of String)
        Dim listed As New List(Of String)
        Dim pages As Integer = -1
        Dim designer_size, preview_size As Drawing.Size
        Dim remark_buttons As String() = Nothing
        Try
            Dim shown = InReportSelection(
                Sub(window)
                    Dim designer As Form = DesignNew(window)
                    captions.Add(designer.Text)
                    SaveLayoutAs(designer, name)
                    captions.Add(designer.Text)
                    designer.Close()

                    Dim saved As SheetView = SavedReports(window)
                    For row = 0 To saved.RowCount - 1
                        listed.Add(saved.Cells(row, 1).Text & "|" & saved.Cells(row, 3).Text)
                        If saved.Cells(row, 1).Text = name Then saved.ActiveRowIndex = row
                    Next
                    ' Preview of the saved template: the detail preview, whose File > Add Comments opens the remarks dialog.
                    CType(window.Controls.Find("ButtonPreview", True).Single(), Button).PerformClick()
                    Dim preview As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType().Name = "FormDetailReportPreview")
                    preview_size = preview.ClientSize
                    WhenShown("RemarksDialog",
                        Sub(dialog)
                            remark_buttons = {"Button1", "Button2", "Button3"}.Select(Function(n) dialog.Controls.Find(n, True).Single().Text).ToArray()
                            dialog.Close()
                        End Sub)
                    CType(preview.GetType().GetProperty("remarks", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(preview), MenuItem).PerformClick()
                    preview.Close()
                    Dim reopened As Form = Design(window, "ButtonEdit")
                    captions.Add(reopened.Text)
                    designer_size = reopened.ClientSize
                    pages = DesignPages(reopened)
                End Sub)
            Assert.Empty(shown)
        Finally
            PutBackTemplatesList(definitions, name)
        End Try
        Assert.Equal({"Report Template(Report Not Saved)", "Report Template(" & name & ")", "Report Template(" & name & ")"}, captions)
        Assert.Contains(name & "|Induction Motor", listed)
        ' The saved template's page, read from its file.
        Assert.Equal(1, pages)
        ' The designer and the preview open at a working size; the remarks dialog's buttons carry their texts.
        Assert.True(designer_size.Width >= 800 AndAlso designer_size.Height >= 600, designer_size.ToString)
        Assert.True(preview_size.Width >= 800 AndAlso preview_size.Height >= 600, preview_size.ToString)
        Assert.Equal({"OK", "Clear", "Cancel"}, remark_buttons)
    End Sub

    ''' <summary>
    ''' The templates' list the designer writes (each time it opens) keeps its tables: opened from a new installation's list
    ''' and closed unsaved, then in a later start File > Save Layout As saves the template and lists it.
    ''' </summary>
    <Fact>
    Public Sub SaveAsInALaterStartAfterTheDesignerWroteTheList()
        Dim templates As String = Path.Combine(ReportComponent.ProgramBin, "Templates")
        Dim definitions As String = TemplatesList()
        Dim name As String = "Later " & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim captions As New List(Of String)
        Dim listed As New List(Of String)
        Try
            ' A new installation: Report Selection makes the list from its seed.
            File.Delete(Path.Combine(templates, "TemplateDef.xml"))
            For Each start As Integer In {1, 2}
                Dim shown = InReportSelection(
                    Sub(window)
                        Dim designer As Form = DesignNew(window)
                        If start = 2 Then
                            SaveLayoutAs(designer, name)
                            captions.Add(designer.Text)
                            Dim saved As SheetView = SavedReports(window)
                            For row = 0 To saved.RowCount - 1
                                listed.Add(saved.Cells(row, 1).Text)
                            Next
                        End If
                        designer.Close()
                    End Sub)
                Assert.Empty(shown)
            Next
        Finally
            PutBackTemplatesList(definitions, name)
        End Try
        Assert.Equal({"Report Template(" & name & ")"}, captions)
        Assert.Contains(name, listed)
    End Sub

    ''' <summary>
    ''' Report Selection, "Detailed", Create New: each of the five layout buttons, then Design, opens the designer on that
    ''' button's system template (from a new installation's list): its page's data areas, counted by row.
    ''' </summary>
    <Fact>
    Public Sub CreateNewOpensEachLayout()
        Dim templates As String = Path.Combine(ReportComponent.ProgramBin, "Templates")
        Dim definitions As String = TemplatesList()
        Dim layouts As New Dictionary(Of String, String)
        Try
            File.Delete(Path.Combine(templates, "TemplateDef.xml"))
            Dim shown = InReportSelection(
                Sub(window)
                    For Each layout As String In {"10", "11", "12", "21", "22"}
                        Dim designer As Form = DesignNew(window, layout)
                        layouts(layout) = AreasByRow(designer)
                        designer.Close()
                    Next
                End Sub)
            Assert.Empty(shown)
        Finally
            PutBackTemplatesList(definitions)
        End Try
        Assert.Equal({"10:1", "11:1+1", "12:1+2", "21:2+1", "22:2+2"}, layouts.Select(Function(l) l.Key & ":" & l.Value).ToArray())
    End Sub

    ''' <summary>
    ''' An older installation's list (its system templates name Blank.xml, no longer shipped) with a saved template: Report
    ''' Selection takes the shipped system templates, so Create New's "1 over 2" and Design open that layout; the saved
    ''' template stays listed.
    ''' </summary>
    <Fact>
    Public Sub CreateNewFromAnOlderInstallationsList()
        Dim templates As String = Path.Combine(ReportComponent.ProgramBin, "Templates")
        Dim definitions As String = TemplatesList()
        Dim layout As String = Nothing
        Try
            Dim older As String = Text.RegularExpressions.Regex.Replace(File.ReadAllText(Path.Combine(templates, "TemplateDef.def")), "<filename>T\d\d\.xml</filename>", "<filename>Blank.xml</filename>")
            File.WriteAllText(Path.Combine(templates, "TemplateDef.xml"), older.Replace("</TemplateDef>", "<UserDefinedTemplates><asset_type>1</asset_type><name>Older layout</name><filename>Older layout.xml</filename></UserDefinedTemplates></TemplateDef>"))
            Dim shown = InReportSelection(
                Sub(window)
                    Dim designer As Form = DesignNew(window, "12")
                    layout = AreasByRow(designer)
                    designer.Close()
                End Sub)
            Assert.Empty(shown)
            Assert.Contains("<name>Older layout</name>", File.ReadAllText(Path.Combine(templates, "TemplateDef.xml")))
        Finally
            PutBackTemplatesList(definitions)
        End Try
        Assert.Equal("1+2", layout)
    End Sub

    ''' <summary>The data areas (ShapeBorder_ shapes) of the designer's page, counted by row, top to bottom ("1+2").</summary>
    Private Shared Function AreasByRow(designer As Form) As String
        Dim page As Object = DesignPage(designer)
        Dim areas As New List(Of Single)
        For Each section As Object In page.Report.Sections
            For Each control As Object In section.Controls
                If CStr(control.Name).StartsWith("ShapeBorder_") Then areas.Add(CSng(control.Top))
            Next
        Next
        Return String.Join("+", areas.GroupBy(Function(top) top).OrderBy(Function(row) row.Key).Select(Function(row) row.Count()))
    End Function

    ''' <summary>
    ''' A data area's link is saved with the template: on a new template (Create New) the user clicks an area, picks "Last
    ''' Diagnostic Message", clicks Insert Last Message and saves with File > Save Layout As. After a newer note on the
    ''' motor, Edit on the template from the saved reports' list fills the area from the saved link with the newest note.
    ''' </summary>
    <Fact>
    Public Sub AreaLinkSavedInTheDesignerFillsTheAreaWhenReopened()
        Dim templates As String = Path.Combine(ReportComponent.ProgramBin, "Templates")
        Dim definitions As String = TemplatesList()
        Dim name As String = "Linked " & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim saved_file As String = Path.Combine(templates, "UserDefinedTemplates", "Batch", name & ".xml")
        Dim notes As New List(Of Guid)
        Dim saved_content As String = Nothing
        Dim reopened_text As String = Nothing
        Dim before As String = Nothing
        Dim inserted As String = Nothing
        Dim previewed As String = Nothing
        Dim listed_preview As String = Nothing
        notes.Add(AddNote(New DateTime(2030, 3, 1, 9, 0, 0), "Alignment", "Shaft aligned"))
        Try
            Dim shown = InReportSelection(
                Sub(window)
                    Dim designer As Form = DesignNew(window, "10")
                    Dim page As Object = DesignPage(designer)
                    Dim area As Object = page.Report.Sections("Detail").Controls("RichTextBox_Slot1")
                    before = CStr(area.Text)
                    ClickArea(page, "ShapeBorder_Slot1")
                    CType(designer.Controls.Find("RadioButtonType5", True).Single(), RadioButton).Checked = True
                    ClickLink(designer, "LinkLabelInsertLastMessage")
                    inserted = CStr(area.Text)
                    ' File > Print Preview: the detail preview of the page.
                    MenuItems(designer).First(Function(i) i.Text = "Print Preview").PerformClick()
                    previewed = PreviewText()
                    SaveLayoutAs(designer, name)
                    designer.Close()
                    Dim layout As New Xml.XmlDocument
                    layout.Load(saved_file)
                    saved_content = layout.GetElementsByTagName("content").Item(0).InnerXml

                    notes.Add(AddNote(New DateTime(2030, 4, 5, 11, 0, 0), "Vibration check", "Vibration within limits"))
                    Dim listed As SheetView = SavedReports(window)
                    For row = 0 To listed.RowCount - 1
                        If listed.Cells(row, 1).Text = name Then listed.ActiveRowIndex = row
                    Next
                    CType(window.Controls.Find("ButtonPreview", True).Single(), Button).PerformClick()
                    listed_preview = PreviewText()
                    Dim reopened As Form = Design(window, "ButtonEdit")
                    Dim reopened_page As Object = DesignPage(reopened)
                    reopened_text = CStr(reopened_page.Report.Sections("Detail").Controls("RichTextBox_Slot1").Text)
                End Sub)
            Assert.Empty(shown.Where(Function(m) Not m.StartsWith("Save Report|")))
        Finally
            PutBackTemplatesList(definitions, name)
            For Each note As Guid In notes
                _db.Exec("delete from asset_msgs where msg_UUID = @uuid", "@uuid", note)
                _db.Exec("delete from messages where UUID = @uuid", "@uuid", note)
            Next
        End Try
        ' Insert Last Message puts the motor's last note in the area; the area's link is in the saved template, and the
        ' area is filled from it with the newest note.
        Assert.Equal("", before)
        Assert.Contains("Alignment", inserted)
        Assert.Contains("Shaft aligned", inserted)
        Assert.Contains("<ShapeBorder_Slot1>", saved_content)
        Assert.Contains("<Type>Message</Type>", saved_content)
        Assert.Contains("Vibration within limits", reopened_text)
        ' The designer's preview shows the area's note (it showed nothing: a one-page run), and so does the Preview of the
        ' saved template from the list, with the newest note.
        Assert.Contains("Shaft aligned", previewed)
        Assert.Contains("Vibration within limits", listed_preview)
    End Sub

    ''' <summary>
    ''' The EMAX Power Results sheet dragged to the designer (event type 300000, as the EMAX component hands it over) and
    ''' pasted twice into the one area of the one-area layout: the sheet is cut down for the area once, not once a paste.
    ''' </summary>
    <Fact>
    Public Sub PowerResultsPastedTwiceAreCutDownOnce()
        Dim definitions As String = TemplatesList()
        Dim power_results As New FpSpread
        power_results.Sheets.Add(New SheetView)
        power_results.ActiveSheet.RowCount = 30
        power_results.ActiveSheet.ColumnCount = 6
        For row = 0 To 29
            power_results.ActiveSheet.Rows(row).Height = 20
        Next
        power_results.ActiveSheet.Columns(5).Width = 100
        Try
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim report As ReportComponent = _db.Component()
                    report.Ref.methodInterface("showreportselection", Nothing)
                    Dim window As Form = report.MainWindow.Children.Single()
                    Try
                        Dim page As Object = DesignPage(DesignNew(window, "10"))
                        With report.MainWindow.activeSelection.reportitems_dragdrop
                            .dragitemslist = New Global.belmemex.util.methodInterfaceObjects.BelmemexRefType With {
                                .ObjectID = "1314", .SiteID = ReportDatabase.SiteCode, .AssetUUID = report.MainWindow.activeSelection.asset.asset_UUID,
                                .ComponentID = "2", .ObjectType = "spread", .DisplayEventType = "300000"}
                            .spread = power_results
                        End With
                        For paste = 1 To 2
                            ClickArea(page, "ShapeBorder_Slot1")
                            page.MIPaste_Click(Nothing, EventArgs.Empty)
                        Next
                    Finally
                        CloseWithItsDesigners(window)
                    End Try
                End Sub,
                Function(caption, text) If(caption = "Save Report", DialogResult.No, DialogResult.OK))
            Assert.Empty(shown.Where(Function(m) Not m.StartsWith("Save Report|")))
        Finally
            PutBackTemplatesList(definitions)
        End Try
        ' Its row 15 taken out and its column 5 narrowed to a fifth.
        Assert.Equal(29, power_results.ActiveSheet.RowCount)
        Assert.Equal(20.0F, power_results.ActiveSheet.Columns(5).Width)
    End Sub

    ''' <summary>
    ''' The designer's File > Print Preview where its layout cannot be written to the template folder (the temporary
    ''' layout's name taken by a folder): the preview is not built, and a message says why.
    ''' </summary>
    <Fact>
    Public Sub PrintPreviewThatFailsSaysSo()
        Dim definitions As String = TemplatesList()
        Dim blocked As String = Nothing
        Try
            Dim shown = InReportSelection(
                Sub(window)
                    Dim designer As Form = DesignNew(window, "10")
                    blocked = CStr(designer.GetType().GetField("_templateLoadPath", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(designer)) & "temporarytemplate.xml"
                    Directory.CreateDirectory(blocked)
                    MenuItems(designer).First(Function(i) i.Text = "Print Preview").PerformClick()
                End Sub)
            Assert.Single(shown, Function(m) m.StartsWith("Print Preview|"))
        Finally
            If blocked IsNot Nothing Then Directory.Delete(blocked)
            PutBackTemplatesList(definitions)
        End Try
    End Sub

    ''' <summary>The text of the detail preview just opened (its document written as HTML), the preview then closed.</summary>
    Friend Shared Function PreviewText() As String
        Dim preview As Form = Application.OpenForms.Cast(Of Form).Last(Function(f) f.GetType().Name = "FormDetailReportPreview")
        Dim html As String = Path.Combine(Path.GetTempPath(), "021_detail_preview.html")
        Try
            CallByName(preview, "Report", CallType.Get).exportHTML(html)
        Finally
            preview.Close()
        End Try
        Return File.ReadAllText(html)
    End Function

    ''' <summary>Writes a note (message of class Note) on the test motor at the given time; returns its id.</summary>
    Private Function AddNote(written As DateTime, title As String, body As String) As Guid
        Dim note As Guid = Guid.NewGuid
        _db.Exec("insert into messages (UUID, gmt_created, msg_type_id, agent_uuid, msg_class_id, data_value, title, rstat_type_code, asset_UUID) values (@uuid, @when, 1, @agent, 1, @text, @title, 1, @a)",
                 "@uuid", note, "@when", written, "@agent", _db.AgentUuid, "@text", Text.Encoding.ASCII.GetBytes(body), "@title", title, "@a", _db.AssetUuid)
        _db.Exec("insert into asset_msgs (asset_UUID, msg_UUID, asset_org_site, rstat_type_code) values (@a, @uuid, @site, 1)", "@a", _db.AssetUuid, "@uuid", note, "@site", ReportDatabase.SiteCode)
        Return note
    End Function

    ''' <summary>A click of the mouse in the middle of a data area of the designer's page (pointer moved there, then clicked).</summary>
    Friend Shared Sub ClickArea(page As Object, shape_name As String)
        Dim detail As Object = page.Report.Sections("Detail")
        Dim shape As Object = detail.Controls(shape_name)
        Dim origin As Drawing.Point = page.PointToSection(detail, New Drawing.Point(0, 0))
        Dim dpi As Single
        Using g As Drawing.Graphics = page.CreateGraphics()
            dpi = g.DpiX
        End Using
        Cursor.Position = New Drawing.Point(CInt((shape.Left + shape.Width / 2) * dpi) - origin.X, CInt((shape.Top + shape.Height / 2) * dpi) - origin.Y)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(page, {EventArgs.Empty})
    End Sub

    ''' <summary>A click of the designer's link (an Insert link of its data area panel).</summary>
    Friend Shared Sub ClickLink(designer As Form, link_name As String)
        Dim link As LinkLabel = CType(designer.Controls.Find(link_name, True).Single(), LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    ''' <summary>The design pages (tabs) of a designer window.</summary>
    Private Shared Function DesignPages(designer As Form) As Integer
        Dim tabs As Object = designer.GetType().GetProperty("TabControlDesignerPages", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(designer)
        Return CInt(tabs.TabPages.Count)
    End Function

    ''' <summary>
    ''' Reports > Report Selection... of the report component (a new one on the test motor), the steps on its window, then
    ''' the window and its designers closed; the message boxes shown (Save Report answered No, the others OK).
    ''' </summary>
    Private Function InReportSelection(steps As Action(Of Form)) As List(Of String)
        Return MessageBoxAnswerer.Run(
            Sub()
                Dim report As ReportComponent = _db.Component()
                report.Ref.methodInterface("showreportselection", Nothing)
                Dim window As Form = report.MainWindow.Children.Single()
                Try
                    steps(window)
                Finally
                    CloseWithItsDesigners(window)
                End Try
            End Sub,
            Function(caption, text) If(caption = "Save Report", DialogResult.No, DialogResult.OK))
    End Function

    ''' <summary>The templates' list (Templates\TemplateDef.xml) as it is now; Nothing where there is none.</summary>
    Friend Shared Function TemplatesList() As String
        Dim list As String = Path.Combine(ReportComponent.ProgramBin, "Templates", "TemplateDef.xml")
        Return If(File.Exists(list), File.ReadAllText(list), Nothing)
    End Function

    ''' <summary>Puts the templates' list back as TemplatesList read it (none: deleted) and deletes the template saved under the name.</summary>
    Friend Shared Sub PutBackTemplatesList(definitions As String, Optional saved_name As String = Nothing)
        Dim templates As String = Path.Combine(ReportComponent.ProgramBin, "Templates")
        If definitions Is Nothing Then File.Delete(Path.Combine(templates, "TemplateDef.xml")) Else File.WriteAllText(Path.Combine(templates, "TemplateDef.xml"), definitions)
        If saved_name IsNot Nothing Then File.Delete(Path.Combine(templates, "UserDefinedTemplates", "Batch", saved_name & ".xml"))
    End Sub

    ''' <summary>In Report Selection: "Detailed", Create New, the layout's button (none: the layout already chosen), then Design; returns the designer window.</summary>
    Friend Shared Function DesignNew(window As Form, Optional layout As String = Nothing) As Form
        Dim list As ListBox = CType(window.Controls.Find("reportLB", True).Single(), ListBox)
        list.SelectedIndex = list.Items.IndexOf("Detailed")
        CType(window.Controls.Find("RadioButtonCreateNew", True).Single(), RadioButton).Checked = True
        If layout IsNot Nothing Then CType(window.Controls.Find("ButtonTemplate" & layout, True).Single(), Button).PerformClick()
        Return Design(window, "ButtonDesign")
    End Function

    ''' <summary>The designer's File > Save Layout As, its save dialog answered with the name.</summary>
    Friend Shared Sub SaveLayoutAs(designer As Form, name As String)
        SaveDialogAnswer(name)
        MenuItems(designer).First(Function(i) i.Text = "Save Layout As").PerformClick()
    End Sub

    ''' <summary>Report Selection's saved reports' list (Reports List chosen): its grid's sheet.</summary>
    Friend Shared Function SavedReports(window As Form) As SheetView
        CType(window.Controls.Find("RadioButtonReportsList", True).Single(), RadioButton).Checked = True
        Return CType(window.Controls.Find("fpsTemplateSelection", True).Single(), FpSpread).ActiveSheet
    End Function

    ''' <summary>The page (design surface) a designer window shows.</summary>
    Friend Shared Function DesignPage(designer As Object) As Object
        Return designer.GetType().GetProperty("CurrentDesigner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(designer)
    End Function

    ''' <summary>Closes the designer windows still open, then Report Selection's window.</summary>
    Friend Shared Sub CloseWithItsDesigners(window As Form)
        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o.GetType().Name = "DesignerForm").ToArray()
            f.Close()
        Next
        window.Close()
    End Sub

    ''' <summary>Presses Design (a new template) or Edit (a saved one) in Report Selection and returns the designer window it opens.</summary>
    Friend Shared Function Design(window As Form, button As String) As Form
        Dim before = Application.OpenForms.Cast(Of Form).ToList()
        CType(window.Controls.Find(button, True).Single(), Button).PerformClick()
        Return Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType().Name = "DesignerForm" AndAlso Not before.Contains(f))
    End Function

    ''' <summary>Answers the save dialog that shows next on this thread: types the name and presses OK.</summary>
    Friend Shared Sub SaveDialogAnswer(name As String)
        WhenShown("FormSaveTemplate",
            Sub(dialog)
                CType(dialog.Controls.Find("nameBox", True).Single(), TextBox).Text = name
                CType(dialog.Controls.Find("okB", True).Single(), Button).PerformClick()
            End Sub)
    End Sub

    ''' <summary>Hands the window of the type to the answer once it shows on this thread (looked for every 200 ms).</summary>
    Private Shared Sub WhenShown(type_name As String, answer As Action(Of Form))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = type_name AndAlso f.Visible)
                If dialog Is Nothing Then Exit Sub
                timer.Stop()
                answer(dialog)
            End Sub
        timer.Start()
    End Sub

    ''' <summary>The menu items of a window's menu bars and tool strips, with their drop-down items.</summary>
    Friend Shared Function MenuItems(window As Form) As List(Of ToolStripItem)
        Dim found As New List(Of ToolStripItem)
        Dim addItems As Action(Of ToolStripItemCollection) = Nothing
        addItems = Sub(items)
                       For Each item As ToolStripItem In items
                           found.Add(item)
                           If TypeOf item Is ToolStripDropDownItem Then addItems(CType(item, ToolStripDropDownItem).DropDownItems)
                       Next
                   End Sub
        Dim controls As New Stack(Of Control)({window})
        While controls.Count > 0
            Dim c As Control = controls.Pop()
            If TypeOf c Is ToolStrip Then addItems(CType(c, ToolStrip).Items)
            For Each child As Control In c.Controls
                controls.Push(child)
            Next
        End While
        Return found
    End Function
End Class
