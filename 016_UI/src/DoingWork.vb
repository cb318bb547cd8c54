' Shows a small wait form with an optional message taken from a DataAccessEventArgs, and closes it
' when the shared DataAccessEvents.DataRetrievalFinished event fires. FormInitialize must be
' called after construction: it resumes the layout the constructor suspended and subscribes to the
' event. OnFormClosed unsubscribes.
Imports belmemex.util.events

Public Class DoingWork
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        SuspendLayout()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub FormInitialize(ByVal args As Object)
        Dim dataAccessArgs As DataAccessEvents.DataAccessEventArgs = DirectCast(args, DataAccessEvents.DataAccessEventArgs)

        If Not String.IsNullOrEmpty(dataAccessArgs.Message) Then
            textLabel.Visible = True
            textLabel.Text = dataAccessArgs.Message
            ' A height of 72 leaves room for the message label, and 58 is used when there is no
            ' message.
            Me.Height = 72
        Else
            Me.Height = 58
        End If

        AddHandler DataAccessEvents.DataRetrievalFinished, AddressOf CloseUpShop
        ResumeLayout()
    End Sub

    Private Sub CloseUpShop(ByVal sender As DataAccessEvents.DataAccessEventArgs)
        ' The close is marshalled to the UI thread only when the event arrives from another
        ' thread. If it is raised on the UI thread, nothing happens.
        If InvokeRequired Then
            Me.BeginInvoke(New CloseFormDelegate(AddressOf DelegateCloseFormMethod))
        End If
    End Sub

    Private Sub DelegateCloseFormMethod()
        Me.Close()
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        RemoveHandler DataAccessEvents.DataRetrievalFinished, AddressOf CloseUpShop
        MyBase.OnFormClosed(e)
    End Sub

    Public Delegate Sub CloseFormDelegate()
End Class
