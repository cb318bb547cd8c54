' Sizes a picture box to the system question icon when the dialog loads, and exposes the remember
' checkbox through a property.
Imports System.Windows.Forms
Public Class ShutdownDialog

    Private Sub ShutdownDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim questionIcon As System.Drawing.Icon = System.Drawing.SystemIcons.Question

        With iconBox
            .Width = questionIcon.Width
            .Height = questionIcon.Height
            .Image = questionIcon.ToBitmap()
        End With
    End Sub

    ''' <summary>
    ''' Reads and writes the checkbox directly, so setting it before showing the dialog presets the
    ''' choice.
    ''' </summary>
    Public Property RememberSelection() As Boolean
        Get
            Return cboxAlwaysRemember.Checked
        End Get
        Set(ByVal state As Boolean)
            cboxAlwaysRemember.Checked = state
        End Set
    End Property

End Class
