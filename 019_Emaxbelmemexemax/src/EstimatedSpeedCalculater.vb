Option Strict Off
Option Explicit On

Public Class EstimatedSpeedCalculater

	Public Sub Speed(ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData)

		Try

			'***********************************************************************************************************************
			' This function will calculate the estimated speed
			
			' Do not calculate if the percent full load is not a positive number

			If active_test_data.power.PercentFullLoadHP <= 0 Then
				active_test_data.power.EstimatedSpeed = 0
				Exit Sub
			End If

			Dim pole As Single = EmaxCalculations.NPPoles(active_test_data.com.m_NPFrequency, active_test_data.com.m_NPSpeed, active_test_data.com.m_Mode)
			Dim syncSpeed As Double = EmaxCalculations.SyncSpeed(active_test_data.power.CarrierFreq, pole, active_test_data.com.m_Mode)
			Dim slipSpeed As Double
			' -1 is written when the pole count is not positive; 0 is written for a non-positive
			' load.
			Dim estimatedSpeed As Double = -1

			If pole > 0 Then
				' Calculation should include the NP speed
				slipSpeed = (active_test_data.power.PercentFullLoadHP - 25) * (syncSpeed - active_test_data.com.m_NPSpeed) / 75
				' Slip scales linearly from zero at 25% load to sync minus nameplate speed at
				' 100%. With sync 1800, nameplate 1750 and 61% load, slip is 36 * 50 / 75 = 24,
				' giving 1776 rpm. Below 25% the slip turns negative, so the estimate is held one
				' rpm under sync.
				If (slipSpeed < 0) Then
					estimatedSpeed = syncSpeed - 1
				Else
					estimatedSpeed = syncSpeed - slipSpeed
				End If
			End If

			active_test_data.power.EstimatedSpeed = estimatedSpeed


			'************************************************************************************************************************

		Catch exc As Exception
			' If the exception comes before the final assignment, EstimatedSpeed keeps whatever it
			' held before.
			Debug.DisplayError(exc, "Empty Exception Handler")
		End Try

	End Sub

	''' <summary>
	''' Same interpolation as Speed, driven by percent full-load amps instead of horsepower.
	''' </summary>
	Public Sub FullLoadAmpSpeed(ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData)

		Try

			'***********************************************************************************************************************
			' This function will calculate the estimated speed
			'***********************************************************************************************************************

			' Do not calulate if the percent full load is not a positive number

			If active_test_data.power.PercentFullLoadAmp <= 0 Then
				active_test_data.power.EstimatedSpeed = 0
				Exit Sub
			End If

			Dim pole As Single = EmaxCalculations.NPPoles(active_test_data.com.m_NPFrequency, active_test_data.com.m_NPSpeed, active_test_data.com.m_Mode)
			Dim syncSpeed As Double = EmaxCalculations.SyncSpeed(active_test_data.power.CarrierFreq, pole, active_test_data.com.m_Mode)
			Dim slipSpeed As Double
			Dim estimatedSpeed As Double = -1

			If pole > 0 Then
				' Calculation should include the NP speed
				slipSpeed = (active_test_data.power.PercentFullLoadAmp - 25) * (syncSpeed - active_test_data.com.m_NPSpeed) / 75
				If (slipSpeed < 0) Then
					estimatedSpeed = syncSpeed - 1
				Else
					estimatedSpeed = syncSpeed - slipSpeed
				End If
			End If

			active_test_data.power.EstimatedSpeed = estimatedSpeed


			'************************************************************************************************************************

		Catch exc As Exception
			Debug.DisplayError(exc, "Empty Exception Handler")
		End Try

	End Sub

	Public Sub SlipSpeed(ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData)

		Dim pole As Single = EmaxCalculations.NPPoles(active_test_data.com.m_NPFrequency, active_test_data.com.m_NPSpeed, active_test_data.com.m_Mode)
		Dim syncSpeed As Single = EmaxCalculations.SyncSpeed(active_test_data.power.CarrierFreq, pole, active_test_data.com.m_Mode)
		Dim outputHp As Double = active_test_data.com.vType.OutputHP_78
		Dim nPHp As Double = active_test_data.com.m_NPHP

		' Slip scales with output over nameplate horsepower. Sync 1800, nameplate 1750 and 50 of
		' 100 HP give 1800 - 50 * 0.5 = 1775.
		active_test_data.power.EstimatedSpeed = syncSpeed - (syncSpeed - active_test_data.com.m_NPSpeed) * (outputHp / nPHp)

		' Zero or negative output power, a nameplate speed at or above sync, or a nameplate
		' horsepower of zero ends up here and reports 0.
		If nPHp = 0 OrElse active_test_data.power.EstimatedSpeed >= syncSpeed Then
			active_test_data.power.EstimatedSpeed = 0
		End If

	End Sub

End Class
