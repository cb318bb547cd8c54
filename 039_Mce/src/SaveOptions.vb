''' <summary>
''' Modal dialog for choosing which saves to make. initalize sets both checkboxes' captions and
''' states and clears the three-slot SaveStatus array before the dialog is shown. OK stores True in
''' slot 0 and the two checkbox states in slots 1 and 2, while Cancel sets all three to False. On
''' Closing the array is handed to PForm.AllowSaves through late binding, so PForm must be set
''' before the form closes. Closing any other way passes the all-False values that initalize left.
''' </summary>
Public Class SaveOptions
    Dim SaveStatus(2) As Boolean
    Public PForm As Object
    Public Sub initalize(ByVal PIEnabled As Boolean, _
                        ByVal TestName As String, _
                        Optional ByVal StandardEnabled As Boolean = True)
        cbxPI.Enabled = PIEnabled
        cbxPI.Checked = PIEnabled

        cbxStandard.Text = TestName
        cbxStandard.Enabled = StandardEnabled
        cbxStandard.Checked = StandardEnabled
        SaveStatus(0) = False
        SaveStatus(1) = False
        SaveStatus(2) = False
        Me.CenterToParent()
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        SaveStatus(0) = True
        SaveStatus(1) = cbxPI.Checked
        SaveStatus(2) = cbxStandard.Checked
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        SaveStatus(0) = False
        SaveStatus(1) = False
        SaveStatus(2) = False
        Me.Close()
    End Sub
    Private Sub Form1_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        PForm.AllowSaves = SaveStatus
    End Sub

    Private Sub SaveOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
