''' <summary>
''' Shows a status label and a progress bar that callers reset with formInitialize and then advance
''' one step per unit of work. Each update calls Application.DoEvents so the window can repaint
''' while the caller's long task runs on the same thread.
''' </summary>
Public Class FormProgressBar
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub formInitialize(ByVal status_value As String, ByVal progress_bar_maximum As Integer)
        lblStatus.Text = status_value
        progressBar.Value = 0
        progressBar.Maximum = progress_bar_maximum
        Me.CenterToParent()
        Me.TopLevel = True
    End Sub

    Public Sub IncreaseProgressBar()
        ' The Maximum check stops extra calls from pushing Value past its limit.
        If progressBar.Value < progressBar.Maximum Then
            progressBar.Value += 1
            Application.DoEvents()
        End If
    End Sub

    Public WriteOnly Property SetProgressBarMaxValue As Integer
        Set(value As Integer)
            progressBar.Maximum = value
            Application.DoEvents()
        End Set
    End Property


    Public WriteOnly Property SetStatusValueAndIncreaseProgressValue As String
        Set(value As String)
            lblStatus.Text = value
            IncreaseProgressBar()
            Application.DoEvents()
        End Set
    End Property
End Class
