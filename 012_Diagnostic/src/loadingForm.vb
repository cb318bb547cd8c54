' Shows a topmost, centered progress window whose label and bar the caller updates. Each update
' pumps the message queue so the window repaints during long work on the UI thread.
Imports System.Windows.Forms

Public Class loadingForm
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TopMost = True
        CenterToScreen()
    End Sub


    Public Sub SetLabel(ByVal label_text As String)

        progressLabel.Text = label_text
        Application.DoEvents()

    End Sub

    Public Sub SetPBMaxValue(ByVal maximim_value As Integer)

        mainProgressBar.Maximum = maximim_value
        Application.DoEvents()

    End Sub

    Public Sub IncrementProgressBar()

        ' The bar stops at Maximum, because setting Value above Maximum would throw.
        If ((mainProgressBar.Value + 1) > mainProgressBar.Maximum) Then
        Else
            mainProgressBar.Value += 1
        End If
        Application.DoEvents()
    End Sub

    Public Sub SetLabelAndIncrementProgressBar(ByVal label_text As String)

        SetLabel(label_text)
        IncrementProgressBar()

    End Sub

End Class
