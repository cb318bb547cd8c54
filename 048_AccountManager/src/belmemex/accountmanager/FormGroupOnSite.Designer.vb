Namespace belmemex.accountmanager
Partial Public Class FormGroupOnSite
    Inherits clsAccountManagerUtil

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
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
	Friend WithEvents PanelTop As System.Windows.Forms.Panel
	Friend WithEvents PanelBottom As System.Windows.Forms.Panel
	Friend WithEvents PanelLeft As System.Windows.Forms.Panel
	Friend WithEvents PanelRight As System.Windows.Forms.Panel
	Friend WithEvents ButtonCancel As System.Windows.Forms.Button
	Friend WithEvents PanelSitesList As System.Windows.Forms.Panel
	Friend WithEvents ButtonApply As System.Windows.Forms.Button
	Friend WithEvents ButtonOK As System.Windows.Forms.Button
	Friend WithEvents LabelTopMessage As System.Windows.Forms.Label
	Friend WithEvents LabelDescription As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormGroupOnSite))
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.LabelTopMessage = New System.Windows.Forms.Label()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.PanelLeft = New System.Windows.Forms.Panel()
        Me.PanelSitesList = New System.Windows.Forms.Panel()
        Me.PanelRight = New System.Windows.Forms.Panel()
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.PanelTop.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.PanelLeft.SuspendLayout()
        Me.PanelRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.LabelTopMessage)
        resources.ApplyResources(Me.PanelTop, "PanelTop")
        Me.PanelTop.Name = "PanelTop"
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
        Me.PanelLeft.Controls.Add(Me.PanelSitesList)
        resources.ApplyResources(Me.PanelLeft, "PanelLeft")
        Me.PanelLeft.Name = "PanelLeft"
        '
        'PanelSitesList
        '
        resources.ApplyResources(Me.PanelSitesList, "PanelSitesList")
        Me.PanelSitesList.BackColor = System.Drawing.Color.White
        Me.PanelSitesList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelSitesList.Name = "PanelSitesList"
        '
        'PanelRight
        '
        Me.PanelRight.Controls.Add(Me.LabelDescription)
        resources.ApplyResources(Me.PanelRight, "PanelRight")
        Me.PanelRight.Name = "PanelRight"
        '
        'LabelDescription
        '
        resources.ApplyResources(Me.LabelDescription, "LabelDescription")
        Me.LabelDescription.Name = "LabelDescription"
        '
        'FormGroupOnSite
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelRight)
        Me.Controls.Add(Me.PanelLeft)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTop)
        Me.Name = "FormGroupOnSite"
        Me.PanelTop.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelLeft.ResumeLayout(False)
        Me.PanelRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
