' Shows the license text from license\license.rtf under the startup folder and links the agree and
' disagree choices to the host window's Next button. MainForm must be set before formInitialize
' runs, because the handler changes MainForm's controls.
Imports System.IO

Public Class LicenseAgreement

    Public MainForm As ObroTo

#Region "Installation Pages Functions"

    Public Sub Back()

    End Sub

    Public Sub CloseForm()

        MainForm = Nothing

        Me.Close()
        Me.Dispose()

    End Sub

#End Region

    Private Sub agreeRB_CheckedChanged(sender As Object, e As EventArgs)

        MainForm.nextPB.Visible = agreeRB.Checked

    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub formInitialize()

        Dim licensePath As String = Path.Combine(Application.StartupPath, "license" & Path.DirectorySeparatorChar & "license.rtf")

        licenseTB.LoadFile(licensePath)
        AddHandler agreeRB.CheckedChanged, AddressOf agreeRB_CheckedChanged
        AddHandler disagreeRB.CheckedChanged, AddressOf agreeRB_CheckedChanged
        ' Both buttons share one handler, so after any change in selection Next is visible only
        ' while agreeRB is checked.
        disagreeRB.Checked = True

    End Sub

End Class
