<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDeleteSiteProgress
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDeleteSiteProgress))
    Me.DeleteProgressBar = New System.Windows.Forms.ProgressBar()
    Me.ButtonCancel = New System.Windows.Forms.Button()
    Me.Timer_DeleteSite = New System.Windows.Forms.Timer(Me.components)
    Me.labelTask = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'DeleteProgressBar
    '
    resources.ApplyResources(Me.DeleteProgressBar, "DeleteProgressBar")
    Me.DeleteProgressBar.Name = "DeleteProgressBar"
    '
    'ButtonCancel
    '
    resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
    Me.ButtonCancel.Name = "ButtonCancel"
    Me.ButtonCancel.UseVisualStyleBackColor = True
    '
    'labelTask
    '
    resources.ApplyResources(Me.labelTask, "labelTask")
    Me.labelTask.Name = "labelTask"
    '
    'FormDeleteSiteProgress
    '
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.labelTask)
    Me.Controls.Add(Me.ButtonCancel)
    Me.Controls.Add(Me.DeleteProgressBar)
    Me.Name = "FormDeleteSiteProgress"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents DeleteProgressBar As System.Windows.Forms.ProgressBar
  Friend WithEvents ButtonCancel As System.Windows.Forms.Button
  Friend WithEvents Timer_DeleteSite As System.Windows.Forms.Timer
  Friend WithEvents labelTask As System.Windows.Forms.Label
End Class
