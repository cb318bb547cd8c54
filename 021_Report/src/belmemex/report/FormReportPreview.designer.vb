Imports System.ComponentModel

namespace belmemex.report
partial class FormReportPreview
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents ExportMenu As System.Windows.Forms.MenuItem
	Friend WithEvents toPDF As System.Windows.Forms.MenuItem
	Friend WithEvents toHTML As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
	Friend WithEvents remarks As System.Windows.Forms.MenuItem
	Public WithEvents Viewer1 As belmemexViewer
    Friend WithEvents closeMI As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent(Optional ByVal IsDetailReport As Boolean = False)
        Me.components = New System.ComponentModel.Container()
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(FormReportPreview))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.ExportMenu = New System.Windows.Forms.MenuItem()
        Me.toPDF = New System.Windows.Forms.MenuItem()
        Me.toHTML = New System.Windows.Forms.MenuItem()
        Me.remarks = New System.Windows.Forms.MenuItem()
        Me.closeMI = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.Viewer1 = New belmemexViewer()
        Me.SuspendLayout()
        '
        'FormReportPreview
        '
        Me.Text = "Report Preview"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ExportMenu, Me.MenuItem1})
        '
        'ExportMenu
        '
        Me.ExportMenu.Index = 0
        Me.ExportMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.toPDF, Me.toHTML, Me.remarks, Me.closeMI})
        Me.ExportMenu.Text = "File"
        '
        'toPDF
        '
        Me.toPDF.Index = 0
        Me.toPDF.Text = "Export To PDF"
        '
        'toHTML
        '
        Me.toHTML.Index = 1
        Me.toHTML.Text = "Export To HTML"
        '
        'remarks
        '
        Me.remarks.Index = 2
        Me.remarks.Text = "Add Comments"
        Me.remarks.Visible = True
        Me.remarks.Enabled = True
        '
        'closeMI
        '
        Me.closeMI.Index = 3
        Me.closeMI.Text = "Close"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = ""
        '
        'Viewer1
        '
        Me.Viewer1.BackColor = System.Drawing.SystemColors.Control
        Me.Viewer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Viewer1.Location = New System.Drawing.Point(0, 0)
        Me.Viewer1.Name = "Viewer1"
        Me.Viewer1.Report = Nothing
        Me.Viewer1.ReportViewer.CurrentPage = 0
        Me.Viewer1.ReportViewer.MultiplePageCols = 3
        Me.Viewer1.ReportViewer.MultiplePageRows = 2
        Me.Viewer1.ReportViewer.ViewType = GrapeCity.Viewer.Common.Model.ViewType.Normal
        Me.Viewer1.Size = New System.Drawing.Size(892, 639)
        Me.Viewer1.TabIndex = 0
        Me.Viewer1.TableOfContents.Text = "Contents"
        Me.Viewer1.TableOfContents.Width = 200
        Me.Viewer1.Toolbar.ToolStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'FormReportPreview
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(892, 639)
        Me.Controls.Add(Me.Viewer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "FormReportPreview"
        Me.Text = "Report Preview"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonPrint As New System.Windows.Forms.ToolStripButton

End Class
End Namespace
