' Shows a dialog for choosing a report template from TemplateDef.xml in the Templates folder
' beneath AssemblyLocation. Rows whose asset_type equals the given type fill typesLB, and rows
' with a negative asset_type fill genericLB. AssemblyLocation must be set before forminitialize,
' because fpath comes only from its setter. forminitialize must run before OK, because it builds
' the listboxes list that OK walks.
Imports belmemex.util.General


Namespace belmemex.report
Public Class FormLoadTemplate

    Protected assloc As String
    Protected fname, fpath, realname, asset_type As String
    Protected listboxes As ArrayList

    Property AssemblyLocation() As String
        Get
            Return assloc
        End Get
        Set(ByVal Value As String)
            assloc = Value
            ' fpath is rebuilt on every set, so templates always load from the most recent
            ' location.
            fpath = assloc + System.IO.Path.DirectorySeparatorChar + "Templates"
        End Set
    End Property
    ReadOnly Property FileName() As String
        Get
            Return fname
        End Get
    End Property
    ReadOnly Property TemplateName() As String
        Get
            Return realname
        End Get
    End Property
    Sub forminitialize(ByVal asset_type As String, ByVal asset_type_name As String)
        Dim ds As New DataSet, trep As ReportTemplateRef
        Dim sa(0) As String

        ' The list is recreated on each call, so calling forminitialize again does not add
        ' duplicate entries.
        listboxes = New ArrayList
        enumerateLBs(Me)
        Me.asset_type = asset_type
        typeSpecificPage.Text = asset_type_name
        Try
            ds.ReadXml(fpath + System.IO.Path.DirectorySeparatorChar + "TemplateDef.xml")
            sa(0) = "UserDefinedTemplates"
            ' Throwing here reuses the single catch, so a missing table gives the same message as
            ' an unreadable file.
            If Not isValidDatatable(ds, sa(0)) Then Throw New Exception
            ' The value is joined unquoted into the filter, so "3" becomes "asset_type = 3".
            For Each dr As DataRow In ds.Tables(sa(0)).Select("asset_type = " & asset_type)
                trep = New ReportTemplateRef(dr)
                typesLB.Items.Add(trep)
            Next
            For Each dr As DataRow In ds.Tables(sa(0)).Select("asset_type < 0")
                trep = New ReportTemplateRef(dr)
                genericLB.Items.Add(trep)
            Next
        Catch ex As Exception
            MsgBox("Unable to load template master file (templatedef.xml)")
        End Try
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub okB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okB.Click
        Dim trep As ReportTemplateRef

        ' The first list box with a selection wins; if nothing is selected, fname and realname
        ' keep their earlier values.
        For Each lb As ListBox In listboxes
            trep = CType(lb.SelectedItem, ReportTemplateRef)
            If Not trep Is Nothing Then
                fname = fpath + System.IO.Path.DirectorySeparatorChar + trep.FileName
                realname = trep.TemplateName
                Exit For
            End If
        Next
    End Sub

    Private Sub typesLB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles typesLB.SelectedIndexChanged
        ' Clearing the other list keeps at most one selection, so OK reads an unambiguous choice.
        If typesLB.SelectedItem IsNot Nothing Then
            genericLB.SelectedItem = Nothing
        End If
    End Sub

    Private Sub genericLB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles genericLB.SelectedIndexChanged
        If genericLB.SelectedItem IsNot Nothing Then
            typesLB.SelectedItem = Nothing
        End If
    End Sub

    Private Sub typesLB_DoubleClick(sender As System.Object, e As System.EventArgs) Handles typesLB.DoubleClick
        ' Double-click records the selection as OK does, then closes the modal dialog with an OK
        ' result.
        okB_Click(sender, e)
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub genericLB_DoubleClick(sender As System.Object, e As System.EventArgs) Handles genericLB.DoubleClick
        okB_Click(sender, e)
        Me.DialogResult = DialogResult.OK
    End Sub
    ''' <summary>
    ''' Recursion visits children before the control itself. The exact type-name match skips
    ''' subclasses of ListBox, and any exception ends the search silently.
    ''' </summary>
    Protected Sub enumerateLBs(ByRef form_control As System.Windows.Forms.Control)
        Try
            For Each c As System.Windows.Forms.Control In form_control.Controls
                enumerateLBs(c)
            Next
            If form_control.GetType().ToString.ToLower = "system.windows.forms.listbox" Then
                listboxes.Add(form_control)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
