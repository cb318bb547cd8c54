Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormServerSettings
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormServerSettings))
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
        Me.applyPasswordBtn = New System.Windows.Forms.Button()
        Me.closePasswordBtn = New System.Windows.Forms.Button()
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
        Me.mainTB = New System.Windows.Forms.TabControl()
        Me.passwordTB = New System.Windows.Forms.TabPage()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lastPasswordPreventionCB = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cbNoExpiration = New System.Windows.Forms.CheckBox()
        Me.authenticationTB = New System.Windows.Forms.TabPage()
        Me.mobileServicesGB = New System.Windows.Forms.GroupBox()
        Me.generateQRCodeBtn = New System.Windows.Forms.Button()
        Me.QRCodePB = New System.Windows.Forms.PictureBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.mobileServicesTB = New System.Windows.Forms.TextBox()
        Me.mobileServicesCB = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.closeAuthModeBtn = New System.Windows.Forms.Button()
        Me.applyAuthModeBtn = New System.Windows.Forms.Button()
        Me.srverAuthenticationModeCB = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.serverInfoTB = New System.Windows.Forms.TabPage()
        Me.serverInfoSC = New System.Windows.Forms.SplitContainer()
        Me.submitServerInfoBtn = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.textSeg6 = New System.Windows.Forms.TextBox()
        Me.textSeg5 = New System.Windows.Forms.TextBox()
        Me.textSeg4 = New System.Windows.Forms.TextBox()
        Me.textSeg3 = New System.Windows.Forms.TextBox()
        Me.textSeg2 = New System.Windows.Forms.TextBox()
        Me.serverInfoCoNameTB = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.textSeg1 = New System.Windows.Forms.TextBox()
        Me.closeServerInfoBtn = New System.Windows.Forms.Button()
        Me.applyServerInfoBtn = New System.Windows.Forms.Button()
        Me.onPremdatesGB = New System.Windows.Forms.GroupBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.onPremStartDayTB = New System.Windows.Forms.TextBox()
        Me.onPremEndDayTB = New System.Windows.Forms.TextBox()
        Me.enterpriseNameTB = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.licenseTypeTB = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.noOfSitesTB = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.noOfSeatsTB = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.mainTB.SuspendLayout()
        Me.passwordTB.SuspendLayout()
        Me.authenticationTB.SuspendLayout()
        Me.mobileServicesGB.SuspendLayout()
        CType(Me.QRCodePB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.serverInfoTB.SuspendLayout()
        CType(Me.serverInfoSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.serverInfoSC.Panel1.SuspendLayout()
        Me.serverInfoSC.Panel2.SuspendLayout()
        Me.serverInfoSC.SuspendLayout()
        Me.onPremdatesGB.SuspendLayout()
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
        'applyPasswordBtn
        '
        resources.ApplyResources(Me.applyPasswordBtn, "applyPasswordBtn")
        Me.applyPasswordBtn.Name = "applyPasswordBtn"
        Me.applyPasswordBtn.UseVisualStyleBackColor = True
        '
        'closePasswordBtn
        '
        resources.ApplyResources(Me.closePasswordBtn, "closePasswordBtn")
        Me.closePasswordBtn.Name = "closePasswordBtn"
        Me.closePasswordBtn.UseVisualStyleBackColor = True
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
        'mainTB
        '
        Me.mainTB.Controls.Add(Me.passwordTB)
        Me.mainTB.Controls.Add(Me.authenticationTB)
        Me.mainTB.Controls.Add(Me.serverInfoTB)
        resources.ApplyResources(Me.mainTB, "mainTB")
        Me.mainTB.Name = "mainTB"
        Me.mainTB.SelectedIndex = 0
        '
        'passwordTB
        '
        Me.passwordTB.Controls.Add(Me.closePasswordBtn)
        Me.passwordTB.Controls.Add(Me.label0)
        Me.passwordTB.Controls.Add(Me.applyPasswordBtn)
        Me.passwordTB.Controls.Add(Me.Label4)
        Me.passwordTB.Controls.Add(Me.Label5)
        Me.passwordTB.Controls.Add(Me.Label3)
        Me.passwordTB.Controls.Add(Me.Label10)
        Me.passwordTB.Controls.Add(Me.allowOldPasswordCB)
        Me.passwordTB.Controls.Add(Me.lastPasswordPreventionCB)
        Me.passwordTB.Controls.Add(Me.Label2)
        Me.passwordTB.Controls.Add(Me.Label9)
        Me.passwordTB.Controls.Add(Me.Label6)
        Me.passwordTB.Controls.Add(Me.cbNoExpiration)
        Me.passwordTB.Controls.Add(Me.Label1)
        Me.passwordTB.Controls.Add(Me.alertUserExpirationCB)
        Me.passwordTB.Controls.Add(Me.specialCharactersCB)
        Me.passwordTB.Controls.Add(Me.minSpecialCharTB)
        Me.passwordTB.Controls.Add(Me.minLengthTB)
        Me.passwordTB.Controls.Add(Me.daysToAlertUserTB)
        Me.passwordTB.Controls.Add(Me.Label8)
        Me.passwordTB.Controls.Add(Me.minUpperTB)
        Me.passwordTB.Controls.Add(Me.expirationTB)
        Me.passwordTB.Controls.Add(Me.Label7)
        Me.passwordTB.Controls.Add(Me.minLettersTB)
        Me.passwordTB.Controls.Add(Me.minNumbersTB)
        resources.ApplyResources(Me.passwordTB, "passwordTB")
        Me.passwordTB.Name = "passwordTB"
        Me.passwordTB.UseVisualStyleBackColor = True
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
        'authenticationTB
        '
        Me.authenticationTB.Controls.Add(Me.mobileServicesGB)
        Me.authenticationTB.Controls.Add(Me.closeAuthModeBtn)
        Me.authenticationTB.Controls.Add(Me.applyAuthModeBtn)
        Me.authenticationTB.Controls.Add(Me.srverAuthenticationModeCB)
        Me.authenticationTB.Controls.Add(Me.Label11)
        resources.ApplyResources(Me.authenticationTB, "authenticationTB")
        Me.authenticationTB.Name = "authenticationTB"
        Me.authenticationTB.UseVisualStyleBackColor = True
        '
        'mobileServicesGB
        '
        Me.mobileServicesGB.Controls.Add(Me.generateQRCodeBtn)
        Me.mobileServicesGB.Controls.Add(Me.QRCodePB)
        Me.mobileServicesGB.Controls.Add(Me.Label26)
        Me.mobileServicesGB.Controls.Add(Me.mobileServicesTB)
        Me.mobileServicesGB.Controls.Add(Me.mobileServicesCB)
        Me.mobileServicesGB.Controls.Add(Me.Label23)
        resources.ApplyResources(Me.mobileServicesGB, "mobileServicesGB")
        Me.mobileServicesGB.Name = "mobileServicesGB"
        Me.mobileServicesGB.TabStop = False
        '
        'generateQRCodeBtn
        '
        resources.ApplyResources(Me.generateQRCodeBtn, "generateQRCodeBtn")
        Me.generateQRCodeBtn.Name = "generateQRCodeBtn"
        Me.generateQRCodeBtn.UseVisualStyleBackColor = True
        '
        'QRCodePB
        '
        resources.ApplyResources(Me.QRCodePB, "QRCodePB")
        Me.QRCodePB.Name = "QRCodePB"
        Me.QRCodePB.TabStop = False
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'mobileServicesTB
        '
        resources.ApplyResources(Me.mobileServicesTB, "mobileServicesTB")
        Me.mobileServicesTB.Name = "mobileServicesTB"
        '
        'mobileServicesCB
        '
        Me.mobileServicesCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mobileServicesCB.FormattingEnabled = True
        resources.ApplyResources(Me.mobileServicesCB, "mobileServicesCB")
        Me.mobileServicesCB.Name = "mobileServicesCB"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'closeAuthModeBtn
        '
        resources.ApplyResources(Me.closeAuthModeBtn, "closeAuthModeBtn")
        Me.closeAuthModeBtn.Name = "closeAuthModeBtn"
        Me.closeAuthModeBtn.UseVisualStyleBackColor = True
        '
        'applyAuthModeBtn
        '
        resources.ApplyResources(Me.applyAuthModeBtn, "applyAuthModeBtn")
        Me.applyAuthModeBtn.Name = "applyAuthModeBtn"
        Me.applyAuthModeBtn.UseVisualStyleBackColor = True
        '
        'srverAuthenticationModeCB
        '
        Me.srverAuthenticationModeCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.srverAuthenticationModeCB.FormattingEnabled = True
        resources.ApplyResources(Me.srverAuthenticationModeCB, "srverAuthenticationModeCB")
        Me.srverAuthenticationModeCB.Name = "srverAuthenticationModeCB"
        AddHandler Me.srverAuthenticationModeCB.SelectedIndexChanged, AddressOf Me.srverAuthenticationModeCB_SelectedIndexChanged
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'serverInfoTB
        '
        Me.serverInfoTB.Controls.Add(Me.serverInfoSC)
        resources.ApplyResources(Me.serverInfoTB, "serverInfoTB")
        Me.serverInfoTB.Name = "serverInfoTB"
        Me.serverInfoTB.UseVisualStyleBackColor = True
        '
        'serverInfoSC
        '
        resources.ApplyResources(Me.serverInfoSC, "serverInfoSC")
        Me.serverInfoSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.serverInfoSC.Name = "serverInfoSC"
        '
        'serverInfoSC.Panel1
        '
        Me.serverInfoSC.Panel1.Controls.Add(Me.submitServerInfoBtn)
        Me.serverInfoSC.Panel1.Controls.Add(Me.Label12)
        Me.serverInfoSC.Panel1.Controls.Add(Me.Label13)
        Me.serverInfoSC.Panel1.Controls.Add(Me.Label14)
        Me.serverInfoSC.Panel1.Controls.Add(Me.Label15)
        Me.serverInfoSC.Panel1.Controls.Add(Me.Label16)
        Me.serverInfoSC.Panel1.Controls.Add(Me.textSeg6)
        Me.serverInfoSC.Panel1.Controls.Add(Me.textSeg5)
        Me.serverInfoSC.Panel1.Controls.Add(Me.textSeg4)
        Me.serverInfoSC.Panel1.Controls.Add(Me.textSeg3)
        Me.serverInfoSC.Panel1.Controls.Add(Me.textSeg2)
        Me.serverInfoSC.Panel1.Controls.Add(Me.serverInfoCoNameTB)
        Me.serverInfoSC.Panel1.Controls.Add(Me.Label17)
        Me.serverInfoSC.Panel1.Controls.Add(Me.Label18)
        Me.serverInfoSC.Panel1.Controls.Add(Me.textSeg1)
        '
        'serverInfoSC.Panel2
        '
        Me.serverInfoSC.Panel2.Controls.Add(Me.closeServerInfoBtn)
        Me.serverInfoSC.Panel2.Controls.Add(Me.applyServerInfoBtn)
        Me.serverInfoSC.Panel2.Controls.Add(Me.onPremdatesGB)
        Me.serverInfoSC.Panel2.Controls.Add(Me.enterpriseNameTB)
        Me.serverInfoSC.Panel2.Controls.Add(Me.Label19)
        Me.serverInfoSC.Panel2.Controls.Add(Me.licenseTypeTB)
        Me.serverInfoSC.Panel2.Controls.Add(Me.Label20)
        Me.serverInfoSC.Panel2.Controls.Add(Me.noOfSitesTB)
        Me.serverInfoSC.Panel2.Controls.Add(Me.Label21)
        Me.serverInfoSC.Panel2.Controls.Add(Me.noOfSeatsTB)
        Me.serverInfoSC.Panel2.Controls.Add(Me.Label22)
        '
        'submitServerInfoBtn
        '
        Me.submitServerInfoBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.submitServerInfoBtn, "submitServerInfoBtn")
        Me.submitServerInfoBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.submitServerInfoBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.submitServerInfoBtn.Name = "submitServerInfoBtn"
        Me.submitServerInfoBtn.UseVisualStyleBackColor = False
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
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
        'serverInfoCoNameTB
        '
        Me.serverInfoCoNameTB.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.serverInfoCoNameTB, "serverInfoCoNameTB")
        Me.serverInfoCoNameTB.Name = "serverInfoCoNameTB"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'textSeg1
        '
        resources.ApplyResources(Me.textSeg1, "textSeg1")
        Me.textSeg1.Name = "textSeg1"
        Me.textSeg1.Tag = "0"
        '
        'closeServerInfoBtn
        '
        resources.ApplyResources(Me.closeServerInfoBtn, "closeServerInfoBtn")
        Me.closeServerInfoBtn.Name = "closeServerInfoBtn"
        Me.closeServerInfoBtn.UseVisualStyleBackColor = True
        '
        'applyServerInfoBtn
        '
        resources.ApplyResources(Me.applyServerInfoBtn, "applyServerInfoBtn")
        Me.applyServerInfoBtn.Name = "applyServerInfoBtn"
        Me.applyServerInfoBtn.UseVisualStyleBackColor = True
        '
        'onPremdatesGB
        '
        Me.onPremdatesGB.Controls.Add(Me.Label24)
        Me.onPremdatesGB.Controls.Add(Me.Label25)
        Me.onPremdatesGB.Controls.Add(Me.onPremStartDayTB)
        Me.onPremdatesGB.Controls.Add(Me.onPremEndDayTB)
        resources.ApplyResources(Me.onPremdatesGB, "onPremdatesGB")
        Me.onPremdatesGB.Name = "onPremdatesGB"
        Me.onPremdatesGB.TabStop = False
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'onPremStartDayTB
        '
        resources.ApplyResources(Me.onPremStartDayTB, "onPremStartDayTB")
        Me.onPremStartDayTB.Name = "onPremStartDayTB"
        Me.onPremStartDayTB.ReadOnly = True
        '
        'onPremEndDayTB
        '
        resources.ApplyResources(Me.onPremEndDayTB, "onPremEndDayTB")
        Me.onPremEndDayTB.Name = "onPremEndDayTB"
        Me.onPremEndDayTB.ReadOnly = True
        '
        'enterpriseNameTB
        '
        resources.ApplyResources(Me.enterpriseNameTB, "enterpriseNameTB")
        Me.enterpriseNameTB.Name = "enterpriseNameTB"
        Me.enterpriseNameTB.ReadOnly = True
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'licenseTypeTB
        '
        resources.ApplyResources(Me.licenseTypeTB, "licenseTypeTB")
        Me.licenseTypeTB.Name = "licenseTypeTB"
        Me.licenseTypeTB.ReadOnly = True
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'noOfSitesTB
        '
        resources.ApplyResources(Me.noOfSitesTB, "noOfSitesTB")
        Me.noOfSitesTB.Name = "noOfSitesTB"
        Me.noOfSitesTB.ReadOnly = True
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'noOfSeatsTB
        '
        resources.ApplyResources(Me.noOfSeatsTB, "noOfSeatsTB")
        Me.noOfSeatsTB.Name = "noOfSeatsTB"
        Me.noOfSeatsTB.ReadOnly = True
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'FormServerSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.mainTB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FormServerSettings"
        Me.mainTB.ResumeLayout(False)
        Me.passwordTB.ResumeLayout(False)
        Me.passwordTB.PerformLayout()
        Me.authenticationTB.ResumeLayout(False)
        Me.authenticationTB.PerformLayout()
        Me.mobileServicesGB.ResumeLayout(False)
        Me.mobileServicesGB.PerformLayout()
        CType(Me.QRCodePB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.serverInfoTB.ResumeLayout(False)
        Me.serverInfoSC.Panel1.ResumeLayout(False)
        Me.serverInfoSC.Panel1.PerformLayout()
        Me.serverInfoSC.Panel2.ResumeLayout(False)
        Me.serverInfoSC.Panel2.PerformLayout()
        CType(Me.serverInfoSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.serverInfoSC.ResumeLayout(False)
        Me.onPremdatesGB.ResumeLayout(False)
        Me.onPremdatesGB.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents label0 As Label
    Friend WithEvents minLengthTB As TextBox
    Friend WithEvents expirationTB As TextBox
    Friend WithEvents minNumbersTB As TextBox
    Friend WithEvents minUpperTB As TextBox
    Friend WithEvents minSpecialCharTB As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents applyPasswordBtn As Button
    Friend WithEvents closePasswordBtn As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents allowOldPasswordCB As ComboBox
    Friend WithEvents formToolTip As ToolTip
    Friend WithEvents alertUserExpirationCB As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents daysToAlertUserTB As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents minLettersTB As TextBox
    Friend WithEvents specialCharactersCB As CheckBox
    Friend WithEvents cbNoExpiration As CheckBox
    Friend WithEvents Label10 As Label
    Friend WithEvents lastPasswordPreventionCB As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents mainTB As TabControl
    Friend WithEvents passwordTB As TabPage
    Friend WithEvents authenticationTB As TabPage
    Friend WithEvents srverAuthenticationModeCB As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents closeAuthModeBtn As Button
    Friend WithEvents applyAuthModeBtn As Button
    Friend WithEvents closeServerInfoBtn As Button
    Friend WithEvents applyServerInfoBtn As Button
    Friend WithEvents mobileServicesGB As GroupBox
    Friend WithEvents mobileServicesCB As ComboBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents mobileServicesTB As TextBox
    Friend WithEvents generateQRCodeBtn As Button
    Private WithEvents QRCodePB As PictureBox
    Friend WithEvents serverInfoTB As TabPage
    Friend WithEvents serverInfoSC As SplitContainer
    Friend WithEvents submitServerInfoBtn As Button
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents textSeg6 As TextBox
    Friend WithEvents textSeg5 As TextBox
    Friend WithEvents textSeg4 As TextBox
    Friend WithEvents textSeg3 As TextBox
    Friend WithEvents textSeg2 As TextBox
    Friend WithEvents serverInfoCoNameTB As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents textSeg1 As TextBox
    Friend WithEvents onPremdatesGB As GroupBox
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents onPremStartDayTB As TextBox
    Friend WithEvents onPremEndDayTB As TextBox
    Friend WithEvents enterpriseNameTB As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents noOfSeatsTB As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents noOfSitesTB As TextBox
    Friend WithEvents licenseTypeTB As TextBox
End Class
End Namespace
