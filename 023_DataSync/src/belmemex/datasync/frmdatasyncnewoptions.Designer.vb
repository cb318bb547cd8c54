Namespace belmemex.datasync
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmdatasyncnewoptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents downsyncTestRawDataCB As System.Windows.Forms.CheckBox
    Friend WithEvents dlTestOptionLastBaseline As System.Windows.Forms.RadioButton
    Friend WithEvents dlTestOptionDateRange As System.Windows.Forms.RadioButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmdatasyncnewoptions))
        Me.beginTestGMTPicker = New System.Windows.Forms.DateTimePicker()
        Me.endTestGMTPicker = New System.Windows.Forms.DateTimePicker()
        Me.beginGMTLabel = New System.Windows.Forms.Label()
        Me.endGMTLabel = New System.Windows.Forms.Label()
        Me.endMsgGMTLabel = New System.Windows.Forms.Label()
        Me.beginMsgGMTLabel = New System.Windows.Forms.Label()
        Me.endMsgGMTPicker = New System.Windows.Forms.DateTimePicker()
        Me.beginMsgGMTPicker = New System.Windows.Forms.DateTimePicker()
        Me.useMsgDatesCB = New System.Windows.Forms.CheckBox()
        Me.downsyncMsgCB = New System.Windows.Forms.CheckBox()
        Me.syncMsgBlobCB = New System.Windows.Forms.CheckBox()
        Me.downsyncTestCB = New System.Windows.Forms.CheckBox()
        Me.okButton = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.refreshLocalAssetCB = New System.Windows.Forms.CheckBox()
        Me.clearDeletedCB = New System.Windows.Forms.CheckBox()
        Me.syncSchedulesCB = New System.Windows.Forms.CheckBox()
        Me.downsyncTestRawDataCB = New System.Windows.Forms.CheckBox()
        Me.testOptionsGB = New System.Windows.Forms.GroupBox()
        Me.dlTestOptionLastBaseline = New System.Windows.Forms.RadioButton()
        Me.dlTestOptionDateRange = New System.Windows.Forms.RadioButton()
        Me.testOptionsGB.SuspendLayout()
        Me.SuspendLayout()
        '
        'beginTestGMTPicker
        '
        resources.ApplyResources(Me.beginTestGMTPicker, "beginTestGMTPicker")
        Me.beginTestGMTPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.beginTestGMTPicker.Name = "beginTestGMTPicker"
        '
        'endTestGMTPicker
        '
        resources.ApplyResources(Me.endTestGMTPicker, "endTestGMTPicker")
        Me.endTestGMTPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.endTestGMTPicker.Name = "endTestGMTPicker"
        '
        'beginGMTLabel
        '
        resources.ApplyResources(Me.beginGMTLabel, "beginGMTLabel")
        Me.beginGMTLabel.Name = "beginGMTLabel"
        '
        'endGMTLabel
        '
        resources.ApplyResources(Me.endGMTLabel, "endGMTLabel")
        Me.endGMTLabel.Name = "endGMTLabel"
        '
        'endMsgGMTLabel
        '
        resources.ApplyResources(Me.endMsgGMTLabel, "endMsgGMTLabel")
        Me.endMsgGMTLabel.Name = "endMsgGMTLabel"
        '
        'beginMsgGMTLabel
        '
        resources.ApplyResources(Me.beginMsgGMTLabel, "beginMsgGMTLabel")
        Me.beginMsgGMTLabel.Name = "beginMsgGMTLabel"
        '
        'endMsgGMTPicker
        '
        resources.ApplyResources(Me.endMsgGMTPicker, "endMsgGMTPicker")
        Me.endMsgGMTPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.endMsgGMTPicker.Name = "endMsgGMTPicker"
        '
        'beginMsgGMTPicker
        '
        resources.ApplyResources(Me.beginMsgGMTPicker, "beginMsgGMTPicker")
        Me.beginMsgGMTPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.beginMsgGMTPicker.Name = "beginMsgGMTPicker"
        '
        'useMsgDatesCB
        '
        resources.ApplyResources(Me.useMsgDatesCB, "useMsgDatesCB")
        Me.useMsgDatesCB.Name = "useMsgDatesCB"
        '
        'downsyncMsgCB
        '
        resources.ApplyResources(Me.downsyncMsgCB, "downsyncMsgCB")
        Me.downsyncMsgCB.Name = "downsyncMsgCB"
        '
        'syncMsgBlobCB
        '
        resources.ApplyResources(Me.syncMsgBlobCB, "syncMsgBlobCB")
        Me.syncMsgBlobCB.Name = "syncMsgBlobCB"
        '
        'downsyncTestCB
        '
        resources.ApplyResources(Me.downsyncTestCB, "downsyncTestCB")
        Me.downsyncTestCB.Name = "downsyncTestCB"
        '
        'okButton
        '
        resources.ApplyResources(Me.okButton, "okButton")
        Me.okButton.Name = "okButton"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'refreshLocalAssetCB
        '
        resources.ApplyResources(Me.refreshLocalAssetCB, "refreshLocalAssetCB")
        Me.refreshLocalAssetCB.Name = "refreshLocalAssetCB"
        Me.refreshLocalAssetCB.UseVisualStyleBackColor = True
        '
        'clearDeletedCB
        '
        resources.ApplyResources(Me.clearDeletedCB, "clearDeletedCB")
        Me.clearDeletedCB.Name = "clearDeletedCB"
        Me.clearDeletedCB.UseVisualStyleBackColor = True
        '
        'syncSchedulesCB
        '
        resources.ApplyResources(Me.syncSchedulesCB, "syncSchedulesCB")
        Me.syncSchedulesCB.Name = "syncSchedulesCB"
        '
        'downsyncTestRawDataCB
        '
        resources.ApplyResources(Me.downsyncTestRawDataCB, "downsyncTestRawDataCB")
        Me.downsyncTestRawDataCB.Name = "downsyncTestRawDataCB"
        '
        'testOptionsGB
        '
        Me.testOptionsGB.Controls.Add(Me.dlTestOptionLastBaseline)
        Me.testOptionsGB.Controls.Add(Me.dlTestOptionDateRange)
        Me.testOptionsGB.Controls.Add(Me.beginTestGMTPicker)
        Me.testOptionsGB.Controls.Add(Me.endTestGMTPicker)
        Me.testOptionsGB.Controls.Add(Me.beginGMTLabel)
        Me.testOptionsGB.Controls.Add(Me.endGMTLabel)
        resources.ApplyResources(Me.testOptionsGB, "testOptionsGB")
        Me.testOptionsGB.Name = "testOptionsGB"
        Me.testOptionsGB.TabStop = False
        '
        'dlTestOptionLastBaseline
        '
        resources.ApplyResources(Me.dlTestOptionLastBaseline, "dlTestOptionLastBaseline")
        Me.dlTestOptionLastBaseline.Name = "dlTestOptionLastBaseline"
        Me.dlTestOptionLastBaseline.TabStop = True
        Me.dlTestOptionLastBaseline.UseVisualStyleBackColor = True
        '
        'dlTestOptionDateRange
        '
        resources.ApplyResources(Me.dlTestOptionDateRange, "dlTestOptionDateRange")
        Me.dlTestOptionDateRange.Name = "dlTestOptionDateRange"
        Me.dlTestOptionDateRange.TabStop = True
        Me.dlTestOptionDateRange.UseVisualStyleBackColor = True
        '
        'frmdatasyncnewoptions
        '
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.testOptionsGB)
        Me.Controls.Add(Me.downsyncTestRawDataCB)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.downsyncMsgCB)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.syncSchedulesCB)
        Me.Controls.Add(Me.downsyncTestCB)
        Me.Controls.Add(Me.clearDeletedCB)
        Me.Controls.Add(Me.endMsgGMTPicker)
        Me.Controls.Add(Me.useMsgDatesCB)
        Me.Controls.Add(Me.beginMsgGMTLabel)
        Me.Controls.Add(Me.syncMsgBlobCB)
        Me.Controls.Add(Me.beginMsgGMTPicker)
        Me.Controls.Add(Me.endMsgGMTLabel)
        Me.Controls.Add(Me.refreshLocalAssetCB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmdatasyncnewoptions"
        Me.TopMost = True
        Me.testOptionsGB.ResumeLayout(False)
        Me.testOptionsGB.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents beginTestGMTPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents endTestGMTPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents beginGMTLabel As System.Windows.Forms.Label
    Friend WithEvents endGMTLabel As System.Windows.Forms.Label
    Friend WithEvents endMsgGMTLabel As System.Windows.Forms.Label
    Friend WithEvents beginMsgGMTLabel As System.Windows.Forms.Label
    Friend WithEvents endMsgGMTPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents beginMsgGMTPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents useMsgDatesCB As System.Windows.Forms.CheckBox
    Friend WithEvents downsyncMsgCB As System.Windows.Forms.CheckBox
    Friend WithEvents syncMsgBlobCB As System.Windows.Forms.CheckBox
    Friend WithEvents downsyncTestCB As System.Windows.Forms.CheckBox
    Friend WithEvents testOptionsGB As System.Windows.Forms.GroupBox
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents refreshLocalAssetCB As System.Windows.Forms.CheckBox
    Friend WithEvents clearDeletedCB As System.Windows.Forms.CheckBox
    Friend WithEvents syncSchedulesCB As System.Windows.Forms.CheckBox
End Class
End Namespace
