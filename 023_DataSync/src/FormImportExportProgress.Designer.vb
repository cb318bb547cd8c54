<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormImportExportProgress
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormImportExportProgress))
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.TimerStart = New System.Windows.Forms.Timer(Me.components)
        Me.multiStatusLabel = New System.Windows.Forms.Label()
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.skipTestBtn = New System.Windows.Forms.Button()
        Me.dataUsageLbl = New System.Windows.Forms.Label()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.closeBtn = New System.Windows.Forms.Button()
        Me.assetsSC = New System.Windows.Forms.SplitContainer()
        Me.assetsDGV = New System.Windows.Forms.DataGridView()
        Me.logTB = New System.Windows.Forms.TextBox()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel1.SuspendLayout()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        CType(Me.assetsSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.assetsSC.Panel1.SuspendLayout()
        Me.assetsSC.Panel2.SuspendLayout()
        Me.assetsSC.SuspendLayout()
        CType(Me.assetsDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProgressBar
        '
        resources.ApplyResources(Me.ProgressBar, "ProgressBar")
        Me.ProgressBar.Name = "ProgressBar"
        '
        'lblMessage
        '
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.Name = "lblMessage"
        '
        'multiStatusLabel
        '
        resources.ApplyResources(Me.multiStatusLabel, "multiStatusLabel")
        Me.multiStatusLabel.Name = "multiStatusLabel"
        '
        'mainSC
        '
        resources.ApplyResources(Me.mainSC, "mainSC")
        Me.mainSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.mainSC.Name = "mainSC"
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.Controls.Add(Me.skipTestBtn)
        Me.mainSC.Panel1.Controls.Add(Me.dataUsageLbl)
        Me.mainSC.Panel1.Controls.Add(Me.cancelBtn)
        Me.mainSC.Panel1.Controls.Add(Me.closeBtn)
        Me.mainSC.Panel1.Controls.Add(Me.multiStatusLabel)
        Me.mainSC.Panel1.Controls.Add(Me.ProgressBar)
        Me.mainSC.Panel1.Controls.Add(Me.lblMessage)
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.Controls.Add(Me.assetsSC)
        Me.mainSC.Panel2Collapsed = True
        '
        'skipTestBtn
        '
        resources.ApplyResources(Me.skipTestBtn, "skipTestBtn")
        Me.skipTestBtn.Name = "skipTestBtn"
        Me.skipTestBtn.UseVisualStyleBackColor = True
        '
        'dataUsageLbl
        '
        resources.ApplyResources(Me.dataUsageLbl, "dataUsageLbl")
        Me.dataUsageLbl.Name = "dataUsageLbl"
        '
        'cancelBtn
        '
        resources.ApplyResources(Me.cancelBtn, "cancelBtn")
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'closeBtn
        '
        resources.ApplyResources(Me.closeBtn, "closeBtn")
        Me.closeBtn.Name = "closeBtn"
        Me.closeBtn.UseVisualStyleBackColor = True
        '
        'assetsSC
        '
        resources.ApplyResources(Me.assetsSC, "assetsSC")
        Me.assetsSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.assetsSC.Name = "assetsSC"
        '
        'assetsSC.Panel1
        '
        Me.assetsSC.Panel1.Controls.Add(Me.assetsDGV)
        '
        'assetsSC.Panel2
        '
        Me.assetsSC.Panel2.Controls.Add(Me.logTB)
        '
        'assetsDGV
        '
        Me.assetsDGV.AllowUserToAddRows = False
        Me.assetsDGV.AllowUserToDeleteRows = False
        Me.assetsDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.assetsDGV, "assetsDGV")
        Me.assetsDGV.MultiSelect = False
        Me.assetsDGV.Name = "assetsDGV"
        Me.assetsDGV.ReadOnly = True
        Me.assetsDGV.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'logTB
        '
        resources.ApplyResources(Me.logTB, "logTB")
        Me.logTB.Name = "logTB"
        Me.logTB.ReadOnly = True
        '
        'FormImportExportProgress
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.mainSC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormImportExportProgress"
        Me.mainSC.Panel1.ResumeLayout(False)
        Me.mainSC.Panel1.PerformLayout()
        Me.mainSC.Panel2.ResumeLayout(False)
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.assetsSC.Panel1.ResumeLayout(False)
        Me.assetsSC.Panel2.ResumeLayout(False)
        Me.assetsSC.Panel2.PerformLayout()
        CType(Me.assetsSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.assetsSC.ResumeLayout(False)
        CType(Me.assetsDGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents TimerStart As System.Windows.Forms.Timer
    Friend WithEvents multiStatusLabel As Label
    Friend WithEvents mainSC As SplitContainer
    Friend WithEvents assetsSC As SplitContainer
    Friend WithEvents assetsDGV As DataGridView
    Friend WithEvents logTB As TextBox
    Friend WithEvents closeBtn As Button
    Friend WithEvents cancelBtn As Button
    Friend WithEvents dataUsageLbl As Label
    Friend WithEvents skipTestBtn As Button
End Class
