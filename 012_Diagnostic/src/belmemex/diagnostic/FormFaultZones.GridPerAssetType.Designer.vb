Namespace belmemex.diagnostic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFaultZones
    Inherits ClsFormControlUtil

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    Friend WithEvents gridACFaultZone As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridACFaultZone_Sheet1 As FarPoint.Win.Spread.SheetView

    Friend WithEvents gridACGeneratorFaultZone As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridACGeneratorFaultZone_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents gridSyncFaultZone As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridSyncFaultZone_Sheet1 As FarPoint.Win.Spread.SheetView

    Friend WithEvents gridSyncGeneratorFaultZone As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridSyncGeneratorFaultZone_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents gridWoundFaultZone As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridWoundFaultZone_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents gridDCFaultZone As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridDCGeneratorFaultZone As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridDCGeneratorFaultZone_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents gridDCFaultZone_Sheet1 As FarPoint.Win.Spread.SheetView

End Class
End Namespace
