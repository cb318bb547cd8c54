Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGroupRights
    Inherits clsAccountManagerUtil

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
    Friend WithEvents rightsGroupSC As System.Windows.Forms.SplitContainer
    Friend WithEvents rightsListSC As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonAll As System.Windows.Forms.Button
    Friend WithEvents ButtonNone As System.Windows.Forms.Button
    Friend WithEvents containerSC As System.Windows.Forms.SplitContainer
    Friend WithEvents contentSC As System.Windows.Forms.SplitContainer
    Friend WithEvents bodySC As System.Windows.Forms.SplitContainer
    Friend WithEvents rightsGroupLB As System.Windows.Forms.ListBox
    Friend WithEvents rightsCLB As System.Windows.Forms.CheckedListBox
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents LabelTopMessage As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormGroupRights))
        Me.LabelTopMessage = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.containerSC = New System.Windows.Forms.SplitContainer()
        Me.bodySC = New System.Windows.Forms.SplitContainer()
        Me.contentSC = New System.Windows.Forms.SplitContainer()
        Me.rightsGroupSC = New System.Windows.Forms.SplitContainer()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rightsGroupLB = New System.Windows.Forms.ListBox()
        Me.rightsListSC = New System.Windows.Forms.SplitContainer()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rightsCLB = New System.Windows.Forms.CheckedListBox()
        Me.ButtonAll = New System.Windows.Forms.Button()
        Me.ButtonNone = New System.Windows.Forms.Button()
        Me.containerSC.Panel1.SuspendLayout()
        Me.containerSC.Panel2.SuspendLayout()
        Me.containerSC.SuspendLayout()
        Me.bodySC.Panel1.SuspendLayout()
        Me.bodySC.Panel2.SuspendLayout()
        Me.bodySC.SuspendLayout()
        Me.contentSC.Panel1.SuspendLayout()
        Me.contentSC.Panel2.SuspendLayout()
        Me.contentSC.SuspendLayout()
        Me.rightsGroupSC.Panel1.SuspendLayout()
        Me.rightsGroupSC.Panel2.SuspendLayout()
        Me.rightsGroupSC.SuspendLayout()
        Me.rightsListSC.Panel1.SuspendLayout()
        Me.rightsListSC.Panel2.SuspendLayout()
        Me.rightsListSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelTopMessage
        '
        resources.ApplyResources(Me.LabelTopMessage, "LabelTopMessage")
        Me.LabelTopMessage.Name = "LabelTopMessage"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'ButtonApply
        '
        resources.ApplyResources(Me.ButtonApply, "ButtonApply")
        Me.ButtonApply.Name = "ButtonApply"
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        '
        'containerSC
        '
        resources.ApplyResources(Me.containerSC, "containerSC")
        Me.containerSC.Name = "containerSC"
        '
        'containerSC.Panel1
        '
        Me.containerSC.Panel1.Controls.Add(Me.LabelTopMessage)
        '
        'containerSC.Panel2
        '
        Me.containerSC.Panel2.Controls.Add(Me.bodySC)
        '
        'bodySC
        '
        Me.bodySC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.bodySC, "bodySC")
        Me.bodySC.Name = "bodySC"
        '
        'bodySC.Panel1
        '
        Me.bodySC.Panel1.Controls.Add(Me.contentSC)
        '
        'bodySC.Panel2
        '
        Me.bodySC.Panel2.Controls.Add(Me.ButtonOK)
        Me.bodySC.Panel2.Controls.Add(Me.ButtonAll)
        Me.bodySC.Panel2.Controls.Add(Me.ButtonNone)
        Me.bodySC.Panel2.Controls.Add(Me.ButtonCancel)
        Me.bodySC.Panel2.Controls.Add(Me.ButtonApply)
        '
        'contentSC
        '
        resources.ApplyResources(Me.contentSC, "contentSC")
        Me.contentSC.Name = "contentSC"
        '
        'contentSC.Panel1
        '
        Me.contentSC.Panel1.Controls.Add(Me.rightsGroupSC)
        '
        'contentSC.Panel2
        '
        Me.contentSC.Panel2.Controls.Add(Me.rightsListSC)
        '
        'rightsGroupSC
        '
        resources.ApplyResources(Me.rightsGroupSC, "rightsGroupSC")
        Me.rightsGroupSC.Name = "rightsGroupSC"
        '
        'rightsGroupSC.Panel1
        '
        Me.rightsGroupSC.Panel1.Controls.Add(Me.Label1)
        '
        'rightsGroupSC.Panel2
        '
        Me.rightsGroupSC.Panel2.Controls.Add(Me.rightsGroupLB)
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'rightsGroupLB
        '
        resources.ApplyResources(Me.rightsGroupLB, "rightsGroupLB")
        Me.rightsGroupLB.FormattingEnabled = True
        Me.rightsGroupLB.Name = "rightsGroupLB"
        '
        'rightsListSC
        '
        resources.ApplyResources(Me.rightsListSC, "rightsListSC")
        Me.rightsListSC.Name = "rightsListSC"
        '
        'rightsListSC.Panel1
        '
        Me.rightsListSC.Panel1.Controls.Add(Me.Label2)
        '
        'rightsListSC.Panel2
        '
        Me.rightsListSC.Panel2.Controls.Add(Me.rightsCLB)
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'rightsCLB
        '
        resources.ApplyResources(Me.rightsCLB, "rightsCLB")
        Me.rightsCLB.FormattingEnabled = True
        Me.rightsCLB.Name = "rightsCLB"
        '
        'ButtonAll
        '
        resources.ApplyResources(Me.ButtonAll, "ButtonAll")
        Me.ButtonAll.Name = "ButtonAll"
        '
        'ButtonNone
        '
        resources.ApplyResources(Me.ButtonNone, "ButtonNone")
        Me.ButtonNone.Name = "ButtonNone"
        '
        'FormGroupRights
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.containerSC)
        Me.Name = "FormGroupRights"
        Me.containerSC.Panel1.ResumeLayout(False)
        Me.containerSC.Panel2.ResumeLayout(False)
        Me.containerSC.ResumeLayout(False)
        Me.bodySC.Panel1.ResumeLayout(False)
        Me.bodySC.Panel2.ResumeLayout(False)
        Me.bodySC.ResumeLayout(False)
        Me.contentSC.Panel1.ResumeLayout(False)
        Me.contentSC.Panel2.ResumeLayout(False)
        Me.contentSC.ResumeLayout(False)
        Me.rightsGroupSC.Panel1.ResumeLayout(False)
        Me.rightsGroupSC.Panel1.PerformLayout()
        Me.rightsGroupSC.Panel2.ResumeLayout(False)
        Me.rightsGroupSC.ResumeLayout(False)
        Me.rightsListSC.Panel1.ResumeLayout(False)
        Me.rightsListSC.Panel1.PerformLayout()
        Me.rightsListSC.Panel2.ResumeLayout(False)
        Me.rightsListSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
