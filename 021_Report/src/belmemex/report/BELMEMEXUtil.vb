' Supports report forms and report files. ReportInterface is a lazily created shared instance that
' stores a UI, a pdo, reference objects, a location and the open-form registry, then hands them to
' each report form it creates. It registers each form in the registry and shows it. The report
' selection form is kept in a shared slot, so later calls bring that form forward instead of
' making a new one. ReportsUtility exports section documents to HTML or PDF and copies label and
' line controls. ReportTemplateRef describes a template and writes it as XML, and Spread delegates
' to a wrapped FpSpread.
Imports System.IO
Imports FarPoint.Win.Spread
Imports belmemex.report
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Html.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section

Namespace belmemex.report
    Public Class reportFormRef
        ''' <summary>
        ''' Shared slot for the selection form. initReportSelection fills it on its first call and
        ''' afterwards only brings that form to the front; nothing shown here clears it.
        ''' </summary>
        Public Shared reportSelection As Object
    End Class

    Public Class ReportInterface


        Public _refObjects As ReferenceObjects

        ''' <summary>
        ''' These references are handed unchanged to each child form, so set them through the
        ''' setters before calling any init method.
        ''' </summary>
        Private pdo As Object
        Private ui As Object
        Private child As Object
        Public openFormData As OpenFormData


        Private Shared myInstance As ReportInterface
        Friend assemblyLocation As String


        ''' <summary>
        ''' Creates the instance on first call and returns that same instance on every later call.
        ''' </summary>
        Friend Shared Function GetInstance() As ReportInterface
            If myInstance Is Nothing Then
                myInstance = New ReportInterface
            End If
            Return myInstance
        End Function

        ''' <summary>
        ''' Write-only. The stored value is copied into each child form's setLocation when the form
        ''' is created.
        ''' </summary>
        Public WriteOnly Property setLocation As String
            Set(value As String)
                assemblyLocation = value
            End Set
        End Property

        Public Sub setpdoRef(ByRef pdo As Object)
            Me.pdo = pdo
        End Sub

        Public Sub setUiRef(ByRef UI As Form)
            Me.ui = UI
        End Sub

        Public Sub setRefObject(ByRef refObjects As ReferenceObjects)
            _refObjects = refObjects
        End Sub


        ''' <summary>
        ''' Hands references to the new form before forminitialize, then registers it, adds it to
        ''' the UI, shows it, and only then stores it in the shared slot.
        ''' </summary>
        Friend Sub initReportSelection()
            Dim tChild As Object

            If reportFormRef.reportSelection Is Nothing Then

                child = New ReportSelection

                child.setRefObject(_refObjects)
                child.setUiRef(ui)

                child.setpdoRef(pdo)

                child.setLocation = assemblyLocation

                child.setOpenFormData(openFormData)

                ' Runs only after every reference and the registry have been passed in, so the
                ' form has them when it initializes.
                child.forminitialize()

                ' Registers the form in the shared registry, keyed by its hash code, under
                ' Report.name.
                openFormData.addForm(child.GetHashCode(), Report.name, child)
                ui.addform(child)
                child.Show()
                tChild = CType(child, Object)
                reportFormRef.reportSelection = tChild
            Else
                ' The form already exists, so it is reused instead of opening a second selection
                ' window.
                reportFormRef.reportSelection.BringToFront()
            End If
        End Sub

        ''' <summary>
        ''' Creates and shows a new PrintPreview on every call, with no check for an existing one.
        ''' It receives the stored UI, pdo, location and registry and is registered the same way as
        ''' the selection form.
        ''' </summary>
        Friend Sub initPIReport(ByRef AssetName As String, ByRef AssetSectionName As String, ByRef ReportData As DataSet, ByRef AAScalarDat As DataSet, ByRef Chart As C1.Win.C1Chart.C1Chart, IsPreview As Boolean)
            child = New PrintPreview

            child.setUiRef(ui)
            child.setpdoRef(pdo)

            child.setLocation = assemblyLocation

            child.setOpenFormData(openFormData)

            child.forminitialize()
            openFormData.addForm(child.GetHashCode(), Report.name, child)

            child.show()

        End Sub

        Friend Sub initRICReport(ByRef AssetName As String, ByRef AssetSectionName As String, ByRef ReportData As DataSet, ByRef AAScalarDat As DataSet, ByRef Chart As C1.Win.C1Chart.C1Chart, IsPreview As Boolean)
            If IsPreview Then

            End If

        End Sub

        ''' <summary>
        ''' Takes the shared registry that every init method registers its forms in.
        ''' </summary>
        Public Sub New()
            openFormData = OpenFormData.GetInstance()


            'Must add blank report to use grape city in this context to avoid crash when using report tool
            Dim tmpReport As New BlankReport
            tmpReport.Dispose()

        End Sub
    End Class

    Public Class ReportsUtility
        ''' <summary>
        ''' Writes doc to filename with the HTML exporter. Any exception is rethrown to the caller.
        ''' </summary>
        Public Shared Sub exportHTML(ByRef doc As SectionDocument, ByVal filename As String)
            Dim ex As HtmlExport = New HtmlExport

            Try
                ex.Export(doc, filename)

            Catch e As Exception
                Throw e
            End Try
        End Sub

        ''' <summary>
        ''' Same flow as exportHTML, but uses the PDF exporter.
        ''' </summary>
        Public Shared Sub exportPDF(ByRef doc As SectionDocument, ByVal filename As String)
            Dim ex As PdfExport = New PdfExport

            Try
                ex.Export(doc, filename)

            Catch e As Exception
                Throw e
            End Try
        End Sub

        ''' <summary>
        ''' Returns a new Label carrying the source's alignment, angle, colors, font, link,
        ''' position, size, style, tag, text, visibility and wrapping, with an empty Name. A Nothing
        ''' source returns Nothing.
        ''' </summary>
        Public Shared Function copyLabel(ByRef somelabel As SectionReportModel.Label) As SectionReportModel.Label
            Dim newlabel As New SectionReportModel.Label

            ' The null check runs after the new label is constructed, so a Nothing argument still
            ' allocates one.
            If somelabel Is Nothing Then
                Return Nothing
            End If

            newlabel.Alignment = somelabel.Alignment
            newlabel.Angle = somelabel.Angle
            newlabel.BackColor = somelabel.BackColor
            newlabel.Font = somelabel.Font
            newlabel.ForeColor = somelabel.ForeColor
            newlabel.HyperLink = somelabel.HyperLink
            newlabel.Location = somelabel.Location
            newlabel.MultiLine = somelabel.MultiLine
            newlabel.Name = ""
            newlabel.Size = somelabel.Size
            newlabel.Style = somelabel.Style
            newlabel.Tag = somelabel.Tag
            newlabel.Text = somelabel.Text
            newlabel.Visible = somelabel.Visible
            newlabel.WrapMode = somelabel.WrapMode

            Return newlabel
        End Function

        ''' <summary>
        ''' Builds a new Line with the source's anchor, color, style, weight, location, size, tag
        ''' and visibility and an empty Name. A Nothing source returns Nothing.
        ''' </summary>
        Public Shared Function copyLine(ByRef someline As SectionReportModel.Line) As SectionReportModel.Line
            Dim newline As New SectionReportModel.Line

            If someline Is Nothing Then
                Return Nothing
            End If

            newline.AnchorBottom = someline.AnchorBottom
            newline.LineColor = someline.LineColor
            newline.LineStyle = someline.LineStyle
            newline.LineWeight = someline.LineWeight
            newline.Location = someline.Location
            newline.Name = ""

            newline.BringToFront()

            newline.Size = someline.Size
            newline.Tag = someline.Tag
            newline.Visible = someline.Visible

            Return newline

        End Function

    End Class

    ''' <summary>
    ''' Holds one report template's display name, file name, default flag and asset type, read from
    ''' a DataRow or from four strings.
    ''' </summary>
    Public Class ReportTemplateRef
        Protected dispname As String
        Protected fname As String
        Protected amdefault As Boolean
        Protected asset_type As String

        ''' <summary>
        ''' Example: dispname "Summary" with amdefault True gives "Summary (default)"; with False it
        ''' gives just "Summary".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim tstr As String
            tstr = dispname

            If amdefault Then
                tstr = tstr + " (default)"
            End If

            Return tstr
        End Function

        Public ReadOnly Property TemplateName() As String
            Get
                Return dispname
            End Get
        End Property

        Public ReadOnly Property FileName() As String
            Get
                Return fname
            End Get
        End Property

        Public ReadOnly Property isDefault() As Boolean
            Get
                Return amdefault
            End Get
        End Property

        Public ReadOnly Property AssetType As String
            Get
                Return asset_type
            End Get
        End Property

        ''' <summary>
        ''' Needs the columns name, filename, default and asset_type. Values are converted
        ''' implicitly, so default must hold something convertible to Boolean.
        ''' </summary>
        Public Sub New(ByRef row As DataRow)
            dispname = row("name")
            fname = row("filename")
            amdefault = row("default")
            asset_type = row("asset_type")
        End Sub

        ''' <summary>
        ''' Expects the order asset_type, name, filename, default, which matches the order getXML
        ''' writes. Any other length returns early and leaves every field unset.
        ''' </summary>
        Public Sub New(ByRef values() As String)
            If values.Length <> 4 Then
                Return
            End If

            asset_type = values(0)
            dispname = values(1)
            fname = values(2)
            amdefault = values(3)

        End Sub

        ''' <summary>
        ''' Emits one template element whose four children are XML-escaped, with default written as
        ''' 1 or 0 and each line ending in CRLF. For example, name "A&amp;B" becomes
        ''' &lt;name&gt;A&amp;amp;B&lt;/name&gt;.
        ''' </summary>
        Public Function getXML() As String
            Dim res As String

            res = "<template>" + vbCrLf
            res = res + " <asset_type>" + System.Security.SecurityElement.Escape(asset_type) + "</asset_type>" + vbCrLf
            res = res + " <name>" + System.Security.SecurityElement.Escape(dispname) + "</name>" + vbCrLf
            res = res + " <filename>" + System.Security.SecurityElement.Escape(fname) + "</filename>" + vbCrLf
            res = res + " <default>"
            If amdefault Then
                res = res + CStr(1)
            Else
                res = res + CStr(0)
            End If
            res = res + "</default>" + vbCrLf
            res = res + "</template>" + vbCrLf

            Return res
        End Function
    End Class

    Partial Public Class Spread
        Inherits BelmemexRefType
        ''' <summary>
        ''' The wrapped spreadsheet control that every member below delegates to.
        ''' </summary>
        Protected fps As FpSpread
        Public Const export_type As String = "spread"

        Public Sub New()
            fps = New FpSpread
        End Sub

        Public Sub New(newsp As FpSpread)
            fps = newsp
        End Sub

        ''' <summary>
        ''' Reads and writes ObjectID under a spread-specific name.
        ''' </summary>
        Public Property SpreadID() As String
            Get
                Return ObjectID
            End Get
            Set(value As String)
                ObjectID = value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the wrapped FpSpread itself. Setting it replaces the control that Name, Open,
        ''' Save and getImage all use.
        ''' </summary>
        Public Property cz() As FpSpread
            Get
                Return fps
            End Get
            Set(value As FpSpread)
                fps = value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the wrapped control's Name, so it fails if cz has been set to Nothing.
        ''' </summary>
        Public Property Name() As String
            Get
                Return fps.Name
            End Get
            Set(value As String)
                fps.Name = value
            End Set
        End Property

        ''' <summary>
        ''' Open and Save pass straight to FpSpread and return its success flag. Save writes full
        ''' content unless dataonly is True.
        ''' </summary>
        Public Overloads Function Open(ByVal filename As String) As Boolean
            Return fps.Open(filename)
        End Function

        Public Overloads Function Open(ByVal str As Stream) As Boolean
            Return fps.Open(str)
        End Function

        Public Overloads Function Save(ByVal filename As String, Optional ByVal dataonly As Boolean = False) As Boolean
            Return fps.Save(filename, dataonly)
        End Function

        Public Overloads Function Save(ByVal str As Stream, Optional ByVal dataonly As Boolean = False) As Boolean
            Return fps.Save(str, dataonly)
        End Function

        ''' <summary>
        ''' Both overloads render through belmemex.util.Spreads.getImage, taking the size either as
        ''' width and height or as a Size, with maximize True by default.
        ''' </summary>
        Public Overloads Function getImage(ByVal fpswidth As Integer, ByVal fpsheight As Integer, Optional ByVal maximize As Boolean = True) As Bitmap
            Return Global.belmemex.util.Spreads.getImage(fps, fpswidth, fpsheight, maximize)
        End Function

        Public Overloads Function getImage(ByRef fpssize As Size, Optional ByVal maximize As Boolean = True) As Bitmap
            Return Global.belmemex.util.Spreads.getImage(fps, fpssize, maximize)
        End Function
    End Class
End Namespace
