Namespace belmemex.assetmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRemoveAsset
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (components IsNot Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblAssetName As System.Windows.Forms.Label
    Friend WithEvents lblDelete As System.Windows.Forms.Label
    Friend WithEvents lblCurrentPath As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRemoveAsset))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblAssetName = New System.Windows.Forms.Label()
        Me.lblDelete = New System.Windows.Forms.Label()
        Me.lblCurrentPath = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.SuspendLayout()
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
        'lblAssetName
        '
        resources.ApplyResources(Me.lblAssetName, "lblAssetName")
        Me.lblAssetName.BackColor = System.Drawing.Color.White
        Me.lblAssetName.Name = "lblAssetName"
        '
        'lblDelete
        '
        resources.ApplyResources(Me.lblDelete, "lblDelete")
        Me.lblDelete.Name = "lblDelete"
        '
        'lblCurrentPath
        '
        resources.ApplyResources(Me.lblCurrentPath, "lblCurrentPath")
        Me.lblCurrentPath.BackColor = System.Drawing.Color.White
        Me.lblCurrentPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCurrentPath.Name = "lblCurrentPath"
        '
        'lblFrom
        '
        resources.ApplyResources(Me.lblFrom, "lblFrom")
        Me.lblFrom.Name = "lblFrom"
        '
        'FormRemoveAsset
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblCurrentPath)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.lblDelete)
        Me.Controls.Add(Me.lblAssetName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Name = "FormRemoveAsset"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
