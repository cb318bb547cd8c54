Namespace belmemex.accountmanager
    Partial Class frmListManager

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
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListManager))
            Me.PanelLeft = New System.Windows.Forms.Panel()
            Me.TreeViewManager = New System.Windows.Forms.TreeView()
            Me.Splitter1 = New System.Windows.Forms.Splitter()
            Me.PanelRight = New System.Windows.Forms.Panel()
            Me.PanelRight_Main = New System.Windows.Forms.Panel()
            Me.PanelRight_BottomLinks = New System.Windows.Forms.Panel()
            Me.BarPanel1 = New System.Windows.Forms.Panel()
            Me.PanelRight_Bottom = New System.Windows.Forms.Panel()
            Me.ButtonClose = New System.Windows.Forms.Button()
            Me.PanelLeft.SuspendLayout()
            Me.PanelRight.SuspendLayout()
            Me.PanelRight_BottomLinks.SuspendLayout()
            Me.PanelRight_Bottom.SuspendLayout()
            Me.SuspendLayout()
            '
            'PanelLeft
            '
            Me.PanelLeft.Controls.Add(Me.TreeViewManager)
            resources.ApplyResources(Me.PanelLeft, "PanelLeft")
            Me.PanelLeft.Name = "PanelLeft"
            '
            'TreeViewManager
            '
            resources.ApplyResources(Me.TreeViewManager, "TreeViewManager")
            Me.TreeViewManager.HotTracking = True
            Me.TreeViewManager.ItemHeight = 18
            Me.TreeViewManager.Name = "TreeViewManager"
            '
            'Splitter1
            '
            Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            resources.ApplyResources(Me.Splitter1, "Splitter1")
            Me.Splitter1.Name = "Splitter1"
            Me.Splitter1.TabStop = False
            '
            'PanelRight
            '
            Me.PanelRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.PanelRight.Controls.Add(Me.PanelRight_Main)
            Me.PanelRight.Controls.Add(Me.PanelRight_BottomLinks)
            Me.PanelRight.Controls.Add(Me.PanelRight_Bottom)
            resources.ApplyResources(Me.PanelRight, "PanelRight")
            Me.PanelRight.Name = "PanelRight"
            '
            'PanelRight_Main
            '
            Me.PanelRight_Main.BackColor = System.Drawing.SystemColors.Window
            resources.ApplyResources(Me.PanelRight_Main, "PanelRight_Main")
            Me.PanelRight_Main.Name = "PanelRight_Main"
            '
            'PanelRight_BottomLinks
            '
            Me.PanelRight_BottomLinks.BackColor = System.Drawing.SystemColors.Window
            Me.PanelRight_BottomLinks.Controls.Add(Me.BarPanel1)
            resources.ApplyResources(Me.PanelRight_BottomLinks, "PanelRight_BottomLinks")
            Me.PanelRight_BottomLinks.Name = "PanelRight_BottomLinks"
            '
            'BarPanel1
            '
            Me.BarPanel1.BackColor = System.Drawing.SystemColors.ControlLight
            Me.BarPanel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            resources.ApplyResources(Me.BarPanel1, "BarPanel1")
            Me.BarPanel1.Name = "BarPanel1"
            '
            'PanelRight_Bottom
            '
            Me.PanelRight_Bottom.BackColor = System.Drawing.SystemColors.Window
            Me.PanelRight_Bottom.Controls.Add(Me.ButtonClose)
            resources.ApplyResources(Me.PanelRight_Bottom, "PanelRight_Bottom")
            Me.PanelRight_Bottom.Name = "PanelRight_Bottom"
            '
            'ButtonClose
            '
            resources.ApplyResources(Me.ButtonClose, "ButtonClose")
            Me.ButtonClose.BackColor = System.Drawing.SystemColors.Control
            Me.ButtonClose.Name = "ButtonClose"
            Me.ButtonClose.UseVisualStyleBackColor = False
            '
            'frmListManager
            '
            resources.ApplyResources(Me, "$this")
            Me.Controls.Add(Me.PanelRight)
            Me.Controls.Add(Me.Splitter1)
            Me.Controls.Add(Me.PanelLeft)
            Me.Name = "frmListManager"
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            Me.PanelLeft.ResumeLayout(False)
            Me.PanelRight.ResumeLayout(False)
            Me.PanelRight_BottomLinks.ResumeLayout(False)
            Me.PanelRight_Bottom.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents PanelLeft As System.Windows.Forms.Panel
        Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
        Friend WithEvents PanelRight As System.Windows.Forms.Panel
        Friend WithEvents TreeViewManager As System.Windows.Forms.TreeView
        Friend WithEvents PanelRight_Main As System.Windows.Forms.Panel
        Friend WithEvents PanelRight_BottomLinks As System.Windows.Forms.Panel
        Friend WithEvents PanelRight_Bottom As System.Windows.Forms.Panel
        Friend WithEvents ButtonClose As System.Windows.Forms.Button
        Friend WithEvents BarPanel1 As System.Windows.Forms.Panel
    End Class
End Namespace
