<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTestHistoryDateSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTestHistoryDateSelection))
        Me.mainMonthCalendar = New System.Windows.Forms.MonthCalendar()
        Me.useDateBtn = New System.Windows.Forms.Button()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.eventDateCBL = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'mainMonthCalendar
        '
        resources.ApplyResources(Me.mainMonthCalendar, "mainMonthCalendar")
        Me.mainMonthCalendar.Name = "mainMonthCalendar"
        Me.mainMonthCalendar.ShowTodayCircle = False
        '
        'useDateBtn
        '
        resources.ApplyResources(Me.useDateBtn, "useDateBtn")
        Me.useDateBtn.Name = "useDateBtn"
        Me.useDateBtn.UseVisualStyleBackColor = True
        '
        'cancelBtn
        '
        resources.ApplyResources(Me.cancelBtn, "cancelBtn")
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'eventDateCBL
        '
        Me.eventDateCBL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.eventDateCBL.FormattingEnabled = True
        resources.ApplyResources(Me.eventDateCBL, "eventDateCBL")
        Me.eventDateCBL.Name = "eventDateCBL"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'FormTestHistoryDateSelection
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.eventDateCBL)
        Me.Controls.Add(Me.cancelBtn)
        Me.Controls.Add(Me.useDateBtn)
        Me.Controls.Add(Me.mainMonthCalendar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FormTestHistoryDateSelection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents mainMonthCalendar As MonthCalendar
    Friend WithEvents useDateBtn As Button
    Friend WithEvents cancelBtn As Button
    Friend WithEvents eventDateCBL As ComboBox
    Friend WithEvents Label1 As Label
End Class
