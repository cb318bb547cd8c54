''' <summary>
''' The designer removes the control box, so the user cannot close this window and the caller must
''' close it.
''' </summary>
Public Class ProgessIndicator

    ' Private members
    Private _statusText As String

    Public Sub New(ByVal initialText As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Store IdentifyMessage to give the user feedback
        StatusText = initialText

        ' Center ourselves on the screen
        CenterToScreen()

    End Sub

    ''' <summary>
    ''' Reads and writes the label itself, so the text always matches what is shown.
    ''' </summary>
    Public Property StatusText() As String
        Get
            Return StatusLabel.Text
        End Get
        Set(ByVal Value As String)
            StatusLabel.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter only replaces the field and does not add the new bar to Controls.
    ''' </summary>
    Public Property ProgressBar() As System.Windows.Forms.ProgressBar
        Get
            Return ProgressIndicatorBar
        End Get
        Set(ByVal Value As System.Windows.Forms.ProgressBar)
            ProgressIndicatorBar = Value
        End Set
    End Property

End Class
