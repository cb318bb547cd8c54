''' <summary>The template designer's pages: each page's footer numbers it once the template has two pages.</summary>
Public Class DesignerPageNumberTests
    Implements IClassFixture(Of ReportDatabase)

    Private ReadOnly _db As ReportDatabase

    Public Sub New(db As ReportDatabase)
        _db = db
    End Sub

    ''' <summary>
    ''' Report Selection, "Detailed", Create New, Design, then the designer's insert-page button of the one-area layout: the
    ''' template has two pages, whose footers read "Page 1 of 2" and "Page 2 of 2".
    ''' </summary>
    <Fact>
    Public Sub InsertedPage_NumbersBothPagesFooters()
        Dim footers As New List(Of String)
        Dim definitions As String = TemplateDesignerTests.TemplatesList()
        Try
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim report As ReportComponent = _db.Component()
                    report.Ref.methodInterface("showreportselection", Nothing)
                    Dim window As Form = report.MainWindow.Children.Single()
                    Try
                        Dim designer As Form = TemplateDesignerTests.DesignNew(window)
                        CType(designer.Controls.Find("ButtonInsert11", True).Single(), Button).PerformClick()
                        Dim pages As Array = CType(designer.GetType().GetField("DesignerCollection", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(designer), Array)
                        For Each page As Object In pages
                            footers.Add(CStr(page.Report.Sections("PageFooter").Controls("RichTextBox_PageNumber").Text))
                        Next
                    Finally
                        TemplateDesignerTests.CloseWithItsDesigners(window)
                    End Try
                End Sub,
                Function(caption, text) If(caption = "Save Report", DialogResult.No, DialogResult.OK))
            Assert.Empty(shown)
        Finally
            TemplateDesignerTests.PutBackTemplatesList(definitions)
        End Try
        Assert.Equal({"Page 1 of 2", "Page 2 of 2"}, footers)
    End Sub
End Class
