<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formPrintstatus
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents opb As Report.OSProgressBar
    Friend WithEvents LabelEligibleAssets As System.Windows.Forms.Label
    Friend WithEvents LabelTotalAssets As System.Windows.Forms.Label
    Friend WithEvents LabelCompletedAssets As System.Windows.Forms.Label
    Friend WithEvents LabelAssetName As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formPrintstatus))
        Me.opb = New Report.OSProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelEligibleAssets = New System.Windows.Forms.Label()
        Me.LabelTotalAssets = New System.Windows.Forms.Label()
        Me.LabelCompletedAssets = New System.Windows.Forms.Label()
        Me.LabelAssetName = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'opb
        '
        resources.ApplyResources(Me.opb, "opb")
        Me.opb.Name = "opb"
        Me.opb.opt_AutoProgress = True
        Me.opb.opt_AutoProgressSpeed = CType(50, Byte)
        Me.opb.opt_ChartNumPoints = 8
        Me.opb.opt_ChartPulseTailLength = 2
        Me.opb.opt_ChartType = Report.OSProgressBar.OSChartTypeConstants.OS_PROGRESS_CHART_WAVE
        Me.opb.opt_ChartWaveLine1Cnt = 6
        Me.opb.opt_ChartWaveLine2Cnt = 6
        Me.opb.opt_IncrementTotal = 100
        Me.opb.opt_Indicator2Color = System.Drawing.Color.LightSteelBlue
        Me.opb.opt_IndicatorColor = System.Drawing.Color.RoyalBlue
        Me.opb.opt_Line1Color = System.Drawing.Color.SteelBlue
        Me.opb.opt_Line2Color = System.Drawing.Color.Lavender
        Me.opb.opt_Line2ISShowing = True
        Me.opb.opt_NormalImage = CType(resources.GetObject("opb.opt_NormalImage"), System.Drawing.Image)
        Me.opb.opt_PointImage = CType(resources.GetObject("opb.opt_PointImage"), System.Drawing.Image)
        Me.opb.opt_Position = 43
        Me.opb.opt_ProgressBoxStyle = Report.OSProgressBar.OSProgressBoxStyleConstants.OS_PROGRESS_BOX_STYLE_NOTTACHED
        Me.opb.opt_ProgressStyle = Report.OSProgressBar.OSProgressStyleConstants.OS_PROGRESS_STYLE_POINT
        Me.opb.opt_ProgressType = Report.OSProgressBar.OSProgressTypeConstants.OS_PROGRESS_TYPE_PERCENT
        Me.opb.opt_ShowBorder = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'LabelEligibleAssets
        '
        resources.ApplyResources(Me.LabelEligibleAssets, "LabelEligibleAssets")
        Me.LabelEligibleAssets.Name = "LabelEligibleAssets"
        '
        'LabelTotalAssets
        '
        resources.ApplyResources(Me.LabelTotalAssets, "LabelTotalAssets")
        Me.LabelTotalAssets.Name = "LabelTotalAssets"
        '
        'LabelCompletedAssets
        '
        resources.ApplyResources(Me.LabelCompletedAssets, "LabelCompletedAssets")
        Me.LabelCompletedAssets.Name = "LabelCompletedAssets"
        '
        'LabelAssetName
        '
        resources.ApplyResources(Me.LabelAssetName, "LabelAssetName")
        Me.LabelAssetName.Name = "LabelAssetName"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.opb)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.LabelEligibleAssets)
        Me.Panel1.Controls.Add(Me.LabelTotalAssets)
        Me.Panel1.Controls.Add(Me.LabelCompletedAssets)
        Me.Panel1.Controls.Add(Me.LabelAssetName)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'formPrintstatus
        '
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formPrintstatus"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
