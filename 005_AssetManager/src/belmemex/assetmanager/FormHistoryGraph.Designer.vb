Namespace belmemex.assetmanager
Partial Class FormHistoryGraph
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormHistoryGraph))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ConditionCodeControl1 = New Global.belmemex.util.healthLevelControl()
        Me.PanelRightTop = New System.Windows.Forms.Panel()
        Me.numberOfTestsNumLabel = New System.Windows.Forms.Label()
        Me.numberOfTestsLabel = New System.Windows.Forms.Label()
        Me.PanelNamePlate = New System.Windows.Forms.Panel()
        Me.c1Chart1 = New C1.Win.C1Chart.C1Chart()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PanelRightTop.SuspendLayout()
        CType(Me.c1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Panel3)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ConditionCodeControl1)
        Me.Panel3.Controls.Add(Me.PanelRightTop)
        Me.Panel3.Controls.Add(Me.PanelNamePlate)
        Me.Panel3.Controls.Add(Me.c1Chart1)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'ConditionCodeControl1
        '
        resources.ApplyResources(Me.ConditionCodeControl1, "ConditionCodeControl1")
        Me.ConditionCodeControl1.AssetDS = Nothing
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.References = Nothing
        Me.ConditionCodeControl1.SelectedAsset = Nothing
        Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
        Me.ConditionCodeControl1.HealthName = Nothing
        Me.ConditionCodeControl1.HealthLevelID = 0
        '
        'PanelRightTop
        '
        resources.ApplyResources(Me.PanelRightTop, "PanelRightTop")
        Me.PanelRightTop.BackColor = System.Drawing.Color.White
        Me.PanelRightTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelRightTop.Controls.Add(Me.numberOfTestsNumLabel)
        Me.PanelRightTop.Controls.Add(Me.numberOfTestsLabel)
        Me.PanelRightTop.Name = "PanelRightTop"
        '
        'numberOfTestsNumLabel
        '
        resources.ApplyResources(Me.numberOfTestsNumLabel, "numberOfTestsNumLabel")
        Me.numberOfTestsNumLabel.Name = "numberOfTestsNumLabel"
        '
        'numberOfTestsLabel
        '
        resources.ApplyResources(Me.numberOfTestsLabel, "numberOfTestsLabel")
        Me.numberOfTestsLabel.Name = "numberOfTestsLabel"
        '
        'PanelNamePlate
        '
        resources.ApplyResources(Me.PanelNamePlate, "PanelNamePlate")
        Me.PanelNamePlate.BackColor = System.Drawing.Color.White
        Me.PanelNamePlate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelNamePlate.Name = "PanelNamePlate"
        '
        'c1Chart1
        '
        resources.ApplyResources(Me.c1Chart1, "c1Chart1")
        Me.c1Chart1.BackColor = System.Drawing.Color.White
        Me.c1Chart1.Name = "c1Chart1"
        Me.c1Chart1.PropBag = resources.GetString("c1Chart1.PropBag")
        '
        'FormHistoryGraph
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel1)
        Me.Name = "FormHistoryGraph"
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.PanelRightTop.ResumeLayout(False)
        CType(Me.c1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As Panel
    Private WithEvents c1Chart1 As C1.Win.C1Chart.C1Chart
    Friend WithEvents PanelNamePlate As Panel
    Friend WithEvents PanelRightTop As Panel
    Friend WithEvents numberOfTestsNumLabel As Label
    Friend WithEvents numberOfTestsLabel As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents ConditionCodeControl1 As healthLevelControl
End Class
End Namespace
