Imports System.Windows.Forms

Namespace belmemex.assetmanager
Partial Class FormOrderListView
  Inherits System.Windows.Forms.Form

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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOrderListView))
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.ButtonCancel = New System.Windows.Forms.Button()
    Me.ButtonApply = New System.Windows.Forms.Button()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.NewOrder = New System.Windows.Forms.TextBox()
    Me.ListView1 = New System.Windows.Forms.ListView()
    Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Panel1
    '
    Me.Panel1.BackColor = System.Drawing.Color.Gray
    Me.Panel1.Controls.Add(Me.Label2)
    resources.ApplyResources(Me.Panel1, "Panel1")
    Me.Panel1.Name = "Panel1"
    '
    'Label2
    '
    resources.ApplyResources(Me.Label2, "Label2")
    Me.Label2.Name = "Label2"
    '
    'ButtonCancel
    '
    resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
    Me.ButtonCancel.Name = "ButtonCancel"
    '
    'ButtonApply
    '
    resources.ApplyResources(Me.ButtonApply, "ButtonApply")
    Me.ButtonApply.Name = "ButtonApply"
    '
    'Label3
    '
    resources.ApplyResources(Me.Label3, "Label3")
    Me.Label3.Name = "Label3"
    '
    'NewOrder
    '
    resources.ApplyResources(Me.NewOrder, "NewOrder")
    Me.NewOrder.Name = "NewOrder"
    '
    'ListView1
    '
    Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
    resources.ApplyResources(Me.ListView1, "ListView1")
    Me.ListView1.Name = "ListView1"
    Me.ListView1.UseCompatibleStateImageBehavior = False
    Me.ListView1.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader1
    '
    resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
    '
    'FormOrderListView
    '
    resources.ApplyResources(Me, "$this")
    Me.Controls.Add(Me.ListView1)
    Me.Controls.Add(Me.NewOrder)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.ButtonCancel)
    Me.Controls.Add(Me.ButtonApply)
    Me.Controls.Add(Me.Panel1)
    Me.Name = "FormOrderListView"
    Me.Panel1.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents ButtonCancel As System.Windows.Forms.Button
  Friend WithEvents ButtonApply As System.Windows.Forms.Button
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents NewOrder As System.Windows.Forms.TextBox
  Friend WithEvents ListView1 As System.Windows.Forms.ListView
  Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
End Class
End Namespace
