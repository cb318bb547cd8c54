Namespace belmemex.assetmanager
    Partial Public Class FormEditTempWarningConfirmation
        Inherits System.Windows.Forms.Form

        ' Dispose overrides dispose to clean up component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        ' Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer
        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents ButtonYes As System.Windows.Forms.Button
        Friend WithEvents No As System.Windows.Forms.Button
        ' NOTE: The following procedure is required by the Windows Form Designer
        ' It can be modified using the Windows Form Designer.  
        ' Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEditTempWarningConfirmation))
            Me.Panel1 = New System.Windows.Forms.Panel()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.ButtonYes = New System.Windows.Forms.Button()
            Me.No = New System.Windows.Forms.Button()
            Me.Panel1.SuspendLayout()
            Me.SuspendLayout()
            '
            'Panel1
            '
            Me.Panel1.BackColor = System.Drawing.Color.Gray
            Me.Panel1.Controls.Add(Me.Label1)
            resources.ApplyResources(Me.Panel1, "Panel1")
            Me.Panel1.Name = "Panel1"
            '
            'Label1
            '
            resources.ApplyResources(Me.Label1, "Label1")
            Me.Label1.Name = "Label1"
            '
            'Label2
            '
            resources.ApplyResources(Me.Label2, "Label2")
            Me.Label2.Name = "Label2"
            '
            'ButtonYes
            '
            resources.ApplyResources(Me.ButtonYes, "ButtonYes")
            Me.ButtonYes.Name = "ButtonYes"
            '
            'No
            '
            resources.ApplyResources(Me.No, "No")
            Me.No.Name = "No"
            '
            'FormEditTempWarningConfirmation
            '
            resources.ApplyResources(Me, "$this")
            Me.Controls.Add(Me.No)
            Me.Controls.Add(Me.ButtonYes)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.Panel1)
            Me.Name = "FormEditTempWarningConfirmation"
            Me.Panel1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
