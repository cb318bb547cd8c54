' Pairs an existing and a replacement CostAnalysisAsset and writes bottom-line figures into
' AccountingInfo. RunBottomLineCostAnalysisCalculations reads each asset's
' Accounting.TotalAnnualEnergyCost, which CostAnalysisAsset.RunEnergyCalculations sets, so that
' should run on both assets first.
Option Explicit On
Option Strict On

Imports belmemex.util

Namespace belmemex.costanalysis
'''** Class: CostAnalysisObject
'''** Description:
'''** Notes:
'''** Modification: New class 06/22/13
Public Class CostAnalysisObject
    Public ExistingAsset As New CostAnalysisAsset
    Public ReplacementAsset As New CostAnalysisAsset
    Public AccountingInfo As New AccountingMinor

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the passed references, not copies, so later changes to either asset show up here.
    ''' </summary>
    Public Sub New(ByRef EAsset As CostAnalysisAsset, ByRef RAsset As CostAnalysisAsset)
        ExistingAsset = EAsset
        ReplacementAsset = RAsset
        AccountingInfo = New AccountingMinor
    End Sub

    'Calculates Accounting Data for CostAnalyses
    Public Sub RunBottomLineCostAnalysisCalculations()
        Try
            AccountingInfo.AnnualSavings = calcAnnualEnergySavings(ExistingAsset.Accounting.TotalAnnualEnergyCost, ReplacementAsset.Accounting.TotalAnnualEnergyCost)
        Catch e As Exception
            ' If the savings step fails, CostDifference is left as it was.
            Exit Sub
        End Try
        Try
            AccountingInfo.CostDifference = ReplacementAsset.Accounting.TotalCost - ExistingAsset.Accounting.TotalCost
        Catch e As Exception
            System.Diagnostics.Trace.TraceError("CostDifference could not be calculated: " & e.ToString())
        End Try

    End Sub
End Class
End Namespace
