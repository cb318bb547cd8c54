Imports System.Windows.Forms

Partial Class FormCompose
    Inherits Global.belmemex.util.BelmemexForm

#Region "Dispose Code"
    ''' <summary>
    ''' Overide the dispose method to clear our class objects
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region " Windows Form Designer generated code "
    Friend WithEvents attachbox As System.Windows.Forms.ListBox
    Friend WithEvents attachCM As System.Windows.Forms.ContextMenu
    Friend WithEvents addattach As System.Windows.Forms.MenuItem
    Friend WithEvents remattach As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TesterLabel As Label
    Friend WithEvents AssetLabel As Label
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents lblAttachments As Label
    Friend WithEvents lblNoteType As Label
    Friend WithEvents lblSubject As Label
    Friend WithEvents lblAsset As Label
    Friend WithEvents lblTester As Label
    Friend WithEvents lblAssetSection As Label
    Friend WithEvents lblTestType As Label
    Friend WithEvents cbSection As ComboBox
    Friend WithEvents cbTestType As ComboBox
    Friend WithEvents txtSubject As TextBox
    Friend WithEvents rtbMessage As RichTextBox
    Friend WithEvents lblMsgType As Label
    Friend WithEvents lblAsSect As Label
    Friend WithEvents lblTest As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btnSave As Button
    Friend WithEvents btnAddAttachment As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents cbMsgType As ComboBox

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer. 
    ' Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCompose))
        Me.attachbox = New System.Windows.Forms.ListBox()
        Me.lblAttachments = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblTest = New System.Windows.Forms.Label()
        Me.lblAsSect = New System.Windows.Forms.Label()
        Me.lblMsgType = New System.Windows.Forms.Label()
        Me.cbTestType = New System.Windows.Forms.ComboBox()
        Me.cbSection = New System.Windows.Forms.ComboBox()
        Me.lblTestType = New System.Windows.Forms.Label()
        Me.lblAssetSection = New System.Windows.Forms.Label()
        Me.lblNoteType = New System.Windows.Forms.Label()
        Me.AssetLabel = New System.Windows.Forms.Label()
        Me.TesterLabel = New System.Windows.Forms.Label()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.lblAsset = New System.Windows.Forms.Label()
        Me.lblTester = New System.Windows.Forms.Label()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.attachCM = New System.Windows.Forms.ContextMenu()
        Me.addattach = New System.Windows.Forms.MenuItem()
        Me.remattach = New System.Windows.Forms.MenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rtbMessage = New System.Windows.Forms.RichTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnAddAttachment = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.cbMsgType = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'attachbox
        '
        resources.ApplyResources(Me.attachbox, "attachbox")
        Me.attachbox.Name = "attachbox"
        Me.attachbox.TabStop = False
        '
        'lblAttachments
        '
        resources.ApplyResources(Me.lblAttachments, "lblAttachments")
        Me.lblAttachments.Name = "lblAttachments"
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
        'lblTest
        '
        Me.lblTest.BackColor = System.Drawing.Color.Transparent
        Me.lblTest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblTest, "lblTest")
        Me.lblTest.Name = "lblTest"
        '
        'lblAsSect
        '
        Me.lblAsSect.BackColor = System.Drawing.Color.Transparent
        Me.lblAsSect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblAsSect, "lblAsSect")
        Me.lblAsSect.Name = "lblAsSect"
        '
        'lblMsgType
        '
        Me.lblMsgType.BackColor = System.Drawing.Color.Transparent
        Me.lblMsgType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblMsgType, "lblMsgType")
        Me.lblMsgType.Name = "lblMsgType"
        '
        'cbTestType
        '
        Me.cbTestType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbTestType, "cbTestType")
        Me.cbTestType.Name = "cbTestType"
        '
        'cbSection
        '
        Me.cbSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbSection, "cbSection")
        Me.cbSection.Name = "cbSection"
        '
        'lblTestType
        '
        resources.ApplyResources(Me.lblTestType, "lblTestType")
        Me.lblTestType.Name = "lblTestType"
        '
        'lblAssetSection
        '
        resources.ApplyResources(Me.lblAssetSection, "lblAssetSection")
        Me.lblAssetSection.Name = "lblAssetSection"
        '
        'lblNoteType
        '
        resources.ApplyResources(Me.lblNoteType, "lblNoteType")
        Me.lblNoteType.Name = "lblNoteType"
        '
        'AssetLabel
        '
        Me.AssetLabel.BackColor = System.Drawing.Color.Transparent
        Me.AssetLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.AssetLabel, "AssetLabel")
        Me.AssetLabel.Name = "AssetLabel"
        '
        'TesterLabel
        '
        Me.TesterLabel.BackColor = System.Drawing.Color.Transparent
        Me.TesterLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.TesterLabel, "TesterLabel")
        Me.TesterLabel.Name = "TesterLabel"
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
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.ImageList = Me.ImageList1
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnAddAttachment
        '
        resources.ApplyResources(Me.btnAddAttachment, "btnAddAttachment")
        Me.btnAddAttachment.ImageList = Me.ImageList1
        Me.btnAddAttachment.Name = "btnAddAttachment"
        Me.btnAddAttachment.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'cbMsgType
        '
        Me.cbMsgType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbMsgType, "cbMsgType")
        Me.cbMsgType.Name = "cbMsgType"
        '
        'FormCompose
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btnAddAttachment)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblAttachments)
        Me.Controls.Add(Me.attachbox)
        Me.Controls.Add(Me.lblTest)
        Me.Controls.Add(Me.rtbMessage)
        Me.Controls.Add(Me.lblAsSect)
        Me.Controls.Add(Me.lblMsgType)
        Me.Controls.Add(Me.cbTestType)
        Me.Controls.Add(Me.TesterLabel)
        Me.Controls.Add(Me.cbSection)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.lblTestType)
        Me.Controls.Add(Me.lblTester)
        Me.Controls.Add(Me.lblAssetSection)
        Me.Controls.Add(Me.lblAsset)
        Me.Controls.Add(Me.cbMsgType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblSubject)
        Me.Controls.Add(Me.lblNoteType)
        Me.Controls.Add(Me.AssetLabel)
        Me.Name = "FormCompose"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
