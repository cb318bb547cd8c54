' Initialization helpers for the standard MCE test form: ambient-temperature entry and validation,
' seeding test fields from the active selection or the auto-test XML, and looking up test-setup
' defaults, with final confirmation and test start. Temperature is shown in Fahrenheit only when
' SystemPrefs(0).SpecialTempDisplay is 1, and in Celsius for 0 or any other value. Entries are
' converted back before validation, and the validated value is kept in _ambTemp. The setup lookups
' filter on _belmemexAssetSectionId, so that field must be set first, either by
' SetAllActiveSelectionGlobals or by AutoTestConfiguration. The voltage found by
' GetSelectedVoltage is the figure quoted in the pre-test confirmation.
Imports belmemex.util

Imports System.IO


Namespace belmemex.mce
Partial Public Class StandardTest
	Inherits Global.belmemex.util.BelmemexForm

#Region "Initialization"

	Private Sub VerifyTemperature(ByVal textToVerify As String)
		Dim errorMessage As String = Nothing
		' errorMessage is passed in as Nothing, so any non-Nothing value after this call is
		' treated as a validation failure.
		Dim temp As Single = UserInputGeneral.CheckTemperatureFromUserInput(textToVerify, errorMessage, _testSetupDataSet, 1, 17)

		If Nothing IsNot errorMessage Then
			MessageBox.Show(errorMessage, MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
		Else
			' Only a value that passed validation reaches _ambTemp, and the status label shows it
			' in the preferred unit.
			_ambTemp = temp
			Dim shownTemp As String = _ambTemp.ToString()

			If CInt(Int(UI.SystemPreferences.SystemPrefs(0).SpecialTempDisplay)) = 1 Then
				shownTemp = Global.belmemex.util.General.ConvertCelsiusToFahrenheit(Convert.ToDouble(_ambTemp.ToString())).ToString()
			End If
			LabelStatus.Text = MultiLang.Translate("Temperature Changed to:") & shownTemp & "°"
		End If

		' This runs in both branches, so the textbox is always rewritten from temp in the display
		' unit, even after an error message.
		Select Case CInt(Int(UI.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
			Case 0
				tboxTemp.Text = temp.ToString
			Case 1
				tboxTemp.Text = Global.belmemex.util.General.ConvertCelsiusToFahrenheit(Convert.ToDouble(temp.ToString)).ToString
			Case Else
				tboxTemp.Text = temp.ToString
		End Select
	End Sub
	' Returns value of Ambient temperature based on User's Preference
	Private Function getPreferredTemperatureValue() As String
		' The stored value is returned unchanged for setting 0 or any other value than 1.
		Dim temp As String = _ambTemp.ToString()
		Try
			Select Case CInt(Int(UI.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
				Case 0
				Case 1
					' Any exception while reading the preference or converting is swallowed, so
					' the caller then gets the unconverted _ambTemp string.
					temp = Global.belmemex.util.General.ConvertCelsiusToFahrenheit(Convert.ToDouble(temp)).ToString()
			End Select

		Catch ex As Exception

		End Try
		Return temp
	End Function
	' Disable all fields that have belmemex_as_nc_type_id = 32 - custom parameters
	Private Sub DisableCustomParameterFields()
		gbTemp.Enabled = False
		gbVoltage.Enabled = False
	End Sub
	Private Sub EnableCustomParameterFields()
		' Removing each handler before adding it keeps exactly one subscription, however often
		' this is called; RemoveHandler on a handler that is not attached does nothing.
		gbTemp.Enabled = True
		RemoveHandler tboxTemp.LostFocus, AddressOf tboxTemp_LostFocus
		RemoveHandler tboxTemp.KeyUp, AddressOf tboxTemp_KeyUp
		AddHandler tboxTemp.LostFocus, AddressOf tboxTemp_LostFocus
		AddHandler tboxTemp.KeyUp, AddressOf tboxTemp_KeyUp

		gbVoltage.Enabled = True
	End Sub

	Private Sub tboxTemp_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim enteredTemp As String = ""

		' The box holds text in the display unit, so with setting 1 it is turned back to Celsius
		' before validation, mirroring the conversion in VerifyTemperature.
		Select Case CInt(Int(UI.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
			Case 0
				enteredTemp = tboxTemp.Text
			Case 1
				enteredTemp = Global.belmemex.util.General.ConvertFahrenheitToCelsius(tboxTemp.Text)
			Case Else
				enteredTemp = tboxTemp.Text
		End Select

		VerifyTemperature(enteredTemp)
	End Sub
	Private Sub tboxTemp_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		' Moving focus off the box raises LostFocus, so pressing Enter triggers the same
		' validation as leaving the field.
		If e.KeyCode = Keys.Enter Then SelectNextControl(tboxTemp, True, True, False, True)
	End Sub

	Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			' The selection is one row by four columns from column 0, moved up from the anchor
			' row; on row 0 nothing changes.
			Dim i As Integer = DataGrid.ActiveSheet.Models.Selection.AnchorRow
			If i > 0 Then DataGrid.ActiveSheet.Models.Selection.SetSelection((i - 1), 0, 1, 4)
		Catch ex As Exception
			Debug.DisplayError(ex, "")
		End Try
	End Sub
	Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			Dim i As Integer = DataGrid.ActiveSheet.Models.Selection.AnchorRow
			' On an empty sheet last is -1, so the selection never moves; on the final row it
			' stays put.
			Dim last As Integer = DataGrid.ActiveSheet.Rows.Count - 1
			If i < last Then DataGrid.ActiveSheet.Models.Selection.SetSelection((i + 1), 0, 1, 4)
		Catch ex As Exception
			Debug.DisplayError(ex, "")
		End Try
	End Sub
	Private Sub btnRetest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		' The row passed on is the selection anchor that the up and down buttons move.
		Retest(DataGrid.ActiveSheet.Models.Selection.AnchorRow)
	End Sub

	Private Sub SetAllStatusFlagsToIncomplete()
		' Every status flag gets the same value 1, including each of the three slots of the
		' per-phase resistance and inductance arrays.
		_resDataStatus = 1
		StandardCorrResDataStatus = 1
		_capDataStatus = 1
		_resValsDataStatus(0) = 1
		_resValsDataStatus(1) = 1
		_resValsDataStatus(2) = 1
		_indValsDataStatus(0) = 1
		_indValsDataStatus(1) = 1
		_indValsDataStatus(2) = 1
		_aveIndDataStatus = 1
		_resImblDataStatus = 1
		_indImblDataStatus = 1
		_corrRes12DataStatus = 1
	End Sub

	''' <summary>
	''' HealthRGBColor is a ByRef String, so the integer from convertRGBStringToInteger is handed
	''' back to the caller as text.
	''' </summary>
	Private Sub SetAllActiveSelectionGlobals(ByRef HealthRGBColor As String)
		_assetSiteId = UI.activeSelection.asset.asset_org_site
		_assetUUID = UI.activeSelection.asset.asset_UUID
		_assetName = UI.activeSelection.Asset.name
		_agentName = UI.activeSelection.agent.agent_name
		_assetLocation = UI.activeSelection.asset.asset_location
		_belmemexAssetSectionName = UI.activeSelection.test.belmemex_as_sect_name
		_belmemexTechClassName = UI.activeSelection.test.belmemex_class_name
		' _belmemexAssetTypeID set here is the key AutoTestConfiguration uses to look up the
		' section in MCEAuto.xml.
		_belmemexAssetTypeID = UI.activeSelection.asset.belmemex_as_type_id
		_belmemexAssetSectionId = UI.activeSelection.test.belmemex_as_sect_id
		_testTypeId = UI.activeSelection.test.test_type_id
		_healthName = UI.activeSelection.asset.belmemex_health_name
		HealthRGBColor = Global.belmemex.util.General.convertRGBStringToInteger(UI.activeSelection.asset.lc_color_code)
		_healthLevelID = UI.activeSelection.asset.lc_health_level_id
	End Sub

	Private Function AutoTestConfiguration() As Boolean
		Dim DTS As DataSet = New DataSet("New DataSet")
		' The file is read from a Req folder beside the assembly location.
		Dim XMLFilePath As String = Path.Combine(AssemblyLocation, "Req", "MCEAuto.xml")

		DTS.ReadXml(XMLFilePath)

		' Indexing (0) throws if no row in the "test" table matches the asset type, and the first
		' match wins if several do.
		_belmemexAssetSectionId = DTS.Tables("test").Select("belmemex_as_type_id = '" & _belmemexAssetTypeID & "'")(0).Item("pdmaassetsectionid")
		Dim ds As DataSet = PdO.getBelmeMexTechSummaryByAssetList(_assetUUID, True)

		' check to see if asset section, tech class set and test_type are listed in database path
		Dim filter As String = String.Format("test_type_id='{0}' AND belmemex_as_sect_id='{1}'", 17, _belmemexAssetSectionId)
		Dim row As DataRow() = ds.Tables("q_belmemex_tech_summary_by_asset_id").Select(filter)

		' Exactly one matching row is required; with zero or several the user sees an error and
		' Exit Function returns the default False.
		If row.Length = 1 Then
			Dim rw As DataRow = row(0)

			' The database row then overwrites the test type, section id, class name and section
			' name taken earlier.
			_testTypeId = rw.Item("test_type_id")
			_belmemexAssetSectionId = rw.Item("belmemex_as_sect_id")
			_belmemexTechClassName = rw.Item("belmemex_class_name")
			_belmemexAssetSectionName = rw.Item("belmemex_as_sect_name")
			rw = Nothing
		Else
			MessageBox.Show(MultiLang.Translate("An error occurred while setting up the selected test."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
			Debug.WriteLine("ERROR: StandardTest.vb FormInitialize - there were 0 or more than 1 rows when selecting the asset variables")
			Exit Function
		End If

		' Check Number of locations available 
		If UI.getComponentRef("AssetManager").methodinterface("showTestLocSelection", New Object() {_testSetupDataSet, _testTypeId, True}) = False Then
			AutoTestConfiguration = False
		Else
			DisableCustomParameterFields()
			AutoTestConfiguration = True
		End If
	End Function


	Private Sub GetMotorSectionType(ByVal BelmemexAssetSectionId As Integer)
		' Each section type has two ids, for example 1 and 17 both give InductionStator; an id not
		' listed leaves _motorSectionType unchanged.
		Select Case BelmemexAssetSectionId
			Case 1, 17 'ComponentInductionStatorSingleWindingPai, ComponentInductionStatorVi
				_motorSectionType = MotorSectionType.InductionStator
			Case 2, 18 'ComponentSynchronousMachineStatorVi, ComponentSynchronousMachineStatorPai
				_motorSectionType = MotorSectionType.SyncStator
			Case 3, 19 'ComponentSynchronousMachineFieldVi, ComponentSynchronousMachineFieldPai
				_motorSectionType = MotorSectionType.SyndField
			Case 4, 20 'ComponentDcCharacteristicsArmatureVi, ComponentDcCharacteristicsArmaturePai
				_motorSectionType = MotorSectionType.DCArmature
			Case 5, 21 'ComponentDcCharacteristicsFieldVi, ComponentDcCharacteristicsFieldPai
				_motorSectionType = MotorSectionType.DCField
			Case 6, 22 'ComponentMotorWindRotorVi, ComponentMotorWindRotorPai
				_motorSectionType = MotorSectionType.WoundRotor
			Case 7, 23 'ComponentWoundRotorResistorBank
				_motorSectionType = MotorSectionType.WoundResisterBank
			Case 8, 24 'ComponentMotorWindStatorVi, ComponentMotorWindStatorPai
				_motorSectionType = MotorSectionType.WoundStator
			Case 25, 26 'ComponentDcCharacteristicsSeriesVi, ComponentDcCharacteristicsSeriesPai
				_motorSectionType = MotorSectionType.DCSeries
			Case 27, 28 'ComponentDcCharacteristicsInterpolesVi, ComponentDcCharacteristicsInterpolesPai
				_motorSectionType = MotorSectionType.DCInterpoles
		End Select
	End Sub

	Private Sub SetGlobalDateTimeVariables(ByVal DT As Date)
		_displayDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(DT)
		' The same date is converted twice for GMT, once with the current test type and once with
		' the fixed type 2 for the PI fields.
		_gmtDateTime = Global.belmemex.util.General.convertTestDateTime(DT, _testTypeId)
		_PIDisplayDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(DT)
		_PIGMTDateTime = Global.belmemex.util.General.convertTestDateTime(DT, 2)
	End Sub

	Private Sub SetTestTypeId(ByVal SectionType As MotorSectionType)
		' Several section types share a test type, such as 5 for the stator and wound-rotor types
		' and 7 for all DC types; an unlisted type leaves _testTypeId unchanged.
		Select Case SectionType
			Case MotorSectionType.InductionStator
				_testTypeId = 5
			Case MotorSectionType.SyncStator
				_testTypeId = 5
			Case MotorSectionType.SyndField
				_testTypeId = 6
			Case MotorSectionType.DCArmature
				_testTypeId = 7
			Case MotorSectionType.DCField
				_testTypeId = 7
			Case MotorSectionType.WoundRotor
				_testTypeId = 5
			Case MotorSectionType.WoundResisterBank
				_testTypeId = 8
			Case MotorSectionType.WoundStator
				_testTypeId = 5
			Case MotorSectionType.DCSeries
				_testTypeId = 7
			Case MotorSectionType.DCInterpoles
				_testTypeId = 7
		End Select
	End Sub

	Private Sub GetLowLimitResistanceDefinition(ByVal test_setup As DataSet, ByVal ActualTestTypeID As Integer)
		' _belmemexAssetSectionId must already be set. The first matching row wins, and with none
		' the default 1.5 is used.
		Dim dr() As DataRow = test_setup.Tables("q_belmemex_ts_num_data_by_asset").Select( _
			"belmemex_as_sect_id = '" & _belmemexAssetSectionId & "' and test_type_id = '" & ActualTestTypeID & "' and ts_nc_id = '14'")
		If dr.Length = 0 Then
			_defLowLimResis = 1.5F
		Else
			_defLowLimResis = dr(0).Item("data_value")
		End If
	End Sub

	''' <summary>
	''' Unlike the other lookups, this result goes back through the ByRef argument instead of a
	''' field; with no matching row it is 2, otherwise the first row's data_value.
	''' </summary>
	Private Sub GetTempLowLimitShutOff(ByVal test_setup As DataSet, ByRef TempLowLimShutOff As Integer, ByVal ActualTestTypeID As Integer)
		Dim dr() As DataRow = test_setup.Tables("q_belmemex_ts_num_data_by_asset").Select( _
			"belmemex_as_sect_id = '" & _belmemexAssetSectionId & "' and test_type_id = '" & ActualTestTypeID & "' and ts_nc_id = '11'")
		If dr.Length = 0 Then
			TempLowLimShutOff = 2
		Else
			TempLowLimShutOff = dr(0).Item("data_value")
		End If
	End Sub

	Private Sub GetSelectedVoltage(ByVal test_setup As DataSet, ByVal ActualTestTypeID As Integer)
		Dim dr() As DataRow = test_setup.Tables("q_belmemex_ts_num_data_by_asset").Select( _
				"belmemex_as_sect_id = '" & _belmemexAssetSectionId & "' and test_type_id = '" & ActualTestTypeID & "' and ts_nc_id = '15'")
		' With no setup row the voltage defaults to 500, the figure then shown in the start-test
		' confirmation.
		If dr.Length = 0 Then
			_selectedVoltage = 500
		Else
			_selectedVoltage = dr(0).Item("data_value")
		End If
	End Sub

	Private Sub GetTestFrequency(ByVal test_setup As DataSet, ByVal ActualTestTypeID As Integer)
		Dim dr() As DataRow = test_setup.Tables("q_belmemex_ts_num_data_by_asset").Select( _
				"belmemex_as_sect_id = '" & _belmemexAssetSectionId & "' and test_type_id = '" & ActualTestTypeID & "' and ts_nc_id = '18'")
		' Missing setup data gives a default frequency of 1200; otherwise the first matching row's
		' data_value is used.
		If dr.Length = 0 Then
			_testFreq = 1200
		Else
			_testFreq = dr(0).Item("data_value")
		End If
	End Sub

	Private Sub AddNamePlateToPanel(ByVal m_dsAssetSummary As DataSet)
		Dim nmPanel As Panel = Global.belmemex.util.Spreads.CreateNamePlatePanel(UI, m_dsAssetSummary, True, False, True, Nothing, True, Nothing)
		' The first child control of the created panel is kept as _gridNamePlate before the panel
		' is docked to fill PanelNamePlate.
		_gridNamePlate = nmPanel.Controls(0)
		PanelNamePlate.Controls.Add(nmPanel)
		nmPanel.Dock = DockStyle.Fill
	End Sub
	Private Sub CalculateScaleFactor(ByVal m_dsAssetSummary As DataSet)
		' Each of the three values comes from the first row with its nc type id (9, 8, 10); a
		' missing row makes (0) throw.
		Dim rv As Single = CType(m_dsAssetSummary.Tables(0).Select("belmemex_as_nc_type_id = '9'")(0)("data_value"), Single)
		Dim rc As Single = CType(m_dsAssetSummary.Tables(0).Select("belmemex_as_nc_type_id = '8'")(0)("data_value"), Single)
		Dim rf As Single = CType(m_dsAssetSummary.Tables(0).Select("belmemex_as_nc_type_id = '10'")(0)("data_value"), Single)

		ClsCalc.CalcScalingFactor(_scaleFactor, rv, rc, rf)
	End Sub

	Private Sub SetGlobalBelmemexMlocTypeIds()
		' These ids are fixed for each measurement, and the per-phase arrays use the same
		' three-slot layout as the status arrays set in SetAllStatusFlagsToIncomplete.
		_belmemexMlocTypeID_Res = 50
		_belmemexMlocTypeID_CorrRes = 15
		_belmemexMlocTypeID_Cap = 88
		_belmemexMlocTypeID_ResPHtoPH(0) = 29
		_belmemexMlocTypeID_ResPHtoPH(1) = 117
		_belmemexMlocTypeID_ResPHtoPH(2) = 118
		_belmemexMlocTypeID_IndPHtoPH(0) = 38
		_belmemexMlocTypeID_IndPHtoPH(1) = 119
		_belmemexMlocTypeID_IndPHtoPH(2) = 120
		_belmemexMlocTypeID_AveInd = 7
		_belmemexMlocTypeID_ResImbl = 4
		_belmemexMlocTypeID_IndImbl = 3
		_belmemexMlocTypeID_CorrRes12 = 46
	End Sub

	Private Function PreTestMessagePopUps() As Boolean
		' True means the user declined and the test must not start; False means continue.
		PreTestMessagePopUps = False

		' IF this is Simulated data help Win 15225
		If UI.ActiveSelection.isPractice Then
			' The practice-mode notice is only informational and never stops the test.
			MessageBox.Show(MultiLang.Translate("Simulated data will be captured in practice mode."), MultiLang.Translate("Practice Mode"), MessageBoxButtons.OK, MessageBoxIcon.Information)
		End If

		Dim response As DialogResult = MessageBox.Show(MultiLang.TranslateFormat("You are about to apply {0} volts to the circuit. Do you wish to continue?", _selectedVoltage), MultiLang.Translate("Start Test"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
		' On No the form is put back to its idle state, with controls, test button, menus and the
		' temperature and voltage groups enabled again, before returning True.
		If response = Windows.Forms.DialogResult.No Then
			ClsUtil.EnableX(Me)
			DisplayTestButton(True)
			EnableMenus()
			EnableCustomParameterFields()
			PreTestMessagePopUps = True
		End If
	End Function

	Private Sub StartTest()
		Dim TestName As String = ""

		' Auto tests get a translated fixed name; otherwise the active selection's test name is
		' used, and the last three arguments are always empty.
		If _doAutoTest Then
			TestName = MultiLang.Translate("MCE Auto")
		Else
			TestName = UI.ActiveSelection.test.test_name
		End If
		_MCERun.StartTest(AssemblyLocation, _assetUUID, TestName, _assetName, "", "", "")
	End Sub

#End Region

End Class
End Namespace
