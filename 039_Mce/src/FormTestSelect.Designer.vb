<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTestSelect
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

    Public WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboFreq As System.Windows.Forms.ComboBox
    Friend WithEvents PanelCarrierFreq As System.Windows.Forms.Panel
    Friend WithEvents PanelTestFreq As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cboCarFreq As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents PanelSpan As System.Windows.Forms.Panel
    Friend WithEvents PanelChargeTime As System.Windows.Forms.Panel
    Friend WithEvents lblChargeTimeSeconds As System.Windows.Forms.Label
    Friend WithEvents cboSec As System.Windows.Forms.ComboBox
    Friend WithEvents lblChargeTime As System.Windows.Forms.Label
    Friend WithEvents PanelMotorTemp As System.Windows.Forms.Panel
    Friend WithEvents txtCT As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PanelVolt As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboVolt As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PanelLowLim As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents PanelResLabel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PanelResToGnd As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTestSelect))
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.PanelResToGnd = New System.Windows.Forms.Panel()
        Me.PanelChargeTime = New System.Windows.Forms.Panel()
        Me.lblChargeTimeSeconds = New System.Windows.Forms.Label()
        Me.cboSec = New System.Windows.Forms.ComboBox()
        Me.lblChargeTime = New System.Windows.Forms.Label()
        Me.PanelMotorTemp = New System.Windows.Forms.Panel()
        Me.cboxPerformRTG = New System.Windows.Forms.CheckBox()
        Me.txtCT = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PanelVolt = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboVolt = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PanelLowLim = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.PanelResLabel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelSpan = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.PanelTestFreq = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboFreq = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PanelCarrierFreq = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cboCarFreq = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PanelMain.SuspendLayout()
        Me.PanelResToGnd.SuspendLayout()
        Me.PanelChargeTime.SuspendLayout()
        Me.PanelMotorTemp.SuspendLayout()
        Me.PanelVolt.SuspendLayout()
        Me.PanelLowLim.SuspendLayout()
        Me.PanelResLabel.SuspendLayout()
        Me.PanelSpan.SuspendLayout()
        Me.PanelTestFreq.SuspendLayout()
        Me.PanelCarrierFreq.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelMain
        '
        Me.PanelMain.Controls.Add(Me.PanelResToGnd)
        Me.PanelMain.Controls.Add(Me.PanelSpan)
        Me.PanelMain.Controls.Add(Me.PanelTestFreq)
        Me.PanelMain.Controls.Add(Me.PanelCarrierFreq)
        resources.ApplyResources(Me.PanelMain, "PanelMain")
        Me.PanelMain.Name = "PanelMain"
        '
        'PanelResToGnd
        '
        Me.PanelResToGnd.Controls.Add(Me.PanelChargeTime)
        Me.PanelResToGnd.Controls.Add(Me.PanelMotorTemp)
        Me.PanelResToGnd.Controls.Add(Me.PanelVolt)
        Me.PanelResToGnd.Controls.Add(Me.PanelLowLim)
        Me.PanelResToGnd.Controls.Add(Me.PanelResLabel)
        resources.ApplyResources(Me.PanelResToGnd, "PanelResToGnd")
        Me.PanelResToGnd.Name = "PanelResToGnd"
        '
        'PanelChargeTime
        '
        Me.PanelChargeTime.Controls.Add(Me.cboxPerformRTG)
        Me.PanelChargeTime.Controls.Add(Me.lblChargeTimeSeconds)
        Me.PanelChargeTime.Controls.Add(Me.cboSec)
        Me.PanelChargeTime.Controls.Add(Me.lblChargeTime)
        resources.ApplyResources(Me.PanelChargeTime, "PanelChargeTime")
        Me.PanelChargeTime.Name = "PanelChargeTime"
        '
        'lblChargeTimeSeconds
        '
        resources.ApplyResources(Me.lblChargeTimeSeconds, "lblChargeTimeSeconds")
        Me.lblChargeTimeSeconds.Name = "lblChargeTimeSeconds"
        '
        'cboSec
        '
        Me.cboSec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboSec, "cboSec")
        Me.cboSec.Name = "cboSec"
        '
        'lblChargeTime
        '
        resources.ApplyResources(Me.lblChargeTime, "lblChargeTime")
        Me.lblChargeTime.Name = "lblChargeTime"
        '
        'PanelMotorTemp
        '
        Me.PanelMotorTemp.Controls.Add(Me.txtCT)
        Me.PanelMotorTemp.Controls.Add(Me.Label11)
        Me.PanelMotorTemp.Controls.Add(Me.Label8)
        resources.ApplyResources(Me.PanelMotorTemp, "PanelMotorTemp")
        Me.PanelMotorTemp.Name = "PanelMotorTemp"
        '
        'cboxPerformRTG
        '
        resources.ApplyResources(Me.cboxPerformRTG, "cboxPerformRTG")
        Me.cboxPerformRTG.Checked = True
        Me.cboxPerformRTG.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cboxPerformRTG.Name = "cboxPerformRTG"
        Me.cboxPerformRTG.UseVisualStyleBackColor = True
        '
        'txtCT
        '
        resources.ApplyResources(Me.txtCT, "txtCT")
        Me.txtCT.Name = "txtCT"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'PanelVolt
        '
        Me.PanelVolt.Controls.Add(Me.Label7)
        Me.PanelVolt.Controls.Add(Me.cboVolt)
        Me.PanelVolt.Controls.Add(Me.Label12)
        resources.ApplyResources(Me.PanelVolt, "PanelVolt")
        Me.PanelVolt.Name = "PanelVolt"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'cboVolt
        '
        Me.cboVolt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboVolt, "cboVolt")
        Me.cboVolt.Name = "cboVolt"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'PanelLowLim
        '
        Me.PanelLowLim.Controls.Add(Me.Label3)
        Me.PanelLowLim.Controls.Add(Me.CheckBox1)
        Me.PanelLowLim.Controls.Add(Me.TextBox1)
        resources.ApplyResources(Me.PanelLowLim, "PanelLowLim")
        Me.PanelLowLim.Name = "PanelLowLim"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'CheckBox1
        '
        resources.ApplyResources(Me.CheckBox1, "CheckBox1")
        Me.CheckBox1.Name = "CheckBox1"
        '
        'TextBox1
        '
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.Name = "TextBox1"
        '
        'PanelResLabel
        '
        Me.PanelResLabel.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.PanelResLabel, "PanelResLabel")
        Me.PanelResLabel.Name = "PanelResLabel"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'PanelSpan
        '
        Me.PanelSpan.Controls.Add(Me.Label16)
        Me.PanelSpan.Controls.Add(Me.Label6)
        Me.PanelSpan.Controls.Add(Me.TextBox2)
        resources.ApplyResources(Me.PanelSpan, "PanelSpan")
        Me.PanelSpan.Name = "PanelSpan"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'TextBox2
        '
        resources.ApplyResources(Me.TextBox2, "TextBox2")
        Me.TextBox2.Name = "TextBox2"
        '
        'PanelTestFreq
        '
        Me.PanelTestFreq.Controls.Add(Me.Label1)
        Me.PanelTestFreq.Controls.Add(Me.Label4)
        Me.PanelTestFreq.Controls.Add(Me.cboFreq)
        Me.PanelTestFreq.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.PanelTestFreq, "PanelTestFreq")
        Me.PanelTestFreq.Name = "PanelTestFreq"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'cboFreq
        '
        Me.cboFreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboFreq, "cboFreq")
        Me.cboFreq.Name = "cboFreq"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'PanelCarrierFreq
        '
        Me.PanelCarrierFreq.Controls.Add(Me.Label15)
        Me.PanelCarrierFreq.Controls.Add(Me.Label14)
        Me.PanelCarrierFreq.Controls.Add(Me.cboCarFreq)
        Me.PanelCarrierFreq.Controls.Add(Me.Label13)
        resources.ApplyResources(Me.PanelCarrierFreq, "PanelCarrierFreq")
        Me.PanelCarrierFreq.Name = "PanelCarrierFreq"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'cboCarFreq
        '
        Me.cboCarFreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboCarFreq, "cboCarFreq")
        Me.cboCarFreq.Name = "cboCarFreq"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'FormTestSelect
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelMain)
        Me.Name = "FormTestSelect"
        Me.PanelMain.ResumeLayout(False)
        Me.PanelResToGnd.ResumeLayout(False)
        Me.PanelChargeTime.ResumeLayout(False)
        Me.PanelChargeTime.PerformLayout()
        Me.PanelMotorTemp.ResumeLayout(False)
        Me.PanelMotorTemp.PerformLayout()
        Me.PanelVolt.ResumeLayout(False)
        Me.PanelVolt.PerformLayout()
        Me.PanelLowLim.ResumeLayout(False)
        Me.PanelLowLim.PerformLayout()
        Me.PanelResLabel.ResumeLayout(False)
        Me.PanelResLabel.PerformLayout()
        Me.PanelSpan.ResumeLayout(False)
        Me.PanelSpan.PerformLayout()
        Me.PanelTestFreq.ResumeLayout(False)
        Me.PanelTestFreq.PerformLayout()
        Me.PanelCarrierFreq.ResumeLayout(False)
        Me.PanelCarrierFreq.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboxPerformRTG As System.Windows.Forms.CheckBox
End Class
