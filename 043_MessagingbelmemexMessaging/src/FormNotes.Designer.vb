Partial Public Class FormNotes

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

    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents fpsSchedules As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents messageMenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents SubjectListView As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelLeft As System.Windows.Forms.Panel
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents PanelNoteList As System.Windows.Forms.Panel
    Friend WithEvents PanelAssetInfo As System.Windows.Forms.Panel
    Friend WithEvents PanelNoteContentLabel As System.Windows.Forms.Panel
    Friend WithEvents PanelNoteContent As System.Windows.Forms.Panel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents MenuListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblAgent As System.Windows.Forms.Label
    Friend WithEvents lblAgentDisp As System.Windows.Forms.Label
    Friend WithEvents lblNC1 As System.Windows.Forms.Label
    Friend WithEvents lblNC2 As System.Windows.Forms.Label
    Friend WithEvents lblNCData1 As System.Windows.Forms.Label
    Friend WithEvents lblNCData2 As System.Windows.Forms.Label
    Friend WithEvents rtbMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents ImageListTCI As System.Windows.Forms.ImageList

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormNotes))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.SubjectListView = New System.Windows.Forms.ListView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.messageMenuStrip = New System.Windows.Forms.MenuStrip()
        Me.PanelLeft = New System.Windows.Forms.Panel()
        Me.MenuListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ImageListTCI = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelRight = New System.Windows.Forms.Panel()
        Me.PanelNoteContent = New System.Windows.Forms.Panel()
        Me.rtbMessage = New System.Windows.Forms.RichTextBox()
        Me.PanelNoteContentLabel = New System.Windows.Forms.Panel()
        Me.PanelAssetInfo = New System.Windows.Forms.Panel()
        Me.lblAgent = New System.Windows.Forms.Label()
        Me.lblAgentDisp = New System.Windows.Forms.Label()
        Me.lblNCData1 = New System.Windows.Forms.Label()
        Me.lblNC1 = New System.Windows.Forms.Label()
        Me.lblNC2 = New System.Windows.Forms.Label()
        Me.lblNCData2 = New System.Windows.Forms.Label()
        Me.PanelNoteList = New System.Windows.Forms.Panel()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PanelBottom.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.PanelLeft.SuspendLayout()
        Me.PanelRight.SuspendLayout()
        Me.PanelNoteContent.SuspendLayout()
        Me.PanelNoteContentLabel.SuspendLayout()
        Me.PanelAssetInfo.SuspendLayout()
        Me.PanelNoteList.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        '
        'PanelBottom
        '
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelBottom.Controls.Add(Me.StatusBar1)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'StatusBar1
        '
        resources.ApplyResources(Me.StatusBar1, "StatusBar1")
        Me.StatusBar1.Name = "StatusBar1"
        '
        'SubjectListView
        '
        Me.SubjectListView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.SubjectListView, "SubjectListView")
        Me.SubjectListView.FullRowSelect = True
        Me.SubjectListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.SubjectListView.HideSelection = False
        Me.SubjectListView.MultiSelect = False
        Me.SubjectListView.Name = "SubjectListView"
        Me.SubjectListView.SmallImageList = Me.ImageList1
        Me.SubjectListView.UseCompatibleStateImageBehavior = False
        Me.SubjectListView.View = System.Windows.Forms.View.Details
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageList2, "ImageList2")
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox1, "ComboBox1")
        Me.ComboBox1.Name = "ComboBox1"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.messageMenuStrip)
        resources.ApplyResources(Me.PanelTop, "PanelTop")
        Me.PanelTop.Name = "PanelTop"
        '
        'messageMenuStrip
        '
        resources.ApplyResources(Me.messageMenuStrip, "messageMenuStrip")
        Me.messageMenuStrip.Name = "messageMenuStrip"
        '
        'PanelLeft
        '
        Me.PanelLeft.Controls.Add(Me.MenuListView)
        resources.ApplyResources(Me.PanelLeft, "PanelLeft")
        Me.PanelLeft.Name = "PanelLeft"
        '
        'MenuListView
        '
        resources.ApplyResources(Me.MenuListView, "MenuListView")
        Me.MenuListView.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MenuListView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MenuListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.MenuListView.FullRowSelect = True
        Me.MenuListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.MenuListView.LargeImageList = Me.ImageList2
        Me.MenuListView.MultiSelect = False
        Me.MenuListView.Name = "MenuListView"
        Me.MenuListView.Scrollable = False
        Me.MenuListView.ShowItemToolTips = True
        Me.MenuListView.UseCompatibleStateImageBehavior = False
        Me.MenuListView.View = System.Windows.Forms.View.SmallIcon
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ImageListTCI
        '
        Me.ImageListTCI.ImageStream = CType(resources.GetObject("ImageListTCI.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTCI.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListTCI.Images.SetKeyName(0, "")
        Me.ImageListTCI.Images.SetKeyName(1, "")
        Me.ImageListTCI.Images.SetKeyName(2, "")
        '
        'PanelRight
        '
        Me.PanelRight.Controls.Add(Me.PanelNoteContent)
        Me.PanelRight.Controls.Add(Me.PanelNoteContentLabel)
        Me.PanelRight.Controls.Add(Me.PanelAssetInfo)
        resources.ApplyResources(Me.PanelRight, "PanelRight")
        Me.PanelRight.Name = "PanelRight"
        '
        'PanelNoteContent
        '
        Me.PanelNoteContent.Controls.Add(Me.rtbMessage)
        resources.ApplyResources(Me.PanelNoteContent, "PanelNoteContent")
        Me.PanelNoteContent.Name = "PanelNoteContent"
        '
        'rtbMessage
        '
        resources.ApplyResources(Me.rtbMessage, "rtbMessage")
        Me.rtbMessage.Name = "rtbMessage"
        Me.rtbMessage.ReadOnly = True
        '
        'PanelNoteContentLabel
        '
        Me.PanelNoteContentLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelNoteContentLabel.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.PanelNoteContentLabel, "PanelNoteContentLabel")
        Me.PanelNoteContentLabel.Name = "PanelNoteContentLabel"
        '
        'PanelAssetInfo
        '
        Me.PanelAssetInfo.BackColor = System.Drawing.SystemColors.Control
        Me.PanelAssetInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelAssetInfo.Controls.Add(Me.lblAgent)
        Me.PanelAssetInfo.Controls.Add(Me.lblAgentDisp)
        Me.PanelAssetInfo.Controls.Add(Me.lblNCData1)
        Me.PanelAssetInfo.Controls.Add(Me.lblNC1)
        Me.PanelAssetInfo.Controls.Add(Me.lblNC2)
        Me.PanelAssetInfo.Controls.Add(Me.lblNCData2)
        Me.PanelAssetInfo.Controls.Add(Me.ComboBox1)
        Me.PanelAssetInfo.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.PanelAssetInfo, "PanelAssetInfo")
        Me.PanelAssetInfo.Name = "PanelAssetInfo"
        '
        'lblAgent
        '
        Me.lblAgent.BackColor = System.Drawing.Color.White
        Me.lblAgent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblAgent, "lblAgent")
        Me.lblAgent.Name = "lblAgent"
        '
        'lblAgentDisp
        '
        Me.lblAgentDisp.BackColor = System.Drawing.Color.White
        Me.lblAgentDisp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblAgentDisp, "lblAgentDisp")
        Me.lblAgentDisp.Name = "lblAgentDisp"
        '
        'lblNCData1
        '
        Me.lblNCData1.BackColor = System.Drawing.Color.White
        Me.lblNCData1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblNCData1, "lblNCData1")
        Me.lblNCData1.Name = "lblNCData1"
        '
        'lblNC1
        '
        Me.lblNC1.BackColor = System.Drawing.Color.White
        Me.lblNC1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblNC1, "lblNC1")
        Me.lblNC1.Name = "lblNC1"
        '
        'lblNC2
        '
        Me.lblNC2.BackColor = System.Drawing.Color.White
        Me.lblNC2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblNC2, "lblNC2")
        Me.lblNC2.Name = "lblNC2"
        '
        'lblNCData2
        '
        Me.lblNCData2.BackColor = System.Drawing.Color.White
        Me.lblNCData2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblNCData2, "lblNCData2")
        Me.lblNCData2.Name = "lblNCData2"
        '
        'PanelNoteList
        '
        Me.PanelNoteList.Controls.Add(Me.SubjectListView)
        resources.ApplyResources(Me.PanelNoteList, "PanelNoteList")
        Me.PanelNoteList.Name = "PanelNoteList"
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelNoteList)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelRight)
        '
        'FormNotes
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.PanelLeft)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelBottom)
        Me.MainMenuStrip = Me.messageMenuStrip
        Me.Name = "FormNotes"
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.PanelLeft.ResumeLayout(False)
        Me.PanelRight.ResumeLayout(False)
        Me.PanelNoteContent.ResumeLayout(False)
        Me.PanelNoteContentLabel.ResumeLayout(False)
        Me.PanelAssetInfo.ResumeLayout(False)
        Me.PanelNoteList.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
