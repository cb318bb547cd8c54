Partial Class FormAudit
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents attachbox As System.Windows.Forms.ListBox
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents attachCM As System.Windows.Forms.ContextMenu
    Friend WithEvents addattach As System.Windows.Forms.MenuItem
    Friend WithEvents remattach As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents savebutton As System.Windows.Forms.ToolBarButton
    Friend WithEvents attachbutton As System.Windows.Forms.ToolBarButton
    Friend WithEvents deletebutton As System.Windows.Forms.ToolBarButton
    Friend WithEvents exitbutton As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblAttachments As System.Windows.Forms.Label
    Friend WithEvents panelAttach As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents rtbMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents agentLabel As System.Windows.Forms.Label
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents lblAsset As System.Windows.Forms.Label
    Friend WithEvents lblTester As System.Windows.Forms.Label
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents CBAuditTypes As System.Windows.Forms.ComboBox
    Friend WithEvents LBtests As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
#End Region
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAudit))
        Me.attachbox = New System.Windows.Forms.ListBox()
        Me.lblAttachments = New System.Windows.Forms.Label()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.savebutton = New System.Windows.Forms.ToolBarButton()
        Me.attachbutton = New System.Windows.Forms.ToolBarButton()
        Me.deletebutton = New System.Windows.Forms.ToolBarButton()
        Me.exitbutton = New System.Windows.Forms.ToolBarButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.attachCM = New System.Windows.Forms.ContextMenu()
        Me.addattach = New System.Windows.Forms.MenuItem()
        Me.remattach = New System.Windows.Forms.MenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rtbMessage = New System.Windows.Forms.RichTextBox()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.panelAttach = New System.Windows.Forms.Panel()
        Me.pnlOptions = New System.Windows.Forms.Panel()
        Me.LBtests = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CBAuditTypes = New System.Windows.Forms.ComboBox()
        Me.agentLabel = New System.Windows.Forms.Label()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.lblAsset = New System.Windows.Forms.Label()
        Me.lblTester = New System.Windows.Forms.Label()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.pnlTop.SuspendLayout()
        Me.panelAttach.SuspendLayout()
        Me.pnlOptions.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'attachbox
        '
        Me.attachbox.AllowDrop = True
        resources.ApplyResources(Me.attachbox, "attachbox")
        Me.attachbox.Name = "attachbox"
        '
        'lblAttachments
        '
        resources.ApplyResources(Me.lblAttachments, "lblAttachments")
        Me.lblAttachments.Name = "lblAttachments"
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.savebutton, Me.attachbutton, Me.deletebutton, Me.exitbutton})
        resources.ApplyResources(Me.ToolBar1, "ToolBar1")
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.TabStop = True
        '
        'savebutton
        '
        resources.ApplyResources(Me.savebutton, "savebutton")
        Me.savebutton.Name = "savebutton"
        '
        'attachbutton
        '
        resources.ApplyResources(Me.attachbutton, "attachbutton")
        Me.attachbutton.Name = "attachbutton"
        '
        'deletebutton
        '
        resources.ApplyResources(Me.deletebutton, "deletebutton")
        Me.deletebutton.Name = "deletebutton"
        '
        'exitbutton
        '
        resources.ApplyResources(Me.exitbutton, "exitbutton")
        Me.exitbutton.Name = "exitbutton"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        '
        'attachCM
        '
        Me.attachCM.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.addattach, Me.remattach})
        '
        'addattach
        '
        Me.addattach.Index = 0
        resources.ApplyResources(Me.addattach, "addattach")
        '
        'remattach
        '
        Me.remattach.Index = 1
        resources.ApplyResources(Me.remattach, "remattach")
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 500
        '
        'rtbMessage
        '
        resources.ApplyResources(Me.rtbMessage, "rtbMessage")
        Me.rtbMessage.Name = "rtbMessage"
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.panelAttach)
        Me.pnlTop.Controls.Add(Me.pnlOptions)
        resources.ApplyResources(Me.pnlTop, "pnlTop")
        Me.pnlTop.Name = "pnlTop"
        '
        'panelAttach
        '
        Me.panelAttach.Controls.Add(Me.attachbox)
        Me.panelAttach.Controls.Add(Me.lblAttachments)
        resources.ApplyResources(Me.panelAttach, "panelAttach")
        Me.panelAttach.Name = "panelAttach"
        '
        'pnlOptions
        '
        Me.pnlOptions.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlOptions.Controls.Add(Me.LBtests)
        Me.pnlOptions.Controls.Add(Me.Label1)
        Me.pnlOptions.Controls.Add(Me.CBAuditTypes)
        Me.pnlOptions.Controls.Add(Me.agentLabel)
        Me.pnlOptions.Controls.Add(Me.lblSubject)
        Me.pnlOptions.Controls.Add(Me.lblAsset)
        Me.pnlOptions.Controls.Add(Me.lblTester)
        Me.pnlOptions.Controls.Add(Me.txtSubject)
        resources.ApplyResources(Me.pnlOptions, "pnlOptions")
        Me.pnlOptions.Name = "pnlOptions"
        '
        'LBtests
        '
        Me.LBtests.FormattingEnabled = True
        resources.ApplyResources(Me.LBtests, "LBtests")
        Me.LBtests.Name = "LBtests"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'CBAuditTypes
        '
        Me.CBAuditTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBAuditTypes.FormattingEnabled = True
        resources.ApplyResources(Me.CBAuditTypes, "CBAuditTypes")
        Me.CBAuditTypes.Name = "CBAuditTypes"
        '
        'agentLabel
        '
        Me.agentLabel.BackColor = System.Drawing.Color.White
        Me.agentLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.agentLabel, "agentLabel")
        Me.agentLabel.Name = "agentLabel"
        '
        'lblSubject
        '
        resources.ApplyResources(Me.lblSubject, "lblSubject")
        Me.lblSubject.Name = "lblSubject"
        '
        'lblAsset
        '
        resources.ApplyResources(Me.lblAsset, "lblAsset")
        Me.lblAsset.Name = "lblAsset"
        '
        'lblTester
        '
        resources.ApplyResources(Me.lblTester, "lblTester")
        Me.lblTester.Name = "lblTester"
        '
        'txtSubject
        '
        resources.ApplyResources(Me.txtSubject, "txtSubject")
        Me.txtSubject.Name = "txtSubject"
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.rtbMessage)
        resources.ApplyResources(Me.pnlBottom, "pnlBottom")
        Me.pnlBottom.Name = "pnlBottom"
        '
        'FormAudit
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.ToolBar1)
        Me.Name = "FormAudit"
        Me.pnlTop.ResumeLayout(False)
        Me.panelAttach.ResumeLayout(False)
        Me.pnlOptions.ResumeLayout(False)
        Me.pnlOptions.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
