<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSite
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents optManualGen As System.Windows.Forms.RadioButton
	Public WithEvents optAutoGen As System.Windows.Forms.RadioButton
	Public WithEvents txtGMTOffset As System.Windows.Forms.TextBox
	Public WithEvents Label29 As System.Windows.Forms.Label
	Public WithEvents Label27 As System.Windows.Forms.Label
	Public WithEvents lblRecCount As System.Windows.Forms.Label
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents lblProgress As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents cmdExit As System.Windows.Forms.Button
	Public WithEvents cmdStart As System.Windows.Forms.Button
	Public WithEvents Label28 As System.Windows.Forms.Label
	Friend WithEvents PanelBottom As System.Windows.Forms.Panel
	Friend WithEvents cboNP_Freq As System.Windows.Forms.ComboBox
	Public WithEvents Label30 As System.Windows.Forms.Label
	Friend WithEvents PanelDBConvert As System.Windows.Forms.Panel
	Friend WithEvents PanelTop As System.Windows.Forms.Panel
	Friend WithEvents lblStepDB As System.Windows.Forms.Label
	Friend WithEvents btnLocationOld As System.Windows.Forms.Button
	Friend WithEvents Label32 As System.Windows.Forms.Label
	Friend WithEvents PanelLocation As System.Windows.Forms.Panel
	Friend WithEvents btnLocationNew As System.Windows.Forms.Button
	Friend WithEvents Label33 As System.Windows.Forms.Label
	Friend WithEvents lblStepLocation As System.Windows.Forms.Label
	Friend WithEvents PanelSiteInfo As System.Windows.Forms.Panel
	Friend WithEvents lblStepSite As System.Windows.Forms.Label
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents txtDBName As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents txtSiteName As System.Windows.Forms.TextBox
	Public WithEvents txtCompanyName As System.Windows.Forms.TextBox
	Public WithEvents txtSiteCode As System.Windows.Forms.TextBox
	Friend WithEvents txtConvertLoc As System.Windows.Forms.TextBox
	Friend WithEvents txtNewLoc As System.Windows.Forms.TextBox
	Friend WithEvents lblStarSiteName As System.Windows.Forms.Label
	Friend WithEvents lblStarCompanyName As System.Windows.Forms.Label
	Public WithEvents lblSiteName As System.Windows.Forms.Label
	Public WithEvents lblCompanyName As System.Windows.Forms.Label
	Friend WithEvents lblStarEnterpriseID As System.Windows.Forms.Label
	Public WithEvents lblEnterpriseID As System.Windows.Forms.Label
	Friend WithEvents cmbTimeZone As System.Windows.Forms.ComboBox
	Public WithEvents LblDiagnostic As System.Windows.Forms.Label
	Friend WithEvents ComboDiagnostic As System.Windows.Forms.ComboBox
	Public WithEvents txtEnterpriseID As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSite))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.optManualGen = New System.Windows.Forms.RadioButton()
		Me.optAutoGen = New System.Windows.Forms.RadioButton()
		Me.txtGMTOffset = New System.Windows.Forms.TextBox()
		Me.cmdExit = New System.Windows.Forms.Button()
		Me.cmdStart = New System.Windows.Forms.Button()
		Me.Label29 = New System.Windows.Forms.Label()
		Me.Label27 = New System.Windows.Forms.Label()
		Me.lblRecCount = New System.Windows.Forms.Label()
		Me.Label26 = New System.Windows.Forms.Label()
		Me.lblProgress = New System.Windows.Forms.Label()
		Me.Label24 = New System.Windows.Forms.Label()
		Me.Label28 = New System.Windows.Forms.Label()
		Me.PanelBottom = New System.Windows.Forms.Panel()
		Me.LblDiagnostic = New System.Windows.Forms.Label()
		Me.ComboDiagnostic = New System.Windows.Forms.ComboBox()
		Me.cmbTimeZone = New System.Windows.Forms.ComboBox()
		Me.Label30 = New System.Windows.Forms.Label()
		Me.cboNP_Freq = New System.Windows.Forms.ComboBox()
		Me.PanelDBConvert = New System.Windows.Forms.Panel()
		Me.txtConvertLoc = New System.Windows.Forms.TextBox()
		Me.btnLocationOld = New System.Windows.Forms.Button()
		Me.Label32 = New System.Windows.Forms.Label()
		Me.lblStepDB = New System.Windows.Forms.Label()
		Me.PanelTop = New System.Windows.Forms.Panel()
		Me.PanelSiteInfo = New System.Windows.Forms.Panel()
		Me.lblStarEnterpriseID = New System.Windows.Forms.Label()
		Me.lblEnterpriseID = New System.Windows.Forms.Label()
		Me.txtEnterpriseID = New System.Windows.Forms.TextBox()
		Me.lblStarCompanyName = New System.Windows.Forms.Label()
		Me.lblStarSiteName = New System.Windows.Forms.Label()
		Me.lblStepSite = New System.Windows.Forms.Label()
		Me.Label25 = New System.Windows.Forms.Label()
		Me.txtDBName = New System.Windows.Forms.TextBox()
		Me.lblSiteName = New System.Windows.Forms.Label()
		Me.lblCompanyName = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.txtSiteName = New System.Windows.Forms.TextBox()
		Me.txtCompanyName = New System.Windows.Forms.TextBox()
		Me.txtSiteCode = New System.Windows.Forms.TextBox()
		Me.PanelLocation = New System.Windows.Forms.Panel()
		Me.txtNewLoc = New System.Windows.Forms.TextBox()
		Me.btnLocationNew = New System.Windows.Forms.Button()
		Me.Label33 = New System.Windows.Forms.Label()
		Me.lblStepLocation = New System.Windows.Forms.Label()
		Me.PanelBottom.SuspendLayout
		Me.PanelDBConvert.SuspendLayout
		Me.PanelTop.SuspendLayout
		Me.PanelSiteInfo.SuspendLayout
		Me.PanelLocation.SuspendLayout
		Me.SuspendLayout
		'
		'optManualGen
		'
		Me.optManualGen.BackColor = System.Drawing.Color.Orange
		Me.optManualGen.Cursor = System.Windows.Forms.Cursors.Default
		Me.optManualGen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optManualGen.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optManualGen.Location = New System.Drawing.Point(707, 30)
		Me.optManualGen.Name = "optManualGen"
		Me.optManualGen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optManualGen.Size = New System.Drawing.Size(183, 17)
		Me.optManualGen.TabIndex = 58
		Me.optManualGen.TabStop = True
		Me.optManualGen.Text = "Manually Enter Site Code"
		Me.optManualGen.UseVisualStyleBackColor = False
		Me.optManualGen.Visible = False
		'
		'optAutoGen
		'
		Me.optAutoGen.BackColor = System.Drawing.Color.Orange
		Me.optAutoGen.Checked = True
		Me.optAutoGen.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAutoGen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optAutoGen.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAutoGen.Location = New System.Drawing.Point(707, 6)
		Me.optAutoGen.Name = "optAutoGen"
		Me.optAutoGen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAutoGen.Size = New System.Drawing.Size(183, 17)
		Me.optAutoGen.TabIndex = 57
		Me.optAutoGen.TabStop = True
		Me.optAutoGen.Text = "Auto-Generate Site Code"
		Me.optAutoGen.UseVisualStyleBackColor = False
		Me.optAutoGen.Visible = False
		'
		'txtGMTOffset
		'
		Me.txtGMTOffset.AcceptsReturn = True
		Me.txtGMTOffset.BackColor = System.Drawing.SystemColors.Window
		Me.txtGMTOffset.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtGMTOffset.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtGMTOffset.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtGMTOffset.Location = New System.Drawing.Point(623, 76)
		Me.txtGMTOffset.MaxLength = 0
		Me.txtGMTOffset.Name = "txtGMTOffset"
		Me.txtGMTOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtGMTOffset.Size = New System.Drawing.Size(65, 22)
		Me.txtGMTOffset.TabIndex = 54
		Me.txtGMTOffset.Text = "-300"
		Me.txtGMTOffset.Visible = False
		'
		'cmdExit
		'
		Me.cmdExit.BackColor = System.Drawing.Color.White
		Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdExit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExit.Location = New System.Drawing.Point(856, 80)
		Me.cmdExit.Name = "cmdExit"
		Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdExit.Size = New System.Drawing.Size(65, 33)
		Me.cmdExit.TabIndex = 47
		Me.cmdExit.Text = "Exit"
		Me.cmdExit.UseVisualStyleBackColor = False
		'
		'cmdStart
		'
		Me.cmdStart.BackColor = System.Drawing.Color.White
		Me.cmdStart.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdStart.Enabled = False
		Me.cmdStart.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdStart.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdStart.Location = New System.Drawing.Point(776, 80)
		Me.cmdStart.Name = "cmdStart"
		Me.cmdStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdStart.Size = New System.Drawing.Size(65, 33)
		Me.cmdStart.TabIndex = 46
		Me.cmdStart.Text = "Start"
		Me.cmdStart.UseVisualStyleBackColor = False
		'
		'Label29
		'
		Me.Label29.BackColor = System.Drawing.Color.Orange
		Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label29.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label29.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label29.Location = New System.Drawing.Point(695, 84)
		Me.Label29.Name = "Label29"
		Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label29.Size = New System.Drawing.Size(49, 17)
		Me.Label29.TabIndex = 56
		Me.Label29.Text = "Minutes"
		Me.Label29.Visible = False
		'
		'Label27
		'
		Me.Label27.BackColor = System.Drawing.Color.Orange
		Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label27.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label27.Location = New System.Drawing.Point(17, 70)
		Me.Label27.Name = "Label27"
		Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label27.Size = New System.Drawing.Size(200, 17)
		Me.Label27.TabIndex = 55
		Me.Label27.Text = "Winvis Database GMT Offset:"
		'
		'lblRecCount
		'
		Me.lblRecCount.BackColor = System.Drawing.Color.Orange
		Me.lblRecCount.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblRecCount.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblRecCount.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblRecCount.Location = New System.Drawing.Point(129, 20)
		Me.lblRecCount.Name = "lblRecCount"
		Me.lblRecCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblRecCount.Size = New System.Drawing.Size(65, 17)
		Me.lblRecCount.TabIndex = 53
		'
		'Label26
		'
		Me.Label26.BackColor = System.Drawing.Color.Orange
		Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label26.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label26.Location = New System.Drawing.Point(17, 20)
		Me.Label26.Name = "Label26"
		Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label26.Size = New System.Drawing.Size(105, 17)
		Me.Label26.TabIndex = 52
		Me.Label26.Text = "Records Inserted:"
		'
		'lblProgress
		'
		Me.lblProgress.BackColor = System.Drawing.Color.Orange
		Me.lblProgress.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblProgress.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblProgress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblProgress.Location = New System.Drawing.Point(8, 104)
		Me.lblProgress.Name = "lblProgress"
		Me.lblProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblProgress.Size = New System.Drawing.Size(441, 25)
		Me.lblProgress.TabIndex = 51
		'
		'Label24
		'
		Me.Label24.BackColor = System.Drawing.Color.Orange
		Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label24.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label24.Location = New System.Drawing.Point(3, 3)
		Me.Label24.Name = "Label24"
		Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label24.Size = New System.Drawing.Size(169, 17)
		Me.Label24.TabIndex = 48
		Me.Label24.Text = "Required Fields In Bold"
		'
		'Label28
		'
		Me.Label28.BackColor = System.Drawing.Color.Orange
		Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label28.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label28.Location = New System.Drawing.Point(17, 41)
		Me.Label28.Name = "Label28"
		Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label28.Size = New System.Drawing.Size(200, 17)
		Me.Label28.TabIndex = 60
		Me.Label28.Text = "Conversion Nameplate Frequency:"
		'
		'PanelBottom
		'
		Me.PanelBottom.BackColor = System.Drawing.Color.Orange
		Me.PanelBottom.Controls.Add(Me.LblDiagnostic)
		Me.PanelBottom.Controls.Add(Me.ComboDiagnostic)
		Me.PanelBottom.Controls.Add(Me.cmbTimeZone)
		Me.PanelBottom.Controls.Add(Me.Label30)
		Me.PanelBottom.Controls.Add(Me.cboNP_Freq)
		Me.PanelBottom.Controls.Add(Me.cmdStart)
		Me.PanelBottom.Controls.Add(Me.lblRecCount)
		Me.PanelBottom.Controls.Add(Me.lblProgress)
		Me.PanelBottom.Controls.Add(Me.Label28)
		Me.PanelBottom.Controls.Add(Me.Label29)
		Me.PanelBottom.Controls.Add(Me.Label27)
		Me.PanelBottom.Controls.Add(Me.optManualGen)
		Me.PanelBottom.Controls.Add(Me.Label26)
		Me.PanelBottom.Controls.Add(Me.optAutoGen)
		Me.PanelBottom.Controls.Add(Me.txtGMTOffset)
		Me.PanelBottom.Controls.Add(Me.Label24)
		Me.PanelBottom.Controls.Add(Me.cmdExit)
		Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.PanelBottom.Location = New System.Drawing.Point(0, 350)
		Me.PanelBottom.Name = "PanelBottom"
		Me.PanelBottom.Size = New System.Drawing.Size(944, 136)
		Me.PanelBottom.TabIndex = 61
		'
		'LblDiagnostic
		'
		Me.LblDiagnostic.BackColor = System.Drawing.Color.Orange
		Me.LblDiagnostic.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblDiagnostic.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblDiagnostic.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LblDiagnostic.Location = New System.Drawing.Point(17, 96)
		Me.LblDiagnostic.Name = "LblDiagnostic"
		Me.LblDiagnostic.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblDiagnostic.Size = New System.Drawing.Size(200, 17)
		Me.LblDiagnostic.TabIndex = 65
		Me.LblDiagnostic.Text = "Data Diagnostic Setting:"
		Me.LblDiagnostic.Visible = False
		'
		'ComboDiagnostic
		'
		Me.ComboDiagnostic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboDiagnostic.Location = New System.Drawing.Point(223, 91)
		Me.ComboDiagnostic.Name = "ComboDiagnostic"
		Me.ComboDiagnostic.Size = New System.Drawing.Size(160, 22)
		Me.ComboDiagnostic.TabIndex = 64
		Me.ComboDiagnostic.Visible = False
		'
		'cmbTimeZone
		'
		Me.cmbTimeZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbTimeZone.Location = New System.Drawing.Point(223, 65)
		Me.cmbTimeZone.Name = "cmbTimeZone"
		Me.cmbTimeZone.Size = New System.Drawing.Size(344, 22)
		Me.cmbTimeZone.TabIndex = 63
		'
		'Label30
		'
		Me.Label30.BackColor = System.Drawing.Color.Orange
		Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label30.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label30.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label30.Location = New System.Drawing.Point(295, 45)
		Me.Label30.Name = "Label30"
		Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label30.Size = New System.Drawing.Size(49, 17)
		Me.Label30.TabIndex = 62
		Me.Label30.Text = "Hz"
		'
		'cboNP_Freq
		'
		Me.cboNP_Freq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboNP_Freq.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboNP_Freq.Items.AddRange(New Object() {"50", "60"})
		Me.cboNP_Freq.Location = New System.Drawing.Point(223, 37)
		Me.cboNP_Freq.Name = "cboNP_Freq"
		Me.cboNP_Freq.Size = New System.Drawing.Size(64, 23)
		Me.cboNP_Freq.TabIndex = 61
		'
		'PanelDBConvert
		'
		Me.PanelDBConvert.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PanelDBConvert.Controls.Add(Me.txtConvertLoc)
		Me.PanelDBConvert.Controls.Add(Me.btnLocationOld)
		Me.PanelDBConvert.Controls.Add(Me.Label32)
		Me.PanelDBConvert.Controls.Add(Me.lblStepDB)
		Me.PanelDBConvert.Dock = System.Windows.Forms.DockStyle.Top
		Me.PanelDBConvert.Location = New System.Drawing.Point(0, 0)
		Me.PanelDBConvert.Name = "PanelDBConvert"
		Me.PanelDBConvert.Size = New System.Drawing.Size(944, 81)
		Me.PanelDBConvert.TabIndex = 64
		'
		'txtConvertLoc
		'
		Me.txtConvertLoc.Location = New System.Drawing.Point(232, 48)
		Me.txtConvertLoc.Name = "txtConvertLoc"
		Me.txtConvertLoc.ReadOnly = True
		Me.txtConvertLoc.Size = New System.Drawing.Size(392, 20)
		Me.txtConvertLoc.TabIndex = 7
		'
		'btnLocationOld
		'
		Me.btnLocationOld.BackColor = System.Drawing.Color.Orange
		Me.btnLocationOld.Location = New System.Drawing.Point(640, 48)
		Me.btnLocationOld.Name = "btnLocationOld"
		Me.btnLocationOld.Size = New System.Drawing.Size(40, 24)
		Me.btnLocationOld.TabIndex = 6
		Me.btnLocationOld.Text = "..."
		Me.btnLocationOld.UseVisualStyleBackColor = False
		'
		'Label32
		'
		Me.Label32.Location = New System.Drawing.Point(40, 48)
		Me.Label32.Name = "Label32"
		Me.Label32.Size = New System.Drawing.Size(176, 19)
		Me.Label32.TabIndex = 5
		Me.Label32.Text = "Winvis Database To Be Converted"
		'
		'lblStepDB
		'
		Me.lblStepDB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStepDB.Location = New System.Drawing.Point(16, 16)
		Me.lblStepDB.Name = "lblStepDB"
		Me.lblStepDB.Size = New System.Drawing.Size(72, 24)
		Me.lblStepDB.TabIndex = 1
		Me.lblStepDB.Text = "Step 1:"
		'
		'PanelTop
		'
		Me.PanelTop.Controls.Add(Me.PanelSiteInfo)
		Me.PanelTop.Controls.Add(Me.PanelLocation)
		Me.PanelTop.Controls.Add(Me.PanelDBConvert)
		Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PanelTop.Location = New System.Drawing.Point(0, 0)
		Me.PanelTop.Name = "PanelTop"
		Me.PanelTop.Size = New System.Drawing.Size(944, 350)
		Me.PanelTop.TabIndex = 63
		'
		'PanelSiteInfo
		'
		Me.PanelSiteInfo.AutoScroll = True
		Me.PanelSiteInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PanelSiteInfo.Controls.Add(Me.lblStarEnterpriseID)
		Me.PanelSiteInfo.Controls.Add(Me.lblEnterpriseID)
		Me.PanelSiteInfo.Controls.Add(Me.txtEnterpriseID)
		Me.PanelSiteInfo.Controls.Add(Me.lblStarCompanyName)
		Me.PanelSiteInfo.Controls.Add(Me.lblStarSiteName)
		Me.PanelSiteInfo.Controls.Add(Me.lblStepSite)
		Me.PanelSiteInfo.Controls.Add(Me.Label25)
		Me.PanelSiteInfo.Controls.Add(Me.txtDBName)
		Me.PanelSiteInfo.Controls.Add(Me.lblSiteName)
		Me.PanelSiteInfo.Controls.Add(Me.lblCompanyName)
		Me.PanelSiteInfo.Controls.Add(Me.Label1)
		Me.PanelSiteInfo.Controls.Add(Me.txtSiteName)
		Me.PanelSiteInfo.Controls.Add(Me.txtCompanyName)
		Me.PanelSiteInfo.Controls.Add(Me.txtSiteCode)
		Me.PanelSiteInfo.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PanelSiteInfo.Enabled = False
		Me.PanelSiteInfo.Location = New System.Drawing.Point(0, 168)
		Me.PanelSiteInfo.Name = "PanelSiteInfo"
		Me.PanelSiteInfo.Size = New System.Drawing.Size(944, 182)
		Me.PanelSiteInfo.TabIndex = 66
		'
		'lblStarEnterpriseID
		'
		Me.lblStarEnterpriseID.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStarEnterpriseID.ForeColor = System.Drawing.Color.Red
		Me.lblStarEnterpriseID.Location = New System.Drawing.Point(160, 96)
		Me.lblStarEnterpriseID.Name = "lblStarEnterpriseID"
		Me.lblStarEnterpriseID.Size = New System.Drawing.Size(24, 24)
		Me.lblStarEnterpriseID.TabIndex = 56
		Me.lblStarEnterpriseID.Text = "*"
		Me.lblStarEnterpriseID.Visible = False
		'
		'lblEnterpriseID
		'
		Me.lblEnterpriseID.BackColor = System.Drawing.Color.White
		Me.lblEnterpriseID.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEnterpriseID.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEnterpriseID.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEnterpriseID.Location = New System.Drawing.Point(48, 96)
		Me.lblEnterpriseID.Name = "lblEnterpriseID"
		Me.lblEnterpriseID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEnterpriseID.Size = New System.Drawing.Size(104, 17)
		Me.lblEnterpriseID.TabIndex = 54
		Me.lblEnterpriseID.Text = "Enterprise ID"
		Me.lblEnterpriseID.Visible = False
		'
		'txtEnterpriseID
		'
		Me.txtEnterpriseID.AcceptsReturn = True
		Me.txtEnterpriseID.BackColor = System.Drawing.Color.White
		Me.txtEnterpriseID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtEnterpriseID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtEnterpriseID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtEnterpriseID.Location = New System.Drawing.Point(192, 96)
		Me.txtEnterpriseID.MaxLength = 0
		Me.txtEnterpriseID.Name = "txtEnterpriseID"
		Me.txtEnterpriseID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtEnterpriseID.Size = New System.Drawing.Size(241, 20)
		Me.txtEnterpriseID.TabIndex = 55
		Me.txtEnterpriseID.Text = "1008"
		Me.txtEnterpriseID.Visible = False
		'
		'lblStarCompanyName
		'
		Me.lblStarCompanyName.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStarCompanyName.ForeColor = System.Drawing.Color.Red
		Me.lblStarCompanyName.Location = New System.Drawing.Point(616, 64)
		Me.lblStarCompanyName.Name = "lblStarCompanyName"
		Me.lblStarCompanyName.Size = New System.Drawing.Size(24, 24)
		Me.lblStarCompanyName.TabIndex = 53
		Me.lblStarCompanyName.Text = "*"
		'
		'lblStarSiteName
		'
		Me.lblStarSiteName.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStarSiteName.ForeColor = System.Drawing.Color.Red
		Me.lblStarSiteName.Location = New System.Drawing.Point(160, 64)
		Me.lblStarSiteName.Name = "lblStarSiteName"
		Me.lblStarSiteName.Size = New System.Drawing.Size(24, 24)
		Me.lblStarSiteName.TabIndex = 52
		Me.lblStarSiteName.Text = "*"
		'
		'lblStepSite
		'
		Me.lblStepSite.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStepSite.Location = New System.Drawing.Point(16, 16)
		Me.lblStepSite.Name = "lblStepSite"
		Me.lblStepSite.Size = New System.Drawing.Size(72, 24)
		Me.lblStepSite.TabIndex = 51
		Me.lblStepSite.Text = "Step 3:"
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.Color.White
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label25.Location = New System.Drawing.Point(48, 144)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(104, 17)
		Me.Label25.TabIndex = 49
		Me.Label25.Text = "Database Name"
		Me.Label25.Visible = False
		'
		'txtDBName
		'
		Me.txtDBName.AcceptsReturn = True
		Me.txtDBName.BackColor = System.Drawing.Color.White
		Me.txtDBName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDBName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDBName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDBName.Location = New System.Drawing.Point(192, 144)
		Me.txtDBName.MaxLength = 0
		Me.txtDBName.Name = "txtDBName"
		Me.txtDBName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDBName.Size = New System.Drawing.Size(241, 20)
		Me.txtDBName.TabIndex = 50
		Me.txtDBName.Text = "BelmeMex Database"
		Me.txtDBName.Visible = False
		'
		'lblSiteName
		'
		Me.lblSiteName.BackColor = System.Drawing.Color.White
		Me.lblSiteName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSiteName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSiteName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSiteName.Location = New System.Drawing.Point(48, 64)
		Me.lblSiteName.Name = "lblSiteName"
		Me.lblSiteName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSiteName.Size = New System.Drawing.Size(104, 17)
		Me.lblSiteName.TabIndex = 2
		Me.lblSiteName.Text = "Site Name"
		'
		'lblCompanyName
		'
		Me.lblCompanyName.BackColor = System.Drawing.Color.White
		Me.lblCompanyName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompanyName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompanyName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCompanyName.Location = New System.Drawing.Point(472, 64)
		Me.lblCompanyName.Name = "lblCompanyName"
		Me.lblCompanyName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompanyName.Size = New System.Drawing.Size(136, 17)
		Me.lblCompanyName.TabIndex = 1
		Me.lblCompanyName.Text = "Company Name"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.White
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(472, 144)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(136, 17)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Site code (DUNS Code)"
		Me.Label1.Visible = False
		'
		'txtSiteName
		'
		Me.txtSiteName.AcceptsReturn = True
		Me.txtSiteName.BackColor = System.Drawing.Color.White
		Me.txtSiteName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSiteName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSiteName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSiteName.Location = New System.Drawing.Point(192, 64)
		Me.txtSiteName.MaxLength = 0
		Me.txtSiteName.Name = "txtSiteName"
		Me.txtSiteName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSiteName.Size = New System.Drawing.Size(241, 20)
		Me.txtSiteName.TabIndex = 24
		'
		'txtCompanyName
		'
		Me.txtCompanyName.AcceptsReturn = True
		Me.txtCompanyName.BackColor = System.Drawing.Color.White
		Me.txtCompanyName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCompanyName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCompanyName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCompanyName.Location = New System.Drawing.Point(648, 64)
		Me.txtCompanyName.MaxLength = 0
		Me.txtCompanyName.Name = "txtCompanyName"
		Me.txtCompanyName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCompanyName.Size = New System.Drawing.Size(241, 20)
		Me.txtCompanyName.TabIndex = 25
		'
		'txtSiteCode
		'
		Me.txtSiteCode.AcceptsReturn = True
		Me.txtSiteCode.BackColor = System.Drawing.Color.White
		Me.txtSiteCode.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSiteCode.Enabled = False
		Me.txtSiteCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSiteCode.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSiteCode.Location = New System.Drawing.Point(648, 144)
		Me.txtSiteCode.MaxLength = 0
		Me.txtSiteCode.Name = "txtSiteCode"
		Me.txtSiteCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSiteCode.Size = New System.Drawing.Size(241, 20)
		Me.txtSiteCode.TabIndex = 23
		Me.txtSiteCode.Visible = False
		'
		'PanelLocation
		'
		Me.PanelLocation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PanelLocation.Controls.Add(Me.txtNewLoc)
		Me.PanelLocation.Controls.Add(Me.btnLocationNew)
		Me.PanelLocation.Controls.Add(Me.Label33)
		Me.PanelLocation.Controls.Add(Me.lblStepLocation)
		Me.PanelLocation.Dock = System.Windows.Forms.DockStyle.Top
		Me.PanelLocation.Enabled = False
		Me.PanelLocation.Location = New System.Drawing.Point(0, 81)
		Me.PanelLocation.Name = "PanelLocation"
		Me.PanelLocation.Size = New System.Drawing.Size(944, 87)
		Me.PanelLocation.TabIndex = 65
		'
		'txtNewLoc
		'
		Me.txtNewLoc.Location = New System.Drawing.Point(232, 48)
		Me.txtNewLoc.Name = "txtNewLoc"
		Me.txtNewLoc.ReadOnly = True
		Me.txtNewLoc.Size = New System.Drawing.Size(392, 20)
		Me.txtNewLoc.TabIndex = 8
		'
		'btnLocationNew
		'
		Me.btnLocationNew.BackColor = System.Drawing.Color.Orange
		Me.btnLocationNew.Location = New System.Drawing.Point(640, 48)
		Me.btnLocationNew.Name = "btnLocationNew"
		Me.btnLocationNew.Size = New System.Drawing.Size(40, 24)
		Me.btnLocationNew.TabIndex = 3
		Me.btnLocationNew.Text = "..."
		Me.btnLocationNew.UseVisualStyleBackColor = False
		'
		'Label33
		'
		Me.Label33.Location = New System.Drawing.Point(48, 48)
		Me.Label33.Name = "Label33"
		Me.Label33.Size = New System.Drawing.Size(136, 19)
		Me.Label33.TabIndex = 2
		Me.Label33.Text = "New Database Location"
		'
		'lblStepLocation
		'
		Me.lblStepLocation.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStepLocation.Location = New System.Drawing.Point(16, 16)
		Me.lblStepLocation.Name = "lblStepLocation"
		Me.lblStepLocation.Size = New System.Drawing.Size(72, 24)
		Me.lblStepLocation.TabIndex = 0
		Me.lblStepLocation.Text = "Step 2:"
		'
		'frmSite
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.Color.White
		Me.ClientSize = New System.Drawing.Size(944, 486)
		Me.Controls.Add(Me.PanelTop)
		Me.Controls.Add(Me.PanelBottom)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "frmSite"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Site Information"
		Me.PanelBottom.ResumeLayout(false)
		Me.PanelBottom.PerformLayout
		Me.PanelDBConvert.ResumeLayout(false)
		Me.PanelDBConvert.PerformLayout
		Me.PanelTop.ResumeLayout(false)
		Me.PanelSiteInfo.ResumeLayout(false)
		Me.PanelSiteInfo.PerformLayout
		Me.PanelLocation.ResumeLayout(false)
		Me.PanelLocation.PerformLayout
		Me.ResumeLayout(false)

End Sub
#End Region 
End Class
