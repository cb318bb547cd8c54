<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCalFileManager
    Inherits Global.belmemex.util.BelmemexForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCalFileManager))
        Me.lvTesterIds = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblLastCalibrationDate = New System.Windows.Forms.Label()
        Me.lblLastUploaded = New System.Windows.Forms.Label()
        Me.lblTesterID = New System.Windows.Forms.Label()
        Me.lvHistory = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnUploadCalFile = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvSerialIds
        '
        Me.lvTesterIds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvTesterIds.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvTesterIds.FullRowSelect = True
        Me.lvTesterIds.Location = New System.Drawing.Point(12, 12)
        Me.lvTesterIds.Name = "lvSerialIds"
        Me.lvTesterIds.Size = New System.Drawing.Size(143, 362)
        Me.lvTesterIds.TabIndex = 0
        Me.lvTesterIds.UseCompatibleStateImageBehavior = False
        Me.lvTesterIds.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Tester ID"
        Me.ColumnHeader1.Width = 139
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblLastCalibrationDate)
        Me.GroupBox1.Controls.Add(Me.lblLastUploaded)
        Me.GroupBox1.Controls.Add(Me.lblTesterID)
        Me.GroupBox1.Location = New System.Drawing.Point(161, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(351, 126)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tester Information"
        '
        'lblLastCalibrationDate
        '
        Me.lblLastCalibrationDate.AutoSize = True
        Me.lblLastCalibrationDate.Location = New System.Drawing.Point(6, 75)
        Me.lblLastCalibrationDate.Name = "lblLastCalibrationDate"
        Me.lblLastCalibrationDate.Size = New System.Drawing.Size(108, 13)
        Me.lblLastCalibrationDate.TabIndex = 0
        Me.lblLastCalibrationDate.Text = "Last Calibration Date:"
        '
        'lblLastUploaded
        '
        Me.lblLastUploaded.AutoSize = True
        Me.lblLastUploaded.Location = New System.Drawing.Point(6, 52)
        Me.lblLastUploaded.Name = "lblLastUploaded"
        Me.lblLastUploaded.Size = New System.Drawing.Size(79, 13)
        Me.lblLastUploaded.TabIndex = 0
        Me.lblLastUploaded.Text = "Last Uploaded:"
        '
        'lblTesterID
        '
        Me.lblTesterID.AutoSize = True
        Me.lblTesterID.Location = New System.Drawing.Point(6, 30)
        Me.lblTesterID.Name = "lblSerialID"
        Me.lblTesterID.Size = New System.Drawing.Size(50, 13)
        Me.lblTesterID.TabIndex = 0
        Me.lblTesterID.Text = "Serial ID:"
        '
        'lvHistory
        '
        Me.lvHistory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvHistory.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvHistory.FullRowSelect = True
        Me.lvHistory.GridLines = True
        Me.lvHistory.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvHistory.HideSelection = False
        Me.lvHistory.Location = New System.Drawing.Point(162, 165)
        Me.lvHistory.Name = "lvHistory"
        Me.lvHistory.Size = New System.Drawing.Size(349, 209)
        Me.lvHistory.TabIndex = 3
        Me.lvHistory.UseCompatibleStateImageBehavior = False
        Me.lvHistory.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Uploaded On"
        Me.ColumnHeader2.Width = 168
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Calibration Date"
        Me.ColumnHeader3.Width = 177
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(161, 145)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Calibration History:"
        '
        'btnUploadCalFile
        '
        Me.btnUploadCalFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUploadCalFile.Location = New System.Drawing.Point(232, 380)
        Me.btnUploadCalFile.Name = "btnUploadCalFile"
        Me.btnUploadCalFile.Size = New System.Drawing.Size(175, 33)
        Me.btnUploadCalFile.TabIndex = 5
        Me.btnUploadCalFile.Text = "Upload Calibration File"
        Me.btnUploadCalFile.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(413, 380)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(97, 33)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        Me.OpenFileDialog.Filter = "XML File|*.xml|All Files|*.*"
        Me.OpenFileDialog.Title = "Locate the Calibration File"
        '
        'FormCalFileManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(522, 425)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnUploadCalFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lvHistory)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lvTesterIds)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormCalFileManager"
        Me.Text = "Calibration File Manager"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvTesterIds As System.Windows.Forms.ListView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lvHistory As System.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnUploadCalFile As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblLastCalibrationDate As System.Windows.Forms.Label
    Friend WithEvents lblLastUploaded As System.Windows.Forms.Label
    Friend WithEvents lblTesterID As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
End Class
