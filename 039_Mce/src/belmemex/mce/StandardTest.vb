' Partial form class for a standard test window that holds reading state, measurement arrays and
' menu items as fields. The constructor builds the designer controls, then adds a save tooltip and
' the menu. Gaining focus registers this form as the selected open form. Closing with unsaved data
' goes through a save step that can cancel the close. The tick fields are Shared, so every
' StandardTest instance reads and writes the same counter, status and bad-read count.
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports belmemex.util

Namespace belmemex.mce
Partial Public Class StandardTest
    Inherits BelmemexForm

    ''' <summary>
    ''' Shared, so there is one value for all open instances, and creating a new form does not reset
    ''' it.
    ''' </summary>
    Shared _tickCount As Integer = 1
    Shared _tickExecutionStatus As eCaptureStatus = eCaptureStatus.Reading
    Shared _tickBadReadCount As Integer = 0
    Private _ChGroup_Prm As Integer = 0
    Private ReadOnly _NONETAKEN As String = MultiLang.Translate("none taken")
    Private ReadOnly _OHMS As String = MultiLang.Translate("ohms")
    Private _pauseIsOn As Boolean = True
    ''' <summary>
    ''' A bound of 2 gives three elements, indexed 0 to 2, and the status, type ID and over ID
    ''' arrays below use the same size.
    ''' </summary>
    Private _resisVals(2) As Single
    Private _indVals(2) As Single
    Friend _megTime As Integer = 0
    Friend _elapsedRTGTestTimeSeconds As Integer = 0
    Private _readMode As eContinuousReadMode = 0

    Private _resValsDataStatus(2) As Integer
    Private _indValsDataStatus(2) As Integer

    Private _belmemexMlocTypeID_ResPHtoPH(2) As Integer
    Private _belmemexMlocTypeID_IndPHtoPH(2) As Integer
    Private _belmemexMlocOverID_ResPHtoPH(2) As Integer
    Private _belmemexMlocOverID_IndPHtoPH(2) As Integer

    ''' <summary>
    ''' Field initializers run after MyBase.New and before InitializeComponent, so these items
    ''' already exist when initMenu runs in the constructor.
    ''' </summary>
    Private _printPreviewMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New System.EventHandler(AddressOf printPreviewMenu_Click))
    Private _printMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New System.EventHandler(AddressOf printMenu_Click))
    Private _exitMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, New System.EventHandler(AddressOf exitMenu_Click), System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X)
    Private _viewPIMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("PI Data"), Nothing, New System.EventHandler(AddressOf Chart_DoubleClick))
    Private _menuBar As New MenuStrip()

    Private _saveMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save..."), Nothing, New System.EventHandler(AddressOf saveMenu_Click), System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S)

    Public IsIndexTrans As Boolean = True
    Public IsRatioTrans As Boolean = True
    Private _whatToSave(2) As Boolean
    Private _loadStatus As Boolean = True
    Private _isLoaded As Boolean = False

    ''' <summary>
    ''' Write-only: the reference is stored in _testSelection and cannot be read back through this
    ''' property.
    ''' </summary>
    WriteOnly Property setTestSelectionRef As Object
        Set(value As Object)
            _testSelection = value
        End Set
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        With Me.UI.openFormData
            ' The hash code serves as this form's identity in the shared open-form data.
            .selectedForm = Me.GetHashCode
        End With

        UI.activeFormSelectionGroup = Mce.name
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        ' If the user answers No, nothing is saved and the form closes. If SaveTest fails, Cancel
        ' is set and the form stays open.
        If _isSaved = False Then
            If _allowSave And Not _doAutoTest Then
                Dim result As DialogResult = MessageBox.Show(MultiLang.Translate("Do you want to save test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    If SaveTest() = False Then
                        e.Cancel = True
                    Else
                        ShowHealthLevelSelection()
                    End If
                End If
            Else
                ' When saving is not allowed or an automatic test is running, SaveTest is called
                ' without asking, and no health level selection follows.
                If SaveTest() = False Then
                    e.Cancel = True
                Else

                End If
            End If
        End If
    End Sub
    Public Sub New(ByRef referenceObject As ReferenceObjects)
        MyBase.New(referenceObject, True)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim MyPop = New ToolTip
        ' This must come after InitializeComponent, which creates btnSave.
        MyPop.Show(MultiLang.Translate("Save"), btnSave)
        initMenu()    ' initialize menu before file retrieves

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public ReadOnly Property LoadStatus As Boolean
        Get
            ' Starts as True, and nothing in this class changes it.
            Return _loadStatus
        End Get

    End Property

    Private _logTestCompleted As Boolean = True
    Private _limitChecker As MceBufferedLowLimitChecker = New MceBufferedLowLimitChecker
    Private _continuousReadMode As eContinuousReadMode = 0
    Private _rtgDisplayRowIndex As Integer = 0
    Private _readingResistance As Boolean = False
    Private _DoubleMagneticDischarge As Boolean = False

End Class
End Namespace
