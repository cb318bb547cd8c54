<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class loadingForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(loadingForm))
        Me.mainProgressBar = New System.Windows.Forms.ProgressBar()
        Me.progressLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'mainProgressBar
        '
        resources.ApplyResources(Me.mainProgressBar, "mainProgressBar")
        Me.mainProgressBar.Name = "mainProgressBar"
        '
        'progressLabel
        '
        resources.ApplyResources(Me.progressLabel, "progressLabel")
        Me.progressLabel.Name = "progressLabel"
        '
        'loadingForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.progressLabel)
        Me.Controls.Add(Me.mainProgressBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "loadingForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mainProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents progressLabel As System.Windows.Forms.Label
End Class
