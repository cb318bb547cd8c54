' Builds the form and provides setters that store external references, the assembly location, the
' site code and the open-form data into the form's fields, so callers should set them after
' construction. It also holds default colors for user input, errors and non-editable cells. Search
' criteria start empty or unrestricted, with search-all on and match-all off.
Imports CostAnalysis.belmemex.costanalysis.classlibrary
Imports FarPoint.Win.Spread

Namespace belmemex.costanalysis
Partial Public Class FormCostAnalysis
    Inherits Form

    ''' <summary>
    ''' Builds the designer controls; no other setup happens here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public WriteOnly Property setLocation As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo_ref As Object)
        pdo = pdo_ref
    End Sub

    Public Sub setUiRef(ByRef ui_form As Form)
        ui = ui_form
    End Sub

    ''' <summary>
    ''' Sets the same ui field as setUiRef, but accepts any Object, so the value is not required to
    ''' be a Form.
    ''' </summary>
    Public Sub SetUIReference(ByRef ui_ref As Object)
        ui = ui_ref
    End Sub

    Public WriteOnly Property setReportRef As Object
        Set(value As Object)
            Report = value
        End Set
    End Property

    Private _tboxBackColor_userInputvalue As Color = Color.Moccasin
    Private _defaultErrorColor As Color = Color.OrangeRed
    Private _defaultNPColor As Color = Color.Bisque
    Private _defaultESTColor As Color = Color.Moccasin
    Private _defaultNoEditColor As Color = SystemPens.GradientInactiveCaption.Color

    Private _valuesList As New List(Of Object)

    Public WriteOnly Property setSiteCode As String
        Set(value As String)
            _siteCode = value
        End Set
    End Property

    Public Sub setOpenFormData(ByRef open_form_data As OpenFormData)
        openFormData = open_form_data
    End Sub

    Private _gmtEventSearch As String = ""
    Private _dateSearchTypeSearch As Integer = 0
    Private _matchAllSearch As Boolean = False
    Private _searchAllSearch As Boolean = True
    Private _belmemexAsTypeIdSearch As String = ""
    Private _serialNumberSearch As String = ""
    Private _modelNumberSearch As String = ""
    Private _lcManuIdSearch As String = ""
    Private _belmemexAsSectIdSearch As String = ""
    Private _testTypeIdSearch As String = ""

    Private _replacementTabHasBeenClicked As Boolean = False
End Class
End Namespace
