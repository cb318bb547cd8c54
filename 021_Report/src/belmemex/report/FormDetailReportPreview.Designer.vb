Namespace belmemex.report
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDetailReportPreview
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If

            If Not Me.DesignerFormRef Is Nothing Then
                If Me.DesignerFormRef.PrintPreviewOnly = True Then clsFormRef.remove_DesignerForm(Me.DesignerFormRef)
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ExportMenu As System.Windows.Forms.MenuItem
    Friend WithEvents toPDF As System.Windows.Forms.MenuItem
    Friend WithEvents toHTML As System.Windows.Forms.MenuItem
    Friend WithEvents remarks As System.Windows.Forms.MenuItem
    Public WithEvents Viewer1 As belmemexViewer
    Friend WithEvents closeMI As System.Windows.Forms.MenuItem
    Friend WithEvents ButtonPrint As System.Windows.Forms.ToolStripButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDetailReportPreview))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.ExportMenu = New System.Windows.Forms.MenuItem()
        Me.toPDF = New System.Windows.Forms.MenuItem()
        Me.toHTML = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.remarks = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.closeMI = New System.Windows.Forms.MenuItem()
        Me.ButtonPrint = New System.Windows.Forms.ToolStripButton()
        Me.Viewer1 = New belmemexViewer()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ExportMenu})
        '
        'ExportMenu
        '
        Me.ExportMenu.Index = 0
        Me.ExportMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.toPDF, Me.toHTML, Me.MenuItem1, Me.remarks, Me.MenuItem2, Me.closeMI})
        resources.ApplyResources(Me.ExportMenu, "ExportMenu")
        '
        'toPDF
        '
        Me.toPDF.Index = 0
        resources.ApplyResources(Me.toPDF, "toPDF")
        '
        'toHTML
        '
        Me.toHTML.Index = 1
        resources.ApplyResources(Me.toHTML, "toHTML")
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'remarks
        '
        Me.remarks.Index = 3
        resources.ApplyResources(Me.remarks, "remarks")
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        '
        'closeMI
        '
        Me.closeMI.Index = 5
        resources.ApplyResources(Me.closeMI, "closeMI")
        '
        'ButtonPrint
        '
        Me.ButtonPrint.Name = "ButtonPrint"
        resources.ApplyResources(Me.ButtonPrint, "ButtonPrint")
        Me.ButtonPrint.Tag = 99L
        '
        'Viewer1
        '
        Me.Viewer1.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.Viewer1.BackColor = System.Drawing.SystemColors.Control
        Me.Viewer1.CurrentPage = 0
        resources.ApplyResources(Me.Viewer1, "Viewer1")
        Me.Viewer1.Name = "Viewer1"
        Me.Viewer1.PreviewPages = 0
        Me.Viewer1.Report = Nothing
        Me.Viewer1.Sidebar.ParametersPanel.ContextMenu = Nothing
        Me.Viewer1.Sidebar.ParametersPanel.Width = 200
        Me.Viewer1.Sidebar.SearchPanel.ContextMenu = Nothing
        Me.Viewer1.Sidebar.SearchPanel.Width = 200
        Me.Viewer1.Sidebar.ThumbnailsPanel.ContextMenu = Nothing
        Me.Viewer1.Sidebar.ThumbnailsPanel.Width = 200
        Me.Viewer1.Sidebar.TocPanel.ContextMenu = Nothing
        Me.Viewer1.Sidebar.TocPanel.Width = 200
        Me.Viewer1.Sidebar.Width = 200
        '
        'FormDetailReportPreview
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Viewer1)
        Me.Menu = Me.MainMenu1
        Me.Name = "FormDetailReportPreview"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
End Class
End Namespace
