Namespace belmemex.diagnostic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class stackedDoughnutForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(stackedDoughnutForm))
        Dim ChartArea4 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend3 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.viewRawDataBT = New System.Windows.Forms.Button()
        Me.subDivisionTwoBT = New System.Windows.Forms.Button()
        Me.viewTestHistoryBT = New System.Windows.Forms.Button()
        Me.subDivisionOneBT = New System.Windows.Forms.Button()
        Me.descriptionPNL = New System.Windows.Forms.Panel()
        Me.faultzoneLB = New System.Windows.Forms.Label()
        Me.descriptionLB = New System.Windows.Forms.Label()
        Me.miniToolStrip = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FaultZoneListViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.ocularFileMenu = New System.Windows.Forms.MenuStrip()
        Me.chartPNL = New System.Windows.Forms.Panel()
        Me.subDivisionFourBT = New System.Windows.Forms.Button()
        Me.subDivisionThreeBT = New System.Windows.Forms.Button()
        Me.rightPNL = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.infoLabel = New System.Windows.Forms.TextBox()
        Me.LastEmaxTestControl1 = New LastEmaxTestControl()
        Me.ConditionCodeControl1 = New healthLevelControl()
        Me.LastMceTestControl1 = New LastMceTestControl()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.recommendationMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.descriptionMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.descriptionPNL.SuspendLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ocularFileMenu.SuspendLayout()
        Me.chartPNL.SuspendLayout()
        Me.rightPNL.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'viewRawDataBT
        '
        resources.ApplyResources(Me.viewRawDataBT, "viewRawDataBT")
        Me.viewRawDataBT.BackColor = System.Drawing.SystemColors.Control
        Me.viewRawDataBT.Name = "viewRawDataBT"
        Me.viewRawDataBT.UseVisualStyleBackColor = False
        '
        'subDivisionTwoBT
        '
        Me.subDivisionTwoBT.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.subDivisionTwoBT, "subDivisionTwoBT")
        Me.subDivisionTwoBT.Name = "subDivisionTwoBT"
        Me.subDivisionTwoBT.UseVisualStyleBackColor = False
        '
        'viewTestHistoryBT
        '
        resources.ApplyResources(Me.viewTestHistoryBT, "viewTestHistoryBT")
        Me.viewTestHistoryBT.BackColor = System.Drawing.SystemColors.Control
        Me.viewTestHistoryBT.Name = "viewTestHistoryBT"
        Me.viewTestHistoryBT.UseVisualStyleBackColor = False
        '
        'subDivisionOneBT
        '
        Me.subDivisionOneBT.BackColor = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.subDivisionOneBT, "subDivisionOneBT")
        Me.subDivisionOneBT.Name = "subDivisionOneBT"
        Me.subDivisionOneBT.UseVisualStyleBackColor = False
        '
        'descriptionPNL
        '
        resources.ApplyResources(Me.descriptionPNL, "descriptionPNL")
        Me.descriptionPNL.BackColor = System.Drawing.Color.Gainsboro
        Me.descriptionPNL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.descriptionPNL.Controls.Add(Me.faultzoneLB)
        Me.descriptionPNL.Controls.Add(Me.descriptionLB)
        Me.descriptionPNL.Name = "descriptionPNL"
        '
        'faultzoneLB
        '
        resources.ApplyResources(Me.faultzoneLB, "faultzoneLB")
        Me.faultzoneLB.Name = "faultzoneLB"
        '
        'descriptionLB
        '
        resources.ApplyResources(Me.descriptionLB, "descriptionLB")
        Me.descriptionLB.Name = "descriptionLB"
        '
        'miniToolStrip
        '
        resources.ApplyResources(Me.miniToolStrip, "miniToolStrip")
        Me.miniToolStrip.BackColor = System.Drawing.Color.White
        Me.miniToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.miniToolStrip.Name = "miniToolStrip"
        Me.miniToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshToolStripMenuItem, Me.FaultZoneListViewToolStripMenuItem})
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        resources.ApplyResources(Me.RefreshToolStripMenuItem, "RefreshToolStripMenuItem")
        '
        'FaultZoneListViewToolStripMenuItem
        '
        Me.FaultZoneListViewToolStripMenuItem.Name = "FaultZoneListViewToolStripMenuItem"
        resources.ApplyResources(Me.FaultZoneListViewToolStripMenuItem, "FaultZoneListViewToolStripMenuItem")
        '
        'Chart1
        '
        Me.Chart1.BackColor = System.Drawing.Color.AliceBlue
        Me.Chart1.BorderlineColor = System.Drawing.Color.Black
        ChartArea4.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea4)
        Legend3.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend3)
        resources.ApplyResources(Me.Chart1, "Chart1")
        Me.Chart1.Name = "Chart1"
        Series3.ChartArea = "ChartArea1"
        Series3.Legend = "Legend1"
        Series3.Name = "Series1"
        Me.Chart1.Series.Add(Series3)
        '
        'ocularFileMenu
        '
        resources.ApplyResources(Me.ocularFileMenu, "ocularFileMenu")
        Me.ocularFileMenu.BackColor = System.Drawing.Color.White
        Me.ocularFileMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.ocularFileMenu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ocularFileMenu.Name = "ocularFileMenu"
        Me.ocularFileMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'chartPNL
        '
        resources.ApplyResources(Me.chartPNL, "chartPNL")
        Me.chartPNL.BackColor = System.Drawing.Color.AliceBlue
        Me.chartPNL.Controls.Add(Me.subDivisionFourBT)
        Me.chartPNL.Controls.Add(Me.subDivisionThreeBT)
        Me.chartPNL.Controls.Add(Me.subDivisionOneBT)
        Me.chartPNL.Controls.Add(Me.subDivisionTwoBT)
        Me.chartPNL.Controls.Add(Me.Chart1)
        Me.chartPNL.Name = "chartPNL"
        '
        'subDivisionFourBT
        '
        Me.subDivisionFourBT.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.subDivisionFourBT, "subDivisionFourBT")
        Me.subDivisionFourBT.Name = "subDivisionFourBT"
        Me.subDivisionFourBT.UseVisualStyleBackColor = False
        '
        'subDivisionThreeBT
        '
        Me.subDivisionThreeBT.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.subDivisionThreeBT, "subDivisionThreeBT")
        Me.subDivisionThreeBT.Name = "subDivisionThreeBT"
        Me.subDivisionThreeBT.UseVisualStyleBackColor = False
        '
        'rightPNL
        '
        resources.ApplyResources(Me.rightPNL, "rightPNL")
        Me.rightPNL.BackColor = System.Drawing.Color.AliceBlue
        Me.rightPNL.Controls.Add(Me.Panel1)
        Me.rightPNL.Controls.Add(Me.descriptionPNL)
        Me.rightPNL.Controls.Add(Me.LastEmaxTestControl1)
        Me.rightPNL.Controls.Add(Me.ConditionCodeControl1)
        Me.rightPNL.Controls.Add(Me.LastMceTestControl1)
        Me.rightPNL.Controls.Add(Me.viewRawDataBT)
        Me.rightPNL.Controls.Add(Me.viewTestHistoryBT)
        Me.rightPNL.Name = "rightPNL"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.infoLabel)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'infoLabel
        '
        Me.infoLabel.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.infoLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.infoLabel, "infoLabel")
        Me.infoLabel.Name = "infoLabel"
        Me.infoLabel.ReadOnly = True
        '
        'LastEmaxTestControl1
        '
        resources.ApplyResources(Me.LastEmaxTestControl1, "LastEmaxTestControl1")
        Me.LastEmaxTestControl1.BackColor = System.Drawing.SystemColors.Control
        Me.LastEmaxTestControl1.Name = "LastEmaxTestControl1"
        Me.LastEmaxTestControl1.References = Nothing
        Me.LastEmaxTestControl1.SelectedAsset = Nothing
        Me.LastEmaxTestControl1.SeverityColor = System.Drawing.Color.Empty
        Me.LastEmaxTestControl1.SeverityName = Nothing
        Me.LastEmaxTestControl1.SeverityRank = 0
        '
        'ConditionCodeControl1
        '
        resources.ApplyResources(Me.ConditionCodeControl1, "ConditionCodeControl1")
        Me.ConditionCodeControl1.AssetDS = Nothing
        Me.ConditionCodeControl1.BackColor = System.Drawing.Color.White
        Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
        Me.ConditionCodeControl1.HealthLevelID = 0
        Me.ConditionCodeControl1.HealthName = Nothing
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.References = Nothing
        Me.ConditionCodeControl1.SelectedAsset = Nothing
        '
        'LastMceTestControl1
        '
        resources.ApplyResources(Me.LastMceTestControl1, "LastMceTestControl1")
        Me.LastMceTestControl1.BackColor = System.Drawing.SystemColors.Control
        Me.LastMceTestControl1.Name = "LastMceTestControl1"
        Me.LastMceTestControl1.References = Nothing
        Me.LastMceTestControl1.SelectedAsset = Nothing
        Me.LastMceTestControl1.SeverityColor = System.Drawing.Color.Empty
        Me.LastMceTestControl1.SeverityName = Nothing
        Me.LastMceTestControl1.SeverityRank = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.recommendationMI, Me.descriptionMI})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'recommendationMI
        '
        Me.recommendationMI.Name = "recommendationMI"
        resources.ApplyResources(Me.recommendationMI, "recommendationMI")
        '
        'descriptionMI
        '
        Me.descriptionMI.Name = "descriptionMI"
        resources.ApplyResources(Me.descriptionMI, "descriptionMI")
        '
        'stackedDoughnutForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.Controls.Add(Me.rightPNL)
        Me.Controls.Add(Me.chartPNL)
        Me.Controls.Add(Me.ocularFileMenu)
        Me.MainMenuStrip = Me.ocularFileMenu
        Me.Name = "stackedDoughnutForm"
        Me.descriptionPNL.ResumeLayout(False)
        Me.descriptionPNL.PerformLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ocularFileMenu.ResumeLayout(False)
        Me.ocularFileMenu.PerformLayout()
        Me.chartPNL.ResumeLayout(False)
        Me.rightPNL.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents descriptionPNL As System.Windows.Forms.Panel
    Friend WithEvents descriptionLB As System.Windows.Forms.Label
    Friend WithEvents faultzoneLB As System.Windows.Forms.Label
    Friend WithEvents subDivisionTwoBT As System.Windows.Forms.Button
    Friend WithEvents subDivisionOneBT As System.Windows.Forms.Button
    Friend WithEvents viewRawDataBT As System.Windows.Forms.Button
    Friend WithEvents viewTestHistoryBT As System.Windows.Forms.Button
    Friend WithEvents LastMceTestControl1 As LastMceTestControl
    Friend WithEvents LastEmaxTestControl1 As LastEmaxTestControl
    Friend WithEvents miniToolStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ocularFileMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents FaultZoneListViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConditionCodeControl1 As healthLevelControl
    Friend WithEvents chartPNL As System.Windows.Forms.Panel
    Friend WithEvents rightPNL As System.Windows.Forms.Panel
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents recommendationMI As ToolStripMenuItem
    Friend WithEvents descriptionMI As ToolStripMenuItem
    Friend WithEvents Panel1 As Panel
    Friend WithEvents infoLabel As TextBox
    Friend WithEvents subDivisionFourBT As Button
    Friend WithEvents subDivisionThreeBT As Button
End Class
End Namespace
