Namespace belmemex.assetmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAssetSummary
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PanelStatus As System.Windows.Forms.Panel
    Friend WithEvents PanelButton As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PanelFaultZones As System.Windows.Forms.Panel
    Friend WithEvents PanelTestInfo As System.Windows.Forms.Panel
    Friend WithEvents GroupBoxLeft As System.Windows.Forms.GroupBox
    Friend WithEvents GroupFaultZone As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PanelMotorInfo As System.Windows.Forms.Panel
    Friend WithEvents GroupBoxRight As System.Windows.Forms.GroupBox
    Friend WithEvents ConditionCodeControl1 As Global.belmemex.util.healthLevelControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAssetSummary))
        Me.PanelStatus = New System.Windows.Forms.Panel()
        Me.PanelButton = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PanelTestInfo = New System.Windows.Forms.Panel()
        Me.GroupBoxLeft = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PanelMotorInfo = New System.Windows.Forms.Panel()
        Me.GroupBoxRight = New System.Windows.Forms.GroupBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.PanelFaultZones = New System.Windows.Forms.Panel()
        Me.GroupFaultZone = New System.Windows.Forms.GroupBox()
        Me.ConditionCodeControl1 = New healthLevelControl()
        Me.Panel10.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PanelTestInfo.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PanelMotorInfo.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.PanelFaultZones.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelStatus
        '
        resources.ApplyResources(Me.PanelStatus, "PanelStatus")
        Me.PanelStatus.Name = "PanelStatus"
        '
        'PanelButton
        '
        resources.ApplyResources(Me.PanelButton, "PanelButton")
        Me.PanelButton.Name = "PanelButton"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.Panel10, "Panel10")
        Me.Panel10.Name = "Panel10"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.PanelTestInfo)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'PanelTestInfo
        '
        Me.PanelTestInfo.Controls.Add(Me.GroupBoxLeft)
        resources.ApplyResources(Me.PanelTestInfo, "PanelTestInfo")
        Me.PanelTestInfo.Name = "PanelTestInfo"
        '
        'GroupBoxLeft
        '
        Me.GroupBoxLeft.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.GroupBoxLeft, "GroupBoxLeft")
        Me.GroupBoxLeft.Name = "GroupBoxLeft"
        Me.GroupBoxLeft.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PanelMotorInfo)
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.PanelFaultZones)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'PanelMotorInfo
        '
        Me.PanelMotorInfo.Controls.Add(Me.GroupBoxRight)
        resources.ApplyResources(Me.PanelMotorInfo, "PanelMotorInfo")
        Me.PanelMotorInfo.Name = "PanelMotorInfo"
        '
        'GroupBoxRight
        '
        Me.GroupBoxRight.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.GroupBoxRight, "GroupBoxRight")
        Me.GroupBoxRight.Name = "GroupBoxRight"
        Me.GroupBoxRight.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.Controls.Add(Me.ConditionCodeControl1)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        'PanelFaultZones
        '
        Me.PanelFaultZones.Controls.Add(Me.GroupFaultZone)
        resources.ApplyResources(Me.PanelFaultZones, "PanelFaultZones")
        Me.PanelFaultZones.Name = "PanelFaultZones"
        '
        'GroupFaultZone
        '
        Me.GroupFaultZone.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.GroupFaultZone, "GroupFaultZone")
        Me.GroupFaultZone.Name = "GroupFaultZone"
        Me.GroupFaultZone.TabStop = False
        '
        'ConditionCodeControl1
        '
        Me.ConditionCodeControl1.AssetDS = Nothing
        resources.ApplyResources(Me.ConditionCodeControl1, "ConditionCodeControl1")
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.References = Nothing
        Me.ConditionCodeControl1.SelectedAsset = Nothing
        Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
        Me.ConditionCodeControl1.HealthName = Nothing
        Me.ConditionCodeControl1.HealthLevelID = 0
        '
        'FormAssetSummary
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel10)
        Me.Controls.Add(Me.PanelButton)
        Me.Controls.Add(Me.PanelStatus)
        Me.Name = "FormAssetSummary"
        Me.Panel10.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.PanelTestInfo.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.PanelMotorInfo.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.PanelFaultZones.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
