Namespace belmemex.mce
	Public Class AlarmDetection
		Private _refs As ReferenceObjects
		Private _alertAlarm As Object

		Sub New(ByRef referenceObject As ReferenceObjects)
			_refs = referenceObject
			' Looked up by its display name; _refs.UI must already be set.
			_alertAlarm = _refs.UI.getComponentRef("Alert Alarm")

		End Sub

		''' <summary>
		''' The text and colour a reading is shown with, and whether it raises an alert or alarm. A
		''' reading with a data status (not 0) shows the Alert Alarm component's text and colour for
		''' that status. A good reading shows its value at its resolution; the asset's alert/alarm
		''' settings (data layer getAssetAA: its limits by calc_type_id), rated by its type's global rules
		''' (their rank and colour, as 037 rates them) under the measurement location of its type (BelmeMexMlocTypeID) on
		''' the selected test's section, give its colour when one of them trips (else white). LCStatus is
		''' left as it is: the saves (ClsSaveMCEData) read its 1 as a questionable reading and store its data status instead.
		''' </summary>
		Public Function AddAlertAlarm(ByVal data As Object, ByVal RawData As Single, ByRef belmemex_mloc_over_id As Integer, ByRef DisplayText As String,
									  ByRef DisplayColor As Integer, ByRef DataStatus As Integer, ByVal BelmeMexMlocTypeID As Integer, Optional ByRef LCStatus As Integer = 0) As AlarmDisplay
			Dim color As String = ""
			If DataStatus <> 0 Then
				Try
					DisplayText = _alertAlarm.lookupException(CStr(DataStatus), color)
					DisplayColor = Global.belmemex.util.General.convertRGBStringToInteger(color)
				Catch ex As Exception
					Debug.DisplayError(ex, "AddAlertAlarm")
				End Try
			Else
				If String.IsNullOrEmpty(DisplayText) Then DisplayText = ResolutionFormatter.FormatValueForResolution(RawData, BelmeMexMlocTypeID, 3)
				' White unless a limit trips, as the Alert Alarm component colours a reading no rule trips (CalcAAByMloc).
				DisplayColor = Global.belmemex.util.General.convertRGBStringToInteger("255,255,255")
				Dim settings As DataSet = AssetAlertAlarmSettings(data)
				If settings IsNot Nothing AndAlso settings.Tables.Count > 0 Then
					Try
						Dim reading As DataRow = _alertAlarm.getCalcAATemplate().Tables("AABatchData").NewRow()
						reading("data_value") = RawData
						Dim rules As DataSet = _refs.Pdo.getAAMlocsByBelmemexList(_refs.ActiveAsset.belmemex_as_type_id)
						' The limits are kept by measurement location: the reading's type's on the tested section (a DC armature's Res12 is 4029).
						Dim mloc() As DataRow = rules.Tables(0).Select("belmemex_mloc_type_id = '" & BelmeMexMlocTypeID & "' and belmemex_as_sect_id = '" & _refs.ActiveSelection.test.belmemex_as_sect_id & "'")
						_alertAlarm.CalaTestHistoryAAByMloc(reading, settings, If(mloc.Length > 0, CLng(mloc(0)("belmemex_mloc_id")), BelmeMexMlocTypeID), rules)
						If Not IsDBNull(reading("severity_rank")) Then
							DisplayColor = Global.belmemex.util.General.convertRGBStringToInteger(reading("display_color"))
						End If
					Catch ex As Exception
						Debug.DisplayError(ex, "AddAlertAlarm")
					End Try
				End If
			End If
			Return New AlarmDisplay(DisplayText, DisplayColor)
		End Function

		''' <summary>
		''' The alert/alarm settings of the asset under test: those the test's data store holds, else
		''' the asset's own (data layer getAssetAA, the settings data set kept in its data_value).
		''' </summary>
		Private Function AssetAlertAlarmSettings(ByVal data As Object) As DataSet
			Dim store As MceTestDataStore = TryCast(data, MceTestDataStore)
			If store IsNot Nothing AndAlso store.AAsettingsByAsset IsNot Nothing Then Return store.AAsettingsByAsset
			Try
				Dim asset As Object = _refs.ActiveAsset
				If asset Is Nothing OrElse _refs.Pdo Is Nothing Then Return Nothing
				Dim ds As DataSet = _refs.Pdo.getAssetAA(CStr(asset.asset_UUID))
				If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Return Nothing
				Return Global.belmemex.util.General.GetInnerDataSet(ds, "data_value")
			Catch ex As Exception
				Debug.WriteLine("AssetAlertAlarmSettings: " & ex.Message)
				Return Nothing
			End Try
		End Function

		''' <summary>
		''' The alarm of a PI or DA ratio (measurement types 56 and 24): the ratio text when it is a
		''' number with the status 0, else the status's exception text.
		''' </summary>
		Public Function RatioAlarm(ByVal data As Object, ByVal ratio_text As String, ByVal data_status As Integer, ByVal mloc_type_id As Integer, ByRef lc_status As Integer) As AlarmDisplay
			Dim value As Single
			Dim status As Integer = data_status
			If status = 0 AndAlso Not Single.TryParse(ratio_text, value) Then status = DataStatus.NotTested
			Dim text As String = If(status = 0, ratio_text, "")
			Dim color As Integer = 0
			Dim over_id As Integer = -1
			Return AddAlertAlarm(data, value, over_id, text, color, status, mloc_type_id, lc_status)
		End Function

	End Class
End Namespace
