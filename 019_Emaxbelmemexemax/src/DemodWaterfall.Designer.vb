Partial Class DemodWaterfall
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(DemodWaterfall))
        Me.WaterfallChart = New Global.Emax.belmemex.emax.WaterfallChart()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.IconImages = New System.Windows.Forms.ImageList(Me.components)
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.listChartData = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenTestDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'WaterfallChart
        '
        resources.ApplyResources(Me.WaterfallChart, "WaterfallChart")
        Me.WaterfallChart.CurrentXMax = 1.0R
        Me.WaterfallChart.CurrentXMin = 0.0R
        Me.WaterfallChart.CurrentYMax = Double.NaN
        Me.WaterfallChart.CurrentYMin = Double.NaN
        Me.WaterfallChart.CurrentYPoints = CType(resources.GetObject("WaterfallChart.CurrentYPoints"), System.Collections.Generic.List(Of Double))
        Me.WaterfallChart.Name = "WaterfallChart"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.btnNext)
        Me.GroupBox1.Controls.Add(Me.btnPrevious)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.ImageList = Me.IconImages
        Me.btnNext.Name = "btnNext"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'IconImages
        '
        Me.IconImages.ImageStream = CType(resources.GetObject("IconImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IconImages.TransparentColor = System.Drawing.Color.Transparent
        Me.IconImages.Images.SetKeyName(0, "arrow_up")
        Me.IconImages.Images.SetKeyName(1, "arrow_down")
        '
        'btnPrevious
        '
        resources.ApplyResources(Me.btnPrevious, "btnPrevious")
        Me.btnPrevious.ImageList = Me.IconImages
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'listChartData
        '
        resources.ApplyResources(Me.listChartData, "listChartData")
        Me.listChartData.BackColor = System.Drawing.SystemColors.Control
        Me.listChartData.CausesValidation = False
        Me.listChartData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.listChartData.FullRowSelect = True
        Me.listChartData.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.listChartData.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("listChartData.Items"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("listChartData.Items1"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("listChartData.Items2"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("listChartData.Items3"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("listChartData.Items4"), System.Windows.Forms.ListViewItem)})
        Me.listChartData.Name = "listChartData"
        Me.listChartData.UseCompatibleStateImageBehavior = False
        Me.listChartData.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'ColumnHeader4
        '
        resources.ApplyResources(Me.ColumnHeader4, "ColumnHeader4")
        '
        'ColumnHeader5
        '
        resources.ApplyResources(Me.ColumnHeader5, "ColumnHeader5")
        '
        'ColumnHeader6
        '
        resources.ApplyResources(Me.ColumnHeader6, "ColumnHeader6")
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenTestDataToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'OpenTestDataToolStripMenuItem
        '
        Me.OpenTestDataToolStripMenuItem.Name = "OpenTestDataToolStripMenuItem"
        resources.ApplyResources(Me.OpenTestDataToolStripMenuItem, "OpenTestDataToolStripMenuItem")
        '
        'DemodWaterfall
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.listChartData)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.WaterfallChart)
        Me.Name = "DemodWaterfall"
        Me.GroupBox1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents WaterfallChart As Global.Emax.belmemex.emax.WaterfallChart
    Friend WithEvents listChartData As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents IconImages As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As ColumnHeader
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents OpenTestDataToolStripMenuItem As ToolStripMenuItem
End Class
