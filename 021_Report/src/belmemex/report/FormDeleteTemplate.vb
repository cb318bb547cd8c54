' Loads user-defined report templates from TemplateDef.xml in a Templates folder under
' AssemblyLocation and lists those for one asset type on a single tab. AssemblyLocation must be
' set before either forminitialize overload, because its setter is the only place the folder path
' is built. Both overloads first collect the form's list boxes through enumerateLBs, then read and
' validate the XML. Any failure, including a missing UserDefinedTemplates table, ends in the same
' message box.
Namespace belmemex.report
Public Class FormDeleteTemplate
    Inherits System.Windows.Forms.Form
    Protected assloc As String
    Protected fname As String
    Protected fpath As String
    Protected realname As String
    Protected asset_type As String
    Protected listboxes As ArrayList

    Public Property AssemblyLocation() As String
        Get
            Return assloc
        End Get
        Set(ByVal Value As String)
            assloc = Value
            ' Derives the templates folder, so C:\App gives C:\App\Templates on Windows; fpath
            ' stays Nothing until this setter runs.
            fpath = assloc & System.IO.Path.DirectorySeparatorChar & "Templates"
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub forminitialize()
        Dim t As New DataSet
        Dim rtr As ReportTemplateRef
        listboxes = New ArrayList
        enumerateLBs(Me)
        Try
            t.ReadXml(fpath & System.IO.Path.DirectorySeparatorChar & "TemplateDef.xml")
            If Not Global.belmemex.util.General.isValidDatatable(t, "UserDefinedTemplates") Then Throw New Exception
            Dim r As DataRow
            For Each r In t.Tables("UserDefinedTemplates").Rows()
                rtr = New ReportTemplateRef(r)
            Next
        Catch ex As Exception
            MsgBox("Unable to load template master file (templatedef.xml)")
        End Try
    End Sub

    Public Sub forminitialize(ByVal AssetTypeCode As String, ByVal AssetTypeName As String)
        Dim t As New DataSet
        Dim rtr As ReportTemplateRef
        Dim pg As New TabPage
        Dim itemlb As New ListBox
        ' The tabs are cleared before enumerateLBs runs, so list boxes from earlier tabs stay out
        ' of listboxes; itemlb is attached to the form only afterwards, so it is not in that list
        ' either.
        TabControl1.TabPages.Clear()
        listboxes = New ArrayList
        enumerateLBs(Me)
        asset_type = AssetTypeCode
        pg.Text = AssetTypeName
        itemlb.Dock = DockStyle.Fill
        pg.Controls.Add(itemlb)
        TabControl1.TabPages.Add(pg)
        Try
            t.ReadXml(fpath & System.IO.Path.DirectorySeparatorChar & "TemplateDef.xml")
            If Not Global.belmemex.util.General.isValidDatatable(t, "UserDefinedTemplates") Then Throw New Exception
            ' The code goes unquoted into the Select filter expression, so code 3 yields
            ' asset_type = 3; each matching template is added to the list box, which shows it by
            ' its ToString text.
            For Each r As DataRow In t.Tables("UserDefinedTemplates").Select("asset_type = " & AssetTypeCode)
                rtr = New ReportTemplateRef(r)
                itemlb.Items.Add(rtr)
            Next
        Catch ex As Exception
            MsgBox("Unable to load template master file (templatedef.xml)")
        End Try
    End Sub

    Protected Sub enumerateLBs(ByRef c As Control)
        Try
            Dim uc As Control
            For Each uc In c.Controls
                enumerateLBs(uc)
            Next
            ' Children are visited before the control itself; the exact type-name match skips
            ' classes derived from ListBox.
            If c.GetType().ToString.ToLower = "system.windows.forms.listbox" Then listboxes.Add(c)
        Catch ex As Exception
            'let it slide
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
End Namespace
