' Holds part of the state of a Windows form for cost analysis: host objects typed as Object, asset
' and database identifiers, search and asset DataSets, two cost analysis assets, a rounding table
' and event-wired controls. The class is Partial, so its other parts share these fields. Nothing
' here assigns a value, so each reference field starts as Nothing until other code sets it.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Imports CostAnalysis.belmemex.costanalysis
Imports CostAnalysis.belmemex.costanalysis.FormCostAnalysisHelper
Namespace belmemex.costanalysis
Partial Public Class FormCostAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared as Object, so users must cast these or rely on late binding, and a wrong type shows
    ''' up only at run time.
    ''' </summary>
    Protected pdo As Object
    Protected ui As Object
    Protected Report As Object
    Protected openFormData As OpenFormData

    ''' <summary>
    ''' Public field, so code outside the form can read or replace the object at any time.
    ''' </summary>
    Public CAO As CostAnalysisObject

    Friend assemblyLocation As String
    ''' <summary>
    ''' One statement declares five strings, each Nothing until assigned; Friend exposes them to the
    ''' whole assembly.
    ''' </summary>
    Friend _fAsDBSite, _fAsDBId, _fAsTypeCode, _fAssetOrgSite, _fAssetUUID As String

    'Purpose: Create a single copy of the color used for every tbox_userinput tbox_Rep tbox whose value
    'Because I'm changing the back color and text color everytime a radio button is clicked


    'Set Report Data
    ''' <summary>
    ''' ArrayList stores items as Object. Each item read back needs a cast, and a wrong type shows
    ''' up as InvalidCastException at the read, not at the Add.
    ''' </summary>
    Private _searchCriteriaList As ArrayList
    Private _nameplateColumnList As ArrayList


    Private _belmemexAsSectId As String
    Private _siteCode As String

    ''' <summary>
    ''' Each DataSet starts as Nothing, so a read before assignment throws NullReferenceException.
    ''' </summary>
    Private _searchResultsDS As DataSet
    Private _dsSearchTemplate As DataSet
    Private _assetDS As DataSet

    Private _refSearchResult As Object


    ''' <summary>
    ''' Two separate instances of the same asset type, held side by side.
    ''' </summary>
    Private _EAsset As CostAnalysisAsset
    Private _RAsset As CostAnalysisAsset

    ''' <summary>
    ''' Keys and values are stored as Object; looking up a missing key returns Nothing instead of
    ''' throwing.
    ''' </summary>
    Private _roundingHash As Hashtable

    ''' <summary>
    ''' With WithEvents, a Handles clause follows whichever control the field holds, so assigning a
    ''' new control moves its handlers to it.
    ''' </summary>
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents tbox_interestRate As System.Windows.Forms.TextBox
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents gbox_conditionCode As System.Windows.Forms.GroupBox
    Friend WithEvents btn_copyExisitingNameplate As System.Windows.Forms.Button
    Friend WithEvents tbox_RepMtr_speed As System.Windows.Forms.TextBox
    Friend WithEvents tbox_RepMtr_fullLoadAmps As System.Windows.Forms.TextBox
    Friend WithEvents tbox_RepMtr_kilowatts As System.Windows.Forms.TextBox
    Friend WithEvents tbox_RepMtr_horsePower As System.Windows.Forms.TextBox
    Friend WithEvents tbox_RepMtr_voltage As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents tp_energyValues As System.Windows.Forms.TabPage
    Friend WithEvents gbox_ExistingEnergyPrices As System.Windows.Forms.GroupBox
    Friend WithEvents tbox_energy_energyPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents tbox_energy_peakDemandMonths As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents tbox_energy_monthlyDemand As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents lblConditionStatus As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents btnLoadDefaultEnergyProfile As System.Windows.Forms.Button
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnResetAssetInfo As System.Windows.Forms.Button
    ''' <summary>
    ''' Despite its name, this field is a Button control, not a method.
    ''' </summary>
    Friend WithEvents RunRepAssetCalculations As System.Windows.Forms.Button
    Friend WithEvents btnCalculate As System.Windows.Forms.Button


End Class

End Namespace
