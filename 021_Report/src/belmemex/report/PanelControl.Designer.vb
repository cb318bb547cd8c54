Namespace belmemex.report
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PanelControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Public WithEvents TitleBar As Crownwood.DotNetMagic.Controls.TitleBar
    Public WithEvents PanelM As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TitleBar = New Crownwood.DotNetMagic.Controls.TitleBar()
        Me.PanelM = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'titleBar
        '
        Me.TitleBar.ArrowButton = Crownwood.DotNetMagic.Controls.ArrowButton.Down
        Me.TitleBar.Location = New System.Drawing.Point(0, 0)
        Me.TitleBar.MouseOverColor = System.Drawing.Color.Empty
        Me.TitleBar.Name = "titleBar"
        Me.TitleBar.Size = New System.Drawing.Size(152, 24)
        Me.TitleBar.TabIndex = 2
        Me.TitleBar.Text = "titleBar1"
        '
        'PanelM
        '
        Me.PanelM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelM.Location = New System.Drawing.Point(0, 0)
        Me.PanelM.Name = "PanelM"
        Me.PanelM.Size = New System.Drawing.Size(150, 150)
        Me.PanelM.TabIndex = 3
        '
        'PanelControl
        '
        Me.Controls.Add(Me.PanelM)
        Me.Controls.Add(Me.TitleBar)
        Me.Name = "PanelControl"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
