Imports System.Windows.Forms
Imports belmemex.util
Namespace belmemex.assetmanager
Partial Class FormNamePlateChild
  Inherits BelmemexForm

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormNamePlateChild))
    Me.PanelBottom = New System.Windows.Forms.Panel()
    Me.buttonOk = New System.Windows.Forms.Button()
    Me.buttonCancel = New System.Windows.Forms.Button()
    Me.buttonApply = New System.Windows.Forms.Button()
    Me.PanelMiddle = New System.Windows.Forms.Panel()
    Me.PanelBottom.SuspendLayout()
    Me.SuspendLayout()
    '
    'PanelBottom
    '
    Me.PanelBottom.Controls.Add(Me.buttonOk)
    Me.PanelBottom.Controls.Add(Me.buttonCancel)
    Me.PanelBottom.Controls.Add(Me.buttonApply)
    resources.ApplyResources(Me.PanelBottom, "PanelBottom")
    Me.PanelBottom.Name = "PanelBottom"
    '
    'buttonOk
    '
    resources.ApplyResources(Me.buttonOk, "buttonOk")
    Me.buttonOk.Name = "buttonOk"
    '
    'buttonCancel
    '
    resources.ApplyResources(Me.buttonCancel, "buttonCancel")
    Me.buttonCancel.Name = "buttonCancel"
    '
    'buttonApply
    '
    resources.ApplyResources(Me.buttonApply, "buttonApply")

    Me.buttonApply.Name = "buttonApply"
    '
    'PanelMiddle
    '
    resources.ApplyResources(Me.PanelMiddle, "PanelMiddle")
    Me.PanelMiddle.Name = "PanelMiddle"
    '
    'FormNamePlateChild
    '
    resources.ApplyResources(Me, "$this")
    Me.Controls.Add(Me.PanelMiddle)
    Me.Controls.Add(Me.PanelBottom)
    Me.MaximizeBox = False
    Me.Name = "FormNamePlateChild"
    Me.ShowInTaskbar = False
    Me.PanelBottom.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents PanelBottom As Panel
  Friend WithEvents PanelMiddle As Panel
  Friend WithEvents buttonOk As Button
  Friend WithEvents buttonCancel As Button
  Friend WithEvents buttonApply As Button
End Class
End Namespace
