<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLicenseKey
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLicenseKey))
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.checkPB = New System.Windows.Forms.PictureBox()
        Me.pasteKeyBT = New System.Windows.Forms.Button()
        Me.pbSubmit = New System.Windows.Forms.Button()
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelChild.SuspendLayout()
        CType(Me.checkPB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.Controls.Add(Me.checkPB)
        Me.PanelChild.Controls.Add(Me.pasteKeyBT)
        Me.PanelChild.Controls.Add(Me.pbSubmit)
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
        Me.PanelChild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChild.Location = New System.Drawing.Point(0, 0)
        Me.PanelChild.Name = "PanelChild"
        Me.PanelChild.Size = New System.Drawing.Size(570, 289)
        Me.PanelChild.TabIndex = 0
        '
        'checkPB
        '
        Me.checkPB.Image = Global.ObroTo.My.Resources.Resources.checkmark
        Me.checkPB.Location = New System.Drawing.Point(316, 202)
        Me.checkPB.Name = "checkPB"
        Me.checkPB.Size = New System.Drawing.Size(47, 44)
        Me.checkPB.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.checkPB.TabIndex = 45
        Me.checkPB.TabStop = False
        Me.checkPB.Visible = False
        '
        'pasteKeyBT
        '
        Me.pasteKeyBT.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pasteKeyBT.BackgroundImage = Global.ObroTo.My.Resources.Resources.Paste_icon1
        Me.pasteKeyBT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pasteKeyBT.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.pasteKeyBT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.pasteKeyBT.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pasteKeyBT.ForeColor = System.Drawing.Color.Black
        Me.pasteKeyBT.Location = New System.Drawing.Point(511, 122)
        Me.pasteKeyBT.Name = "pasteKeyBT"
        Me.pasteKeyBT.Size = New System.Drawing.Size(46, 41)
        Me.pasteKeyBT.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.pasteKeyBT, "Paste Key")
        Me.pasteKeyBT.UseVisualStyleBackColor = False
        '
        'pbSubmit
        '
        Me.pbSubmit.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbSubmit.BackgroundImage = Global.ObroTo.My.Resources.Resources._1423275612_old_edit_redo1
        Me.pbSubmit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pbSubmit.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.pbSubmit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.pbSubmit.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbSubmit.Location = New System.Drawing.Point(458, 195)
        Me.pbSubmit.Name = "pbSubmit"
        Me.pbSubmit.Size = New System.Drawing.Size(55, 51)
        Me.pbSubmit.TabIndex = 5
        Me.pbSubmit.UseVisualStyleBackColor = False
        Me.pbSubmit.Visible = False
        '
        'lblLicenseKeyDiscription
        '
        Me.lblLicenseKeyDiscription.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicenseKeyDiscription.Location = New System.Drawing.Point(12, 205)
        Me.lblLicenseKeyDiscription.Name = "lblLicenseKeyDiscription"
        Me.lblLicenseKeyDiscription.Size = New System.Drawing.Size(298, 41)
        Me.lblLicenseKeyDiscription.TabIndex = 44
        Me.lblLicenseKeyDiscription.Text = "Please enter your license information"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.Label7.Location = New System.Drawing.Point(417, 134)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(12, 16)
        Me.Label7.TabIndex = 42
        Me.Label7.Text = "-"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.Label6.Location = New System.Drawing.Point(333, 134)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(12, 16)
        Me.Label6.TabIndex = 41
        Me.Label6.Text = "-"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.Label5.Location = New System.Drawing.Point(249, 134)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(12, 16)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = "-"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.Label4.Location = New System.Drawing.Point(165, 134)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(12, 16)
        Me.Label4.TabIndex = 39
        Me.Label4.Text = "-"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.Label3.Location = New System.Drawing.Point(81, 134)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(12, 16)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "-"
        '
        'textSeg6
        '
        Me.textSeg6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.textSeg6.Location = New System.Drawing.Point(435, 131)
        Me.textSeg6.MaxLength = 5
        Me.textSeg6.Name = "textSeg6"
        Me.textSeg6.Size = New System.Drawing.Size(60, 22)
        Me.textSeg6.TabIndex = 6
        Me.textSeg6.Tag = "0"
        '
        'textSeg5
        '
        Me.textSeg5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.textSeg5.Location = New System.Drawing.Point(351, 131)
        Me.textSeg5.MaxLength = 5
        Me.textSeg5.Name = "textSeg5"
        Me.textSeg5.Size = New System.Drawing.Size(60, 22)
        Me.textSeg5.TabIndex = 5
        Me.textSeg5.Tag = "0"
        '
        'textSeg4
        '
        Me.textSeg4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.textSeg4.Location = New System.Drawing.Point(267, 131)
        Me.textSeg4.MaxLength = 5
        Me.textSeg4.Name = "textSeg4"
        Me.textSeg4.Size = New System.Drawing.Size(60, 22)
        Me.textSeg4.TabIndex = 4
        Me.textSeg4.Tag = "0"
        '
        'textSeg3
        '
        Me.textSeg3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.textSeg3.Location = New System.Drawing.Point(183, 131)
        Me.textSeg3.MaxLength = 5
        Me.textSeg3.Name = "textSeg3"
        Me.textSeg3.Size = New System.Drawing.Size(60, 22)
        Me.textSeg3.TabIndex = 3
        Me.textSeg3.Tag = "0"
        '
        'textSeg2
        '
        Me.textSeg2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.textSeg2.Location = New System.Drawing.Point(99, 131)
        Me.textSeg2.MaxLength = 5
        Me.textSeg2.Name = "textSeg2"
        Me.textSeg2.Size = New System.Drawing.Size(60, 22)
        Me.textSeg2.TabIndex = 2
        Me.textSeg2.Tag = "0"
        '
        'TextCompanyName
        '
        Me.TextCompanyName.BackColor = System.Drawing.Color.White
        Me.TextCompanyName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextCompanyName.Location = New System.Drawing.Point(15, 62)
        Me.TextCompanyName.MaxLength = 100
        Me.TextCompanyName.Name = "TextCompanyName"
        Me.TextCompanyName.Size = New System.Drawing.Size(480, 22)
        Me.TextCompanyName.TabIndex = 0
        Me.TextCompanyName.Tag = "1"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(123, 16)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "License Key"
        '
        'label1
        '
        Me.label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label1.Location = New System.Drawing.Point(12, 30)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(123, 16)
        Me.label1.TabIndex = 30
        Me.label1.Text = "Company Name"
        '
        'textSeg1
        '
        Me.textSeg1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.textSeg1.Location = New System.Drawing.Point(15, 131)
        Me.textSeg1.MaxLength = 5
        Me.textSeg1.Name = "textSeg1"
        Me.textSeg1.Size = New System.Drawing.Size(60, 22)
        Me.textSeg1.TabIndex = 1
        Me.textSeg1.Tag = "0"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.ReshowDelay = 100
        '
        'FormLicenseKey
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 289)
        Me.Controls.Add(Me.PanelChild)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormLicenseKey"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Input License Key"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        CType(Me.checkPB, System.ComponentModel.ISupportInitialize).EndInit()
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
    Public WithEvents lblLicenseKeyDiscription As System.Windows.Forms.Label
    Friend WithEvents pbSubmit As System.Windows.Forms.Button
    Friend WithEvents pasteKeyBT As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents checkPB As System.Windows.Forms.PictureBox
End Class
