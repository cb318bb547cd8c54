Namespace belmemex.datasync
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDataSyncNew
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lastDownSyncTimeLabel As System.Windows.Forms.Label
    Friend WithEvents lastUpSyncTimeLabel As System.Windows.Forms.Label
    Friend WithEvents lastClearedTimeLabel As System.Windows.Forms.Label
    Friend WithEvents syncInfoGB As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDataSyncNew))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.buttonDeselect = New System.Windows.Forms.Button()
        Me.labelLocal = New System.Windows.Forms.Label()
        Me.BtnClearDB = New System.Windows.Forms.Button()
        Me.visibleSyncTreeView = New System.Windows.Forms.TreeView()
        Me.MSPaste = New System.Windows.Forms.Button()
        Me.sb = New System.Windows.Forms.StatusBar()
        Me.BtnDownSync = New System.Windows.Forms.Button()
        Me.BtnUpLoad = New System.Windows.Forms.Button()
        Me.BtnTwoWay = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreferencesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.selectedAssetCB = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lastDownSyncTimeLabel = New System.Windows.Forms.Label()
        Me.lastUpSyncTimeLabel = New System.Windows.Forms.Label()
        Me.lastClearedTimeLabel = New System.Windows.Forms.Label()
        Me.syncInfoGB = New System.Windows.Forms.GroupBox()
        Me.MenuStrip1.SuspendLayout()
        Me.syncInfoGB.SuspendLayout()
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
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        '
        'buttonDeselect
        '
        resources.ApplyResources(Me.buttonDeselect, "buttonDeselect")
        Me.buttonDeselect.Name = "buttonDeselect"
        '
        'labelLocal
        '
        resources.ApplyResources(Me.labelLocal, "labelLocal")
        Me.labelLocal.Name = "labelLocal"
        '
        'BtnClearDB
        '
        resources.ApplyResources(Me.BtnClearDB, "BtnClearDB")
        Me.BtnClearDB.Name = "BtnClearDB"
        Me.ToolTip1.SetToolTip(Me.BtnClearDB, resources.GetString("BtnClearDB.ToolTip"))
        '
        'visibleSyncTreeView
        '
        Me.visibleSyncTreeView.AllowDrop = True
        resources.ApplyResources(Me.visibleSyncTreeView, "visibleSyncTreeView")
        Me.visibleSyncTreeView.Name = "visibleSyncTreeView"
        '
        'MSPaste
        '
        resources.ApplyResources(Me.MSPaste, "MSPaste")
        Me.MSPaste.Name = "MSPaste"
        '
        'sb
        '
        resources.ApplyResources(Me.sb, "sb")
        Me.sb.Name = "sb"
        '
        'BtnDownSync
        '
        resources.ApplyResources(Me.BtnDownSync, "BtnDownSync")
        Me.BtnDownSync.Name = "BtnDownSync"
        Me.ToolTip1.SetToolTip(Me.BtnDownSync, resources.GetString("BtnDownSync.ToolTip"))
        Me.BtnDownSync.UseVisualStyleBackColor = True
        '
        'BtnUpLoad
        '
        resources.ApplyResources(Me.BtnUpLoad, "BtnUpLoad")
        Me.BtnUpLoad.Name = "BtnUpLoad"
        Me.ToolTip1.SetToolTip(Me.BtnUpLoad, resources.GetString("BtnUpLoad.ToolTip"))
        Me.BtnUpLoad.UseVisualStyleBackColor = True
        '
        'BtnTwoWay
        '
        resources.ApplyResources(Me.BtnTwoWay, "BtnTwoWay")
        Me.BtnTwoWay.Name = "BtnTwoWay"
        Me.ToolTip1.SetToolTip(Me.BtnTwoWay, resources.GetString("BtnTwoWay.ToolTip"))
        Me.BtnTwoWay.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PreferencesToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        resources.ApplyResources(Me.OptionsToolStripMenuItem, "OptionsToolStripMenuItem")
        '
        'PreferencesToolStripMenuItem
        '
        Me.PreferencesToolStripMenuItem.Name = "PreferencesToolStripMenuItem"
        resources.ApplyResources(Me.PreferencesToolStripMenuItem, "PreferencesToolStripMenuItem")
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 500
        Me.ToolTip1.ShowAlways = True
        '
        'selectedAssetCB
        '
        resources.ApplyResources(Me.selectedAssetCB, "selectedAssetCB")
        Me.selectedAssetCB.Name = "selectedAssetCB"
        Me.selectedAssetCB.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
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
        'lastDownSyncTimeLabel
        '
        resources.ApplyResources(Me.lastDownSyncTimeLabel, "lastDownSyncTimeLabel")
        Me.lastDownSyncTimeLabel.Name = "lastDownSyncTimeLabel"
        '
        'lastUpSyncTimeLabel
        '
        resources.ApplyResources(Me.lastUpSyncTimeLabel, "lastUpSyncTimeLabel")
        Me.lastUpSyncTimeLabel.Name = "lastUpSyncTimeLabel"
        '
        'lastClearedTimeLabel
        '
        resources.ApplyResources(Me.lastClearedTimeLabel, "lastClearedTimeLabel")
        Me.lastClearedTimeLabel.Name = "lastClearedTimeLabel"
        '
        'syncInfoGB
        '
        Me.syncInfoGB.Controls.Add(Me.Label1)
        Me.syncInfoGB.Controls.Add(Me.lastClearedTimeLabel)
        Me.syncInfoGB.Controls.Add(Me.Label2)
        Me.syncInfoGB.Controls.Add(Me.lastUpSyncTimeLabel)
        Me.syncInfoGB.Controls.Add(Me.Label3)
        Me.syncInfoGB.Controls.Add(Me.lastDownSyncTimeLabel)
        resources.ApplyResources(Me.syncInfoGB, "syncInfoGB")
        Me.syncInfoGB.Name = "syncInfoGB"
        Me.syncInfoGB.TabStop = False
        '
        'FrmDataSyncNew
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.syncInfoGB)
        Me.Controls.Add(Me.selectedAssetCB)
        Me.Controls.Add(Me.BtnTwoWay)
        Me.Controls.Add(Me.BtnUpLoad)
        Me.Controls.Add(Me.BtnDownSync)
        Me.Controls.Add(Me.sb)
        Me.Controls.Add(Me.MSPaste)
        Me.Controls.Add(Me.visibleSyncTreeView)
        Me.Controls.Add(Me.BtnClearDB)
        Me.Controls.Add(Me.labelLocal)
        Me.Controls.Add(Me.buttonDeselect)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDataSyncNew"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.syncInfoGB.ResumeLayout(False)
        Me.syncInfoGB.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonDeselect As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents labelLocal As System.Windows.Forms.Label
    Friend WithEvents BtnClearDB As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents visibleSyncTreeView As TreeView
    Friend WithEvents MSPaste As Button
    Friend WithEvents sb As StatusBar
    Friend WithEvents BtnDownSync As Button
    Friend WithEvents BtnUpLoad As Button
    Friend WithEvents BtnTwoWay As Button
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents OptionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PreferencesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents selectedAssetCB As System.Windows.Forms.CheckBox
End Class
End Namespace
