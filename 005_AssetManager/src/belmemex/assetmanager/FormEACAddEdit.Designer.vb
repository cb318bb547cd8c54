Namespace belmemex.assetmanager
Partial Class FormEACAddEdit
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEACAddEdit))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.eacNewEntIDTB = New System.Windows.Forms.TextBox()
        Me.eacNewNameTB = New System.Windows.Forms.TextBox()
        Me.eacCB = New System.Windows.Forms.ComboBox()
        Me.addEACRBFromNewEntry = New System.Windows.Forms.RadioButton()
        Me.addEACRBFromList = New System.Windows.Forms.RadioButton()
        Me.addEACToSiteBtn = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.addTab = New System.Windows.Forms.TabPage()
        Me.cancelBtn2 = New System.Windows.Forms.Button()
        Me.refreshUUIDBtn = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.eacNewUUIDTB = New System.Windows.Forms.TextBox()
        Me.editTab = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ipFilterTB_3 = New System.Windows.Forms.TextBox()
        Me.ipFilterTB_2 = New System.Windows.Forms.TextBox()
        Me.ipFilterTB_1 = New System.Windows.Forms.TextBox()
        Me.eacLocalIPLabel = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ipFilterTB_0 = New System.Windows.Forms.TextBox()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.eacUUIDTB = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.eacNameTB = New System.Windows.Forms.TextBox()
        Me.eacEntIDTB = New System.Windows.Forms.TextBox()
        Me.updateEACBtn = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.addTab.SuspendLayout()
        Me.editTab.SuspendLayout()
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
        'eacNewEntIDTB
        '
        resources.ApplyResources(Me.eacNewEntIDTB, "eacNewEntIDTB")
        Me.eacNewEntIDTB.Name = "eacNewEntIDTB"
        '
        'eacNewNameTB
        '
        resources.ApplyResources(Me.eacNewNameTB, "eacNewNameTB")
        Me.eacNewNameTB.Name = "eacNewNameTB"
        '
        'eacCB
        '
        Me.eacCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.eacCB.FormattingEnabled = True
        resources.ApplyResources(Me.eacCB, "eacCB")
        Me.eacCB.Name = "eacCB"
        '
        'addEACRBFromNewEntry
        '
        resources.ApplyResources(Me.addEACRBFromNewEntry, "addEACRBFromNewEntry")
        Me.addEACRBFromNewEntry.Name = "addEACRBFromNewEntry"
        Me.addEACRBFromNewEntry.TabStop = True
        Me.addEACRBFromNewEntry.UseVisualStyleBackColor = True
        '
        'addEACRBFromList
        '
        resources.ApplyResources(Me.addEACRBFromList, "addEACRBFromList")
        Me.addEACRBFromList.Name = "addEACRBFromList"
        Me.addEACRBFromList.TabStop = True
        Me.addEACRBFromList.UseVisualStyleBackColor = True
        '
        'addEACToSiteBtn
        '
        resources.ApplyResources(Me.addEACToSiteBtn, "addEACToSiteBtn")
        Me.addEACToSiteBtn.Name = "addEACToSiteBtn"
        Me.addEACToSiteBtn.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.addTab)
        Me.TabControl1.Controls.Add(Me.editTab)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'addTab
        '
        Me.addTab.Controls.Add(Me.cancelBtn2)
        Me.addTab.Controls.Add(Me.refreshUUIDBtn)
        Me.addTab.Controls.Add(Me.Label5)
        Me.addTab.Controls.Add(Me.eacNewUUIDTB)
        Me.addTab.Controls.Add(Me.addEACRBFromList)
        Me.addTab.Controls.Add(Me.Label2)
        Me.addTab.Controls.Add(Me.eacCB)
        Me.addTab.Controls.Add(Me.Label1)
        Me.addTab.Controls.Add(Me.addEACRBFromNewEntry)
        Me.addTab.Controls.Add(Me.eacNewNameTB)
        Me.addTab.Controls.Add(Me.eacNewEntIDTB)
        Me.addTab.Controls.Add(Me.addEACToSiteBtn)
        resources.ApplyResources(Me.addTab, "addTab")
        Me.addTab.Name = "addTab"
        Me.addTab.UseVisualStyleBackColor = True
        '
        'cancelBtn2
        '
        resources.ApplyResources(Me.cancelBtn2, "cancelBtn2")
        Me.cancelBtn2.Name = "cancelBtn2"
        Me.cancelBtn2.UseVisualStyleBackColor = True
        '
        'refreshUUIDBtn
        '
        resources.ApplyResources(Me.refreshUUIDBtn, "refreshUUIDBtn")
        Me.refreshUUIDBtn.Name = "refreshUUIDBtn"
        Me.refreshUUIDBtn.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'eacNewUUIDTB
        '
        resources.ApplyResources(Me.eacNewUUIDTB, "eacNewUUIDTB")
        Me.eacNewUUIDTB.Name = "eacNewUUIDTB"
        '
        'editTab
        '
        Me.editTab.Controls.Add(Me.Label11)
        Me.editTab.Controls.Add(Me.Label10)
        Me.editTab.Controls.Add(Me.Label9)
        Me.editTab.Controls.Add(Me.ipFilterTB_3)
        Me.editTab.Controls.Add(Me.ipFilterTB_2)
        Me.editTab.Controls.Add(Me.ipFilterTB_1)
        Me.editTab.Controls.Add(Me.eacLocalIPLabel)
        Me.editTab.Controls.Add(Me.Label8)
        Me.editTab.Controls.Add(Me.Label7)
        Me.editTab.Controls.Add(Me.ipFilterTB_0)
        Me.editTab.Controls.Add(Me.cancelBtn)
        Me.editTab.Controls.Add(Me.Label6)
        Me.editTab.Controls.Add(Me.eacUUIDTB)
        Me.editTab.Controls.Add(Me.Label3)
        Me.editTab.Controls.Add(Me.Label4)
        Me.editTab.Controls.Add(Me.eacNameTB)
        Me.editTab.Controls.Add(Me.eacEntIDTB)
        Me.editTab.Controls.Add(Me.updateEACBtn)
        resources.ApplyResources(Me.editTab, "editTab")
        Me.editTab.Name = "editTab"
        Me.editTab.UseVisualStyleBackColor = True
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'ipFilterTB_3
        '
        resources.ApplyResources(Me.ipFilterTB_3, "ipFilterTB_3")
        Me.ipFilterTB_3.Name = "ipFilterTB_3"
        '
        'ipFilterTB_2
        '
        resources.ApplyResources(Me.ipFilterTB_2, "ipFilterTB_2")
        Me.ipFilterTB_2.Name = "ipFilterTB_2"
        '
        'ipFilterTB_1
        '
        resources.ApplyResources(Me.ipFilterTB_1, "ipFilterTB_1")
        Me.ipFilterTB_1.Name = "ipFilterTB_1"
        '
        'eacLocalIPLabel
        '
        resources.ApplyResources(Me.eacLocalIPLabel, "eacLocalIPLabel")
        Me.eacLocalIPLabel.Name = "eacLocalIPLabel"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'ipFilterTB_0
        '
        resources.ApplyResources(Me.ipFilterTB_0, "ipFilterTB_0")
        Me.ipFilterTB_0.Name = "ipFilterTB_0"
        '
        'cancelBtn
        '
        resources.ApplyResources(Me.cancelBtn, "cancelBtn")
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'eacUUIDTB
        '
        resources.ApplyResources(Me.eacUUIDTB, "eacUUIDTB")
        Me.eacUUIDTB.Name = "eacUUIDTB"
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
        'eacNameTB
        '
        resources.ApplyResources(Me.eacNameTB, "eacNameTB")
        Me.eacNameTB.Name = "eacNameTB"
        '
        'eacEntIDTB
        '
        resources.ApplyResources(Me.eacEntIDTB, "eacEntIDTB")
        Me.eacEntIDTB.Name = "eacEntIDTB"
        '
        'updateEACBtn
        '
        resources.ApplyResources(Me.updateEACBtn, "updateEACBtn")
        Me.updateEACBtn.Name = "updateEACBtn"
        Me.updateEACBtn.UseVisualStyleBackColor = True
        '
        'FormEACAddEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "FormEACAddEdit"
        Me.TabControl1.ResumeLayout(False)
        Me.addTab.ResumeLayout(False)
        Me.addTab.PerformLayout()
        Me.editTab.ResumeLayout(False)
        Me.editTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents eacNewEntIDTB As TextBox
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
    Friend WithEvents eacEntIDTB As TextBox
    Friend WithEvents updateEACBtn As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents eacNewUUIDTB As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents eacUUIDTB As TextBox
    Friend WithEvents refreshUUIDBtn As Button
    Friend WithEvents cancelBtn As Button
    Friend WithEvents cancelBtn2 As Button
    Friend WithEvents eacLocalIPLabel As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents ipFilterTB_0 As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents ipFilterTB_3 As TextBox
    Friend WithEvents ipFilterTB_2 As TextBox
    Friend WithEvents ipFilterTB_1 As TextBox
End Class
End Namespace
