Namespace belmemex.ui
Partial Class MainForm

#Region " -- Windows Form Designer Generated Section -- "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            If _isDebugMode Then
                Debug.FreeConsole()
            End If

            If _components IsNot Nothing Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private WithEvents statusBar1 As System.Windows.Forms.StatusBar

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    Friend WithEvents tmr_Renew_Seat As System.Windows.Forms.Timer
    Friend WithEvents tmr_Enterprise_Check As System.Windows.Forms.Timer
    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.statusBar1 = New System.Windows.Forms.StatusBar
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me._components)
        Me.tmr_Renew_Seat = New System.Windows.Forms.Timer(Me._components)
        Me.tmr_Enterprise_Check = New System.Windows.Forms.Timer(Me._components)
        Me.SuspendLayout()
        '
        'statusBar1
        '
        resources.ApplyResources(Me.statusBar1, "statusBar1")
        Me.statusBar1.Name = "statusBar1"
        '
        'tmr_Renew_Seat
        '
        Me.tmr_Renew_Seat.Interval = 60000
        '
        'tmr_Enterprise_Check
        '
        Me.tmr_Enterprise_Check.Interval = 1000
        '
        'MainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.statusBar1)
        Me.Name = "MainForm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
