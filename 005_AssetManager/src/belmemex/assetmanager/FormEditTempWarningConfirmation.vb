' A yes/no confirmation dialog that records the user's answer in isYes, which starts False. Yes
' sets it True and closes; No sets it False, closes and disposes the form. The caller reads isYes
' after the dialog closes.
Namespace belmemex.assetmanager
#Region "Sub forms"

#Region "FormEditTempWarningConfirmation"
    Public Class FormEditTempWarningConfirmation
        Private isYesVal As Boolean

        Public Sub New()
            ' This call is required by the designer.
            InitializeComponent()
            isYes = False
            ' Add any initialization after the InitializeComponent() call.
        End Sub

        Private Sub ButtonYes_Click(sender As Object, e As EventArgs) Handles ButtonYes.Click
            isYes = True
            Close()

        End Sub

        ''' <summary>
        ''' Unlike the Yes handler, this one also disposes the form after closing it.
        ''' </summary>
        Private Sub No_Click(sender As Object, e As EventArgs) Handles No.Click
            isYes = False
            Close()
            Dispose()
        End Sub

        ''' <summary>
        ''' Stays False unless Yes was clicked.
        ''' </summary>
        Public Property isYes() As Boolean
            Get
                Return isYesVal
            End Get
            Set(ByVal Value As Boolean)
                isYesVal = Value
            End Set
        End Property
    End Class
#End Region

#End Region
End Namespace
