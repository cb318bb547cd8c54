<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormEACSiteManager
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.eacTV = New System.Windows.Forms.TreeView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.addEAMBtn = New System.Windows.Forms.Button()
        Me.addEACBtn = New System.Windows.Forms.Button()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel1.SuspendLayout()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainSC
        '
        Me.mainSC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainSC.Location = New System.Drawing.Point(0, 0)
        Me.mainSC.Name = "mainSC"
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.Controls.Add(Me.eacTV)
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.Controls.Add(Me.Label3)
        Me.mainSC.Panel2.Controls.Add(Me.ComboBox1)
        Me.mainSC.Panel2.Controls.Add(Me.addEACBtn)
        Me.mainSC.Panel2.Controls.Add(Me.addEAMBtn)
        Me.mainSC.Size = New System.Drawing.Size(694, 523)
        Me.mainSC.SplitterDistance = 324
        Me.mainSC.TabIndex = 1
        '
        'eacTV
        '
        Me.eacTV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.eacTV.Location = New System.Drawing.Point(0, 0)
        Me.eacTV.Name = "eacTV"
        Me.eacTV.Size = New System.Drawing.Size(324, 523)
        Me.eacTV.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Controller List"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(49, 42)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(188, 21)
        Me.ComboBox1.TabIndex = 5
        '
        'addEAMBtn
        '
        Me.addEAMBtn.Location = New System.Drawing.Point(82, 334)
        Me.addEAMBtn.Name = "addEAMBtn"
        Me.addEAMBtn.Size = New System.Drawing.Size(117, 41)
        Me.addEAMBtn.TabIndex = 1
        Me.addEAMBtn.Text = "add EAM"
        Me.addEAMBtn.UseVisualStyleBackColor = True
        '
        'addEACBtn
        '
        Me.addEACBtn.Location = New System.Drawing.Point(82, 80)
        Me.addEACBtn.Name = "addEACBtn"
        Me.addEACBtn.Size = New System.Drawing.Size(117, 41)
        Me.addEACBtn.TabIndex = 0
        Me.addEACBtn.Text = "Add Controller To Site"
        Me.addEACBtn.UseVisualStyleBackColor = True
        '
        'FormEACSiteManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(694, 523)
        Me.Controls.Add(Me.mainSC)
        Me.Name = "FormEACSiteManager"
        Me.Text = "Site Controller Manager"
        Me.mainSC.Panel1.ResumeLayout(False)
        Me.mainSC.Panel2.ResumeLayout(False)
        Me.mainSC.Panel2.PerformLayout()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents mainSC As SplitContainer
    Friend WithEvents addEACBtn As Button
    Friend WithEvents addEAMBtn As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents eacTV As TreeView
End Class
