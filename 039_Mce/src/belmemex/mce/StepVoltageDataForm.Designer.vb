Namespace belmemex.mce
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StepVoltageDataForm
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents lblValMotSect As System.Windows.Forms.Label
    Friend WithEvents GraphSplitter As System.Windows.Forms.Splitter
    Friend WithEvents lblValStart As System.Windows.Forms.Label
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents lblValFinal As System.Windows.Forms.Label
    Friend WithEvents lblFinal As System.Windows.Forms.Label
    Friend WithEvents lblValIncr As System.Windows.Forms.Label
    Friend WithEvents lblIncr As System.Windows.Forms.Label
    Friend WithEvents lblValTime As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents chkSyncCont As System.Windows.Forms.CheckBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ChartTime As C1.Win.C1Chart.C1Chart
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents GraphSliderCT As System.Windows.Forms.HScrollBar
    Friend WithEvents cboScaleCT As System.Windows.Forms.ComboBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents GraphSliderCV As System.Windows.Forms.HScrollBar
    Friend WithEvents cboScaleCV As System.Windows.Forms.ComboBox
    Friend WithEvents ChartVoltage As C1.Win.C1Chart.C1Chart
    Friend WithEvents lblEUIncr As System.Windows.Forms.Label
    Friend WithEvents lblEUFinal As System.Windows.Forms.Label
    Friend WithEvents lblEUTime As System.Windows.Forms.Label
    Friend WithEvents lblEUStart As System.Windows.Forms.Label
    Friend WithEvents lblMotSect As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StepVoltageDataForm))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkSyncCont = New System.Windows.Forms.CheckBox()
        Me.lblEUIncr = New System.Windows.Forms.Label()
        Me.lblEUFinal = New System.Windows.Forms.Label()
        Me.lblEUTime = New System.Windows.Forms.Label()
        Me.lblEUStart = New System.Windows.Forms.Label()
        Me.lblValTime = New System.Windows.Forms.Label()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.lblValIncr = New System.Windows.Forms.Label()
        Me.lblIncr = New System.Windows.Forms.Label()
        Me.lblValFinal = New System.Windows.Forms.Label()
        Me.lblFinal = New System.Windows.Forms.Label()
        Me.lblValStart = New System.Windows.Forms.Label()
        Me.lblStart = New System.Windows.Forms.Label()
        Me.lblValMotSect = New System.Windows.Forms.Label()
        Me.lblMotSect = New System.Windows.Forms.Label()
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ChartVoltage = New C1.Win.C1Chart.C1Chart()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.GraphSliderCV = New System.Windows.Forms.HScrollBar()
        Me.cboScaleCV = New System.Windows.Forms.ComboBox()
        Me.GraphSplitter = New System.Windows.Forms.Splitter()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ChartTime = New C1.Win.C1Chart.C1Chart()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.GraphSliderCT = New System.Windows.Forms.HScrollBar()
        Me.cboScaleCT = New System.Windows.Forms.ComboBox()
        Me.Panel1.SuspendLayout()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.ChartVoltage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.ChartTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.chkSyncCont)
        Me.Panel1.Controls.Add(Me.lblEUIncr)
        Me.Panel1.Controls.Add(Me.lblEUFinal)
        Me.Panel1.Controls.Add(Me.lblEUTime)
        Me.Panel1.Controls.Add(Me.lblEUStart)
        Me.Panel1.Controls.Add(Me.lblValTime)
        Me.Panel1.Controls.Add(Me.lblTime)
        Me.Panel1.Controls.Add(Me.lblValIncr)
        Me.Panel1.Controls.Add(Me.lblIncr)
        Me.Panel1.Controls.Add(Me.lblValFinal)
        Me.Panel1.Controls.Add(Me.lblFinal)
        Me.Panel1.Controls.Add(Me.lblValStart)
        Me.Panel1.Controls.Add(Me.lblStart)
        Me.Panel1.Controls.Add(Me.lblValMotSect)
        Me.Panel1.Controls.Add(Me.lblMotSect)
        Me.Panel1.Controls.Add(Me.ChartLegend)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'chkSyncCont
        '
        resources.ApplyResources(Me.chkSyncCont, "chkSyncCont")
        Me.chkSyncCont.Name = "chkSyncCont"
        '
        'lblEUIncr
        '
        resources.ApplyResources(Me.lblEUIncr, "lblEUIncr")
        Me.lblEUIncr.Name = "lblEUIncr"
        '
        'lblEUFinal
        '
        resources.ApplyResources(Me.lblEUFinal, "lblEUFinal")
        Me.lblEUFinal.Name = "lblEUFinal"
        '
        'lblEUTime
        '
        resources.ApplyResources(Me.lblEUTime, "lblEUTime")
        Me.lblEUTime.Name = "lblEUTime"
        '
        'lblEUStart
        '
        resources.ApplyResources(Me.lblEUStart, "lblEUStart")
        Me.lblEUStart.Name = "lblEUStart"
        '
        'lblValTime
        '
        Me.lblValTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblValTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValTime, "lblValTime")
        Me.lblValTime.Name = "lblValTime"
        '
        'lblTime
        '
        Me.lblTime.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblTime, "lblTime")
        Me.lblTime.Name = "lblTime"
        '
        'lblValIncr
        '
        Me.lblValIncr.BackColor = System.Drawing.SystemColors.Control
        Me.lblValIncr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValIncr, "lblValIncr")
        Me.lblValIncr.Name = "lblValIncr"
        '
        'lblIncr
        '
        Me.lblIncr.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblIncr, "lblIncr")
        Me.lblIncr.Name = "lblIncr"
        '
        'lblValFinal
        '
        Me.lblValFinal.BackColor = System.Drawing.SystemColors.Control
        Me.lblValFinal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValFinal, "lblValFinal")
        Me.lblValFinal.Name = "lblValFinal"
        '
        'lblFinal
        '
        Me.lblFinal.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblFinal, "lblFinal")
        Me.lblFinal.Name = "lblFinal"
        '
        'lblValStart
        '
        Me.lblValStart.BackColor = System.Drawing.SystemColors.Control
        Me.lblValStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValStart, "lblValStart")
        Me.lblValStart.Name = "lblValStart"
        '
        'lblStart
        '
        Me.lblStart.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblStart, "lblStart")
        Me.lblStart.Name = "lblStart"
        '
        'lblValMotSect
        '
        Me.lblValMotSect.BackColor = System.Drawing.SystemColors.Control
        Me.lblValMotSect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValMotSect, "lblValMotSect")
        Me.lblValMotSect.Name = "lblValMotSect"
        '
        'lblMotSect
        '
        Me.lblMotSect.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblMotSect, "lblMotSect")
        Me.lblMotSect.Name = "lblMotSect"
        '
        'ChartLegend
        '
        resources.ApplyResources(Me.ChartLegend, "ChartLegend")
        Me.ChartLegend.BackColor = System.Drawing.Color.White
        Me.ChartLegend.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ChartLegend.Name = "ChartLegend"
        Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ChartVoltage)
        Me.Panel2.Controls.Add(Me.Panel6)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'ChartVoltage
        '
        Me.ChartVoltage.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ChartVoltage, "ChartVoltage")
        Me.ChartVoltage.Name = "ChartVoltage"
        Me.ChartVoltage.PropBag = resources.GetString("ChartVoltage.PropBag")
        '
        'Panel6
        '
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.GraphSliderCV)
        Me.Panel6.Controls.Add(Me.cboScaleCV)
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.Name = "Panel6"
        '
        'GraphSliderCV
        '
        resources.ApplyResources(Me.GraphSliderCV, "GraphSliderCV")
        Me.GraphSliderCV.Name = "GraphSliderCV"
        '
        'cboScaleCV
        '
        resources.ApplyResources(Me.cboScaleCV, "cboScaleCV")
        Me.cboScaleCV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScaleCV.Name = "cboScaleCV"
        '
        'GraphSplitter
        '
        Me.GraphSplitter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.GraphSplitter, "GraphSplitter")
        Me.GraphSplitter.Name = "GraphSplitter"
        Me.GraphSplitter.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ChartTime)
        Me.Panel3.Controls.Add(Me.Panel5)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'ChartTime
        '
        Me.ChartTime.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ChartTime, "ChartTime")
        Me.ChartTime.Name = "ChartTime"
        Me.ChartTime.PropBag = resources.GetString("ChartTime.PropBag")
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.GraphSliderCT)
        Me.Panel5.Controls.Add(Me.cboScaleCT)
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Name = "Panel5"
        '
        'GraphSliderCT
        '
        resources.ApplyResources(Me.GraphSliderCT, "GraphSliderCT")
        Me.GraphSliderCT.Name = "GraphSliderCT"
        '
        'cboScaleCT
        '
        resources.ApplyResources(Me.cboScaleCT, "cboScaleCT")
        Me.cboScaleCT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScaleCT.Name = "cboScaleCT"
        '
        'StepVoltageDataForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.GraphSplitter)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "StepVoltageDataForm"
        Me.Panel1.ResumeLayout(False)
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        CType(Me.ChartVoltage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.ChartTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
