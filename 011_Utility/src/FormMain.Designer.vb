Partial Class FormMain
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents exitBtn As System.Windows.Forms.Button
    Friend WithEvents backBtn As System.Windows.Forms.Button
    Friend WithEvents mainBtn As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.mainBtn = New System.Windows.Forms.Button()
        Me.backBtn = New System.Windows.Forms.Button()
        Me.exitBtn = New System.Windows.Forms.Button()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.PanelChild, "PanelChild")
        Me.PanelChild.Name = "PanelChild"
        '
        'PanelBottom
        '
        Me.PanelBottom.BackColor = System.Drawing.Color.Orange
        Me.PanelBottom.Controls.Add(Me.mainBtn)
        Me.PanelBottom.Controls.Add(Me.backBtn)
        Me.PanelBottom.Controls.Add(Me.exitBtn)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'mainBtn
        '
        Me.mainBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.mainBtn, "mainBtn")
        Me.mainBtn.Name = "mainBtn"
        Me.mainBtn.UseVisualStyleBackColor = False
        '
        'backBtn
        '
        Me.backBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.backBtn, "backBtn")
        Me.backBtn.Name = "backBtn"
        Me.backBtn.UseVisualStyleBackColor = False
        '
        'exitBtn
        '
        Me.exitBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.exitBtn, "exitBtn")
        Me.exitBtn.Name = "exitBtn"
        Me.exitBtn.UseVisualStyleBackColor = False
        '
        'FormMain
        '
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelChild)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "FormMain"
        Me.PanelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
