Namespace belmemex.assetmanager
Partial Public Class FormSiteCondition
    Inherits System.Windows.Forms.Form

    Public WithEvents btnUnsavedTests As System.Windows.Forms.Button
    Friend WithEvents belmemexEyeRB As System.Windows.Forms.RadioButton
    Friend WithEvents allAssetsRB As System.Windows.Forms.RadioButton
    Friend WithEvents healthSC As System.Windows.Forms.SplitContainer
    Friend WithEvents abNPSpeedLabel As System.Windows.Forms.Label
    Friend WithEvents abKWLabel As System.Windows.Forms.Label
    Friend WithEvents abFLALabel As System.Windows.Forms.Label
    Friend WithEvents abVoltLabel As System.Windows.Forms.Label
    Friend WithEvents abUserAssetIDLabel As System.Windows.Forms.Label
    Friend WithEvents speedLabel As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents abHPLabel As System.Windows.Forms.Label
    Friend WithEvents lblCautionPct As System.Windows.Forms.Label
    Friend WithEvents lblSeverePct As System.Windows.Forms.Label
    Friend WithEvents lblGoodPct As System.Windows.Forms.Label
    Friend WithEvents lblObservePct As System.Windows.Forms.Label
    Friend WithEvents lblNotTestedPct As System.Windows.Forms.Label
    Friend WithEvents lblUnassignedPct As System.Windows.Forms.Label
    Friend WithEvents historianBtn As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblNumberofMotorsValue As System.Windows.Forms.Label
    Friend WithEvents lblNumberofGeneratorsValue As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents btnSevere As System.Windows.Forms.Button
    Friend WithEvents btnCaution As System.Windows.Forms.Button
    Friend WithEvents btnObserve As System.Windows.Forms.Button
    Friend WithEvents btnNormal As System.Windows.Forms.Button
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnNotTested As System.Windows.Forms.Button
    Friend WithEvents btnNoCondition As System.Windows.Forms.Button
    Friend WithEvents pnlWorkspace As System.Windows.Forms.Panel
    Friend WithEvents pieChart As C1.Win.C1Chart.C1Chart
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblGoodCount As System.Windows.Forms.Label
    Friend WithEvents lblObserveCount As System.Windows.Forms.Label
    Friend WithEvents lblCautionCount As System.Windows.Forms.Label
    Friend WithEvents lblSevereCount As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTotalAssets As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblUnassignedCount As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblNotTestedCount As System.Windows.Forms.Label
    Friend WithEvents btnFaultZone As System.Windows.Forms.Button

    'Form overrides Dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSiteCondition))
        Me.lblNumberofMotorsValue = New System.Windows.Forms.Label()
        Me.lblNumberofGeneratorsValue = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.btnSevere = New System.Windows.Forms.Button()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.btnCaution = New System.Windows.Forms.Button()
        Me.btnObserve = New System.Windows.Forms.Button()
        Me.btnNormal = New System.Windows.Forms.Button()
        Me.lblGoodCount = New System.Windows.Forms.Label()
        Me.lblObserveCount = New System.Windows.Forms.Label()
        Me.lblCautionCount = New System.Windows.Forms.Label()
        Me.lblSevereCount = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.abHPLabel = New System.Windows.Forms.Label()
        Me.abNPSpeedLabel = New System.Windows.Forms.Label()
        Me.abKWLabel = New System.Windows.Forms.Label()
        Me.abFLALabel = New System.Windows.Forms.Label()
        Me.abVoltLabel = New System.Windows.Forms.Label()
        Me.abUserAssetIDLabel = New System.Windows.Forms.Label()
        Me.speedLabel = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblUnassignedCount = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblNotTestedCount = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnNotTested = New System.Windows.Forms.Button()
        Me.btnNoCondition = New System.Windows.Forms.Button()
        Me.pnlWorkspace = New System.Windows.Forms.Panel()
        Me.pieChart = New C1.Win.C1Chart.C1Chart()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.healthSC = New System.Windows.Forms.SplitContainer()
        Me.lblNotTestedPct = New System.Windows.Forms.Label()
        Me.lblUnassignedPct = New System.Windows.Forms.Label()
        Me.lblGoodPct = New System.Windows.Forms.Label()
        Me.lblObservePct = New System.Windows.Forms.Label()
        Me.lblCautionPct = New System.Windows.Forms.Label()
        Me.lblSeverePct = New System.Windows.Forms.Label()
        Me.lblTotalAssets = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.belmemexEyeRB = New System.Windows.Forms.RadioButton()
        Me.allAssetsRB = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnFaultZone = New System.Windows.Forms.Button()
        Me.btnUnsavedTests = New System.Windows.Forms.Button()
        Me.historianBtn = New System.Windows.Forms.Button()
        Me.GroupBox3.SuspendLayout()
        CType(Me.pieChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.healthSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.healthSC.Panel1.SuspendLayout()
        Me.healthSC.Panel2.SuspendLayout()
        Me.healthSC.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblNumberofMotorsValue
        '
        resources.ApplyResources(Me.lblNumberofMotorsValue, "lblNumberofMotorsValue")
        Me.lblNumberofMotorsValue.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.lblNumberofMotorsValue.Name = "lblNumberofMotorsValue"
        '
        'lblNumberofGeneratorsValue
        '
        resources.ApplyResources(Me.lblNumberofGeneratorsValue, "lblNumberofGeneratorsValue")
        Me.lblNumberofGeneratorsValue.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.lblNumberofGeneratorsValue.Name = "lblNumberofGeneratorsValue"
        '
        'btnSevere
        '
        resources.ApplyResources(Me.btnSevere, "btnSevere")
        Me.btnSevere.ForeColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer))
        Me.btnSevere.ImageList = Me.ImageList
        Me.btnSevere.Name = "btnSevere"
        Me.btnSevere.Tag = "2"
        Me.btnSevere.UseVisualStyleBackColor = True
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "condition_normal.ico")
        Me.ImageList.Images.SetKeyName(1, "condition_observe.ico")
        Me.ImageList.Images.SetKeyName(2, "condition_severe.ico")
        Me.ImageList.Images.SetKeyName(3, "condition_warning.ico")
        Me.ImageList.Images.SetKeyName(4, "condition_unassigned.ico")
        Me.ImageList.Images.SetKeyName(5, "default.ico")
        Me.ImageList.Images.SetKeyName(6, "faultzone.ico")
        Me.ImageList.Images.SetKeyName(7, "save.ico")
        Me.ImageList.Images.SetKeyName(8, "Controller.ico")
        '
        'btnCaution
        '
        resources.ApplyResources(Me.btnCaution, "btnCaution")
        Me.btnCaution.ForeColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer))
        Me.btnCaution.ImageList = Me.ImageList
        Me.btnCaution.Name = "btnCaution"
        Me.btnCaution.Tag = "3"
        Me.btnCaution.UseVisualStyleBackColor = True
        '
        'btnObserve
        '
        resources.ApplyResources(Me.btnObserve, "btnObserve")
        Me.btnObserve.ForeColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer))
        Me.btnObserve.ImageList = Me.ImageList
        Me.btnObserve.Name = "btnObserve"
        Me.btnObserve.Tag = "4"
        Me.btnObserve.UseVisualStyleBackColor = True
        '
        'btnNormal
        '
        resources.ApplyResources(Me.btnNormal, "btnNormal")
        Me.btnNormal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer))
        Me.btnNormal.ImageList = Me.ImageList
        Me.btnNormal.Name = "btnNormal"
        Me.btnNormal.Tag = "5"
        Me.btnNormal.UseVisualStyleBackColor = True
        '
        'lblGoodCount
        '
        resources.ApplyResources(Me.lblGoodCount, "lblGoodCount")
        Me.lblGoodCount.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblGoodCount.Name = "lblGoodCount"
        '
        'lblObserveCount
        '
        resources.ApplyResources(Me.lblObserveCount, "lblObserveCount")
        Me.lblObserveCount.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblObserveCount.Name = "lblObserveCount"
        '
        'lblCautionCount
        '
        resources.ApplyResources(Me.lblCautionCount, "lblCautionCount")
        Me.lblCautionCount.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblCautionCount.Name = "lblCautionCount"
        '
        'lblSevereCount
        '
        resources.ApplyResources(Me.lblSevereCount, "lblSevereCount")
        Me.lblSevereCount.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblSevereCount.Name = "lblSevereCount"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.abHPLabel)
        Me.GroupBox3.Controls.Add(Me.abNPSpeedLabel)
        Me.GroupBox3.Controls.Add(Me.abKWLabel)
        Me.GroupBox3.Controls.Add(Me.abFLALabel)
        Me.GroupBox3.Controls.Add(Me.abVoltLabel)
        Me.GroupBox3.Controls.Add(Me.abUserAssetIDLabel)
        Me.GroupBox3.Controls.Add(Me.speedLabel)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label9)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label14.Name = "Label14"
        '
        'abHPLabel
        '
        resources.ApplyResources(Me.abHPLabel, "abHPLabel")
        Me.abHPLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.abHPLabel.Name = "abHPLabel"
        '
        'abNPSpeedLabel
        '
        resources.ApplyResources(Me.abNPSpeedLabel, "abNPSpeedLabel")
        Me.abNPSpeedLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.abNPSpeedLabel.Name = "abNPSpeedLabel"
        '
        'abKWLabel
        '
        resources.ApplyResources(Me.abKWLabel, "abKWLabel")
        Me.abKWLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.abKWLabel.Name = "abKWLabel"
        '
        'abFLALabel
        '
        resources.ApplyResources(Me.abFLALabel, "abFLALabel")
        Me.abFLALabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.abFLALabel.Name = "abFLALabel"
        '
        'abVoltLabel
        '
        resources.ApplyResources(Me.abVoltLabel, "abVoltLabel")
        Me.abVoltLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.abVoltLabel.Name = "abVoltLabel"
        '
        'abUserAssetIDLabel
        '
        resources.ApplyResources(Me.abUserAssetIDLabel, "abUserAssetIDLabel")
        Me.abUserAssetIDLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.abUserAssetIDLabel.Name = "abUserAssetIDLabel"
        '
        'speedLabel
        '
        resources.ApplyResources(Me.speedLabel, "speedLabel")
        Me.speedLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.speedLabel.Name = "speedLabel"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label12.Name = "Label12"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label13.Name = "Label13"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label11.Name = "Label11"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label9.Name = "Label9"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Red
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Name = "Label3"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Yellow
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Blue
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Name = "Label2"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Green
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Name = "Label4"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label8.Name = "Label8"
        '
        'lblUnassignedCount
        '
        resources.ApplyResources(Me.lblUnassignedCount, "lblUnassignedCount")
        Me.lblUnassignedCount.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblUnassignedCount.Name = "lblUnassignedCount"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.BackColor = System.Drawing.SystemColors.WindowText
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Name = "Label10"
        '
        'lblNotTestedCount
        '
        resources.ApplyResources(Me.lblNotTestedCount, "lblNotTestedCount")
        Me.lblNotTestedCount.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblNotTestedCount.Name = "lblNotTestedCount"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label6.Name = "Label6"
        '
        'btnNotTested
        '
        resources.ApplyResources(Me.btnNotTested, "btnNotTested")
        Me.btnNotTested.ForeColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer))
        Me.btnNotTested.ImageList = Me.ImageList
        Me.btnNotTested.Name = "btnNotTested"
        Me.btnNotTested.Tag = "0"
        Me.btnNotTested.UseVisualStyleBackColor = True
        '
        'btnNoCondition
        '
        resources.ApplyResources(Me.btnNoCondition, "btnNoCondition")
        Me.btnNoCondition.ForeColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer))
        Me.btnNoCondition.ImageList = Me.ImageList
        Me.btnNoCondition.Name = "btnNoCondition"
        Me.btnNoCondition.UseVisualStyleBackColor = True
        '
        'pnlWorkspace
        '
        resources.ApplyResources(Me.pnlWorkspace, "pnlWorkspace")
        Me.pnlWorkspace.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pnlWorkspace.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWorkspace.Name = "pnlWorkspace"
        '
        'pieChart
        '
        Me.pieChart.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pieChart, "pieChart")
        Me.pieChart.Name = "pieChart"
        Me.pieChart.PropBag = resources.GetString("pieChart.PropBag")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.healthSC)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'healthSC
        '
        resources.ApplyResources(Me.healthSC, "healthSC")
        Me.healthSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.healthSC.Name = "healthSC"
        '
        'healthSC.Panel1
        '
        Me.healthSC.Panel1.Controls.Add(Me.pieChart)
        '
        'healthSC.Panel2
        '
        Me.healthSC.Panel2.Controls.Add(Me.lblNotTestedPct)
        Me.healthSC.Panel2.Controls.Add(Me.lblUnassignedPct)
        Me.healthSC.Panel2.Controls.Add(Me.lblGoodPct)
        Me.healthSC.Panel2.Controls.Add(Me.lblObservePct)
        Me.healthSC.Panel2.Controls.Add(Me.lblCautionPct)
        Me.healthSC.Panel2.Controls.Add(Me.lblSeverePct)
        Me.healthSC.Panel2.Controls.Add(Me.Label3)
        Me.healthSC.Panel2.Controls.Add(Me.lblSevereCount)
        Me.healthSC.Panel2.Controls.Add(Me.Label1)
        Me.healthSC.Panel2.Controls.Add(Me.lblNotTestedCount)
        Me.healthSC.Panel2.Controls.Add(Me.lblCautionCount)
        Me.healthSC.Panel2.Controls.Add(Me.Label10)
        Me.healthSC.Panel2.Controls.Add(Me.Label2)
        Me.healthSC.Panel2.Controls.Add(Me.lblUnassignedCount)
        Me.healthSC.Panel2.Controls.Add(Me.lblObserveCount)
        Me.healthSC.Panel2.Controls.Add(Me.Label8)
        Me.healthSC.Panel2.Controls.Add(Me.Label4)
        Me.healthSC.Panel2.Controls.Add(Me.lblGoodCount)
        '
        'lblNotTestedPct
        '
        resources.ApplyResources(Me.lblNotTestedPct, "lblNotTestedPct")
        Me.lblNotTestedPct.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblNotTestedPct.Name = "lblNotTestedPct"
        '
        'lblUnassignedPct
        '
        resources.ApplyResources(Me.lblUnassignedPct, "lblUnassignedPct")
        Me.lblUnassignedPct.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblUnassignedPct.Name = "lblUnassignedPct"
        '
        'lblGoodPct
        '
        resources.ApplyResources(Me.lblGoodPct, "lblGoodPct")
        Me.lblGoodPct.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblGoodPct.Name = "lblGoodPct"
        '
        'lblObservePct
        '
        resources.ApplyResources(Me.lblObservePct, "lblObservePct")
        Me.lblObservePct.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblObservePct.Name = "lblObservePct"
        '
        'lblCautionPct
        '
        resources.ApplyResources(Me.lblCautionPct, "lblCautionPct")
        Me.lblCautionPct.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblCautionPct.Name = "lblCautionPct"
        '
        'lblSeverePct
        '
        resources.ApplyResources(Me.lblSeverePct, "lblSeverePct")
        Me.lblSeverePct.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblSeverePct.Name = "lblSeverePct"
        '
        'lblTotalAssets
        '
        resources.ApplyResources(Me.lblTotalAssets, "lblTotalAssets")
        Me.lblTotalAssets.Name = "lblTotalAssets"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.belmemexEyeRB)
        Me.GroupBox2.Controls.Add(Me.allAssetsRB)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.lblTotalAssets)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.lblNumberofGeneratorsValue)
        Me.GroupBox2.Controls.Add(Me.lblNumberofMotorsValue)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'belmemexEyeRB
        '
        resources.ApplyResources(Me.belmemexEyeRB, "belmemexEyeRB")
        Me.belmemexEyeRB.Name = "belmemexEyeRB"
        Me.belmemexEyeRB.UseVisualStyleBackColor = True
        '
        'allAssetsRB
        '
        resources.ApplyResources(Me.allAssetsRB, "allAssetsRB")
        Me.allAssetsRB.Checked = True
        Me.allAssetsRB.Name = "allAssetsRB"
        Me.allAssetsRB.TabStop = True
        Me.allAssetsRB.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Name = "Label7"
        '
        'btnFaultZone
        '
        resources.ApplyResources(Me.btnFaultZone, "btnFaultZone")
        Me.btnFaultZone.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnFaultZone.ImageList = Me.ImageList
        Me.btnFaultZone.Name = "btnFaultZone"
        Me.btnFaultZone.Tag = "-1"
        Me.btnFaultZone.UseVisualStyleBackColor = True
        '
        'btnUnsavedTests
        '
        resources.ApplyResources(Me.btnUnsavedTests, "btnUnsavedTests")
        Me.btnUnsavedTests.ForeColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer))
        Me.btnUnsavedTests.ImageList = Me.ImageList
        Me.btnUnsavedTests.Name = "btnUnsavedTests"
        Me.btnUnsavedTests.Tag = "0"
        Me.btnUnsavedTests.UseVisualStyleBackColor = True
        '
        'historianBtn
        '
        resources.ApplyResources(Me.historianBtn, "historianBtn")
        Me.historianBtn.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.historianBtn.Image = My.Resources.Resources.historian
        Me.historianBtn.Name = "historianBtn"
        Me.historianBtn.Tag = "-1"
        Me.historianBtn.UseVisualStyleBackColor = True
        '
        'FormSiteCondition
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.historianBtn)
        Me.Controls.Add(Me.btnUnsavedTests)
        Me.Controls.Add(Me.btnFaultZone)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.pnlWorkspace)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnNoCondition)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnNotTested)
        Me.Controls.Add(Me.btnSevere)
        Me.Controls.Add(Me.btnNormal)
        Me.Controls.Add(Me.btnCaution)
        Me.Controls.Add(Me.btnObserve)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "FormSiteCondition"
        Me.Tag = "3"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.pieChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.healthSC.Panel1.ResumeLayout(False)
        Me.healthSC.Panel2.ResumeLayout(False)
        Me.healthSC.Panel2.PerformLayout()
        CType(Me.healthSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.healthSC.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
