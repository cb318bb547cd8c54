Imports belmemex.util
Namespace belmemex.mce
Partial Class StandardTest
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents BtnExit As System.Windows.Forms.Button
    Friend WithEvents tboxTemp As System.Windows.Forms.TextBox
    Friend WithEvents cboxVoltage As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents gbVoltage As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents gbTemp As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RTGTimer As System.Windows.Forms.Timer
    Friend WithEvents ConditionCodeControl1 As Global.belmemex.util.healthLevelControl
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents lblTestProgress As System.Windows.Forms.Label
    Friend WithEvents ButtonTest As System.Windows.Forms.Button
    Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
    Friend WithEvents DataGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents DataGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ButtonStop As System.Windows.Forms.Button
    Friend WithEvents TestText As System.Windows.Forms.ListBox
    Friend WithEvents Chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents tmrTestTime As System.Windows.Forms.Timer
    Friend WithEvents tmrAutoButton As System.Windows.Forms.Timer
    Friend WithEvents lblIndvTests As System.Windows.Forms.Label
    Friend WithEvents lblTotalTest As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
End Namespace
