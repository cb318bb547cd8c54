Option Explicit On
Option Strict On

Imports belmemex.util

Namespace belmemex.costanalysis
'''** Class: CostAnalysisAsset
'''** Description:
'''** Notes:
'''** Modification: New class 06/22/13
Public Class CostAnalysisAsset
    Implements ICloneable
    ''' <summary>
    ''' These three are created per asset and owned by it.
    ''' </summary>
    Public Asset As New AssetInfo
    Public EnergyProfile As New EnergyProfile
    Public Accounting As New Accounting

    'Clone Function for copying an asset
    Public Function Clone() As Object Implements ICloneable.Clone
        ' Only Asset is copied. The clone gets a new, default EnergyProfile and Accounting.
        Dim assetout As New CostAnalysisAsset
        assetout.Asset = CType(Asset.Clone, AssetInfo)
        Return assetout
    End Function

    'Calculates Energy Data for assets
    Public Sub RunEnergyCalculations(ByVal Nameplate As Boolean)
        ' Nameplate = True costs the motor at its rated input. False uses the measured input.
        Dim values As AssetValues = Nothing
        'Chooses which type of values to perform the calculations on
        If Nameplate Then
            values = Asset.NameplateValues
        Else
            values = Asset.MeasuredValues
        End If
        'Actual calculations of Energy data
        Try
            Try
                ' If any step fails, the inner Catch returns. The fields already assigned keep
                ' their new values and the rest keep their old ones.
                Accounting.AnnualEnergyUsage = calcAnnualEnergyUsage(EnergyProfile.HoursYear, values.TotalInputKW, 1)
                Accounting.AnnualDemandCharges = calcAnnualDemandCharges(values.TotalInputKW, EnergyProfile.MonthlyDemand, _
                                                                          EnergyProfile.PeakDemandMonths, 1)
                ' This must run after the two lines above, because it reads their results.
                Accounting.TotalAnnualEnergyCost = calcTotalAnnualEnergyCost(Accounting.AnnualEnergyUsage, EnergyProfile.EnergyPrice, _
                                                                           Accounting.AnnualDemandCharges)

            Catch e As Exception
                Return
            End Try
        Catch e As Exception

        End Try
    End Sub
End Class
End Namespace
