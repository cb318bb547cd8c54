' Defines the state and control fields of a Windows Forms report designer window; the rest of the
' class is declared elsewhere. Typed and late-bound properties let other code read or replace the
' report selection, report details, current selection and preview flag. Private flags hold the
' toolbar mode, the combo-box state and the load state. setUIRef registers the form with a
' late-bound owner object. Dispose releases the component container before the base form tears
' down its window.
#Region "Imports"

Imports System.Drawing.Printing
Imports DotNetMagic.Core
Imports Crownwood.DotNetMagic.Common
Imports System.ComponentModel
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports GrapeCity.ActiveReports.Viewer.Win
Imports GrapeCity.ActiveReports.Export.Html.Section
Imports belmemex.util


#End Region
Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits System.Windows.Forms.Form


#Region "Public Properties"
    ''' <summary>
    ''' Held as Object, so calls through it are resolved at runtime by late binding.
    ''' </summary>
    Private _uiRef As Object
    ''' <summary>
    ''' Stores the owner and then calls its addform with this form; the owner must expose addform or
    ''' the call fails at runtime. The parameter is never reassigned, so ByRef has no visible
    ''' effect.
    ''' </summary>
    Public Sub setUIRef(ByRef ui_ref As Object)
        _uiRef = ui_ref
        ui_ref.addform(Me)
    End Sub


    ''' <summary>
    ''' Strongly typed accessor over _formReportSelection, which is a separate field from the
    ''' Object-typed _ReportSelection behind ReportSelection.
    ''' </summary>
    Public Property FormReportSelection() As ReportSelection
        Get
            Return _formReportSelection
        End Get
        Set(value As ReportSelection)
            _formReportSelection = value
        End Set
    End Property
#End Region

#Region "Private Properties"
    ''' <summary>
    ''' Backs PrintPreviewOnly; defaults to the full designer rather than preview only.
    ''' </summary>
    Private _printPreviewOnly As Boolean = False
    Private _reportFromDesigner As Boolean = False
    ''' <summary>
    ''' Built once when the field initialisers run, from the form's hash code and the UTC time, e.g.
    ''' hash 12345 gives "HC12345 DT" followed by the time in the current culture's format, so the
    ''' text varies by locale; read back through MyFomID.
    ''' </summary>
    Private _formID As String = "HC" & Me.GetHashCode & " DT" & DateTime.UtcNow
    ''' <summary>
    ''' The designer starts in the basic report controls toolbar mode.
    ''' </summary>
    Private _currentMode As ToolbarMode = ToolbarMode.BasicReportControls
    Private _assemblyLocation As String
    ''' <summary>
    ''' Created eagerly, so reportDetals and currentSelection return an object until a caller
    ''' assigns Nothing.
    ''' </summary>
    Private _reportDetails As New clsReportDetails
    Private _currentSelection As New clsCurrentSelection
    Private _menuBar As New MenuStrip

#End Region

#Region "Load"

    ''' <summary>
    ''' Only the first-page flag starts True; every other load flag here starts False.
    ''' </summary>
    Private _isFirstPageOfLoad As Boolean = True
    ''' <summary>
    ''' Backs FireMultiAssetReport.
    ''' </summary>
    Private _fireMultiAsset As Boolean = False
    Private _isLoadingHeaderCombo As Boolean = False
    Private _isLoadingSelectedTypes As Boolean = False
    Private _isLoadingRichTextBox As Boolean = False
    Private _isRemovingPage As Boolean = False

#End Region

#Region "Public Properties"

    Public Property PrintPreviewOnly() As Boolean
        Get
            Return _printPreviewOnly
        End Get
        Set(ByVal value As Boolean)
            _printPreviewOnly = value
        End Set

    End Property

    Public Property FireMultiAssetReport() As Boolean
        Get
            Return _fireMultiAsset
        End Get
        Set(ByVal value As Boolean)
            _fireMultiAsset = value
        End Set
    End Property

    ''' <summary>
    ''' Late-bound value, so any object type is accepted and nothing is checked at assignment.
    ''' </summary>
    Public Property pdo() As Object
        Get
            Return _pdo
        End Get
        Set(ByVal Value As Object)
            _pdo = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only, so callers can supply the location but cannot read it back through this
    ''' property.
    ''' </summary>
    Public WriteOnly Property AssemblyLocation() As String
        Set(ByVal value As String)
            _assemblyLocation = value
        End Set
    End Property

    Public ReadOnly Property MyFomID() As String
        Get
            Return _formID
        End Get
    End Property

    Public Property ReportSelection() As Object
        Get
            Return _ReportSelection
        End Get
        Set(ByVal Value As Object)
            _ReportSelection = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter replaces the whole details object rather than copying into it, so later changes
    ''' the caller makes to the assigned object show through here.
    ''' </summary>
    Public Property reportDetals() As clsReportDetails
        Get
            Return _reportDetails
        End Get
        Set(ByVal Value As clsReportDetails)
            _reportDetails = Value
        End Set
    End Property

    Public Property currentSelection() As clsCurrentSelection
        Get
            Return _currentSelection
        End Get
        Set(ByVal Value As clsCurrentSelection)
            _currentSelection = Value
        End Set
    End Property
#End Region

#Region "Private Properties"

    ''' <summary>
    ''' These three flags start True, unlike the load flags above.
    ''' </summary>
    Private _executeCboClassName As Boolean = True
    Private _executeCboFontName As Boolean = True
    Private _executeCboFontSize As Boolean = True
    ''' <summary>
    ''' Created eagerly, so it is never Nothing after construction.
    ''' </summary>
    Private _lastSelectedARCKeyObject As New methodInterfaceObjects.BelmemexRefType
    Private _editPanelType As editPanelTypes = editPanelTypes.PanelEditNothingSelected
    ''' <summary>
    ''' Bounds of (0) give a one-slot array whose single element starts as Nothing.
    ''' </summary>
    Private DesignerCollection(0) As belmemexDesigner
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub


#Region "Menu Items"


    ''' <summary>
    ''' Close raises the closing events, and a handler may cancel them; a form shown modelessly is
    ''' also disposed after closing.
    ''' </summary>
    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.Close()

    End Sub
#End Region


#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, so the managed container is released
        ' only then and not during finalisation.
        If disposing Then
            ' The container may never have been created, hence the Nothing check.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs in both cases so the base form can release its window handle.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    Dim WithEvents tlbLayout As System.Windows.Forms.ToolBar
    ''' <summary>
    ''' WithEvents lets handlers attach through Handles clauses; these are the older ToolBar and
    ''' MenuItem types, kept apart from the MenuStrip held in _menuBar.
    ''' </summary>
    Dim WithEvents tbbAlignToGrid As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbLine1 As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbAlignLefts As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbAlignCenters As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbAlignRights As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbLine2 As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbAlignTops As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbAlignMiddles As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbAlignBottoms As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbLine3 As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbMakeSameWidth As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbSizeToGrid As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbMakeSameHeight As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbMakeSameSize As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbLine4 As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbMakeHorizSpaceEqual As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbIncreaseHorizSpace As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbDecreaseHorizSpace As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbRemoveHorizSpace As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbLine5 As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbMakeVertSpaceEqual As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbIncreaseVertSpace As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbDecreaseVertSpace As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbRemoveVertSpace As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbLine6 As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbCenterHoriz As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbCenterVert As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbLine7 As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbBringToFront As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbSendToBack As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' Second toolbar, whose buttons name the control types that can be placed on a report.
    ''' </summary>
    Dim WithEvents tlbARToolbox As System.Windows.Forms.ToolBar
    Dim WithEvents tbbPointer As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbLabel As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbTextBox As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbCheckBox As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbPicture As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbShape As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbLine As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbRichTextBox As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbSubreport As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbPageBreak As System.Windows.Forms.ToolBarButton
    Dim WithEvents tbbBarcode As System.Windows.Forms.ToolBarButton

    ''' <summary>
    ''' The three _executeCbo flags above share their names with these combos.
    ''' </summary>
    Dim WithEvents cmbClassName As System.Windows.Forms.ComboBox
    Dim WithEvents cmbFonts As System.Windows.Forms.ComboBox
    Dim WithEvents cmbFontSize As System.Windows.Forms.ComboBox
    Dim WithEvents tlbReport As System.Windows.Forms.ToolBar
    Dim WithEvents mnuPrintPreview As System.Windows.Forms.MenuItem
    Dim WithEvents mnuLoadLayout As System.Windows.Forms.MenuItem
    Dim WithEvents mnuSaveLayout As System.Windows.Forms.MenuItem
    Dim WithEvents mnuPageSetup As System.Windows.Forms.MenuItem
    Dim WithEvents mnuExit As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Declared Private explicitly; the class-level Dim fields above are also Private by default.
    ''' </summary>
    Private WithEvents panelOptionsMain As System.Windows.Forms.Panel

#End Region

End Class
End Namespace
