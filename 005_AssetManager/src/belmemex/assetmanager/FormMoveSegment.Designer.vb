Namespace belmemex.assetmanager
Partial Class FormMoveSegment
    Inherits Global.belmemex.util.BelmemexForm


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
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblAssetName As System.Windows.Forms.Label
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblNewPath As System.Windows.Forms.Label
    Friend WithEvents lblCurrentPath As System.Windows.Forms.Label
    Friend WithEvents lblNewLoc As System.Windows.Forms.Label
    Friend WithEvents lblCurrentLoc As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMoveSegment))
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblAssetName = New System.Windows.Forms.Label()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblNewPath = New System.Windows.Forms.Label()
        Me.lblCurrentPath = New System.Windows.Forms.Label()
        Me.lblNewLoc = New System.Windows.Forms.Label()
        Me.lblCurrentLoc = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'lblAssetName
        '
        resources.ApplyResources(Me.lblAssetName, "lblAssetName")
        Me.lblAssetName.BackColor = System.Drawing.Color.White
        Me.lblAssetName.Name = "lblAssetName"
        '
        'lblHelp
        '
        resources.ApplyResources(Me.lblHelp, "lblHelp")
        Me.lblHelp.Name = "lblHelp"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'lblNewPath
        '
        resources.ApplyResources(Me.lblNewPath, "lblNewPath")
        Me.lblNewPath.BackColor = System.Drawing.Color.White
        Me.lblNewPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNewPath.Name = "lblNewPath"
        '
        'lblCurrentPath
        '
        resources.ApplyResources(Me.lblCurrentPath, "lblCurrentPath")
        Me.lblCurrentPath.BackColor = System.Drawing.Color.White
        Me.lblCurrentPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCurrentPath.Name = "lblCurrentPath"
        '
        'lblNewLoc
        '
        resources.ApplyResources(Me.lblNewLoc, "lblNewLoc")
        Me.lblNewLoc.Name = "lblNewLoc"
        '
        'lblCurrentLoc
        '
        resources.ApplyResources(Me.lblCurrentLoc, "lblCurrentLoc")
        Me.lblCurrentLoc.Name = "lblCurrentLoc"
        '
        'FormMoveSegment
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.lblAssetName)
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblNewPath)
        Me.Controls.Add(Me.lblCurrentPath)
        Me.Controls.Add(Me.lblNewLoc)
        Me.Controls.Add(Me.lblCurrentLoc)
        Me.Name = "FormMoveSegment"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
