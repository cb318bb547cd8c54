<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEACAddEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.eacNewSerialNumTB = New System.Windows.Forms.TextBox()
        Me.eacNewNameTB = New System.Windows.Forms.TextBox()
        Me.eacCB = New System.Windows.Forms.ComboBox()
        Me.addEACRBFromNewEntry = New System.Windows.Forms.RadioButton()
        Me.addEACRBFromList = New System.Windows.Forms.RadioButton()
        Me.addEACToSiteBtn = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.addTab = New System.Windows.Forms.TabPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.eacNewUserSerialNumTB = New System.Windows.Forms.TextBox()
        Me.editTab = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.eacUserSerialNumTB = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.eacNameTB = New System.Windows.Forms.TextBox()
        Me.eacSerialNumTB = New System.Windows.Forms.TextBox()
        Me.cmdBtn = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.addTab.SuspendLayout()
        Me.editTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 173)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Controller Serial Number"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Controller Name"
        '
        'eacNewSerialNumTB
        '
        Me.eacNewSerialNumTB.Location = New System.Drawing.Point(56, 194)
        Me.eacNewSerialNumTB.Name = "eacNewSerialNumTB"
        Me.eacNewSerialNumTB.Size = New System.Drawing.Size(167, 20)
        Me.eacNewSerialNumTB.TabIndex = 6
        '
        'eacNewNameTB
        '
        Me.eacNewNameTB.Location = New System.Drawing.Point(56, 137)
        Me.eacNewNameTB.Name = "eacNewNameTB"
        Me.eacNewNameTB.Size = New System.Drawing.Size(167, 20)
        Me.eacNewNameTB.TabIndex = 5
        '
        'eacCB
        '
        Me.eacCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.eacCB.FormattingEnabled = True
        Me.eacCB.Location = New System.Drawing.Point(35, 39)
        Me.eacCB.Name = "eacCB"
        Me.eacCB.Size = New System.Drawing.Size(188, 21)
        Me.eacCB.TabIndex = 4
        '
        'addEACRBFromNewEntry
        '
        Me.addEACRBFromNewEntry.AutoSize = True
        Me.addEACRBFromNewEntry.Location = New System.Drawing.Point(6, 94)
        Me.addEACRBFromNewEntry.Name = "addEACRBFromNewEntry"
        Me.addEACRBFromNewEntry.Size = New System.Drawing.Size(100, 17)
        Me.addEACRBFromNewEntry.TabIndex = 3
        Me.addEACRBFromNewEntry.TabStop = True
        Me.addEACRBFromNewEntry.Text = "From New Entry"
        Me.addEACRBFromNewEntry.UseVisualStyleBackColor = True
        '
        'addEACRBFromList
        '
        Me.addEACRBFromList.AutoSize = True
        Me.addEACRBFromList.Location = New System.Drawing.Point(6, 16)
        Me.addEACRBFromList.Name = "addEACRBFromList"
        Me.addEACRBFromList.Size = New System.Drawing.Size(67, 17)
        Me.addEACRBFromList.TabIndex = 2
        Me.addEACRBFromList.TabStop = True
        Me.addEACRBFromList.Text = "From List"
        Me.addEACRBFromList.UseVisualStyleBackColor = True
        '
        'addEACToSiteBtn
        '
        Me.addEACToSiteBtn.Location = New System.Drawing.Point(73, 301)
        Me.addEACToSiteBtn.Name = "addEACToSiteBtn"
        Me.addEACToSiteBtn.Size = New System.Drawing.Size(117, 41)
        Me.addEACToSiteBtn.TabIndex = 1
        Me.addEACToSiteBtn.Text = "Add Controller To Site"
        Me.addEACToSiteBtn.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.addTab)
        Me.TabControl1.Controls.Add(Me.editTab)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(307, 401)
        Me.TabControl1.TabIndex = 9
        '
        'addTab
        '
        Me.addTab.Controls.Add(Me.Label5)
        Me.addTab.Controls.Add(Me.eacNewUserSerialNumTB)
        Me.addTab.Controls.Add(Me.addEACRBFromList)
        Me.addTab.Controls.Add(Me.Label2)
        Me.addTab.Controls.Add(Me.eacCB)
        Me.addTab.Controls.Add(Me.Label1)
        Me.addTab.Controls.Add(Me.addEACRBFromNewEntry)
        Me.addTab.Controls.Add(Me.eacNewNameTB)
        Me.addTab.Controls.Add(Me.eacNewSerialNumTB)
        Me.addTab.Controls.Add(Me.addEACToSiteBtn)
        Me.addTab.Location = New System.Drawing.Point(4, 22)
        Me.addTab.Name = "addTab"
        Me.addTab.Padding = New System.Windows.Forms.Padding(3)
        Me.addTab.Size = New System.Drawing.Size(299, 375)
        Me.addTab.TabIndex = 0
        Me.addTab.Text = "Add To Site"
        Me.addTab.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(35, 226)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "User Serial Number"
        '
        'eacNewUserSerialNumTB
        '
        Me.eacNewUserSerialNumTB.Location = New System.Drawing.Point(56, 247)
        Me.eacNewUserSerialNumTB.Name = "eacNewUserSerialNumTB"
        Me.eacNewUserSerialNumTB.Size = New System.Drawing.Size(167, 20)
        Me.eacNewUserSerialNumTB.TabIndex = 11
        '
        'editTab
        '
        Me.editTab.Controls.Add(Me.Label6)
        Me.editTab.Controls.Add(Me.eacUserSerialNumTB)
        Me.editTab.Controls.Add(Me.Label3)
        Me.editTab.Controls.Add(Me.Label4)
        Me.editTab.Controls.Add(Me.eacNameTB)
        Me.editTab.Controls.Add(Me.eacSerialNumTB)
        Me.editTab.Controls.Add(Me.cmdBtn)
        Me.editTab.Location = New System.Drawing.Point(4, 22)
        Me.editTab.Name = "editTab"
        Me.editTab.Padding = New System.Windows.Forms.Padding(3)
        Me.editTab.Size = New System.Drawing.Size(299, 375)
        Me.editTab.TabIndex = 1
        Me.editTab.Text = "Edit Controller"
        Me.editTab.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 191)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "User Serial Number"
        '
        'eacUserSerialNumTB
        '
        Me.eacUserSerialNumTB.Location = New System.Drawing.Point(41, 221)
        Me.eacUserSerialNumTB.Name = "eacUserSerialNumTB"
        Me.eacUserSerialNumTB.Size = New System.Drawing.Size(191, 20)
        Me.eacUserSerialNumTB.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Controller Serial Number"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 117)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Controller Name"
        '
        'eacNameTB
        '
        Me.eacNameTB.Location = New System.Drawing.Point(41, 147)
        Me.eacNameTB.Name = "eacNameTB"
        Me.eacNameTB.Size = New System.Drawing.Size(191, 20)
        Me.eacNameTB.TabIndex = 10
        '
        'eacSerialNumTB
        '
        Me.eacSerialNumTB.Location = New System.Drawing.Point(41, 75)
        Me.eacSerialNumTB.Name = "eacSerialNumTB"
        Me.eacSerialNumTB.Size = New System.Drawing.Size(191, 20)
        Me.eacSerialNumTB.TabIndex = 11
        '
        'cmdBtn
        '
        Me.cmdBtn.Location = New System.Drawing.Point(73, 277)
        Me.cmdBtn.Name = "cmdBtn"
        Me.cmdBtn.Size = New System.Drawing.Size(117, 41)
        Me.cmdBtn.TabIndex = 9
        Me.cmdBtn.Text = "Update Controller"
        Me.cmdBtn.UseVisualStyleBackColor = True
        '
        'FormEACAddEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(307, 401)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "FormEACAddEdit"
        Me.Text = "Add"
        Me.TabControl1.ResumeLayout(False)
        Me.addTab.ResumeLayout(False)
        Me.addTab.PerformLayout()
        Me.editTab.ResumeLayout(False)
        Me.editTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents eacNewSerialNumTB As TextBox
    Friend WithEvents eacNewNameTB As TextBox
    Friend WithEvents eacCB As ComboBox
    Friend WithEvents addEACRBFromNewEntry As RadioButton
    Friend WithEvents addEACRBFromList As RadioButton
    Friend WithEvents addEACToSiteBtn As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents addTab As TabPage
    Friend WithEvents editTab As TabPage
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents eacNameTB As TextBox
    Friend WithEvents eacSerialNumTB As TextBox
    Friend WithEvents cmdBtn As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents eacNewUserSerialNumTB As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents eacUserSerialNumTB As TextBox
End Class
