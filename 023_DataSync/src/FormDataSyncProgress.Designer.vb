<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDataSyncProgress
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDataSyncProgress))
        Me.AssetProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Timer_DataSync = New System.Windows.Forms.Timer(Me.components)
        Me.TaskProgressBar = New System.Windows.Forms.ProgressBar()
        Me.LabelTask = New System.Windows.Forms.Label()
        Me.LabelAsset = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'AssetProgressBar
        '
        resources.ApplyResources(Me.AssetProgressBar, "AssetProgressBar")
        Me.AssetProgressBar.Name = "AssetProgressBar"
        '
        'Timer_DataSync
        '
        Me.Timer_DataSync.Interval = 10
        '
        'TaskProgressBar
        '
        resources.ApplyResources(Me.TaskProgressBar, "TaskProgressBar")
        Me.TaskProgressBar.Name = "TaskProgressBar"
        '
        'LabelTask
        '
        resources.ApplyResources(Me.LabelTask, "LabelTask")
        Me.LabelTask.Name = "LabelTask"
        '
        'LabelAsset
        '
        resources.ApplyResources(Me.LabelAsset, "LabelAsset")
        Me.LabelAsset.Name = "LabelAsset"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'statusLabel
        '
        resources.ApplyResources(Me.statusLabel, "statusLabel")
        Me.statusLabel.Name = "statusLabel"
        '
        'FormDataSyncProgress
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.statusLabel)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.LabelAsset)
        Me.Controls.Add(Me.LabelTask)
        Me.Controls.Add(Me.TaskProgressBar)
        Me.Controls.Add(Me.AssetProgressBar)
        Me.Name = "FormDataSyncProgress"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents AssetProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer_DataSync As System.Windows.Forms.Timer
    Friend WithEvents TaskProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelTask As System.Windows.Forms.Label
    Friend WithEvents LabelAsset As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents statusLabel As System.Windows.Forms.Label
End Class
