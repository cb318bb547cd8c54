<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEAMAddEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEAMAddEdit))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.eamNewSerialNumTB = New System.Windows.Forms.TextBox()
        Me.eamNewNameTB = New System.Windows.Forms.TextBox()
        Me.eamCB = New System.Windows.Forms.ComboBox()
        Me.addEAMRBFromNewEntry = New System.Windows.Forms.RadioButton()
        Me.addEAMRBFromList = New System.Windows.Forms.RadioButton()
        Me.addEAMToEACBtn = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cancelBtnFromNew = New System.Windows.Forms.Button()
        Me.eamNewMultiModeCB = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.eamNewIPTB = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.eamNewUserSerialNumTB = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.eamMultiModeCB = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.eamIPTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.eamUserSerialNumTB = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.eamNameTB = New System.Windows.Forms.TextBox()
        Me.eamSerialNumTB = New System.Windows.Forms.TextBox()
        Me.cmdBtn = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'eamNewSerialNumTB
        '
        resources.ApplyResources(Me.eamNewSerialNumTB, "eamNewSerialNumTB")
        Me.eamNewSerialNumTB.Name = "eamNewSerialNumTB"
        '
        'eamNewNameTB
        '
        resources.ApplyResources(Me.eamNewNameTB, "eamNewNameTB")
        Me.eamNewNameTB.Name = "eamNewNameTB"
        '
        'eamCB
        '
        Me.eamCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.eamCB.FormattingEnabled = True
        resources.ApplyResources(Me.eamCB, "eamCB")
        Me.eamCB.Name = "eamCB"
        '
        'addEAMRBFromNewEntry
        '
        resources.ApplyResources(Me.addEAMRBFromNewEntry, "addEAMRBFromNewEntry")
        Me.addEAMRBFromNewEntry.Name = "addEAMRBFromNewEntry"
        Me.addEAMRBFromNewEntry.TabStop = True
        Me.addEAMRBFromNewEntry.UseVisualStyleBackColor = True
        '
        'addEAMRBFromList
        '
        resources.ApplyResources(Me.addEAMRBFromList, "addEAMRBFromList")
        Me.addEAMRBFromList.Name = "addEAMRBFromList"
        Me.addEAMRBFromList.TabStop = True
        Me.addEAMRBFromList.UseVisualStyleBackColor = True
        '
        'addEAMToEACBtn
        '
        resources.ApplyResources(Me.addEAMToEACBtn, "addEAMToEACBtn")
        Me.addEAMToEACBtn.Name = "addEAMToEACBtn"
        Me.addEAMToEACBtn.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.cancelBtnFromNew)
        Me.TabPage1.Controls.Add(Me.eamNewMultiModeCB)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.eamNewIPTB)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.eamNewUserSerialNumTB)
        Me.TabPage1.Controls.Add(Me.addEAMRBFromList)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.eamCB)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.addEAMRBFromNewEntry)
        Me.TabPage1.Controls.Add(Me.eamNewNameTB)
        Me.TabPage1.Controls.Add(Me.eamNewSerialNumTB)
        Me.TabPage1.Controls.Add(Me.addEAMToEACBtn)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'cancelBtnFromNew
        '
        resources.ApplyResources(Me.cancelBtnFromNew, "cancelBtnFromNew")
        Me.cancelBtnFromNew.Name = "cancelBtnFromNew"
        Me.cancelBtnFromNew.UseVisualStyleBackColor = True
        '
        'eamNewMultiModeCB
        '
        Me.eamNewMultiModeCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.eamNewMultiModeCB.FormattingEnabled = True
        resources.ApplyResources(Me.eamNewMultiModeCB, "eamNewMultiModeCB")
        Me.eamNewMultiModeCB.Name = "eamNewMultiModeCB"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'eamNewIPTB
        '
        resources.ApplyResources(Me.eamNewIPTB, "eamNewIPTB")
        Me.eamNewIPTB.Name = "eamNewIPTB"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'eamNewUserSerialNumTB
        '
        resources.ApplyResources(Me.eamNewUserSerialNumTB, "eamNewUserSerialNumTB")
        Me.eamNewUserSerialNumTB.Name = "eamNewUserSerialNumTB"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cancelBtn)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.eamMultiModeCB)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.eamIPTB)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.eamUserSerialNumTB)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.eamNameTB)
        Me.TabPage2.Controls.Add(Me.eamSerialNumTB)
        Me.TabPage2.Controls.Add(Me.cmdBtn)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cancelBtn
        '
        resources.ApplyResources(Me.cancelBtn, "cancelBtn")
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'eamMultiModeCB
        '
        Me.eamMultiModeCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.eamMultiModeCB.FormattingEnabled = True
        resources.ApplyResources(Me.eamMultiModeCB, "eamMultiModeCB")
        Me.eamMultiModeCB.Name = "eamMultiModeCB"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'eamIPTB
        '
        resources.ApplyResources(Me.eamIPTB, "eamIPTB")
        Me.eamIPTB.Name = "eamIPTB"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'eamUserSerialNumTB
        '
        resources.ApplyResources(Me.eamUserSerialNumTB, "eamUserSerialNumTB")
        Me.eamUserSerialNumTB.Name = "eamUserSerialNumTB"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'eamNameTB
        '
        resources.ApplyResources(Me.eamNameTB, "eamNameTB")
        Me.eamNameTB.Name = "eamNameTB"
        '
        'eamSerialNumTB
        '
        resources.ApplyResources(Me.eamSerialNumTB, "eamSerialNumTB")
        Me.eamSerialNumTB.Name = "eamSerialNumTB"
        '
        'cmdBtn
        '
        resources.ApplyResources(Me.cmdBtn, "cmdBtn")
        Me.cmdBtn.Name = "cmdBtn"
        Me.cmdBtn.UseVisualStyleBackColor = True
        '
        'FormEAMAddEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "FormEAMAddEdit"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents eamNewSerialNumTB As System.Windows.Forms.TextBox
    Friend WithEvents eamNewNameTB As System.Windows.Forms.TextBox
    Friend WithEvents eamCB As System.Windows.Forms.ComboBox
    Friend WithEvents addEAMRBFromNewEntry As System.Windows.Forms.RadioButton
    Friend WithEvents addEAMRBFromList As System.Windows.Forms.RadioButton
    Friend WithEvents addEAMToEACBtn As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents eamNameTB As System.Windows.Forms.TextBox
    Friend WithEvents eamSerialNumTB As System.Windows.Forms.TextBox
    Friend WithEvents cmdBtn As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents eamNewUserSerialNumTB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents eamUserSerialNumTB As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents eamNewIPTB As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents eamIPTB As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents eamMultiModeCB As System.Windows.Forms.ComboBox
    Friend WithEvents eamNewMultiModeCB As System.Windows.Forms.ComboBox
    Friend WithEvents cancelBtn As System.Windows.Forms.Button
    Friend WithEvents cancelBtnFromNew As System.Windows.Forms.Button
End Class
