' Fills the band-settings form's text boxes from one row of the q_belmemex_spa_alarm_reg table,
' turning the row's lower and upper limits into a center and half-width.
Imports Emax.belmemex.emax
Namespace Global.Emax
Public Class FormAABandSettings
    Public IsModified As Boolean

    Private Sub FormAABandSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Public Sub FormInitialize(ByRef SpaAlarm As DataSet, itemorder As Integer)
        Dim measRows() As DataRow
        Dim Lower As Single, Upper As Single, Range As Single, Center As Single
        Dim iOR As Integer

        ' itemorder is 1-based, so it is shifted to index the row array.
        iOR = itemorder - 1

        measRows = SpaAlarm.Tables("q_belmemex_spa_alarm_reg").Select()

        txtName.Text = CStr(measRows(iOR)("name"))

        Lower = CSng(measRows(iOR)("min_in_hz_or_ord"))
        Upper = CSng(measRows(iOR)("max_in_hz_or_ord"))

        ' Range is half the span: limits 100 and 300 give Range 100 and Center 200.
        Range = (Upper - Lower) / 2.0F
        Center = (Lower + Upper) / 2.0F

        Me.txtRange.Text = CStr(Range)

        Me.txtCenter.Text = CStr(Center)

        Me.txtLevel.Text = CStr(measRows(iOR)("max_amplitude"))

    End Sub
End Class
End Namespace
