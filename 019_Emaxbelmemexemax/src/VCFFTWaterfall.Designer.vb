<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VCFFTWaterfall
    Inherits Global.belmemex.util.BelmemexForm
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VCFFTWaterfall))
        Me.btnNext = New System.Windows.Forms.Button()
        Me.IconImages = New System.Windows.Forms.ImageList(Me.components)
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.WaterfallChart = New WaterfallChart()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Phase3RadioButton = New System.Windows.Forms.RadioButton()
        Me.Phase2RadioButton = New System.Windows.Forms.RadioButton()
        Me.Phase1RadioButton = New System.Windows.Forms.RadioButton()
        Me.listChartData = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.GraphsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VoltageCurrentFFTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenTestDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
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
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.Phase3RadioButton)
        Me.GroupBox2.Controls.Add(Me.Phase2RadioButton)
        Me.GroupBox2.Controls.Add(Me.Phase1RadioButton)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Phase3RadioButton
        '
        resources.ApplyResources(Me.Phase3RadioButton, "Phase3RadioButton")
        Me.Phase3RadioButton.Name = "Phase3RadioButton"
        Me.Phase3RadioButton.UseVisualStyleBackColor = True
        '
        'Phase2RadioButton
        '
        resources.ApplyResources(Me.Phase2RadioButton, "Phase2RadioButton")
        Me.Phase2RadioButton.Name = "Phase2RadioButton"
        Me.Phase2RadioButton.UseVisualStyleBackColor = True
        '
        'Phase1RadioButton
        '
        resources.ApplyResources(Me.Phase1RadioButton, "Phase1RadioButton")
        Me.Phase1RadioButton.Checked = True
        Me.Phase1RadioButton.Name = "Phase1RadioButton"
        Me.Phase1RadioButton.TabStop = True
        Me.Phase1RadioButton.UseVisualStyleBackColor = True
        '
        'listChartData
        '
        resources.ApplyResources(Me.listChartData, "listChartData")
        Me.listChartData.BackColor = System.Drawing.SystemColors.Control
        Me.listChartData.CausesValidation = False
        Me.listChartData.CheckBoxes = True
        Me.listChartData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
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
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.btnNext)
        Me.GroupBox1.Controls.Add(Me.btnPrevious)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GraphsToolStripMenuItem})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'GraphsToolStripMenuItem
        '
        Me.GraphsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VoltageCurrentFFTToolStripMenuItem})
        Me.GraphsToolStripMenuItem.Name = "GraphsToolStripMenuItem"
        resources.ApplyResources(Me.GraphsToolStripMenuItem, "GraphsToolStripMenuItem")
        '
        'VoltageCurrentFFTToolStripMenuItem
        '
        Me.VoltageCurrentFFTToolStripMenuItem.Name = "VoltageCurrentFFTToolStripMenuItem"
        resources.ApplyResources(Me.VoltageCurrentFFTToolStripMenuItem, "VoltageCurrentFFTToolStripMenuItem")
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
        'VCFFTWaterfall
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.listChartData)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.WaterfallChart)
        Me.Name = "VCFFTWaterfall"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnNext As Button
    Friend WithEvents btnPrevious As Button
    Friend WithEvents WaterfallChart As WaterfallChart
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Phase3RadioButton As RadioButton
    Friend WithEvents Phase2RadioButton As RadioButton
    Friend WithEvents Phase1RadioButton As RadioButton
    Friend WithEvents listChartData As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents IconImages As ImageList
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents GraphsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VoltageCurrentFFTToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents OpenTestDataToolStripMenuItem As ToolStripMenuItem
End Class
