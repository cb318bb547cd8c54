Partial Class EccentricityWaterfall
    Inherits Global.belmemex.util.BelmemexForm
    Private components As System.ComponentModel.IContainer

    Friend WithEvents WaterfallChart As WaterfallChart
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EccentricityWaterfall))
        Me.WaterfallChart = New Global.Emax.belmemex.emax.WaterfallChart()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.IconImages = New System.Windows.Forms.ImageList(Me.components)
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.listChartData = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Current3RadioButton = New System.Windows.Forms.RadioButton()
        Me.Current2RadioButton = New System.Windows.Forms.RadioButton()
        Me.Current1RadioButton = New System.Windows.Forms.RadioButton()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenTestDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'WaterfallChart
        '
        resources.ApplyResources(Me.WaterfallChart, "WaterfallChart")
        Me.WaterfallChart.CurrentXMax = 1.0R
        Me.WaterfallChart.CurrentXMin = 0.0R
        Me.WaterfallChart.CurrentYMax = System.Double.NaN
        Me.WaterfallChart.CurrentYMin = System.Double.NaN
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
        Me.listChartData.CheckBoxes = True
        Me.listChartData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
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
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.Current3RadioButton)
        Me.GroupBox2.Controls.Add(Me.Current2RadioButton)
        Me.GroupBox2.Controls.Add(Me.Current1RadioButton)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Current3RadioButton
        '
        resources.ApplyResources(Me.Current3RadioButton, "Current3RadioButton")
        Me.Current3RadioButton.Name = "Current3RadioButton"
        Me.Current3RadioButton.UseVisualStyleBackColor = True
        '
        'Current2RadioButton
        '
        resources.ApplyResources(Me.Current2RadioButton, "Current2RadioButton")
        Me.Current2RadioButton.Name = "Current2RadioButton"
        Me.Current2RadioButton.UseVisualStyleBackColor = True
        '
        'Current1RadioButton
        '
        resources.ApplyResources(Me.Current1RadioButton, "Current1RadioButton")
        Me.Current1RadioButton.Checked = True
        Me.Current1RadioButton.Name = "Current1RadioButton"
        Me.Current1RadioButton.TabStop = True
        Me.Current1RadioButton.UseVisualStyleBackColor = True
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
        'EccentricityWaterfall
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.listChartData)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.WaterfallChart)
        Me.Name = "EccentricityWaterfall"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnNext As Button
    Friend WithEvents btnPrevious As Button
    Friend WithEvents listChartData As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Current3RadioButton As RadioButton
    Friend WithEvents Current2RadioButton As RadioButton
    Friend WithEvents Current1RadioButton As RadioButton
    Friend WithEvents IconImages As ImageList
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents OpenTestDataToolStripMenuItem As ToolStripMenuItem
End Class
