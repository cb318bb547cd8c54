Imports belmemex.util
Namespace belmemex.costanalysis
''' <summary>
''' Singleton that keeps the ui, data and report references and passes them to each new form.
''' </summary>
Public Class CostAnalysisInterface
    Private componentID As Short = "1"

    ' references to data handler, ui, and report builder
    Private pdo      ' reference to data handler
    Private ui            ' reference to user interface
    Private report        ' reference to report generator
    ' references to form 
    Private child As FormCostAnalysis
    Public openFormData As OpenFormData = OpenFormData.GetInstance()

    ' singleton instance
    Private Shared myInstance As CostAnalysisInterface
    Friend assemblyLocation As String

    ''' <summary>
    ''' The first call creates the instance. Later calls return the same one, so set references stay
    ''' until they are replaced.
    ''' </summary>
    Friend Shared Function GetInstance() As CostAnalysisInterface
        If myInstance Is Nothing Then myInstance = New CostAnalysisInterface
        Return myInstance
    End Function

    ' set assembly location 
    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set
    End Property


    ' set reference to data handler 
    Public Sub setpdoRef(ByRef pdo As Object)
        Me.pdo = pdo
    End Sub

    ' set reference to user interface 
    Public Sub setUiRef(ByRef UI As Object)
        Me.ui = UI
    End Sub
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal Value As Object)
            Me.report = Value
        End Set
    End Property


    ' handles form creation
    Friend Sub initFormCostAnalysis()
        ' Each call builds a new form. The child field keeps only the latest one.
        child = New FormCostAnalysis
        ui.addform(child)
        With child
            .SetUIReference(ui)
            .setpdoRef(pdo)
            .setReportRef = report
            .setLocation = assemblyLocation
            .setOpenFormData(openFormData)
            .formInitialize()
            ' The form is registered under its hash code only after formInitialize.
            openFormData.addForm(child.GetHashCode(), CostAnalysis.name, child)

            .Show()
            ' This runs after Show, so the form is already visible when missing nameplate data is
            ' handled.
            .HandleExistingNameplateMissingData(child.CAO.ExistingAsset, ui.activeSelection.asset.asset_UUID)
            .refreshAssetInformationTab()
        End With
    End Sub
End Class
End Namespace
