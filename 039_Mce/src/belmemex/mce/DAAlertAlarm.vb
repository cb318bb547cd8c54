Namespace belmemex.mce
Public Class DAAlertAlarm
    Private _refs As ReferenceObjects
    Private _alertAlarm As Object

    Public Sub New(ByRef referenceObject As ReferenceObjects)
        _refs = referenceObject
        ' The "Alert Alarm" UI component is looked up once, when the object is built.
        _alertAlarm = _refs.UI.getcomponentref("Alert Alarm")
    End Sub
End Class
End Namespace
