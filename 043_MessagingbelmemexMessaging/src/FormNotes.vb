' Declares the constructor and instance state of a form derived from BelmemexForm. The constructor
' passes the shared ReferenceObjects to the base constructor with True, then builds the designer
' controls. The remaining declarations hold per-form state: DataSets, permission flags,
' ToolStripMenuItem instances, day-window lengths and sort indexes, plus one Shared DataSet and
' one Shared flag that every instance sees.
Imports belmemex.util
Imports Util.clsDate
Imports System.Math
Imports System.ComponentModel

Partial Public Class FormNotes
    Inherits Global.belmemex.util.BelmemexForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The ByRef argument is only handed on to the base constructor. MyBase.New must come first,
    ''' and VB runs this class's field initializers right after it, so every DataSet, menu item and
    ''' translated name below already exists when InitializeComponent runs.
    ''' </summary>
    Public Sub New(ByRef refObjects As ReferenceObjects)
        MyBase.New(refObjects, True)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region
    'properties
    Dim _dataSetForFilesAddedToDir As DataSet = New DataSet
    Dim _assetShortDesc As String
    ''' <summary>
    ''' Starts at -1, which no zero-based row index can take, so it means no row has been clicked
    ''' yet; _sortColumn and colLastSortedColumn use -1 the same way.
    ''' </summary>
    Private _lastClickedRow As Integer = -1
    Private _previousSiteCode As String = ""
    ''' <summary>
    ''' Starts as the string "1" rather than empty, unlike the other remembered selections.
    ''' </summary>
    Private _lastMenuClick As String = "1"
    Dim _menuListViewLastSelected As String = ""
    Private _assemblyLoc As String
#Region "Properties"

    Public Property AssemblyLoc() As String
        Get
            Return _assemblyLoc
        End Get
        Set(ByVal value As String)
            _assemblyLoc = value
        End Set
    End Property
#End Region

#Region "Private Type Declarations"
    Private AssetNoteListDS As DataSet = New DataSet
    Private BlobDataDS As DataSet = New DataSet
    ''' <summary>
    ''' Shared, so this single DataSet is common to every FormNotes instance, while each of the
    ''' other DataSets here is created per form.
    ''' </summary>
    Private Shared TempNotesBlobDataSet As System.Data.DataSet = New System.Data.DataSet
    Private ChangeNotesDataSet As DataSet = New DataSet
    Private NotesBlobDataSet As DataSet = New DataSet
    Private BlobDataSet As DataSet = New DataSet
#End Region
#Region "Private Variable Declarations"
    'to keep track of the last column clicked
    Private colLastSortedColumn As Integer = -1
    ''' <summary>
    ''' Being WithEvents, assigning a new object to any of these moves their Handles-clause event
    ''' handlers onto it automatically.
    ''' </summary>
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LVContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuCreate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuResponseMessage As System.Windows.Forms.MenuItem
    Friend WithEvents lblRemaining As System.Windows.Forms.Label
    Private siteSelected As Boolean = False
#End Region

#Region "Form Property Definitions"
    Private _scheduleRef As Object = Nothing
    Private _workOrderRef As Object = Nothing
    Private _notesListDS As DataSet = New DataSet
    Private _blobTempDS As DataSet = New DataSet
    Private _msgBlobTempDataXSDDS As DataSet = New DataSet
    Private _notesMenuListButtonsDS As DataSet = New DataSet
    Private _blobDirPath As String = ""
    ''' <summary>The Temp folder the attachments of the shown message are written to (createBlobDataDirectory).</summary>
    Private _blobDirectoryInfo As System.IO.DirectoryInfo
    ''' <summary>
    ''' It has no initializer, so it stays Nothing until assigned, unlike the DataSets around it
    ''' that start empty.
    ''' </summary>
    Private _scheduleAuditTypesDS As DataSet
    ''' <summary>Win32 error 1155: no program is associated with the file for the operation.</summary>
    Private Const ERROR_NO_APPLICATION_IS_ASSOCIATED_WITH_THE_SPECIFIED_FILE_FOR_THIS_OPERATION As Integer = 1155
    ''' <summary>
    ''' Translate runs once per instance at construction, so these names follow the language in
    ''' effect when the form is created and do not change afterwards.
    ''' </summary>
    Private _trashName As String = MultiLang.Translate("Trash")
    Private _composeName As String = MultiLang.Translate("Compose")
    ''' <summary>
    ''' All four permission flags start False, so each right is off until explicitly set.
    ''' </summary>
    Private _createRight As Boolean = False
    Private _editRight As Boolean = False
    Private _manageScheduleRight As Boolean = False
    Private _updateScheduleRight As Boolean = False
#End Region

    Private _displayRemoteMenu As System.Windows.Forms.ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These four items have no initializer and stay Nothing until assigned, unlike the menu items
    ''' created inline around them.
    ''' </summary>
    Private _displayRemoteMenuTSM As ToolStripMenuItem
    Private _messageRequestMenuTSM As ToolStripMenuItem
    Private _messageRequestCommand As ToolStripMenuItem
    Private _remoteControl As ToolStripMenuItem
    Private _remoteConnectionSubMenu As ToolStripMenuItem = New ToolStripMenuItem

    Private _remoteSubMenu As System.Windows.Forms.ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
    Private _showActiveAssetMsgTSM As ToolStripMenuItem = New ToolStripMenuItem
    Private _last1DaysTSM As ToolStripMenuItem = New ToolStripMenuItem
    Private _last7DaysTSM As ToolStripMenuItem = New ToolStripMenuItem
    Private _last30DaysTSM As ToolStripMenuItem = New ToolStripMenuItem
    Private _last60DaysTSM As ToolStripMenuItem = New ToolStripMenuItem
    Private _last120DaysTSM As ToolStripMenuItem = New ToolStripMenuItem
    Private _nextSubMenu As ToolStripMenuItem = New ToolStripMenuItem
    Private _next30DaysTSM As ToolStripMenuItem = New ToolStripMenuItem
    Private _next60DaysTSM As ToolStripMenuItem = New ToolStripMenuItem
    Private _next120DaysTSM As ToolStripMenuItem = New ToolStripMenuItem
    Private _allMessagesTSM As ToolStripMenuItem = New ToolStripMenuItem
    Private _viewAgentScheduleMyCreated As ToolStripMenuItem = New ToolStripMenuItem
    Private _viewAgentScheduleMyAssigned As ToolStripMenuItem = New ToolStripMenuItem
    Private _viewAgentScheduleAllUsers As ToolStripMenuItem = New ToolStripMenuItem
    Private _viewAgentScheduleOption As String
    Private _scheduleAuditFilterArrayList As ArrayList = New ArrayList
    Private _scheduleAssignedAgentFilterArrayList As ArrayList = New ArrayList
    Private _scheduleCreatedAgentFilterArrayList As ArrayList = New ArrayList

    ''' <summary>
    ''' Both day windows default to 30.
    ''' </summary>
    Private _nextDaysToShow As Integer = 30
    Private _lastDaysToShow As Integer = 30
    Private _lastColumnSortedIndex As Integer = 0
    ''' <summary>
    ''' With _lastColumnSortedIndex at 0, the sort state starts as column 0, not ascending.
    ''' </summary>
    Private _lastColumnSortedAscending As Boolean = False
    Private _sortColumn As Integer = -1
    ''' <summary>
    ''' Public and Shared, so it holds one value for every instance and any code can read or change
    ''' it; it starts False.
    ''' </summary>
    Public Shared FormOpen As Boolean = False

End Class
