' Reads the last calibration time for a tester from the DataSet that GetCalFile returns for
' MCECal.xml, matching rows in its first table by TesterID.
Namespace belmemex.mce.calibraton
Public Class MceLocalCalibrationFile
    Inherits Global.belmemex.util.LocalCalibrationFile
    Public Sub New(ByVal assemblylocation As String)
        MyBase.New(assemblylocation, "MCECal.xml")
    End Sub

    Public Overrides Function GetLastUpdateTime(ByVal testerID As String) As Date
        Try
            Dim ds As DataSet = GetCalFile()
            ' Quotes are doubled so an ID such as A'B becomes the filter TesterID = 'A''B', and
            ' Nothing is searched as an empty ID.
            Dim filter As String = String.Format("TesterID = '{0}'", If(testerID, String.Empty).Replace("'", "''"))
            Dim rows() As DataRow = ds.Tables(0).Select(filter)
            Dim row As DataRow = Nothing

            ' If the ID matches several rows, only the first one's DATE_TIME is used.
            If rows.Length > 0 Then
                row = rows(0)
                Dim t As DateTime = Date.Parse(CStr(row("DATE_TIME")))
                Return t
            End If

            Return DateTime.MinValue
        Catch ex As Exception
            Return DateTime.MinValue
        End Try
    End Function
End Class
End Namespace
