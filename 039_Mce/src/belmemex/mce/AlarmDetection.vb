Namespace belmemex.mce
	Public Class AlarmDetection
		Private _refs As ReferenceObjects
		Private _alertAlarm As Object

		Sub New(ByRef referenceObject As ReferenceObjects)
			_refs = referenceObject
			' Looked up by its display name; _refs.UI must already be set.
			_alertAlarm = _refs.UI.getComponentRef("Alert Alarm")

		End Sub

	End Class
End Namespace
