' Windows Forms report viewer that wraps a BaseReport and keeps the base viewer's document in step
' with whichever report is assigned through Report. It also maps screen points and control names
' to the report's controls and their on-screen pixel sizes, converting between inches and pixels
' with the control's display DPI. Report must be set before these lookups, since they walk the
' sections of the wrapped report.
Imports GrapeCity.ActiveReports.Viewer
Imports GrapeCity.ActiveReports.Viewer.Win
Imports GrapeCity.ActiveReports.Document
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports POSTransaction

Namespace belmemex.report
''' <summary>
''' Controls the view of the report
''' </summary>
''' <remarks></remarks>
Partial Public Class belmemexViewer
    Inherits GrapeCity.ActiveReports.Viewer.Win.Viewer


    Protected rep As BaseReport

    ''' <summary>
    ''' Reads the wrapped report's document, hiding the base viewer's own Document property.
    ''' </summary>
    Public Shadows ReadOnly Property Document() As SectionDocument
        Get
            Return rep.Document
        End Get
    End Property

    Public Property Report() As BaseReport
        Get
            Return rep
        End Get
        Set(ByVal Value As BaseReport)
            ' Assigning a report also hands its document to the base viewer, and Nothing clears
            ' the displayed document.
            rep = Value
            If rep Is Nothing Then
                MyBase.Document = Nothing
            Else
                MyBase.Document = Value.Document

            End If
        End Set
    End Property

    Public Function controlAt(ByVal screenpt As Point) As GrapeCity.ActiveReports.SectionReportModel.ARControl
        Dim clntpt As Point = PointToClient(screenpt)
        Dim clntg As Graphics = Me.CreateGraphics()
        ' Dividing client pixels by DPI gives inches, so x=192 at 96 DPI becomes 2.0.
        Dim rptpt As New PointF(clntpt.X / clntg.DpiX, clntpt.Y / clntg.DpiY)
        clntg.Dispose()

        ' Sections are searched in order, and the first control whose bounds contain the point is
        ' returned.
        For Each sect As GrapeCity.ActiveReports.SectionReportModel.Section In rep.Sections
            For Each arc As GrapeCity.ActiveReports.SectionReportModel.ARControl In sect.Controls
                If arc.GetBounds().Contains(rptpt) Then Return arc
            Next
        Next
        Return Nothing
    End Function

    Public Function pixelSize(ByRef arc As GrapeCity.ActiveReports.SectionReportModel.ARControl) As Size
        ' Nothing yields an empty 0x0 size.
        If arc Is Nothing Then Return New Size()
        Dim s As New Size()
        Dim g As Graphics = Me.CreateGraphics()
        ' Inches times DPI give pixels, so a 1.5 inch width at 96 DPI is 144.
        s.Width = CInt(arc.Width * g.DpiX)
        s.Height = CInt(arc.Height * g.DpiY)
        g.Dispose()
        Return s
    End Function
    Public Function pixelSize(ByVal arcname As String) As Size
        Dim ret As GrapeCity.ActiveReports.SectionReportModel.ARControl = Nothing
        ' The first section holding a control with that name wins, and if no section holds one the
        ' result is an empty size.
        For Each sect As GrapeCity.ActiveReports.SectionReportModel.Section In Report.Sections
            ret = sect.Controls(arcname)
            If ret IsNot Nothing Then Exit For
        Next
        Return pixelSize(ret)
    End Function

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

    End Sub

    Private Sub belmemexViewer_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
    End Sub

    Private Sub belmemexViewer_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseClick
    End Sub


End Class
End Namespace
