<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormServerKey
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormServerKey))
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.submitBtn = New System.Windows.Forms.Button()
        Me.enterpriseName = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.serverType = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.noOfSites = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.noOfSeats = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblLicenseKeyDiscription = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.textSeg6 = New System.Windows.Forms.TextBox()
        Me.textSeg5 = New System.Windows.Forms.TextBox()
        Me.textSeg4 = New System.Windows.Forms.TextBox()
        Me.textSeg3 = New System.Windows.Forms.TextBox()
        Me.textSeg2 = New System.Windows.Forms.TextBox()
        Me.TextCompanyName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.textSeg1 = New System.Windows.Forms.TextBox()
        Me.PanelChild.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.Controls.Add(Me.submitBtn)
        Me.PanelChild.Controls.Add(Me.enterpriseName)
        Me.PanelChild.Controls.Add(Me.Label12)
        Me.PanelChild.Controls.Add(Me.serverType)
        Me.PanelChild.Controls.Add(Me.Label10)
        Me.PanelChild.Controls.Add(Me.noOfSites)
        Me.PanelChild.Controls.Add(Me.Label9)
        Me.PanelChild.Controls.Add(Me.noOfSeats)
        Me.PanelChild.Controls.Add(Me.Label8)
        Me.PanelChild.Controls.Add(Me.lblLicenseKeyDiscription)
        Me.PanelChild.Controls.Add(Me.Label7)
        Me.PanelChild.Controls.Add(Me.Label6)
        Me.PanelChild.Controls.Add(Me.Label5)
        Me.PanelChild.Controls.Add(Me.Label4)
        Me.PanelChild.Controls.Add(Me.Label3)
        Me.PanelChild.Controls.Add(Me.textSeg6)
        Me.PanelChild.Controls.Add(Me.textSeg5)
        Me.PanelChild.Controls.Add(Me.textSeg4)
        Me.PanelChild.Controls.Add(Me.textSeg3)
        Me.PanelChild.Controls.Add(Me.textSeg2)
        Me.PanelChild.Controls.Add(Me.TextCompanyName)
        Me.PanelChild.Controls.Add(Me.Label2)
        Me.PanelChild.Controls.Add(Me.label1)
        Me.PanelChild.Controls.Add(Me.textSeg1)
        resources.ApplyResources(Me.PanelChild, "PanelChild")
        Me.PanelChild.Name = "PanelChild"
        '
        'submitBtn
        '
        Me.submitBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.submitBtn, "submitBtn")
        Me.submitBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.submitBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.submitBtn.Name = "submitBtn"
        Me.submitBtn.UseVisualStyleBackColor = False
        '
        'enterpriseName
        '
        resources.ApplyResources(Me.enterpriseName, "enterpriseName")
        Me.enterpriseName.Name = "enterpriseName"
        Me.enterpriseName.ReadOnly = True
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'serverType
        '
        resources.ApplyResources(Me.serverType, "serverType")
        Me.serverType.Name = "serverType"
        Me.serverType.ReadOnly = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'noOfSites
        '
        resources.ApplyResources(Me.noOfSites, "noOfSites")
        Me.noOfSites.Name = "noOfSites"
        Me.noOfSites.ReadOnly = True
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'noOfSeats
        '
        resources.ApplyResources(Me.noOfSeats, "noOfSeats")
        Me.noOfSeats.Name = "noOfSeats"
        Me.noOfSeats.ReadOnly = True
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'lblLicenseKeyDiscription
        '
        resources.ApplyResources(Me.lblLicenseKeyDiscription, "lblLicenseKeyDiscription")
        Me.lblLicenseKeyDiscription.Name = "lblLicenseKeyDiscription"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'textSeg6
        '
        resources.ApplyResources(Me.textSeg6, "textSeg6")
        Me.textSeg6.Name = "textSeg6"
        Me.textSeg6.Tag = "0"
        '
        'textSeg5
        '
        resources.ApplyResources(Me.textSeg5, "textSeg5")
        Me.textSeg5.Name = "textSeg5"
        Me.textSeg5.Tag = "0"
        '
        'textSeg4
        '
        resources.ApplyResources(Me.textSeg4, "textSeg4")
        Me.textSeg4.Name = "textSeg4"
        Me.textSeg4.Tag = "0"
        '
        'textSeg3
        '
        resources.ApplyResources(Me.textSeg3, "textSeg3")
        Me.textSeg3.Name = "textSeg3"
        Me.textSeg3.Tag = "0"
        '
        'textSeg2
        '
        resources.ApplyResources(Me.textSeg2, "textSeg2")
        Me.textSeg2.Name = "textSeg2"
        Me.textSeg2.Tag = "0"
        '
        'TextCompanyName
        '
        Me.TextCompanyName.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TextCompanyName, "TextCompanyName")
        Me.TextCompanyName.Name = "TextCompanyName"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'textSeg1
        '
        resources.ApplyResources(Me.textSeg1, "textSeg1")
        Me.textSeg1.Name = "textSeg1"
        Me.textSeg1.Tag = "0"
        '
        'FormServerKey
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelChild)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormServerKey"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents textSeg1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents TextCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents textSeg6 As System.Windows.Forms.TextBox
    Friend WithEvents textSeg5 As System.Windows.Forms.TextBox
    Friend WithEvents textSeg4 As System.Windows.Forms.TextBox
    Friend WithEvents textSeg3 As System.Windows.Forms.TextBox
    Friend WithEvents textSeg2 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblLicenseKeyDiscription As System.Windows.Forms.Label
    Friend WithEvents noOfSites As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents noOfSeats As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents serverType As System.Windows.Forms.TextBox
    Friend WithEvents enterpriseName As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents submitBtn As System.Windows.Forms.Button
End Class
