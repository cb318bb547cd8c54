Namespace belmemex.assetmanager
Partial Class FormMergeAssets
    Inherits belmemexForm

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
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblMergeTo As System.Windows.Forms.Label
    Friend WithEvents lblToName As System.Windows.Forms.Label
    Friend WithEvents lblToAssetName As System.Windows.Forms.Label
    Friend WithEvents lblToType As System.Windows.Forms.Label
    Friend WithEvents lblToAssetType As System.Windows.Forms.Label
    Friend WithEvents lblFromType As System.Windows.Forms.Label
    Friend WithEvents lblFromAssetType As System.Windows.Forms.Label
    Friend WithEvents lblMergeFrom As System.Windows.Forms.Label
    Friend WithEvents lblFromName As System.Windows.Forms.Label
    Friend WithEvents lblFromAssetName As System.Windows.Forms.Label
    Friend WithEvents lblHelp As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMergeAssets))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblToName = New System.Windows.Forms.Label()
        Me.lblToAssetName = New System.Windows.Forms.Label()
        Me.lblMergeTo = New System.Windows.Forms.Label()
        Me.lblToType = New System.Windows.Forms.Label()
        Me.lblToAssetType = New System.Windows.Forms.Label()
        Me.lblFromType = New System.Windows.Forms.Label()
        Me.lblFromAssetType = New System.Windows.Forms.Label()
        Me.lblMergeFrom = New System.Windows.Forms.Label()
        Me.lblFromName = New System.Windows.Forms.Label()
        Me.lblFromAssetName = New System.Windows.Forms.Label()
        Me.lblHelp = New System.Windows.Forms.Label()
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
        'lblToName
        '
        resources.ApplyResources(Me.lblToName, "lblToName")
        Me.lblToName.Name = "lblToName"
        '
        'lblToAssetName
        '
        resources.ApplyResources(Me.lblToAssetName, "lblToAssetName")
        Me.lblToAssetName.BackColor = System.Drawing.Color.White
        Me.lblToAssetName.Name = "lblToAssetName"
        '
        'lblMergeTo
        '
        resources.ApplyResources(Me.lblMergeTo, "lblMergeTo")
        Me.lblMergeTo.Name = "lblMergeTo"
        '
        'lblToType
        '
        resources.ApplyResources(Me.lblToType, "lblToType")
        Me.lblToType.Name = "lblToType"
        '
        'lblToAssetType
        '
        resources.ApplyResources(Me.lblToAssetType, "lblToAssetType")
        Me.lblToAssetType.BackColor = System.Drawing.Color.White
        Me.lblToAssetType.Name = "lblToAssetType"
        '
        'lblFromType
        '
        resources.ApplyResources(Me.lblFromType, "lblFromType")
        Me.lblFromType.Name = "lblFromType"
        '
        'lblFromAssetType
        '
        resources.ApplyResources(Me.lblFromAssetType, "lblFromAssetType")
        Me.lblFromAssetType.BackColor = System.Drawing.Color.White
        Me.lblFromAssetType.Name = "lblFromAssetType"
        '
        'lblMergeFrom
        '
        resources.ApplyResources(Me.lblMergeFrom, "lblMergeFrom")
        Me.lblMergeFrom.Name = "lblMergeFrom"
        '
        'lblFromName
        '
        resources.ApplyResources(Me.lblFromName, "lblFromName")
        Me.lblFromName.Name = "lblFromName"
        '
        'lblFromAssetName
        '
        resources.ApplyResources(Me.lblFromAssetName, "lblFromAssetName")
        Me.lblFromAssetName.BackColor = System.Drawing.Color.White
        Me.lblFromAssetName.Name = "lblFromAssetName"
        '
        'lblHelp
        '
        resources.ApplyResources(Me.lblHelp, "lblHelp")
        Me.lblHelp.Name = "lblHelp"
        '
        'FormMergeAssets
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.lblFromType)
        Me.Controls.Add(Me.lblFromAssetType)
        Me.Controls.Add(Me.lblMergeFrom)
        Me.Controls.Add(Me.lblFromName)
        Me.Controls.Add(Me.lblFromAssetName)
        Me.Controls.Add(Me.lblToType)
        Me.Controls.Add(Me.lblToAssetType)
        Me.Controls.Add(Me.lblMergeTo)
        Me.Controls.Add(Me.lblToName)
        Me.Controls.Add(Me.lblToAssetName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Name = "FormMergeAssets"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
