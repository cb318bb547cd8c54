<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class oAuthSettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(oAuthSettingsForm))
        Me.Label26 = New System.Windows.Forms.Label()
        Me.mcegoldClientIDTB = New System.Windows.Forms.TextBox()
        Me.mcegoldGB = New System.Windows.Forms.GroupBox()
        Me.testMCEGoldConnectionBtn = New System.Windows.Forms.Button()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.mcegoldClientURLTB = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.mcegoldRedirectTB = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.mcegoldClientSecretTB = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.mcegoldEndpointTB = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.mcegoldTenantIDTB = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.mcegoldScopesTB = New System.Windows.Forms.TextBox()
        Me.copySettingsCB = New System.Windows.Forms.CheckBox()
        Me.eacGB = New System.Windows.Forms.GroupBox()
        Me.testPdMAEYEConnectionBtn = New System.Windows.Forms.Button()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.eacClientURLTB = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.eacRedirectTB = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.eacClientSecretTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.eacEndpointTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.eacTenantIDTB = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.eacScopesTB = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.eacClientIDTB = New System.Windows.Forms.TextBox()
        Me.closeAuthModeBtn = New System.Windows.Forms.Button()
        Me.applyAuthModeBtn = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.mcegoldGB.SuspendLayout()
        Me.eacGB.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'mcegoldClientIDTB
        '
        resources.ApplyResources(Me.mcegoldClientIDTB, "mcegoldClientIDTB")
        Me.mcegoldClientIDTB.Name = "mcegoldClientIDTB"
        '
        'mcegoldGB
        '
        Me.mcegoldGB.Controls.Add(Me.testMCEGoldConnectionBtn)
        Me.mcegoldGB.Controls.Add(Me.Label25)
        Me.mcegoldGB.Controls.Add(Me.Label24)
        Me.mcegoldGB.Controls.Add(Me.mcegoldClientURLTB)
        Me.mcegoldGB.Controls.Add(Me.Label18)
        Me.mcegoldGB.Controls.Add(Me.Label2)
        Me.mcegoldGB.Controls.Add(Me.Label11)
        Me.mcegoldGB.Controls.Add(Me.mcegoldRedirectTB)
        Me.mcegoldGB.Controls.Add(Me.Label21)
        Me.mcegoldGB.Controls.Add(Me.Label19)
        Me.mcegoldGB.Controls.Add(Me.mcegoldClientSecretTB)
        Me.mcegoldGB.Controls.Add(Me.Label20)
        Me.mcegoldGB.Controls.Add(Me.Label5)
        Me.mcegoldGB.Controls.Add(Me.mcegoldEndpointTB)
        Me.mcegoldGB.Controls.Add(Me.Label4)
        Me.mcegoldGB.Controls.Add(Me.Label23)
        Me.mcegoldGB.Controls.Add(Me.mcegoldTenantIDTB)
        Me.mcegoldGB.Controls.Add(Me.Label3)
        Me.mcegoldGB.Controls.Add(Me.mcegoldScopesTB)
        Me.mcegoldGB.Controls.Add(Me.Label26)
        Me.mcegoldGB.Controls.Add(Me.mcegoldClientIDTB)
        resources.ApplyResources(Me.mcegoldGB, "mcegoldGB")
        Me.mcegoldGB.Name = "mcegoldGB"
        Me.mcegoldGB.TabStop = False
        '
        'testMCEGoldConnectionBtn
        '
        resources.ApplyResources(Me.testMCEGoldConnectionBtn, "testMCEGoldConnectionBtn")
        Me.testMCEGoldConnectionBtn.Name = "testMCEGoldConnectionBtn"
        Me.testMCEGoldConnectionBtn.UseVisualStyleBackColor = True
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.ForeColor = System.Drawing.Color.Red
        Me.Label25.Name = "Label25"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'mcegoldClientURLTB
        '
        resources.ApplyResources(Me.mcegoldClientURLTB, "mcegoldClientURLTB")
        Me.mcegoldClientURLTB.Name = "mcegoldClientURLTB"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.ForeColor = System.Drawing.Color.Red
        Me.Label18.Name = "Label18"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'mcegoldRedirectTB
        '
        resources.ApplyResources(Me.mcegoldRedirectTB, "mcegoldRedirectTB")
        Me.mcegoldRedirectTB.Name = "mcegoldRedirectTB"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.ForeColor = System.Drawing.Color.Red
        Me.Label21.Name = "Label21"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.ForeColor = System.Drawing.Color.Red
        Me.Label19.Name = "Label19"
        '
        'mcegoldClientSecretTB
        '
        resources.ApplyResources(Me.mcegoldClientSecretTB, "mcegoldClientSecretTB")
        Me.mcegoldClientSecretTB.Name = "mcegoldClientSecretTB"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.ForeColor = System.Drawing.Color.Red
        Me.Label20.Name = "Label20"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'mcegoldEndpointTB
        '
        resources.ApplyResources(Me.mcegoldEndpointTB, "mcegoldEndpointTB")
        Me.mcegoldEndpointTB.Name = "mcegoldEndpointTB"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.ForeColor = System.Drawing.Color.Red
        Me.Label23.Name = "Label23"
        '
        'mcegoldTenantIDTB
        '
        resources.ApplyResources(Me.mcegoldTenantIDTB, "mcegoldTenantIDTB")
        Me.mcegoldTenantIDTB.Name = "mcegoldTenantIDTB"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'mcegoldScopesTB
        '
        resources.ApplyResources(Me.mcegoldScopesTB, "mcegoldScopesTB")
        Me.mcegoldScopesTB.Name = "mcegoldScopesTB"
        '
        'copySettingsCB
        '
        resources.ApplyResources(Me.copySettingsCB, "copySettingsCB")
        Me.copySettingsCB.Name = "copySettingsCB"
        Me.copySettingsCB.UseVisualStyleBackColor = True
        '
        'eacGB
        '
        Me.eacGB.Controls.Add(Me.testPdMAEYEConnectionBtn)
        Me.eacGB.Controls.Add(Me.Label27)
        Me.eacGB.Controls.Add(Me.Label22)
        Me.eacGB.Controls.Add(Me.eacClientURLTB)
        Me.eacGB.Controls.Add(Me.Label17)
        Me.eacGB.Controls.Add(Me.Label8)
        Me.eacGB.Controls.Add(Me.eacRedirectTB)
        Me.eacGB.Controls.Add(Me.Label16)
        Me.eacGB.Controls.Add(Me.Label14)
        Me.eacGB.Controls.Add(Me.Label15)
        Me.eacGB.Controls.Add(Me.Label13)
        Me.eacGB.Controls.Add(Me.Label12)
        Me.eacGB.Controls.Add(Me.Label10)
        Me.eacGB.Controls.Add(Me.eacClientSecretTB)
        Me.eacGB.Controls.Add(Me.Label1)
        Me.eacGB.Controls.Add(Me.eacEndpointTB)
        Me.eacGB.Controls.Add(Me.Label6)
        Me.eacGB.Controls.Add(Me.eacTenantIDTB)
        Me.eacGB.Controls.Add(Me.Label7)
        Me.eacGB.Controls.Add(Me.eacScopesTB)
        Me.eacGB.Controls.Add(Me.Label9)
        Me.eacGB.Controls.Add(Me.eacClientIDTB)
        resources.ApplyResources(Me.eacGB, "eacGB")
        Me.eacGB.Name = "eacGB"
        Me.eacGB.TabStop = False
        '
        'testPdMAEYEConnectionBtn
        '
        resources.ApplyResources(Me.testPdMAEYEConnectionBtn, "testPdMAEYEConnectionBtn")
        Me.testPdMAEYEConnectionBtn.Name = "testPdMAEYEConnectionBtn"
        Me.testPdMAEYEConnectionBtn.UseVisualStyleBackColor = True
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.ForeColor = System.Drawing.Color.Red
        Me.Label27.Name = "Label27"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'eacClientURLTB
        '
        resources.ApplyResources(Me.eacClientURLTB, "eacClientURLTB")
        Me.eacClientURLTB.Name = "eacClientURLTB"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.ForeColor = System.Drawing.Color.Red
        Me.Label17.Name = "Label17"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'eacRedirectTB
        '
        resources.ApplyResources(Me.eacRedirectTB, "eacRedirectTB")
        Me.eacRedirectTB.Name = "eacRedirectTB"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.ForeColor = System.Drawing.Color.Red
        Me.Label16.Name = "Label16"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.ForeColor = System.Drawing.Color.Red
        Me.Label14.Name = "Label14"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.ForeColor = System.Drawing.Color.Red
        Me.Label15.Name = "Label15"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.ForeColor = System.Drawing.Color.Red
        Me.Label13.Name = "Label13"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.ForeColor = System.Drawing.Color.Red
        Me.Label12.Name = "Label12"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'eacClientSecretTB
        '
        resources.ApplyResources(Me.eacClientSecretTB, "eacClientSecretTB")
        Me.eacClientSecretTB.Name = "eacClientSecretTB"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'eacEndpointTB
        '
        resources.ApplyResources(Me.eacEndpointTB, "eacEndpointTB")
        Me.eacEndpointTB.Name = "eacEndpointTB"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'eacTenantIDTB
        '
        resources.ApplyResources(Me.eacTenantIDTB, "eacTenantIDTB")
        Me.eacTenantIDTB.Name = "eacTenantIDTB"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'eacScopesTB
        '
        resources.ApplyResources(Me.eacScopesTB, "eacScopesTB")
        Me.eacScopesTB.Name = "eacScopesTB"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'eacClientIDTB
        '
        resources.ApplyResources(Me.eacClientIDTB, "eacClientIDTB")
        Me.eacClientIDTB.Name = "eacClientIDTB"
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
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.ForeColor = System.Drawing.Color.Red
        Me.Label28.Name = "Label28"
        '
        'oAuthSettingsForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.copySettingsCB)
        Me.Controls.Add(Me.closeAuthModeBtn)
        Me.Controls.Add(Me.applyAuthModeBtn)
        Me.Controls.Add(Me.eacGB)
        Me.Controls.Add(Me.mcegoldGB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "oAuthSettingsForm"
        Me.mcegoldGB.ResumeLayout(False)
        Me.mcegoldGB.PerformLayout()
        Me.eacGB.ResumeLayout(False)
        Me.eacGB.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label26 As Label
    Friend WithEvents mcegoldClientIDTB As TextBox
    Friend WithEvents mcegoldGB As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents mcegoldEndpointTB As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents mcegoldTenantIDTB As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents mcegoldScopesTB As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents mcegoldRedirectTB As TextBox
    Friend WithEvents eacGB As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents eacEndpointTB As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents eacTenantIDTB As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents eacScopesTB As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents eacRedirectTB As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents eacClientIDTB As TextBox
    Friend WithEvents closeAuthModeBtn As Button
    Friend WithEvents applyAuthModeBtn As Button
    Friend WithEvents copySettingsCB As CheckBox
    Friend WithEvents Label11 As Label
    Friend WithEvents mcegoldClientSecretTB As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents eacClientSecretTB As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents mcegoldClientURLTB As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents eacClientURLTB As TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents testMCEGoldConnectionBtn As Button
    Friend WithEvents testPdMAEYEConnectionBtn As Button
    Friend WithEvents Label28 As Label
End Class
