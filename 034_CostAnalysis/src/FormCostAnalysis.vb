Imports System.Data.OleDb
Imports Configuration
Imports FarPoint.Win.Spread
Imports System.Math
Partial Class FormCostAnalysis
    Inherits System.Windows.Forms.Form

End Class
