Namespace belmemex.assetmanager
Partial Class FormAddSegment
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAddSegment))
        Me.PanelType = New System.Windows.Forms.Panel()
        Me.cboSegmentType = New System.Windows.Forms.ComboBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.PanelTabs = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.PanelType.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.PanelTabs.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelType
        '
        Me.PanelType.Controls.Add(Me.cboSegmentType)
        Me.PanelType.Controls.Add(Me.lblType)
        resources.ApplyResources(Me.PanelType, "PanelType")
        Me.PanelType.Name = "PanelType"
        '
        'cboSegmentType
        '
        Me.cboSegmentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboSegmentType, "cboSegmentType")
        Me.cboSegmentType.Name = "cboSegmentType"
        '
        'lblType
        '
        resources.ApplyResources(Me.lblType, "lblType")
        Me.lblType.Name = "lblType"
        '
        'PanelBottom
        '
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.btnOk)
        Me.PanelBottom.Controls.Add(Me.btnCancel)
        Me.PanelBottom.Controls.Add(Me.btnApply)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Name = "btnApply"
        '
        'PanelTabs
        '
        Me.PanelTabs.Controls.Add(Me.TabControl1)
        resources.ApplyResources(Me.PanelTabs, "PanelTabs")
        Me.PanelTabs.Name = "PanelTabs"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'FormAddSegment
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelTabs)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelType)
        Me.Name = "FormAddSegment"
        Me.PanelType.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelTabs.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelType As Panel
    Friend WithEvents lblType As Label
    Friend WithEvents PanelBottom As Panel
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnApply As Button
    Friend WithEvents PanelTabs As Panel
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents cboSegmentType As ComboBox
End Class
End Namespace
