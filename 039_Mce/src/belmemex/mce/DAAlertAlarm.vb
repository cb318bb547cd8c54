Namespace belmemex.mce
Public Class DAAlertAlarm
    Private _refs As ReferenceObjects
    Private _alertAlarm As Object

    Public Sub New(ByRef referenceObject As ReferenceObjects)
        _refs = referenceObject
        ' The "Alert Alarm" UI component is looked up once, when the object is built.
        _alertAlarm = _refs.UI.getcomponentref("Alert Alarm")
    End Sub

    ''' <summary>
    ''' Keeps the test's DA ratio (text, or its data status) in the data store and reports
    ''' it with its alert/alarm colour (measurement type 24).
    ''' </summary>
    Public Function AddAlarm(ByVal data As MceTestDataStore, ByVal ratio_text As String) As AlarmDisplay
        data.FinalDARatio = ratio_text
        Dim detection As New AlarmDetection(_refs)
        Return detection.RatioAlarm(data, ratio_text, data.DADataStatus, 24, data.DALCStatus)
    End Function
End Class
End Namespace
