Namespace belmemex.ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimeZoneForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents TabRegSettings As System.Windows.Forms.TabControl
    Friend WithEvents lblSystemDisplayed As System.Windows.Forms.Label
    Friend WithEvents cmbTimeZone As System.Windows.Forms.ComboBox
    Friend WithEvents lblSystemTZName As System.Windows.Forms.Label
    Friend WithEvents lblSystemTZDesc As System.Windows.Forms.Label
    Friend WithEvents lblCaptionSystemName As System.Windows.Forms.Label
    Friend WithEvents lblCaptionSystemDesc As System.Windows.Forms.Label
    Friend WithEvents lblCaptionSystemDisp As System.Windows.Forms.Label
    Friend WithEvents lblUserDefDisplayed As System.Windows.Forms.Label
    Friend WithEvents lblUserDefTZName As System.Windows.Forms.Label
    Friend WithEvents lblUserDefTZDesc As System.Windows.Forms.Label
    Friend WithEvents lblCaptionUserDefTZName As System.Windows.Forms.Label
    Friend WithEvents lblCaptionUserDefTZDesc As System.Windows.Forms.Label
    Friend WithEvents lblCaptionUserDefDisplayed As System.Windows.Forms.Label
    'Timers
    Private tmrTimeUpdate As System.Windows.Forms.Timer
    Friend WithEvents TabPageTimeZone As System.Windows.Forms.TabPage
    Friend WithEvents optUserDefinedTZ As System.Windows.Forms.RadioButton
    Friend WithEvents PanelMainTZ As System.Windows.Forms.Panel
    Friend WithEvents PanelSystemTZ As System.Windows.Forms.Panel
    Friend WithEvents PanelUserDefinedTZ As System.Windows.Forms.Panel
    Friend WithEvents optSystemDTFormat As System.Windows.Forms.RadioButton
    Friend WithEvents optUserDTFormat As System.Windows.Forms.RadioButton
    Friend WithEvents PanelUserDefinedDT As System.Windows.Forms.Panel
    Friend WithEvents PanelSystemDT As System.Windows.Forms.Panel
    Friend WithEvents cboUserTimeFormat As System.Windows.Forms.ComboBox
    Friend WithEvents lblCaptionUserDateSample As System.Windows.Forms.Label
    Friend WithEvents cboUserDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents lblUserDateSample As System.Windows.Forms.Label
    Friend WithEvents lblUserTimeSample As System.Windows.Forms.Label
    Friend WithEvents lblCaptionUserTimeFormat As System.Windows.Forms.Label
    Friend WithEvents lblCaptionUserDateFormat As System.Windows.Forms.Label
    Friend WithEvents lblSystemDateFormat As System.Windows.Forms.Label
    Friend WithEvents lblSystemDateSample As System.Windows.Forms.Label
    Friend WithEvents lblCaptionSystemDateSample As System.Windows.Forms.Label
    Friend WithEvents lblCaptionSystemDateFormat As System.Windows.Forms.Label
    Friend WithEvents lblCaptionUserTimeSample As System.Windows.Forms.Label
    Friend WithEvents PanelDateTimeMain As System.Windows.Forms.Panel
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents lblSystemTimeFormat As System.Windows.Forms.Label
    Friend WithEvents lblSystemTimeSample As System.Windows.Forms.Label
    Friend WithEvents lblCaptionSystemTimeSample As System.Windows.Forms.Label
    Friend WithEvents lblCaptionSystemTimeFormat As System.Windows.Forms.Label
    Friend WithEvents TabPageDateTime As System.Windows.Forms.TabPage
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdAccept As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TimeZoneForm))
        Me.tmrTimeUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdAccept = New System.Windows.Forms.Button()
        Me.PanelMainTZ = New System.Windows.Forms.Panel()
        Me.PanelUserDefinedTZ = New System.Windows.Forms.Panel()
        Me.cmbTimeZone = New System.Windows.Forms.ComboBox()
        Me.lblUserDefDisplayed = New System.Windows.Forms.Label()
        Me.lblUserDefTZName = New System.Windows.Forms.Label()
        Me.lblUserDefTZDesc = New System.Windows.Forms.Label()
        Me.lblCaptionUserDefTZName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblCaptionUserDefTZDesc = New System.Windows.Forms.Label()
        Me.lblCaptionUserDefDisplayed = New System.Windows.Forms.Label()
        Me.PanelSystemTZ = New System.Windows.Forms.Panel()
        Me.lblSystemDisplayed = New System.Windows.Forms.Label()
        Me.lblSystemTZName = New System.Windows.Forms.Label()
        Me.lblSystemTZDesc = New System.Windows.Forms.Label()
        Me.lblCaptionSystemName = New System.Windows.Forms.Label()
        Me.lblCaptionSystemDesc = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCaptionSystemDisp = New System.Windows.Forms.Label()
        Me.optUserDefinedTZ = New System.Windows.Forms.RadioButton()
        Me.TabRegSettings = New System.Windows.Forms.TabControl()
        Me.TabPageTimeZone = New System.Windows.Forms.TabPage()
        Me.TabPageDateTime = New System.Windows.Forms.TabPage()
        Me.PanelDateTimeMain = New System.Windows.Forms.Panel()
        Me.PanelUserDefinedDT = New System.Windows.Forms.Panel()
        Me.lblCaptionUserTimeSample = New System.Windows.Forms.Label()
        Me.cboUserTimeFormat = New System.Windows.Forms.ComboBox()
        Me.lblCaptionUserDateSample = New System.Windows.Forms.Label()
        Me.cboUserDateFormat = New System.Windows.Forms.ComboBox()
        Me.lblUserDateSample = New System.Windows.Forms.Label()
        Me.lblUserTimeSample = New System.Windows.Forms.Label()
        Me.lblCaptionUserTimeFormat = New System.Windows.Forms.Label()
        Me.lblCaptionUserDateFormat = New System.Windows.Forms.Label()
        Me.PanelSystemDT = New System.Windows.Forms.Panel()
        Me.lblSystemTimeFormat = New System.Windows.Forms.Label()
        Me.lblSystemTimeSample = New System.Windows.Forms.Label()
        Me.lblCaptionSystemTimeSample = New System.Windows.Forms.Label()
        Me.lblCaptionSystemTimeFormat = New System.Windows.Forms.Label()
        Me.lblSystemDateFormat = New System.Windows.Forms.Label()
        Me.lblSystemDateSample = New System.Windows.Forms.Label()
        Me.lblCaptionSystemDateSample = New System.Windows.Forms.Label()
        Me.lblCaptionSystemDateFormat = New System.Windows.Forms.Label()
        Me.optSystemDTFormat = New System.Windows.Forms.RadioButton()
        Me.optUserDTFormat = New System.Windows.Forms.RadioButton()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.PanelMainTZ.SuspendLayout()
        Me.PanelUserDefinedTZ.SuspendLayout()
        Me.PanelSystemTZ.SuspendLayout()
        Me.TabRegSettings.SuspendLayout()
        Me.TabPageTimeZone.SuspendLayout()
        Me.TabPageDateTime.SuspendLayout()
        Me.PanelDateTimeMain.SuspendLayout()
        Me.PanelUserDefinedDT.SuspendLayout()
        Me.PanelSystemDT.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrTimeUpdate
        '
        Me.tmrTimeUpdate.Enabled = True
        Me.tmrTimeUpdate.Interval = 200
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdAccept
        '
        resources.ApplyResources(Me.cmdAccept, "cmdAccept")
        Me.cmdAccept.Name = "cmdAccept"
        '
        'PanelMainTZ
        '
        Me.PanelMainTZ.Controls.Add(Me.PanelUserDefinedTZ)
        Me.PanelMainTZ.Controls.Add(Me.PanelSystemTZ)
        Me.PanelMainTZ.Controls.Add(Me.optUserDefinedTZ)
        resources.ApplyResources(Me.PanelMainTZ, "PanelMainTZ")
        Me.PanelMainTZ.Name = "PanelMainTZ"
        '
        'PanelUserDefinedTZ
        '
        Me.PanelUserDefinedTZ.Controls.Add(Me.cmbTimeZone)
        Me.PanelUserDefinedTZ.Controls.Add(Me.lblUserDefDisplayed)
        Me.PanelUserDefinedTZ.Controls.Add(Me.lblUserDefTZName)
        Me.PanelUserDefinedTZ.Controls.Add(Me.lblUserDefTZDesc)
        Me.PanelUserDefinedTZ.Controls.Add(Me.lblCaptionUserDefTZName)
        Me.PanelUserDefinedTZ.Controls.Add(Me.Label2)
        Me.PanelUserDefinedTZ.Controls.Add(Me.lblCaptionUserDefTZDesc)
        Me.PanelUserDefinedTZ.Controls.Add(Me.lblCaptionUserDefDisplayed)
        resources.ApplyResources(Me.PanelUserDefinedTZ, "PanelUserDefinedTZ")
        Me.PanelUserDefinedTZ.Name = "PanelUserDefinedTZ"
        '
        'cmbTimeZone
        '
        Me.cmbTimeZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbTimeZone, "cmbTimeZone")
        Me.cmbTimeZone.Name = "cmbTimeZone"
        '
        'lblUserDefDisplayed
        '
        resources.ApplyResources(Me.lblUserDefDisplayed, "lblUserDefDisplayed")
        Me.lblUserDefDisplayed.Name = "lblUserDefDisplayed"
        '
        'lblUserDefTZName
        '
        resources.ApplyResources(Me.lblUserDefTZName, "lblUserDefTZName")
        Me.lblUserDefTZName.Name = "lblUserDefTZName"
        '
        'lblUserDefTZDesc
        '
        resources.ApplyResources(Me.lblUserDefTZDesc, "lblUserDefTZDesc")
        Me.lblUserDefTZDesc.Name = "lblUserDefTZDesc"
        '
        'lblCaptionUserDefTZName
        '
        resources.ApplyResources(Me.lblCaptionUserDefTZName, "lblCaptionUserDefTZName")
        Me.lblCaptionUserDefTZName.Name = "lblCaptionUserDefTZName"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lblCaptionUserDefTZDesc
        '
        resources.ApplyResources(Me.lblCaptionUserDefTZDesc, "lblCaptionUserDefTZDesc")
        Me.lblCaptionUserDefTZDesc.Name = "lblCaptionUserDefTZDesc"
        '
        'lblCaptionUserDefDisplayed
        '
        resources.ApplyResources(Me.lblCaptionUserDefDisplayed, "lblCaptionUserDefDisplayed")
        Me.lblCaptionUserDefDisplayed.Name = "lblCaptionUserDefDisplayed"
        '
        'PanelSystemTZ
        '
        Me.PanelSystemTZ.Controls.Add(Me.lblSystemDisplayed)
        Me.PanelSystemTZ.Controls.Add(Me.lblSystemTZName)
        Me.PanelSystemTZ.Controls.Add(Me.lblSystemTZDesc)
        Me.PanelSystemTZ.Controls.Add(Me.lblCaptionSystemName)
        Me.PanelSystemTZ.Controls.Add(Me.lblCaptionSystemDesc)
        Me.PanelSystemTZ.Controls.Add(Me.Label1)
        Me.PanelSystemTZ.Controls.Add(Me.lblCaptionSystemDisp)
        resources.ApplyResources(Me.PanelSystemTZ, "PanelSystemTZ")
        Me.PanelSystemTZ.Name = "PanelSystemTZ"
        '
        'lblSystemDisplayed
        '
        resources.ApplyResources(Me.lblSystemDisplayed, "lblSystemDisplayed")
        Me.lblSystemDisplayed.Name = "lblSystemDisplayed"
        '
        'lblSystemTZName
        '
        resources.ApplyResources(Me.lblSystemTZName, "lblSystemTZName")
        Me.lblSystemTZName.Name = "lblSystemTZName"
        '
        'lblSystemTZDesc
        '
        resources.ApplyResources(Me.lblSystemTZDesc, "lblSystemTZDesc")
        Me.lblSystemTZDesc.Name = "lblSystemTZDesc"
        '
        'lblCaptionSystemName
        '
        resources.ApplyResources(Me.lblCaptionSystemName, "lblCaptionSystemName")
        Me.lblCaptionSystemName.Name = "lblCaptionSystemName"
        '
        'lblCaptionSystemDesc
        '
        resources.ApplyResources(Me.lblCaptionSystemDesc, "lblCaptionSystemDesc")
        Me.lblCaptionSystemDesc.Name = "lblCaptionSystemDesc"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblCaptionSystemDisp
        '
        resources.ApplyResources(Me.lblCaptionSystemDisp, "lblCaptionSystemDisp")
        Me.lblCaptionSystemDisp.Name = "lblCaptionSystemDisp"
        '
        'optUserDefinedTZ
        '
        resources.ApplyResources(Me.optUserDefinedTZ, "optUserDefinedTZ")
        Me.optUserDefinedTZ.Name = "optUserDefinedTZ"
        '
        'TabRegSettings
        '
        Me.TabRegSettings.Controls.Add(Me.TabPageTimeZone)
        Me.TabRegSettings.Controls.Add(Me.TabPageDateTime)
        resources.ApplyResources(Me.TabRegSettings, "TabRegSettings")
        Me.TabRegSettings.Name = "TabRegSettings"
        Me.TabRegSettings.SelectedIndex = 0
        '
        'TabPageTimeZone
        '
        Me.TabPageTimeZone.Controls.Add(Me.PanelMainTZ)
        resources.ApplyResources(Me.TabPageTimeZone, "TabPageTimeZone")
        Me.TabPageTimeZone.Name = "TabPageTimeZone"
        '
        'TabPageDateTime
        '
        Me.TabPageDateTime.Controls.Add(Me.PanelDateTimeMain)
        resources.ApplyResources(Me.TabPageDateTime, "TabPageDateTime")
        Me.TabPageDateTime.Name = "TabPageDateTime"
        '
        'PanelDateTimeMain
        '
        Me.PanelDateTimeMain.Controls.Add(Me.PanelUserDefinedDT)
        Me.PanelDateTimeMain.Controls.Add(Me.PanelSystemDT)
        Me.PanelDateTimeMain.Controls.Add(Me.optSystemDTFormat)
        Me.PanelDateTimeMain.Controls.Add(Me.optUserDTFormat)
        resources.ApplyResources(Me.PanelDateTimeMain, "PanelDateTimeMain")
        Me.PanelDateTimeMain.Name = "PanelDateTimeMain"
        '
        'PanelUserDefinedDT
        '
        Me.PanelUserDefinedDT.Controls.Add(Me.lblCaptionUserTimeSample)
        Me.PanelUserDefinedDT.Controls.Add(Me.cboUserTimeFormat)
        Me.PanelUserDefinedDT.Controls.Add(Me.lblCaptionUserDateSample)
        Me.PanelUserDefinedDT.Controls.Add(Me.cboUserDateFormat)
        Me.PanelUserDefinedDT.Controls.Add(Me.lblUserDateSample)
        Me.PanelUserDefinedDT.Controls.Add(Me.lblUserTimeSample)
        Me.PanelUserDefinedDT.Controls.Add(Me.lblCaptionUserTimeFormat)
        Me.PanelUserDefinedDT.Controls.Add(Me.lblCaptionUserDateFormat)
        resources.ApplyResources(Me.PanelUserDefinedDT, "PanelUserDefinedDT")
        Me.PanelUserDefinedDT.Name = "PanelUserDefinedDT"
        '
        'lblCaptionUserTimeSample
        '
        resources.ApplyResources(Me.lblCaptionUserTimeSample, "lblCaptionUserTimeSample")
        Me.lblCaptionUserTimeSample.Name = "lblCaptionUserTimeSample"
        '
        'cboUserTimeFormat
        '
        Me.cboUserTimeFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboUserTimeFormat, "cboUserTimeFormat")
        Me.cboUserTimeFormat.Name = "cboUserTimeFormat"
        '
        'lblCaptionUserDateSample
        '
        resources.ApplyResources(Me.lblCaptionUserDateSample, "lblCaptionUserDateSample")
        Me.lblCaptionUserDateSample.Name = "lblCaptionUserDateSample"
        '
        'cboUserDateFormat
        '
        Me.cboUserDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboUserDateFormat, "cboUserDateFormat")
        Me.cboUserDateFormat.Name = "cboUserDateFormat"
        '
        'lblUserDateSample
        '
        resources.ApplyResources(Me.lblUserDateSample, "lblUserDateSample")
        Me.lblUserDateSample.Name = "lblUserDateSample"
        '
        'lblUserTimeSample
        '
        resources.ApplyResources(Me.lblUserTimeSample, "lblUserTimeSample")
        Me.lblUserTimeSample.Name = "lblUserTimeSample"
        '
        'lblCaptionUserTimeFormat
        '
        resources.ApplyResources(Me.lblCaptionUserTimeFormat, "lblCaptionUserTimeFormat")
        Me.lblCaptionUserTimeFormat.Name = "lblCaptionUserTimeFormat"
        '
        'lblCaptionUserDateFormat
        '
        resources.ApplyResources(Me.lblCaptionUserDateFormat, "lblCaptionUserDateFormat")
        Me.lblCaptionUserDateFormat.Name = "lblCaptionUserDateFormat"
        '
        'PanelSystemDT
        '
        Me.PanelSystemDT.Controls.Add(Me.lblSystemTimeFormat)
        Me.PanelSystemDT.Controls.Add(Me.lblSystemTimeSample)
        Me.PanelSystemDT.Controls.Add(Me.lblCaptionSystemTimeSample)
        Me.PanelSystemDT.Controls.Add(Me.lblCaptionSystemTimeFormat)
        Me.PanelSystemDT.Controls.Add(Me.lblSystemDateFormat)
        Me.PanelSystemDT.Controls.Add(Me.lblSystemDateSample)
        Me.PanelSystemDT.Controls.Add(Me.lblCaptionSystemDateSample)
        Me.PanelSystemDT.Controls.Add(Me.lblCaptionSystemDateFormat)
        resources.ApplyResources(Me.PanelSystemDT, "PanelSystemDT")
        Me.PanelSystemDT.Name = "PanelSystemDT"
        '
        'lblSystemTimeFormat
        '
        resources.ApplyResources(Me.lblSystemTimeFormat, "lblSystemTimeFormat")
        Me.lblSystemTimeFormat.Name = "lblSystemTimeFormat"
        '
        'lblSystemTimeSample
        '
        resources.ApplyResources(Me.lblSystemTimeSample, "lblSystemTimeSample")
        Me.lblSystemTimeSample.Name = "lblSystemTimeSample"
        '
        'lblCaptionSystemTimeSample
        '
        resources.ApplyResources(Me.lblCaptionSystemTimeSample, "lblCaptionSystemTimeSample")
        Me.lblCaptionSystemTimeSample.Name = "lblCaptionSystemTimeSample"
        '
        'lblCaptionSystemTimeFormat
        '
        resources.ApplyResources(Me.lblCaptionSystemTimeFormat, "lblCaptionSystemTimeFormat")
        Me.lblCaptionSystemTimeFormat.Name = "lblCaptionSystemTimeFormat"
        '
        'lblSystemDateFormat
        '
        resources.ApplyResources(Me.lblSystemDateFormat, "lblSystemDateFormat")
        Me.lblSystemDateFormat.Name = "lblSystemDateFormat"
        '
        'lblSystemDateSample
        '
        resources.ApplyResources(Me.lblSystemDateSample, "lblSystemDateSample")
        Me.lblSystemDateSample.Name = "lblSystemDateSample"
        '
        'lblCaptionSystemDateSample
        '
        resources.ApplyResources(Me.lblCaptionSystemDateSample, "lblCaptionSystemDateSample")
        Me.lblCaptionSystemDateSample.Name = "lblCaptionSystemDateSample"
        '
        'lblCaptionSystemDateFormat
        '
        resources.ApplyResources(Me.lblCaptionSystemDateFormat, "lblCaptionSystemDateFormat")
        Me.lblCaptionSystemDateFormat.Name = "lblCaptionSystemDateFormat"
        '
        'optSystemDTFormat
        '
        resources.ApplyResources(Me.optSystemDTFormat, "optSystemDTFormat")
        Me.optSystemDTFormat.Name = "optSystemDTFormat"
        '
        'optUserDTFormat
        '
        resources.ApplyResources(Me.optUserDTFormat, "optUserDTFormat")
        Me.optUserDTFormat.Name = "optUserDTFormat"
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'cmdApply
        '
        resources.ApplyResources(Me.cmdApply, "cmdApply")
        Me.cmdApply.Name = "cmdApply"
        '
        'TimeZoneForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.TabRegSettings)
        Me.Controls.Add(Me.cmdAccept)
        Me.Controls.Add(Me.cmdCancel)
        Me.MaximizeBox = False
        Me.Name = "TimeZoneForm"
        Me.PanelMainTZ.ResumeLayout(False)
        Me.PanelUserDefinedTZ.ResumeLayout(False)
        Me.PanelUserDefinedTZ.PerformLayout()
        Me.PanelSystemTZ.ResumeLayout(False)
        Me.PanelSystemTZ.PerformLayout()
        Me.TabRegSettings.ResumeLayout(False)
        Me.TabPageTimeZone.ResumeLayout(False)
        Me.TabPageDateTime.ResumeLayout(False)
        Me.PanelDateTimeMain.ResumeLayout(False)
        Me.PanelUserDefinedDT.ResumeLayout(False)
        Me.PanelUserDefinedDT.PerformLayout()
        Me.PanelSystemDT.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
