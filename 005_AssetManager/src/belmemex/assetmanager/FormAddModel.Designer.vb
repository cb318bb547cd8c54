Namespace belmemex.assetmanager
Partial Class FormAddModel
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAddModel))
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.PanelClass = New System.Windows.Forms.Panel()
        Me.cboModelClass = New System.Windows.Forms.ComboBox()
        Me.lblAssetClass = New System.Windows.Forms.Label()
        Me.lblClass = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.PanelType = New System.Windows.Forms.Panel()
        Me.cboModelType = New System.Windows.Forms.ComboBox()
        Me.lblAssetType = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.PanelTabs = New System.Windows.Forms.Panel()
        Me.PanelBottom.SuspendLayout()
        Me.PanelClass.SuspendLayout()
        Me.PanelType.SuspendLayout()
        Me.PanelTabs.SuspendLayout()
        Me.SuspendLayout()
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
        'PanelClass
        '
        Me.PanelClass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelClass.Controls.Add(Me.cboModelClass)
        Me.PanelClass.Controls.Add(Me.lblAssetClass)
        Me.PanelClass.Controls.Add(Me.lblClass)
        resources.ApplyResources(Me.PanelClass, "PanelClass")
        Me.PanelClass.Name = "PanelClass"
        '
        'cboModelClass
        '
        Me.cboModelClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboModelClass, "cboModelClass")
        Me.cboModelClass.Name = "cboModelClass"
        '
        'lblAssetClass
        '
        Me.lblAssetClass.BackColor = System.Drawing.Color.White
        Me.lblAssetClass.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblAssetClass, "lblAssetClass")
        Me.lblAssetClass.Name = "lblAssetClass"
        '
        'lblClass
        '
        resources.ApplyResources(Me.lblClass, "lblClass")
        Me.lblClass.Name = "lblClass"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'PanelType
        '
        Me.PanelType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelType.Controls.Add(Me.cboModelType)
        Me.PanelType.Controls.Add(Me.lblAssetType)
        Me.PanelType.Controls.Add(Me.lblType)
        resources.ApplyResources(Me.PanelType, "PanelType")
        Me.PanelType.Name = "PanelType"
        '
        'cboModelType
        '
        Me.cboModelType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboModelType, "cboModelType")
        Me.cboModelType.Name = "cboModelType"
        '
        'lblAssetType
        '
        Me.lblAssetType.BackColor = System.Drawing.Color.White
        Me.lblAssetType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblAssetType, "lblAssetType")
        Me.lblAssetType.Name = "lblAssetType"
        '
        'lblType
        '
        resources.ApplyResources(Me.lblType, "lblType")
        Me.lblType.Name = "lblType"
        '
        'PanelTabs
        '
        Me.PanelTabs.Controls.Add(Me.TabControl1)
        resources.ApplyResources(Me.PanelTabs, "PanelTabs")
        Me.PanelTabs.Name = "PanelTabs"
        '
        'FormAddModel
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelTabs)
        Me.Controls.Add(Me.PanelType)
        Me.Controls.Add(Me.PanelClass)
        Me.Controls.Add(Me.PanelBottom)
        Me.MaximizeBox = False
        Me.Name = "FormAddModel"
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelClass.ResumeLayout(False)
        Me.PanelType.ResumeLayout(False)
        Me.PanelTabs.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents PanelClass As System.Windows.Forms.Panel
    Friend WithEvents PanelType As System.Windows.Forms.Panel
    Friend WithEvents PanelTabs As System.Windows.Forms.Panel
    Friend WithEvents cboModelClass As System.Windows.Forms.ComboBox
    Friend WithEvents lblAssetClass As System.Windows.Forms.Label
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents cboModelType As System.Windows.Forms.ComboBox
    Friend WithEvents lblAssetType As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
End Class
End Namespace
