Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWatchListManagment
    Inherits clsAccountManagerUtil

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelLeft As System.Windows.Forms.Panel
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents PanelWLList As System.Windows.Forms.Panel
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents LabelTopMessage As System.Windows.Forms.Label
    Friend WithEvents cbAgent As System.Windows.Forms.ComboBox
    Friend WithEvents LabelAgent As System.Windows.Forms.Label
    Friend WithEvents LabelSite As System.Windows.Forms.Label
    Friend WithEvents cbSite As System.Windows.Forms.ComboBox
    Friend WithEvents rtf As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWatchListManagment))
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.cbSite = New System.Windows.Forms.ComboBox()
        Me.cbAgent = New System.Windows.Forms.ComboBox()
        Me.LabelSite = New System.Windows.Forms.Label()
        Me.LabelAgent = New System.Windows.Forms.Label()
        Me.LabelTopMessage = New System.Windows.Forms.Label()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.PanelLeft = New System.Windows.Forms.Panel()
        Me.PanelWLList = New System.Windows.Forms.Panel()
        Me.PanelRight = New System.Windows.Forms.Panel()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.PanelTop.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.PanelLeft.SuspendLayout()
        Me.PanelRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.cbSite)
        Me.PanelTop.Controls.Add(Me.cbAgent)
        Me.PanelTop.Controls.Add(Me.LabelSite)
        Me.PanelTop.Controls.Add(Me.LabelAgent)
        Me.PanelTop.Controls.Add(Me.LabelTopMessage)
        resources.ApplyResources(Me.PanelTop, "PanelTop")
        Me.PanelTop.Name = "PanelTop"
        '
        'cbSite
        '
        Me.cbSite.DisplayMember = """Text"""
        Me.cbSite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSite.FormattingEnabled = True
        resources.ApplyResources(Me.cbSite, "cbSite")
        Me.cbSite.Name = "cbSite"
        '
        'cbAgent
        '
        Me.cbAgent.DisplayMember = """Text"""
        Me.cbAgent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAgent.FormattingEnabled = True
        resources.ApplyResources(Me.cbAgent, "cbAgent")
        Me.cbAgent.Name = "cbAgent"
        '
        'LabelSite
        '
        resources.ApplyResources(Me.LabelSite, "LabelSite")
        Me.LabelSite.Name = "LabelSite"
        '
        'LabelAgent
        '
        resources.ApplyResources(Me.LabelAgent, "LabelAgent")
        Me.LabelAgent.Name = "LabelAgent"
        '
        'LabelTopMessage
        '
        resources.ApplyResources(Me.LabelTopMessage, "LabelTopMessage")
        Me.LabelTopMessage.Name = "LabelTopMessage"
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.ButtonCancel)
        Me.PanelBottom.Controls.Add(Me.ButtonApply)
        Me.PanelBottom.Controls.Add(Me.ButtonOK)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'ButtonApply
        '
        resources.ApplyResources(Me.ButtonApply, "ButtonApply")
        Me.ButtonApply.Name = "ButtonApply"
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        '
        'PanelLeft
        '
        Me.PanelLeft.Controls.Add(Me.PanelWLList)
        resources.ApplyResources(Me.PanelLeft, "PanelLeft")
        Me.PanelLeft.Name = "PanelLeft"
        '
        'PanelWLList
        '
        resources.ApplyResources(Me.PanelWLList, "PanelWLList")
        Me.PanelWLList.BackColor = System.Drawing.Color.White
        Me.PanelWLList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelWLList.Name = "PanelWLList"
        '
        'PanelRight
        '
        Me.PanelRight.Controls.Add(Me.RichTextBox1)
        Me.PanelRight.Controls.Add(Me.rtf)
        resources.ApplyResources(Me.PanelRight, "PanelRight")
        Me.PanelRight.Name = "PanelRight"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.RichTextBox1, "RichTextBox1")
        Me.RichTextBox1.Name = "RichTextBox1"
        '
        'rtf
        '
        Me.rtf.BackColor = System.Drawing.SystemColors.Control
        Me.rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.rtf, "rtf")
        Me.rtf.Name = "rtf"
        '
        'FormWatchListManagment
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelRight)
        Me.Controls.Add(Me.PanelLeft)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTop)
        Me.Name = "FormWatchListManagment"
        Me.TopLevel = True
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelLeft.ResumeLayout(False)
        Me.PanelRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
