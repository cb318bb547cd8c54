Namespace belmemex.mtap
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MtapConfiguration
    Inherits Global.belmemex.util.BelmemexForm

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MtapConfiguration))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMtapId = New System.Windows.Forms.Label()
        Me.lblCurrentMtapLinkedAssetName = New System.Windows.Forms.Label()
        Me.btnRemoveLinkCurrentMtap = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnManual = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.lblCurrentMtapLinkedAssetMtapId = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOkay = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnUnlinkActiveAsset = New System.Windows.Forms.Button()
        Me.lblCurrentSelectedAssetMtapId = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnLinkCurrentSelectedAsset = New System.Windows.Forms.Button()
        Me.lblCurrentSelectedAsset = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblMtapId)
        Me.GroupBox1.Controls.Add(Me.lblCurrentMtapLinkedAssetName)
        Me.GroupBox1.Controls.Add(Me.btnRemoveLinkCurrentMtap)
        Me.GroupBox1.Controls.Add(Me.btnRefresh)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.Label1.Name = "Label1"
        '
        'lblMtapId
        '
        resources.ApplyResources(Me.lblMtapId, "lblMtapId")
        Me.lblMtapId.Name = "lblMtapId"
        '
        'lblCurrentMtapLinkedAssetName
        '
        resources.ApplyResources(Me.lblCurrentMtapLinkedAssetName, "lblCurrentMtapLinkedAssetName")
        Me.lblCurrentMtapLinkedAssetName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblCurrentMtapLinkedAssetName.Name = "lblCurrentMtapLinkedAssetName"
        '
        'btnRemoveLinkCurrentMtap
        '
        resources.ApplyResources(Me.btnRemoveLinkCurrentMtap, "btnRemoveLinkCurrentMtap")
        Me.btnRemoveLinkCurrentMtap.ForeColor = System.Drawing.Color.Firebrick
        Me.btnRemoveLinkCurrentMtap.ImageList = Me.ImageList1
        Me.btnRemoveLinkCurrentMtap.Name = "btnRemoveLinkCurrentMtap"
        Me.btnRemoveLinkCurrentMtap.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "remove.ico")
        Me.ImageList1.Images.SetKeyName(1, "add.ico")
        Me.ImageList1.Images.SetKeyName(2, "retest.ico")
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.ForeColor = System.Drawing.Color.ForestGreen
        Me.btnRefresh.ImageList = Me.ImageList1
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnManual
        '
        resources.ApplyResources(Me.btnManual, "btnManual")
        Me.btnManual.Name = "btnManual"
        Me.btnManual.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        resources.ApplyResources(Me.CheckBox1, "CheckBox1")
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'lblCurrentMtapLinkedAssetMtapId
        '
        resources.ApplyResources(Me.lblCurrentMtapLinkedAssetMtapId, "lblCurrentMtapLinkedAssetMtapId")
        Me.lblCurrentMtapLinkedAssetMtapId.Name = "lblCurrentMtapLinkedAssetMtapId"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.Label10.Name = "Label10"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOkay
        '
        resources.ApplyResources(Me.btnOkay, "btnOkay")
        Me.btnOkay.Name = "btnOkay"
        Me.btnOkay.UseVisualStyleBackColor = True
        '
        'Button4
        '
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.Name = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnManual)
        Me.GroupBox2.Controls.Add(Me.btnUnlinkActiveAsset)
        Me.GroupBox2.Controls.Add(Me.lblCurrentSelectedAssetMtapId)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.btnLinkCurrentSelectedAsset)
        Me.GroupBox2.Controls.Add(Me.lblCurrentSelectedAsset)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'btnUnlinkActiveAsset
        '
        resources.ApplyResources(Me.btnUnlinkActiveAsset, "btnUnlinkActiveAsset")
        Me.btnUnlinkActiveAsset.ForeColor = System.Drawing.Color.Firebrick
        Me.btnUnlinkActiveAsset.ImageList = Me.ImageList1
        Me.btnUnlinkActiveAsset.Name = "btnUnlinkActiveAsset"
        Me.btnUnlinkActiveAsset.UseVisualStyleBackColor = True
        '
        'lblCurrentSelectedAssetMtapId
        '
        resources.ApplyResources(Me.lblCurrentSelectedAssetMtapId, "lblCurrentSelectedAssetMtapId")
        Me.lblCurrentSelectedAssetMtapId.Name = "lblCurrentSelectedAssetMtapId"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.Label7.Name = "Label7"
        '
        'btnLinkCurrentSelectedAsset
        '
        resources.ApplyResources(Me.btnLinkCurrentSelectedAsset, "btnLinkCurrentSelectedAsset")
        Me.btnLinkCurrentSelectedAsset.ForeColor = System.Drawing.Color.OliveDrab
        Me.btnLinkCurrentSelectedAsset.ImageList = Me.ImageList1
        Me.btnLinkCurrentSelectedAsset.Name = "btnLinkCurrentSelectedAsset"
        Me.btnLinkCurrentSelectedAsset.UseVisualStyleBackColor = True
        '
        'lblCurrentSelectedAsset
        '
        resources.ApplyResources(Me.lblCurrentSelectedAsset, "lblCurrentSelectedAsset")
        Me.lblCurrentSelectedAsset.Name = "lblCurrentSelectedAsset"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Button8
        '
        Me.Button8.ForeColor = System.Drawing.Color.OliveDrab
        resources.ApplyResources(Me.Button8, "Button8")
        Me.Button8.ImageList = Me.ImageList1
        Me.Button8.Name = "Button8"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.ForeColor = System.Drawing.Color.OliveDrab
        resources.ApplyResources(Me.Button6, "Button6")
        Me.Button6.ImageList = Me.ImageList1
        Me.Button6.Name = "Button6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.Controls.Add(Me.btnCancel)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnOkay)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        '
        'MtapConfiguration
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.lblCurrentMtapLinkedAssetMtapId)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "MtapConfiguration"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents lblMtapId As Windows.Forms.Label
    Friend WithEvents CheckBox1 As Windows.Forms.CheckBox
    Friend WithEvents btnRefresh As Windows.Forms.Button
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents btnCancel As Windows.Forms.Button
    Friend WithEvents btnOkay As Windows.Forms.Button
    Friend WithEvents Button4 As Windows.Forms.Button
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents btnRemoveLinkCurrentMtap As Windows.Forms.Button
    Friend WithEvents ImageList1 As Windows.Forms.ImageList
    Friend WithEvents Button6 As Windows.Forms.Button
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents GroupBox2 As Windows.Forms.GroupBox
    Friend WithEvents btnLinkCurrentSelectedAsset As Windows.Forms.Button
    Friend WithEvents lblCurrentSelectedAsset As Windows.Forms.Label
    Friend WithEvents lblCurrentSelectedAssetMtapId As Windows.Forms.Label
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents GroupBox3 As Windows.Forms.GroupBox
    Friend WithEvents lblCurrentMtapLinkedAssetMtapId As Windows.Forms.Label
    Friend WithEvents Label10 As Windows.Forms.Label
    Friend WithEvents Button8 As Windows.Forms.Button
    Friend WithEvents lblCurrentMtapLinkedAssetName As Windows.Forms.Label
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents btnManual As Windows.Forms.Button
    Friend WithEvents FlowLayoutPanel1 As Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnUnlinkActiveAsset As Windows.Forms.Button
End Class
End Namespace
