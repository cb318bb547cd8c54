<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formBandAlarms
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formBandAlarms))
        Me.cboPosition = New System.Windows.Forms.ComboBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtCenter = New System.Windows.Forms.TextBox()
        Me.txtRange = New System.Windows.Forms.TextBox()
        Me.txtAlert = New System.Windows.Forms.TextBox()
        Me.txtAlarm = New System.Windows.Forms.TextBox()
        Me.txtPeakLevel = New System.Windows.Forms.TextBox()
        Me.txtPeakFreq = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdPrev = New System.Windows.Forms.Button()
        Me.PanelAlarmSelection = New System.Windows.Forms.Panel()
        Me.lblChangeAlarm = New System.Windows.Forms.Label()
        Me.lblNameVal = New System.Windows.Forms.Label()
        Me.lblCenterVal = New System.Windows.Forms.Label()
        Me.lblRangeVal = New System.Windows.Forms.Label()
        Me.lblAlertVal = New System.Windows.Forms.Label()
        Me.lblAlarmVal = New System.Windows.Forms.Label()
        Me.lblPeakLevelVal = New System.Windows.Forms.Label()
        Me.lblPeakFreqVal = New System.Windows.Forms.Label()
        Me.lblPositionVal = New System.Windows.Forms.Label()
        Me.gbName = New System.Windows.Forms.GroupBox()
        Me.gbCenter = New System.Windows.Forms.GroupBox()
        Me.gbRange = New System.Windows.Forms.GroupBox()
        Me.gbAlert = New System.Windows.Forms.GroupBox()
        Me.gbAlarm = New System.Windows.Forms.GroupBox()
        Me.gbPeakLevel = New System.Windows.Forms.GroupBox()
        Me.gbPeakFreq = New System.Windows.Forms.GroupBox()
        Me.gbPosition = New System.Windows.Forms.GroupBox()
        Me.PanelAlarmSelection.SuspendLayout()
        Me.gbName.SuspendLayout()
        Me.gbCenter.SuspendLayout()
        Me.gbRange.SuspendLayout()
        Me.gbAlert.SuspendLayout()
        Me.gbAlarm.SuspendLayout()
        Me.gbPeakLevel.SuspendLayout()
        Me.gbPeakFreq.SuspendLayout()
        Me.gbPosition.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboPosition
        '
        Me.cboPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboPosition, "cboPosition")
        Me.cboPosition.Name = "cboPosition"
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.Name = "txtName"
        '
        'txtCenter
        '
        resources.ApplyResources(Me.txtCenter, "txtCenter")
        Me.txtCenter.Name = "txtCenter"
        '
        'txtRange
        '
        resources.ApplyResources(Me.txtRange, "txtRange")
        Me.txtRange.Name = "txtRange"
        '
        'txtAlert
        '
        resources.ApplyResources(Me.txtAlert, "txtAlert")
        Me.txtAlert.Name = "txtAlert"
        '
        'txtAlarm
        '
        resources.ApplyResources(Me.txtAlarm, "txtAlarm")
        Me.txtAlarm.Name = "txtAlarm"
        '
        'txtPeakLevel
        '
        resources.ApplyResources(Me.txtPeakLevel, "txtPeakLevel")
        Me.txtPeakLevel.Name = "txtPeakLevel"
        '
        'txtPeakFreq
        '
        Me.txtPeakFreq.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.txtPeakFreq, "txtPeakFreq")
        Me.txtPeakFreq.Name = "txtPeakFreq"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdApply
        '
        resources.ApplyResources(Me.cmdApply, "cmdApply")
        Me.cmdApply.Name = "cmdApply"
        '
        'cmdNext
        '
        Me.cmdNext.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.cmdNext, "cmdNext")
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.UseVisualStyleBackColor = False
        '
        'cmdPrev
        '
        Me.cmdPrev.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.cmdPrev, "cmdPrev")
        Me.cmdPrev.Name = "cmdPrev"
        Me.cmdPrev.UseVisualStyleBackColor = False
        '
        'PanelAlarmSelection
        '
        Me.PanelAlarmSelection.Controls.Add(Me.lblChangeAlarm)
        Me.PanelAlarmSelection.Controls.Add(Me.cmdNext)
        Me.PanelAlarmSelection.Controls.Add(Me.cmdPrev)
        resources.ApplyResources(Me.PanelAlarmSelection, "PanelAlarmSelection")
        Me.PanelAlarmSelection.Name = "PanelAlarmSelection"
        '
        'lblChangeAlarm
        '
        resources.ApplyResources(Me.lblChangeAlarm, "lblChangeAlarm")
        Me.lblChangeAlarm.ForeColor = System.Drawing.Color.Black
        Me.lblChangeAlarm.Name = "lblChangeAlarm"
        '
        'lblNameVal
        '
        resources.ApplyResources(Me.lblNameVal, "lblNameVal")
        Me.lblNameVal.Name = "lblNameVal"
        '
        'lblCenterVal
        '
        resources.ApplyResources(Me.lblCenterVal, "lblCenterVal")
        Me.lblCenterVal.Name = "lblCenterVal"
        '
        'lblRangeVal
        '
        resources.ApplyResources(Me.lblRangeVal, "lblRangeVal")
        Me.lblRangeVal.Name = "lblRangeVal"
        '
        'lblAlertVal
        '
        resources.ApplyResources(Me.lblAlertVal, "lblAlertVal")
        Me.lblAlertVal.Name = "lblAlertVal"
        '
        'lblAlarmVal
        '
        resources.ApplyResources(Me.lblAlarmVal, "lblAlarmVal")
        Me.lblAlarmVal.Name = "lblAlarmVal"
        '
        'lblPeakLevelVal
        '
        resources.ApplyResources(Me.lblPeakLevelVal, "lblPeakLevelVal")
        Me.lblPeakLevelVal.Name = "lblPeakLevelVal"
        '
        'lblPeakFreqVal
        '
        resources.ApplyResources(Me.lblPeakFreqVal, "lblPeakFreqVal")
        Me.lblPeakFreqVal.Name = "lblPeakFreqVal"
        '
        'lblPositionVal
        '
        resources.ApplyResources(Me.lblPositionVal, "lblPositionVal")
        Me.lblPositionVal.Name = "lblPositionVal"
        '
        'gbName
        '
        Me.gbName.Controls.Add(Me.lblNameVal)
        Me.gbName.Controls.Add(Me.txtName)
        resources.ApplyResources(Me.gbName, "gbName")
        Me.gbName.Name = "gbName"
        Me.gbName.TabStop = False
        '
        'gbCenter
        '
        Me.gbCenter.Controls.Add(Me.lblCenterVal)
        Me.gbCenter.Controls.Add(Me.txtCenter)
        resources.ApplyResources(Me.gbCenter, "gbCenter")
        Me.gbCenter.Name = "gbCenter"
        Me.gbCenter.TabStop = False
        '
        'gbRange
        '
        Me.gbRange.Controls.Add(Me.lblRangeVal)
        Me.gbRange.Controls.Add(Me.txtRange)
        resources.ApplyResources(Me.gbRange, "gbRange")
        Me.gbRange.Name = "gbRange"
        Me.gbRange.TabStop = False
        '
        'gbAlert
        '
        Me.gbAlert.Controls.Add(Me.lblAlarmVal)
        Me.gbAlert.Controls.Add(Me.txtAlarm)
        resources.ApplyResources(Me.gbAlert, "gbAlert")
        Me.gbAlert.Name = "gbAlert"
        Me.gbAlert.TabStop = False
        '
        'gbAlarm
        '
        Me.gbAlarm.Controls.Add(Me.lblAlertVal)
        Me.gbAlarm.Controls.Add(Me.txtAlert)
        resources.ApplyResources(Me.gbAlarm, "gbAlarm")
        Me.gbAlarm.Name = "gbAlarm"
        Me.gbAlarm.TabStop = False
        '
        'gbPeakLevel
        '
        Me.gbPeakLevel.Controls.Add(Me.lblPeakLevelVal)
        Me.gbPeakLevel.Controls.Add(Me.txtPeakLevel)
        resources.ApplyResources(Me.gbPeakLevel, "gbPeakLevel")
        Me.gbPeakLevel.Name = "gbPeakLevel"
        Me.gbPeakLevel.TabStop = False
        '
        'gbPeakFreq
        '
        Me.gbPeakFreq.Controls.Add(Me.lblPeakFreqVal)
        Me.gbPeakFreq.Controls.Add(Me.txtPeakFreq)
        resources.ApplyResources(Me.gbPeakFreq, "gbPeakFreq")
        Me.gbPeakFreq.Name = "gbPeakFreq"
        Me.gbPeakFreq.TabStop = False
        '
        'gbPosition
        '
        Me.gbPosition.Controls.Add(Me.lblPositionVal)
        Me.gbPosition.Controls.Add(Me.cboPosition)
        resources.ApplyResources(Me.gbPosition, "gbPosition")
        Me.gbPosition.Name = "gbPosition"
        Me.gbPosition.TabStop = False
        '
        'formBandAlarms
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.gbPosition)
        Me.Controls.Add(Me.gbPeakFreq)
        Me.Controls.Add(Me.gbPeakLevel)
        Me.Controls.Add(Me.gbAlarm)
        Me.Controls.Add(Me.gbAlert)
        Me.Controls.Add(Me.gbRange)
        Me.Controls.Add(Me.gbCenter)
        Me.Controls.Add(Me.gbName)
        Me.Controls.Add(Me.PanelAlarmSelection)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Name = "formBandAlarms"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.PanelAlarmSelection.ResumeLayout(False)
        Me.gbName.ResumeLayout(False)
        Me.gbName.PerformLayout()
        Me.gbCenter.ResumeLayout(False)
        Me.gbCenter.PerformLayout()
        Me.gbRange.ResumeLayout(False)
        Me.gbRange.PerformLayout()
        Me.gbAlert.ResumeLayout(False)
        Me.gbAlert.PerformLayout()
        Me.gbAlarm.ResumeLayout(False)
        Me.gbAlarm.PerformLayout()
        Me.gbPeakLevel.ResumeLayout(False)
        Me.gbPeakLevel.PerformLayout()
        Me.gbPeakFreq.ResumeLayout(False)
        Me.gbPeakFreq.PerformLayout()
        Me.gbPosition.ResumeLayout(False)
        Me.gbPosition.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboPosition As System.Windows.Forms.ComboBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtCenter As System.Windows.Forms.TextBox
    Friend WithEvents txtRange As System.Windows.Forms.TextBox
    Friend WithEvents txtAlert As System.Windows.Forms.TextBox
    Friend WithEvents txtAlarm As System.Windows.Forms.TextBox
    Friend WithEvents txtPeakLevel As System.Windows.Forms.TextBox
    Friend WithEvents txtPeakFreq As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdPrev As System.Windows.Forms.Button
    Friend WithEvents PanelAlarmSelection As System.Windows.Forms.Panel
    Friend WithEvents lblChangeAlarm As System.Windows.Forms.Label
    Friend WithEvents lblNameVal As System.Windows.Forms.Label
    Friend WithEvents lblCenterVal As System.Windows.Forms.Label
    Friend WithEvents lblRangeVal As System.Windows.Forms.Label
    Friend WithEvents lblAlertVal As System.Windows.Forms.Label
    Friend WithEvents lblAlarmVal As System.Windows.Forms.Label
    Friend WithEvents lblPeakLevelVal As System.Windows.Forms.Label
    Friend WithEvents lblPeakFreqVal As System.Windows.Forms.Label
    Friend WithEvents lblPositionVal As System.Windows.Forms.Label
    Friend WithEvents gbName As System.Windows.Forms.GroupBox
    Friend WithEvents gbCenter As System.Windows.Forms.GroupBox
    Friend WithEvents gbRange As System.Windows.Forms.GroupBox
    Friend WithEvents gbAlert As System.Windows.Forms.GroupBox
    Friend WithEvents gbAlarm As System.Windows.Forms.GroupBox
    Friend WithEvents gbPeakLevel As System.Windows.Forms.GroupBox
    Friend WithEvents gbPeakFreq As System.Windows.Forms.GroupBox
    Friend WithEvents gbPosition As System.Windows.Forms.GroupBox
End Class
