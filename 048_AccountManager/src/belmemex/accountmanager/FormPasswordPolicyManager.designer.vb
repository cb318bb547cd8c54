Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPasswordPolicyManager
    Inherits clsAccountManagerUtil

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
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPasswordPolicyManager))
        Me.label0 = New System.Windows.Forms.Label()
        Me.minLengthTB = New System.Windows.Forms.TextBox()
        Me.expirationTB = New System.Windows.Forms.TextBox()
        Me.minNumbersTB = New System.Windows.Forms.TextBox()
        Me.minUpperTB = New System.Windows.Forms.TextBox()
        Me.minSpecialCharTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.applyBtn = New System.Windows.Forms.Button()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.allowOldPasswordCB = New System.Windows.Forms.ComboBox()
        Me.formToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.alertUserExpirationCB = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.daysToAlertUserTB = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.minLettersTB = New System.Windows.Forms.TextBox()
        Me.specialCharactersCB = New System.Windows.Forms.CheckBox()
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.srverAuthenticationModeCB = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lastPasswordPreventionCB = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cbNoExpiration = New System.Windows.Forms.CheckBox()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel1.SuspendLayout()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'label0
        '
        resources.ApplyResources(Me.label0, "label0")
        Me.label0.Name = "label0"
        '
        'minLengthTB
        '
        resources.ApplyResources(Me.minLengthTB, "minLengthTB")
        Me.minLengthTB.Name = "minLengthTB"
        '
        'expirationTB
        '
        resources.ApplyResources(Me.expirationTB, "expirationTB")
        Me.expirationTB.Name = "expirationTB"
        '
        'minNumbersTB
        '
        resources.ApplyResources(Me.minNumbersTB, "minNumbersTB")
        Me.minNumbersTB.Name = "minNumbersTB"
        '
        'minUpperTB
        '
        resources.ApplyResources(Me.minUpperTB, "minUpperTB")
        Me.minUpperTB.Name = "minUpperTB"
        '
        'minSpecialCharTB
        '
        resources.ApplyResources(Me.minSpecialCharTB, "minSpecialCharTB")
        Me.minSpecialCharTB.Name = "minSpecialCharTB"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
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
        'applyBtn
        '
        resources.ApplyResources(Me.applyBtn, "applyBtn")
        Me.applyBtn.Name = "applyBtn"
        Me.applyBtn.UseVisualStyleBackColor = True
        '
        'cancelBtn
        '
        resources.ApplyResources(Me.cancelBtn, "cancelBtn")
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'allowOldPasswordCB
        '
        Me.allowOldPasswordCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.allowOldPasswordCB.FormattingEnabled = True
        resources.ApplyResources(Me.allowOldPasswordCB, "allowOldPasswordCB")
        Me.allowOldPasswordCB.Name = "allowOldPasswordCB"
        '
        'alertUserExpirationCB
        '
        Me.alertUserExpirationCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.alertUserExpirationCB.FormattingEnabled = True
        resources.ApplyResources(Me.alertUserExpirationCB, "alertUserExpirationCB")
        Me.alertUserExpirationCB.Name = "alertUserExpirationCB"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'daysToAlertUserTB
        '
        resources.ApplyResources(Me.daysToAlertUserTB, "daysToAlertUserTB")
        Me.daysToAlertUserTB.Name = "daysToAlertUserTB"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'minLettersTB
        '
        resources.ApplyResources(Me.minLettersTB, "minLettersTB")
        Me.minLettersTB.Name = "minLettersTB"
        '
        'specialCharactersCB
        '
        resources.ApplyResources(Me.specialCharactersCB, "specialCharactersCB")
        Me.specialCharactersCB.Name = "specialCharactersCB"
        Me.specialCharactersCB.UseVisualStyleBackColor = True
        '
        'mainSC
        '
        resources.ApplyResources(Me.mainSC, "mainSC")
        Me.mainSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.mainSC.Name = "mainSC"
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.Controls.Add(Me.srverAuthenticationModeCB)
        Me.mainSC.Panel1.Controls.Add(Me.Label11)
        Me.mainSC.Panel1.Controls.Add(Me.Label10)
        Me.mainSC.Panel1.Controls.Add(Me.lastPasswordPreventionCB)
        Me.mainSC.Panel1.Controls.Add(Me.Label9)
        Me.mainSC.Panel1.Controls.Add(Me.cbNoExpiration)
        Me.mainSC.Panel1.Controls.Add(Me.label0)
        Me.mainSC.Panel1.Controls.Add(Me.specialCharactersCB)
        Me.mainSC.Panel1.Controls.Add(Me.minLengthTB)
        Me.mainSC.Panel1.Controls.Add(Me.Label8)
        Me.mainSC.Panel1.Controls.Add(Me.expirationTB)
        Me.mainSC.Panel1.Controls.Add(Me.minLettersTB)
        Me.mainSC.Panel1.Controls.Add(Me.minNumbersTB)
        Me.mainSC.Panel1.Controls.Add(Me.Label7)
        Me.mainSC.Panel1.Controls.Add(Me.minUpperTB)
        Me.mainSC.Panel1.Controls.Add(Me.daysToAlertUserTB)
        Me.mainSC.Panel1.Controls.Add(Me.minSpecialCharTB)
        Me.mainSC.Panel1.Controls.Add(Me.alertUserExpirationCB)
        Me.mainSC.Panel1.Controls.Add(Me.Label1)
        Me.mainSC.Panel1.Controls.Add(Me.Label6)
        Me.mainSC.Panel1.Controls.Add(Me.Label2)
        Me.mainSC.Panel1.Controls.Add(Me.allowOldPasswordCB)
        Me.mainSC.Panel1.Controls.Add(Me.Label3)
        Me.mainSC.Panel1.Controls.Add(Me.Label5)
        Me.mainSC.Panel1.Controls.Add(Me.Label4)
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.Controls.Add(Me.applyBtn)
        Me.mainSC.Panel2.Controls.Add(Me.cancelBtn)
        '
        'srverAuthenticationModeCB
        '
        Me.srverAuthenticationModeCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.srverAuthenticationModeCB.FormattingEnabled = True
        resources.ApplyResources(Me.srverAuthenticationModeCB, "srverAuthenticationModeCB")
        Me.srverAuthenticationModeCB.Name = "srverAuthenticationModeCB"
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
        'lastPasswordPreventionCB
        '
        Me.lastPasswordPreventionCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lastPasswordPreventionCB.FormattingEnabled = True
        resources.ApplyResources(Me.lastPasswordPreventionCB, "lastPasswordPreventionCB")
        Me.lastPasswordPreventionCB.Name = "lastPasswordPreventionCB"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'cbNoExpiration
        '
        resources.ApplyResources(Me.cbNoExpiration, "cbNoExpiration")
        Me.cbNoExpiration.Name = "cbNoExpiration"
        Me.cbNoExpiration.UseVisualStyleBackColor = True
        '
        'FormPasswordPolicyManager
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.mainSC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FormPasswordPolicyManager"
        Me.mainSC.Panel1.ResumeLayout(False)
        Me.mainSC.Panel1.PerformLayout()
        Me.mainSC.Panel2.ResumeLayout(False)
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents label0 As System.Windows.Forms.Label
    Friend WithEvents minLengthTB As System.Windows.Forms.TextBox
    Friend WithEvents expirationTB As System.Windows.Forms.TextBox
    Friend WithEvents minNumbersTB As System.Windows.Forms.TextBox
    Friend WithEvents minUpperTB As System.Windows.Forms.TextBox
    Friend WithEvents minSpecialCharTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents applyBtn As System.Windows.Forms.Button
    Friend WithEvents cancelBtn As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents allowOldPasswordCB As System.Windows.Forms.ComboBox
    Friend WithEvents formToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents alertUserExpirationCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents daysToAlertUserTB As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents minLettersTB As System.Windows.Forms.TextBox
    Friend WithEvents specialCharactersCB As System.Windows.Forms.CheckBox
    Friend WithEvents mainSC As System.Windows.Forms.SplitContainer
    Friend WithEvents cbNoExpiration As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lastPasswordPreventionCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents srverAuthenticationModeCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
End Class
End Namespace
