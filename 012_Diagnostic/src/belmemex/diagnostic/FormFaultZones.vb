' Shows one asset's fault zone report in a read-only spread, next to a nameplate panel, a health
' label and a footer that explains whichever cell the user clicks. FormInitialize must run first:
' it builds the sheet layout from the report template for the asset type, then fills it from the
' AssetInfo, Abstract and Details tables. buildBorderList and generateFZSheet decide how many rows
' each zone gets, and Load_gridFaultZone writes rows in the same order, so the two must agree.
' RefreshFaultZone refills that same sheet. The Update methods act only when the asset UUID and
' org site match.
Imports System
Imports System.ComponentModel
Imports belmemex.util.ctlFPSpreadSheet
Imports belmemex.util.methodInterfaceObjects
Imports belmemex.util
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports System.Data.SqlClient

Namespace belmemex.diagnostic
''' <summary>
''' UI comes from the base class and supplies the component registry used for Messaging and
''' Charting; the stackable interface adds CloseFormStackable and Show at the end of the class.
''' </summary>
Public Class FormFaultZones
    Inherits ClsFormControlUtil
    Implements ZenroLin.Simplified.IFormStackable

    ''' <summary>
    ''' The asset identity fields below are overwritten from AssetInfo row 0 by both FormInitialize
    ''' and RefreshFaultZone, and are the values sent back out when the form refreshes or composes a
    ''' message.
    ''' </summary>
    Private _AssetOrgSite As String
    Private _AssetName As String
    Private _AssetLocation As String
    Private _AssetUUID As String
    ''' <summary>
    ''' Stored as Integer while the HealthLevel property and UpdateAssetHealth work with strings, so
    ''' each assignment converts implicitly and a non-numeric string throws.
    ''' </summary>
    Private _healthLevel As Integer
    Private _AssetTypeID As String
    Private _ASDBID As String
    Private _ASDBSite As String
    Private _ASTypeCode As String
    Private _healthName As String
    Private _isFormInitialized As Boolean
    ''' <summary>
    ''' The code reads three tables from this DataSet: AssetInfo (first row only), Abstract (one row
    ''' per fault zone) and Details (one row per test, matched to its zone by name).
    ''' </summary>
    Private _dsFaultZones As New DataSet
    ''' <summary>The nameplate spread inside the nameplate panel (InitializeNamePlateData).</summary>
    Private gridNamePlate As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' Shared singleton; OnGotFocus writes this form's hash code into it as the selected form.
    ''' </summary>
    Private _openFormData As OpenFormData = OpenFormData.GetInstance
    ''' <summary>
    ''' Typed Object, so members such as CreateChartDataSet are bound at run time and a wrong member
    ''' name fails only when that line runs.
    ''' </summary>
    Private _charting As Object
    ''' <summary>
    ''' Created by the charting component in FormInitialize; AddReportInfo writes its rows into the
    ''' ReportInfo table of this DataSet.
    ''' </summary>
    Private _dsChartXML As DataSet
    ''' <summary>
    ''' Built in code by initgridFaultZone rather than by the designer, which is why its events are
    ''' attached with AddHandler instead of Handles.
    ''' </summary>
    Private _gridFaultZone As FpSpread
    ''' <summary>
    ''' Holds the FaultZoneMessageHandler passed to FormInitialize; as an Object its
    ''' DisplayFZDescription, DisplayMlocDescription and DisplayFZRecommendation calls are
    ''' late-bound, each returning a list of three strings.
    ''' </summary>
    Private _faultZoneMsgHandler As Object
    ''' <summary>
    ''' Row and column of the cell whose tooltip is currently set; -1 means none, which forces the
    ''' next MouseMove to rebuild the tooltip even over the same cell.
    ''' </summary>
    Private _ToolTipRow As Short = -1
    Private _ToolTipCol As Short = -1
    Dim _UserAssetID As String
    ''' <summary>
    ''' Filled with its health level entries by CreateHealthLevelMenu during initMenu.
    ''' </summary>
    Public WithEvents HealthLevelMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents RefreshForm As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Created with the form and added to Controls in initMenu; WithEvents lets menuBar_MouseEnter
    ''' attach with Handles.
    ''' </summary>
    Private WithEvents menuBar As New System.Windows.Forms.MenuStrip
    Public Sub New(ByRef refObjects As ReferenceObjects)

        MyBase.New(refObjects, True)


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Builds File, Edit and Options menus with translated captions and wires each item to its
    ''' handler. It appends to menuBar every time it runs; FormInitialize is its caller in this
    ''' class.
    ''' </summary>
    Private Sub initMenu()


        ' The leading ampersand makes the first letter of the translated caption the Alt access
        ' key for the File menu.
        Dim mnuFile As System.Windows.Forms.ToolStripMenuItem = DirectCast(Me.menuBar.Items.Add(String.Concat("&", MultiLang.Translate("File"))), System.Windows.Forms.ToolStripMenuItem)

        Dim mnuItemShowClipboard As New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, New System.EventHandler(AddressOf Me.showInClipBoardMenu_Click))
        Dim mnuItemPrintPreview As New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New System.EventHandler(AddressOf Me.printPreviewMenu_Click))
        Dim mnuItemPrint As New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New System.EventHandler(AddressOf Me.printMenu_Click))

        ' Exit also answers Ctrl+Q and simply closes the form.
        Dim mnuItemExit As New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, New System.EventHandler(AddressOf Me.exitMenu_Click), Keys.Control Or Keys.Q)


        ' all files menu
        With mnuFile.DropDownItems

            .Add(mnuItemPrintPreview)

            .Add(mnuItemPrint)

            .Add(New System.Windows.Forms.ToolStripSeparator())
            .Add(mnuItemExit)

        End With

        Dim notesMenu As System.Windows.Forms.ToolStripMenuItem = DirectCast(Me.menuBar.Items.Add(MultiLang.Translate("Edit")), System.Windows.Forms.ToolStripMenuItem)
        With notesMenu.DropDownItems
            ' Compose Message answers Ctrl+M and goes to NotesMenu_Click.
            .Add(New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New System.EventHandler(AddressOf Me.NotesMenu_Click), Keys.Control Or Keys.M))

        End With

        Dim mnuOptions As System.Windows.Forms.ToolStripMenuItem = DirectCast(Me.menuBar.Items.Add(MultiLang.Translate("Options")), System.Windows.Forms.ToolStripMenuItem)
        ' Kept in a field so the Refresh item stays reachable; Alt+R triggers
        ' RefreshFormMenu_Click.
        Me.RefreshForm = New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Refresh"), Nothing, New System.EventHandler(AddressOf Me.RefreshFormMenu_Click), Keys.Alt Or Keys.R)
        With mnuOptions.DropDownItems
            .Add(Me.RefreshForm)
        End With
        mnuOptions.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator())
        ' HealthLevelMenu is assigned before CreateHealthLevelMenu receives the form, so the field
        ' is already set when that call runs.
        Me.HealthLevelMenu = DirectCast(mnuOptions.DropDownItems.Add(MultiLang.Translate("Set Asset Health")), System.Windows.Forms.ToolStripMenuItem)
        CreateHealthLevelMenu(Me)
        Me.Controls.Add(Me.menuBar)
        ' Registers menuBar as the form's main menu strip for Windows Forms menu handling.
        Me.MainMenuStrip = menuBar
    End Sub

#Region "Menu Functions"

    Private Sub showInClipBoardMenu_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub exitMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub
    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub
    ''' <summary>
    ''' Both print handlers share print and differ only in the flag: False from Print, True from
    ''' Print Preview.
    ''' </summary>
    Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.print(True)

    End Sub


    ''' <summary>
    ''' Packs the form's org site, name and UUID into a composeDiagnosticMsg and passes it to the
    ''' Messaging component under the method name composeDiagnosticMsg; asset location and type are
    ''' not sent.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim composeDiagnosticMsg As New composeDiagnosticMsg
        Dim messageComponent As Object


        Try
            ' Messaging is reached through the component registry and called late-bound. Any
            ' failure, including a missing component, goes to Debug.DisplayError.
            messageComponent = MyBase.UI.getComponentRef("Messaging")

            composeDiagnosticMsg.AssetOrgSite = _AssetOrgSite
            composeDiagnosticMsg.AssetName = _AssetName
            composeDiagnosticMsg.AssetUUID = _AssetUUID

            messageComponent.methodInterface("composeDiagnosticMsg", composeDiagnosticMsg)

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try


    End Sub

    ''' <summary>
    ''' The wait cursor is reset after the Try block, so it returns to the default both on success
    ''' and after an error has been displayed.
    ''' </summary>
    Private Sub RefreshFormMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Cursor.Current = Cursors.WaitCursor
            ThreadRefreshFaultZone()


        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs directly on the calling thread, inside the wait cursor set by RefreshFormMenu_Click. It
    ''' builds a Diagnostic bound to the pdo and UI references, fills a FaultZonesByAsset request
    ''' from the identity fields last read from AssetInfo, and passes any non-null result to
    ''' RefreshFaultZone; a Nothing result leaves the grid as it is.
    ''' </summary>
    Private Sub ThreadRefreshFaultZone()
        Dim diag As New Diagnostic
        With diag
            .setpdoRef(References.Pdo)
            .setUiRef(UI)
        End With
        Dim pdoMethod As New FaultZonesByAsset
        pdoMethod.showreport = False
        pdoMethod.AssetUUID = _AssetUUID
        pdoMethod.AssetOrgSite = _AssetOrgSite
        pdoMethod.BelmeMexAssetTypeID = _AssetTypeID
        pdoMethod.AssetName = _AssetName
        pdoMethod.AssetLocation = _AssetLocation
        pdoMethod.as_db_site = _ASDBSite
        pdoMethod.as_db_id = _ASDBID
        pdoMethod.as_Type_Code = _ASTypeCode
        pdoMethod.UserAssetTag = _UserAssetID
        ' Errors from the request are not caught here; they rise to RefreshFormMenu_Click, which
        ' shows them through Debug.DisplayError.
        Dim result_dataset = diag.methodInterface("FaultZonesByAsset", pdoMethod)
        If Not result_dataset Is Nothing Then
            RefreshFaultZone(result_dataset)
        End If
    End Sub

    ''' <summary>
    ''' Flips the item's Checked state: a checked item becomes unchecked and an unchecked one
    ''' checked.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked = True Then
                .Checked = False
            Else
                .Checked = True
            End If

        End With
    End Sub

    ''' <summary>
    ''' Selecting the strip on hover gives it focus as soon as the pointer is over it.
    ''' </summary>
    Private Sub menuBar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuBar.MouseEnter
        menuBar.Select()
    End Sub
#End Region

#Region "Form Functions and Properties"


#Region "Form Properties"
    Public Property AssetOrgSite() As String
        Get
            Return _AssetOrgSite
        End Get
        Set(ByVal Value As String)

            _AssetOrgSite = Value
        End Set
    End Property

    Public Property AssetName() As String
        Get
            Return _AssetName
        End Get
        Set(ByVal Value As String)
            _AssetName = Value
        End Set
    End Property

    Public Property AssetLocation() As String
        Get
            Return _AssetLocation
        End Get
        Set(ByVal Value As String)
            _AssetLocation = Value
        End Set
    End Property

    Public Property AssetUUID() As String
        Get
            Return _AssetUUID
        End Get
        Set(ByVal Value As String)
            _AssetUUID = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the Integer field as a String: Get converts the number to text, and Set converts the
    ''' text back, throwing on non-numeric input.
    ''' </summary>
    Public Property HealthLevel() As String
        Get
            Return _healthLevel
        End Get
        Set(ByVal Value As String)
            _healthLevel = Value
        End Set
    End Property

    Public Property AssetTypeID() As String
        Get
            Return _AssetTypeID
        End Get
        Set(ByVal Value As String)
            _AssetTypeID = Value
        End Set
    End Property

    Public Property as_db_id() As String
        Get
            Return _ASDBID
        End Get
        Set(ByVal Value As String)
            _ASDBID = Value
        End Set
    End Property

    Public Property as_db_site() As String
        Get
            Return _ASDBSite
        End Get
        Set(ByVal Value As String)
            _ASDBSite = Value
        End Set
    End Property

    Public Property as_type_code() As String
        Get
            Return _ASTypeCode
        End Get
        Set(ByVal Value As String)
            _ASTypeCode = Value
        End Set
    End Property
    Public Property healthName() As String
        Get
            Return _healthName
        End Get
        Set(ByVal Value As String)
            _healthName = Value
        End Set
    End Property
    ''' <summary>
    ''' Set True at the end of FormInitialize and RefreshFaultZone; in FormInitialize that line is
    ''' reached only if every earlier step succeeded.
    ''' </summary>
    Public Property isFormInitialize() As Boolean
        Get
            Return _isFormInitialized
        End Get
        Set(ByVal Value As Boolean)
            _isFormInitialized = Value
        End Set
    End Property

    ''' <summary>
    ''' Always False for this form.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean

        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Backed by _UserAssetID, which both load methods read from the user_asset_id column and the
    ''' refresh request sends as UserAssetTag.
    ''' </summary>
    Public Property userTagId() As String
        Get
            Return _UserAssetID
        End Get
        Set(ByVal Value As String)
            _UserAssetID = Value

        End Set
    End Property
#End Region

#Region "form functions and methods"

    ''' <summary>
    ''' Records this form as the selected one in the shared OpenFormData, identified by its hash
    ''' code.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        _openFormData.selectedForm = Me.GetHashCode
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)

    End Sub

    ''' <summary>
    ''' Applies a health change pushed from outside. It does so only when the level differs from the
    ''' current one and the UUID and org site match this form's asset. The label is then redrawn
    ''' with the given name and color.
    ''' </summary>
    Public Sub UpdateAssetHealth(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal new_health_name As String, _
                                 ByVal new_health_color As String, ByVal new_health_level As String)
        Try
            ' The level check runs before the asset check, so an event carrying this form's
            ' current level returns at once whatever asset it names; with _healthLevel 3, a
            ' new_health_level of "3" changes nothing even if the name or color differ.
            If _healthLevel = new_health_level Then Return

            ' VB And evaluates both comparisons; the change applies only when UUID and org site
            ' both match.
            If _AssetUUID = asset_UUID And _AssetOrgSite = asset_org_site Then
                _healthLevel = new_health_level
                _healthName = new_health_name
                ' Name and color are passed through, so UpdateHealthLevel uses them directly and
                ' calls General.GetHealthLevel only if one of them is empty.
                UpdateHealthLevel(False, new_health_name, new_health_color)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Calls the base Show overload with False, the same call the stackable Show makes further
    ''' down.
    ''' </summary>
    Public Sub showForm()
        MyBase.Show(False)
    End Sub

    ''' <summary>
    ''' Must run before the other load and refresh methods. It creates the grid for the asset type,
    ''' stores the DataSet and message handler, builds the menu, and copies asset identity from
    ''' AssetInfo row 0. It then fills the grid, health label, nameplate and report info, and shows
    ''' the newest test date. Needs at least one AssetInfo row and one Details row. Any exception is
    ''' rethrown, so a normal return always carries True.
    ''' </summary>
    Public Function FormInitialize(ByVal fault_zone_dataset As DataSet, ByRef fault_zone_message_handler As FaultZoneMessageHandler) As Boolean
        Dim dr As DataRow
        Dim TestDate As Date
        Dim sort As String
        Dim selectRow As DataRow
        Dim value As Boolean

        ' Stored before the Try, so the handler is set even when a later step fails.
        _faultZoneMsgHandler = fault_zone_message_handler
        Try
            ' The layout depends on the asset type, so the grid is built from AssetInfo first;
            ' Load_gridFaultZone below needs both this grid and the stored DataSet.
            initgridFaultZone(fault_zone_dataset.Tables("AssetInfo").Rows(0).Item("AssetTypeID"))

            _dsFaultZones = fault_zone_dataset

            ' initMenu is called from here, so the menu strip is built once per FormInitialize
            ' call rather than in the constructor.
            initMenu()
            dr = _dsFaultZones.Tables("AssetInfo").Rows(0)
            _AssetUUID = dr.Item("AssetUUID").ToString
            _AssetOrgSite = dr("AssetOrgSite")
            _AssetTypeID = dr("AssetTypeID")
            _AssetName = dr("AssetName")
            _AssetLocation = dr("AssetLocation")
            _ASDBID = dr("as_db_id")
            _ASDBSite = dr("as_db_site")
            _ASTypeCode = dr("as_type_code")
            _UserAssetID = dr("user_asset_id")

            ' The title is set before AddReportInfo, which copies Me.Text into the report's Title
            ' row.
            Me.Text = MultiLang.TranslateFormat("Fault Zone Report | {0}", _AssetName)
            Load_gridFaultZone()
            UpdateHealthLevel(False)
            InitializeNamePlateData()
            ' The Charting component is looked up by name and creates the chart DataSet; this must
            ' come before AddReportInfo, which writes into its ReportInfo table.
            _charting = MyBase.UI.getComponentRef("Charting")
            _dsChartXML = New DataSet("FaultZone")
            _charting.CreateChartDataSet(_dsChartXML)

            AddReportInfo()

            sort = "TestDate DESC"
            ' An empty filter with a descending sort puts the row with the highest TestDate first,
            ' sorted by the column's data type; an empty Details table makes index 0 throw, and
            ' that exception is rethrown to the caller.
            selectRow = _dsFaultZones.Tables("Details").Select("", sort)(0)

            ' An empty TestDate leaves the generated-time label blank instead of attempting a
            ' conversion.
            If selectRow("TestDate") <> "" Then
                TestDate = selectRow("TestDate")
                lblTimeGeneratedVal.Text = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(TestDate)
            Else
                lblTimeGeneratedVal.Text = ""
            End If
            Me.isFormInitialize = True

            ' Translation of the grid runs after Load_gridFaultZone, so it sees the cell texts
            ' written during loading.
            MultiLang.TranslateSpreadSheet(_gridFaultZone)
            TranslateTheTexts()
            value = True
        Catch ex As Exception
            Throw ex

        End Try
        Return value
    End Function

    ''' <summary>
    ''' Calls MultiLang.Translate on fixed captions and discards the results, so these strings pass
    ''' through the translation layer without any control text changing.
    ''' </summary>
    Public Sub TranslateTheTexts()
        MultiLang.Translate("Health Level")
        MultiLang.Translate("Condition Code")
        MultiLang.Translate("Fault Zone")
        MultiLang.Translate("Test Type")
        MultiLang.Translate("Date")
        MultiLang.Translate("Group name")
        MultiLang.Translate("Sub Test Type")
        MultiLang.Translate("Value")
        MultiLang.Translate("Last Updated:")
        MultiLang.Translate("Results")
    End Sub
    ''' <summary>
    ''' Creates the spread for the asset type, makes it read-only with no block selection, sizes the
    ''' host panel around it and wires the click and mouse handlers. Each call adds a new spread to
    ''' PanelGridFaultZone.
    ''' </summary>
    Public Sub initgridFaultZone(ByVal asset_type_id As String)
        _gridFaultZone = generateFZFPSpread(asset_type_id)
        ' ReadOnly operation mode still raises CellClick, which drives the footer and navigation,
        ' while preventing edits.
        _gridFaultZone.ActiveSheet.OperationMode = OperationMode.[ReadOnly]
        _gridFaultZone.SelectionBlockOptions = SelectionBlockOptions.None

        PanelGridFaultZone.Top = 10
        PanelGridFaultZone.Left = 10
        ' The grid is 656 by 690 at offset 8,8 inside the panel, so the panel becomes 696 by 730,
        ' leaving room around the grid.
        PanelGridFaultZone.Height = _gridFaultZone.Height + 40
        PanelGridFaultZone.Width = _gridFaultZone.Width + 40


        AddHandler _gridFaultZone.CellClick, AddressOf gridFaultZone_CellClick
        AddHandler _gridFaultZone.MouseEnter, AddressOf gridFaultZone_MouseEnter
        AddHandler _gridFaultZone.MouseLeave, AddressOf gridFaultZone_MouseLeave
        AddHandler _gridFaultZone.MouseMove, AddressOf gridFaultZone_MouseMove
    End Sub

    ''' <summary>
    ''' Wraps the sheet from generateFZSheet in a spread with a fixed size, no scrollbars, no zoom
    ''' and no block selection, shows floating text tips after 100 ms, and adds it to
    ''' PanelGridFaultZone before returning it.
    ''' </summary>
    Private Function generateFZFPSpread(ByVal asset_type_id As String) As FpSpread
        Dim fz_fpspread As FpSpread = New FpSpread
        Dim fz_Sheetview As SheetView = generateFZSheet(asset_type_id)

        fz_fpspread.AllowCellOverflow = True
        fz_fpspread.AllowUserZoom = False
        fz_fpspread.BackColor = Color.Red
        fz_fpspread.BorderStyle = BorderStyle.None
        fz_fpspread.CellNoteIndicatorVisible = False
        fz_fpspread.ClipboardOptions = ClipboardOptions.NoHeaders
        fz_fpspread.HorizontalScrollBarPolicy = ScrollBarPolicy.Never
        fz_fpspread.Location = New System.Drawing.Point(8, 8)
        fz_fpspread.MoveActiveOnFocus = False
        fz_fpspread.Name = "gridFaultZone"
        fz_fpspread.RetainSelectionBlock = False
        fz_fpspread.ScrollBarMaxAlign = False
        fz_fpspread.ScrollBarShowMax = False
        fz_fpspread.SelectionBlockOptions = SelectionBlockOptions.None
        fz_fpspread.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {fz_Sheetview})
        ' Width 656 matches the column widths set in generateFZSheet, 100+30+170+100+139+115 =
        ' 654, since horizontal scrolling is turned off.
        fz_fpspread.Size = New System.Drawing.Size(656, 690)
        fz_fpspread.TabIndex = 2
        fz_fpspread.TabStripPolicy = TabStripPolicy.Always
        fz_fpspread.TextTipDelay = 100
        fz_fpspread.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Floating
        fz_fpspread.VerticalScrollBarPolicy = ScrollBarPolicy.Never
        PanelGridFaultZone.Controls.Add(fz_fpspread)

        Return fz_fpspread
    End Function

    ''' <summary>
    ''' Builds the empty report layout for one asset type from pdo.getFaultZoneReportTemplate. Row 0
    ''' holds translated headings, then each fault zone gets a block sized from the border list. The
    ''' zone name and condition cells are merged down the block, with rule lines where the list
    ''' marks a zone or sub-zone end. The template must be grouped by fault zone in display order.
    ''' </summary>
    Private Function generateFZSheet(ByVal asset_type_id As String) As SheetView
        Dim fzt_sheet As New SheetView
        Dim totalRows As Integer
        Dim newValue As Boolean


        ' Each LineBorder uses the window frame color at width 1, and its four flags choose which
        ' edges are drawn; rows that appear in the border list get the variants whose last flag is
        ' set, other rows the variants without it.
        Dim white As New FarPoint.Win.LineBorder(SystemColors.WindowFrame, 1, True, False, False, False)
        Dim whiteWhite As New FarPoint.Win.LineBorder(SystemColors.WindowFrame, 1, False, True, False, False)
        Dim whiteWhiteWhite As New FarPoint.Win.LineBorder(SystemColors.WindowFrame, 1, False, False, False, True)
        Dim whiteWhiteWhiteWhite As New FarPoint.Win.LineBorder(SystemColors.WindowFrame, 1, True, True, False, False)
        Dim whiteWhiteWhiteApr As New FarPoint.Win.LineBorder(SystemColors.WindowFrame, 1, True, True, True, False)
        Dim whiteWhiteWhiteBlack As New FarPoint.Win.LineBorder(SystemColors.WindowFrame, 1, True, True, False, True)
        Dim zero As New FarPoint.Win.LineBorder(SystemColors.WindowFrame)
        Dim whiteAprWhiteBlack As New FarPoint.Win.LineBorder(SystemColors.WindowFrame, 1, True, False, True, True)
        Dim apr As New FarPoint.Win.LineBorder(SystemColors.WindowFrame, 1, True, False, False, True)
        Dim apr1 As New FarPoint.Win.LineBorder(SystemColors.WindowFrame, 1, False, False, False, False)

        Dim boldArial10 As New Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Dim regArial10 As New Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Dim boldArial11 As New Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Dim regArial11 As New Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))

        Dim textCellType As New FarPoint.Win.Spread.CellType.TextCellType
        Dim generalCellType As New FarPoint.Win.Spread.CellType.GeneralCellType
        Dim buttonCellType As New FarPoint.Win.Spread.CellType.ButtonCellType

        ' A fixed en-US culture supplies the number and date parse formats for columns 3 and 4,
        ' independent of the machine's culture.
        Dim culture As New System.Globalization.CultureInfo("en-US", False)
        'set cell types up for arrow key override and readonly
        textCellType.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows
        generalCellType.AcceptsArrowKeys = FarPoint.Win.SuperEdit.AcceptsArrowKeys.AllArrows

        Dim fzTemplate As DataSet = pdo.getFaultZoneReportTemplate(asset_type_id)

        totalRows = 0
        Dim sheetRow As Integer = 1

        Dim fzBorder As New List(Of borderObj)
        Dim tempCounterRow As Integer
        'Build border list for all fault zones
        buildBorderList(fzTemplate, fzBorder, totalRows)

        fzt_sheet.ReferenceStyle = ReferenceStyle.R1C1
        ' Six columns: zone name, test or sub-zone title, sub-test, value, date and condition
        ' code.
        fzt_sheet.ColumnCount = 6
        fzt_sheet.RowCount = totalRows

        fzt_sheet.ActiveSkin = New SheetSkin("CustomSkin3", Color.White, Color.Empty _
                    , Color.Empty, Color.LightGray, GridLines.None, Color.Empty _
                    , Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Empty _
                    , Color.Empty, False, False, False, False, False)

        fzt_sheet.Cells.Get(0, 0).BackColor = Color.White
        fzt_sheet.Cells.Get(0, 0).Border = whiteWhiteWhiteBlack
        fzt_sheet.Cells.Get(0, 0).Font = boldArial10
        fzt_sheet.Cells.Get(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        fzt_sheet.Cells.Get(0, 0).ParseFormatString = "G"
        fzt_sheet.Cells.Get(0, 0).Text = MultiLang.Translate("Fault Zone")
        fzt_sheet.Cells.Get(0, 0).VerticalAlignment = CellVerticalAlignment.Center

        fzt_sheet.Cells.Get(0, 1).BackColor = Color.White
        fzt_sheet.Cells.Get(0, 1).Border = whiteWhiteWhiteBlack
        fzt_sheet.Cells.Get(0, 1).CellType = textCellType
        ' The Test Type heading spans columns 1 to 3, so cells (0,2) and (0,3) lie under it and
        ' only receive styling.
        fzt_sheet.Cells.Get(0, 1).ColumnSpan = 3
        fzt_sheet.Cells.Get(0, 1).Font = boldArial10
        fzt_sheet.Cells.Get(0, 1).HorizontalAlignment = CellHorizontalAlignment.Center
        fzt_sheet.Cells.Get(0, 1).Text = MultiLang.Translate("Test Type")
        fzt_sheet.Cells.Get(0, 1).VerticalAlignment = CellVerticalAlignment.Center

        fzt_sheet.Cells.Get(0, 2).BackColor = Color.White
        fzt_sheet.Cells.Get(0, 2).Border = zero
        fzt_sheet.Cells.Get(0, 2).CellType = textCellType
        fzt_sheet.Cells.Get(0, 2).Font = boldArial10
        fzt_sheet.Cells.Get(0, 2).HorizontalAlignment = CellHorizontalAlignment.Center
        fzt_sheet.Cells.Get(0, 2).VerticalAlignment = CellVerticalAlignment.Center

        fzt_sheet.Cells.Get(0, 3).BackColor = Color.White
        fzt_sheet.Cells.Get(0, 3).Border = zero
        fzt_sheet.Cells.Get(0, 3).CellType = textCellType
        fzt_sheet.Cells.Get(0, 3).Font = boldArial10
        fzt_sheet.Cells.Get(0, 3).HorizontalAlignment = CellHorizontalAlignment.Center
        fzt_sheet.Cells.Get(0, 3).VerticalAlignment = CellVerticalAlignment.Center

        fzt_sheet.Cells.Get(0, 4).BackColor = Color.White
        fzt_sheet.Cells.Get(0, 4).Border = whiteWhiteWhiteBlack
        fzt_sheet.Cells.Get(0, 4).Font = boldArial10
        fzt_sheet.Cells.Get(0, 4).HorizontalAlignment = CellHorizontalAlignment.Center
        fzt_sheet.Cells.Get(0, 4).ParseFormatString = "G"
        fzt_sheet.Cells.Get(0, 4).Text = MultiLang.Translate("Date")
        fzt_sheet.Cells.Get(0, 4).VerticalAlignment = CellVerticalAlignment.Center

        fzt_sheet.Cells.Get(0, 5).BackColor = Color.White
        fzt_sheet.Cells.Get(0, 5).Border = zero
        fzt_sheet.Cells.Get(0, 5).CellType = generalCellType
        fzt_sheet.Cells.Get(0, 5).Font = boldArial10
        fzt_sheet.Cells.Get(0, 5).ForeColor = SystemColors.WindowText
        fzt_sheet.Cells.Get(0, 5).HorizontalAlignment = CellHorizontalAlignment.Center
        fzt_sheet.Cells.Get(0, 5).Locked = False
        fzt_sheet.Cells.Get(0, 5).ParseFormatString = "G"
        fzt_sheet.Cells.Get(0, 5).Text = MultiLang.Translate("Condition Code")
        fzt_sheet.Cells.Get(0, 5).VerticalAlignment = CellVerticalAlignment.Center

        ' Distinct pairs of faultzone_id and zone_ordering_seq from the template, giving one
        ' candidate row per zone block.
        Dim fz_for_belmemex_mloc = fzTemplate.Tables(0).DefaultView.ToTable(True, "faultzone_id", "zone_ordering_seq")

        ' Walking backwards, tempCounterRow holds the id of the row after i, so a row is removed
        ' when the next row has the same faultzone_id. Only adjacent repeats collapse, keeping the
        ' last of each run: pairs (7,1),(7,2),(9,3) become (7,2),(9,3).
        tempCounterRow = -1
        For i = fz_for_belmemex_mloc.Rows.Count - 1 To 0 Step -1
            Dim tempFzId As Integer = fz_for_belmemex_mloc.Rows(i).Item("faultzone_id")

            If tempFzId = tempCounterRow Then
                fz_for_belmemex_mloc.Rows.RemoveAt(i)
            End If
            tempCounterRow = tempFzId

        Next

        ' Zones are laid out in zone_ordering_seq order while sheetRow only moves forward, so this
        ' order must match the row order buildBorderList saw in the template.
        Dim selectRows() As DataRow = fz_for_belmemex_mloc.Select("", "zone_ordering_seq asc")

        Try
            For Each row In selectRows
                Dim showRowCount = 0
                Dim fault_zone_start_row As Integer
                ' The count of the zone's template rows is used as the span only when the border
                ' list has no entry for the zone.
                Dim selectSubRows() As DataRow = fzTemplate.Tables(0).Select("faultzone_id='" & row("faultzone_id") & "'", "zone_ordering_seq,sub_zone_ordering_seq,test_ordering_seq asc")
                showRowCount = selectSubRows.Count

                ' The zone's first type 0 entry, its end row, is preferred, with a type 1 entry as
                ' fallback. ROW_INDEX + 1 is the first row after the zone, where the Do loop
                ' stops. A zone ending at row 3 with length 3 starts at row 1, spans 3 rows, and
                ' the loop formats rows 1 to 3.
                Dim border_object = fzBorder.FirstOrDefault(Function(x) x.FZ_ID = row("faultzone_id") And x.BORDER_TYPE = 0)
                If border_object Is Nothing Then
                    border_object = fzBorder.FirstOrDefault(Function(x) x.FZ_ID = row("faultzone_id") And x.BORDER_TYPE = 1)
                End If

                If Not border_object Is Nothing Then
                    fault_zone_start_row = border_object.ROW_INDEX + 1
                    showRowCount = border_object.FZ_ROW_LENGTH
                End If


                ' The zone's first cell in column 0 is merged down showRowCount rows to hold the
                ' zone name; column 5 is merged the same way for the condition code.
                fzt_sheet.Cells.Get(sheetRow, 0).BackColor = Color.White
                fzt_sheet.Cells.Get(sheetRow, 0).Border = apr
                fzt_sheet.Cells.Get(sheetRow, 0).CellType = textCellType
                fzt_sheet.Cells.Get(sheetRow, 0).Font = boldArial11
                fzt_sheet.Cells.Get(sheetRow, 0).ForeColor = Color.Black
                fzt_sheet.Cells.Get(sheetRow, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                fzt_sheet.Cells.Get(sheetRow, 0).RowSpan = showRowCount
                fzt_sheet.Cells.Get(sheetRow, 0).VerticalAlignment = CellVerticalAlignment.Center

                fzt_sheet.Cells.Get(sheetRow, 1).Border = whiteWhiteWhiteWhite
                fzt_sheet.Cells.Get(sheetRow, 1).CellType = textCellType
                fzt_sheet.Cells.Get(sheetRow, 1).Font = regArial10
                fzt_sheet.Cells.Get(sheetRow, 1).HorizontalAlignment = CellHorizontalAlignment.Left
                fzt_sheet.Cells.Get(sheetRow, 1).VerticalAlignment = CellVerticalAlignment.Center

                fzt_sheet.Cells.Get(sheetRow, 2).Border = whiteWhiteWhiteApr
                fzt_sheet.Cells.Get(sheetRow, 2).CellType = textCellType
                fzt_sheet.Cells.Get(sheetRow, 2).Font = regArial10

                fzt_sheet.Cells.Get(sheetRow, 3).Border = whiteWhite
                fzt_sheet.Cells.Get(sheetRow, 3).CellType = textCellType
                fzt_sheet.Cells.Get(sheetRow, 3).Font = regArial10
                fzt_sheet.Cells.Get(sheetRow, 3).HorizontalAlignment = CellHorizontalAlignment.Center
                fzt_sheet.Cells.Get(sheetRow, 3).ParseFormatInfo = CType((culture.NumberFormat.Clone), System.Globalization.NumberFormatInfo)
                ' Column 3 parses numbers with the en-US format and zero decimal digits; the clone
                ' keeps this change off the shared culture object.
                CType(fzt_sheet.Cells.Get(sheetRow, 3).ParseFormatInfo, System.Globalization.NumberFormatInfo).NumberDecimalDigits = 0
                fzt_sheet.Cells.Get(sheetRow, 3).ParseFormatString = "n"
                fzt_sheet.Cells.Get(sheetRow, 3).VerticalAlignment = CellVerticalAlignment.Center

                fzt_sheet.Cells.Get(sheetRow, 4).BackColor = Color.White
                fzt_sheet.Cells.Get(sheetRow, 4).Border = whiteWhiteWhiteWhite
                fzt_sheet.Cells.Get(sheetRow, 4).CellType = textCellType
                fzt_sheet.Cells.Get(sheetRow, 4).Font = regArial10
                fzt_sheet.Cells.Get(sheetRow, 4).HorizontalAlignment = CellHorizontalAlignment.Center
                fzt_sheet.Cells.Get(sheetRow, 4).VerticalAlignment = CellVerticalAlignment.Center

                fzt_sheet.Cells.Get(sheetRow, 5).BackColor = Color.White
                fzt_sheet.Cells.Get(sheetRow, 5).Border = whiteAprWhiteBlack
                fzt_sheet.Cells.Get(sheetRow, 5).CellType = textCellType
                fzt_sheet.Cells.Get(sheetRow, 5).Font = regArial11
                fzt_sheet.Cells.Get(sheetRow, 5).ForeColor = SystemColors.WindowText
                fzt_sheet.Cells.Get(sheetRow, 5).HorizontalAlignment = CellHorizontalAlignment.Center
                fzt_sheet.Cells.Get(sheetRow, 5).Locked = False
                fzt_sheet.Cells.Get(sheetRow, 5).RowSpan = showRowCount
                fzt_sheet.Cells.Get(sheetRow, 5).VerticalAlignment = CellVerticalAlignment.Center

                ' Formats every row of the zone; newValue is True when the border list has an
                ' entry at this row, which selects the border variants that draw the closing rule.
                Do While sheetRow < fault_zone_start_row
                    newValue = fzBorder.Exists(Function(x) x.ROW_INDEX = sheetRow)

                    ' Column 0 gets the button cell type on every row of the zone, replacing the
                    ' text type set just above on the first row.
                    fzt_sheet.Cells.Get(sheetRow, 0).CellType = buttonCellType
                    fzt_sheet.Cells.Get(sheetRow, 0).Font = boldArial11
                    If newValue Then
                        fzt_sheet.Cells.Get(sheetRow, 1).Border = apr
                    Else
                        fzt_sheet.Cells.Get(sheetRow, 1).Border = white

                    End If

                    fzt_sheet.Cells.Get(sheetRow, 1).CellType = textCellType
                    fzt_sheet.Cells.Get(sheetRow, 1).Font = regArial10
                    fzt_sheet.Cells.Get(sheetRow, 1).HorizontalAlignment = CellHorizontalAlignment.Left
                    fzt_sheet.Cells.Get(sheetRow, 1).VerticalAlignment = CellVerticalAlignment.Center

                    If newValue Then
                        fzt_sheet.Cells.Get(sheetRow, 2).Border = whiteWhiteWhite
                    Else
                        fzt_sheet.Cells.Get(sheetRow, 2).Border = apr1
                    End If


                    fzt_sheet.Cells.Get(sheetRow, 2).CellType = textCellType
                    fzt_sheet.Cells.Get(sheetRow, 2).Font = regArial10

                    If newValue Then
                        fzt_sheet.Cells.Get(sheetRow, 3).Border = whiteWhiteWhite
                    Else
                        fzt_sheet.Cells.Get(sheetRow, 3).Border = apr1
                    End If


                    fzt_sheet.Cells.Get(sheetRow, 3).CellType = textCellType
                    fzt_sheet.Cells.Get(sheetRow, 3).Font = regArial10
                    fzt_sheet.Cells.Get(sheetRow, 3).HorizontalAlignment = CellHorizontalAlignment.Center
                    fzt_sheet.Cells.Get(sheetRow, 3).VerticalAlignment = CellVerticalAlignment.Center

                    If newValue Then
                        fzt_sheet.Cells.Get(sheetRow, 4).Border = apr
                    Else
                        fzt_sheet.Cells.Get(sheetRow, 4).Border = white
                    End If


                    fzt_sheet.Cells.Get(sheetRow, 4).CellType = textCellType
                    fzt_sheet.Cells.Get(sheetRow, 4).Font = regArial10
                    fzt_sheet.Cells.Get(sheetRow, 4).HorizontalAlignment = CellHorizontalAlignment.Center
                    fzt_sheet.Cells.Get(sheetRow, 4).ParseFormatInfo = CType(culture.DateTimeFormat.Clone, System.Globalization.DateTimeFormatInfo)
                    ' Column 4 parses dates with an en-US clone and the M/d/yy pattern.
                    fzt_sheet.Cells.Get(sheetRow, 4).ParseFormatString = "M/d/yy"

                    fzt_sheet.Cells.Get(sheetRow, 4).VerticalAlignment = CellVerticalAlignment.Center

                    ' sheetRow carries on into the next zone, so each zone begins where the
                    ' previous block ended.
                    sheetRow = sheetRow + 1
                Loop
            Next
        Catch ex As Exception
        End Try

        ' Column headers and column labels carry the same translated titles as the headings in row
        ' 0.
        fzt_sheet.ColumnHeader.Cells.Get(0, 0).Text = MultiLang.Translate("Group name")
        fzt_sheet.ColumnHeader.Cells.Get(0, 1).Text = MultiLang.Translate("Test Type")
        fzt_sheet.ColumnHeader.Cells.Get(0, 2).Text = MultiLang.Translate("Sub Test Type")
        fzt_sheet.ColumnHeader.Cells.Get(0, 3).Text = MultiLang.Translate("Value")
        fzt_sheet.ColumnHeader.Cells.Get(0, 4).Text = MultiLang.Translate("Date")
        fzt_sheet.ColumnHeader.Cells.Get(0, 5).Text = MultiLang.Translate("Condition Code")

        ' The header row is set to 35 pixels high to fit the two-word translated titles.
        fzt_sheet.ColumnHeader.Rows.Get(0).Height = 35

        fzt_sheet.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        fzt_sheet.Columns.Get(0).Label = MultiLang.Translate("Group name")

        fzt_sheet.Columns.Get(0).Width = 100.0!
        fzt_sheet.Columns(1).Label = MultiLang.Translate("Test Type")
        fzt_sheet.Columns(1).Width = 30.0!
        fzt_sheet.Columns(2).Label = MultiLang.Translate("Sub Test Type")
        fzt_sheet.Columns(2).VerticalAlignment = CellVerticalAlignment.Center
        fzt_sheet.Columns(2).Width = 170.0!
        fzt_sheet.Columns(3).Label = MultiLang.Translate("Value")
        fzt_sheet.Columns(3).Width = 100.0!
        fzt_sheet.Columns(4).Label = MultiLang.Translate("Date")
        fzt_sheet.Columns(4).Width = 139.0!
        fzt_sheet.Columns(5).Label = MultiLang.Translate("Condition Code")
        fzt_sheet.Columns(5).VerticalAlignment = CellVerticalAlignment.Center
        fzt_sheet.Columns(5).Width = 115.0!
        fzt_sheet.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        fzt_sheet.DefaultStyle.Parent = "DataAreaDefault"
        fzt_sheet.RowHeader.Visible = False
        fzt_sheet.SheetName = "Sheet1"
        fzt_sheet.ReferenceStyle = ReferenceStyle.A1
        Return fzt_sheet
    End Function

    ''' <summary>
    ''' Walks the template rows in order, counting sheet rows and recording where each zone or
    ''' sub-zone block ends. Counting starts at 1 because row 0 holds the headings. A sub-zone's
    ''' first test adds a row for its title, matching the extra row Load_gridFaultZone writes when
    ''' SubZone changes. Type 0 marks a zone's last row, type 1 a sub-zone's last row flagged
    ''' add_sub_border.
    ''' </summary>
    Private Sub buildBorderList(ByVal incoming_fz_template As DataSet, ByRef return_list_of_borders As List(Of borderObj), ByRef return_total_rows As Integer)
        Dim i As Integer
        Dim row_value As DataRow


        i = 0
        return_list_of_borders = New List(Of borderObj)
        return_total_rows = 1
        Do
            Try
                ' A row whose values make a comparison throw is caught below and still counted as
                ' one sheet row.
                row_value = incoming_fz_template.Tables(0).Rows(i)
                If row_value.Item("sub_zone_ordering_seq") IsNot DBNull.Value Then
                    ' The first test of a sub-zone, test_ordering_seq 0 with a sub_faultzone_id,
                    ' costs one extra row for the sub-zone title line.
                    If row_value.Item("test_ordering_seq") = 0 And row_value.Item("sub_faultzone_id") IsNot DBNull.Value Then
                        return_total_rows += 1
                    End If

                    ' The last template row always closes its zone with a type 0 entry.
                    If i = incoming_fz_template.Tables(0).Rows.Count - 1 Then
                        return_list_of_borders.Add(New borderObj(row_value.Item("faultzone_id"), 0, return_total_rows))
                    ElseIf incoming_fz_template.Tables(0).Rows(i + 1).Item("test_ordering_seq") > row_value.Item("test_ordering_seq") Then

                    Else
                        ' When the next row's test_ordering_seq does not rise, this row ends a
                        ' sub-zone, and an add_sub_border of 1 asks for a rule under it.
                        If row_value.Item("add_sub_border") = 1 Then
                            return_list_of_borders.Add(New borderObj(row_value.Item("faultzone_id"), 1, return_total_rows))
                        End If

                    End If
                    i += 1
                    return_total_rows += 1

                Else
                    ' Outside sub-zones, a zone ends at the last template row or where the next
                    ' row restarts test_ordering_seq at 0.
                    If i = incoming_fz_template.Tables(0).Rows.Count - 1 Then
                        return_list_of_borders.Add(New borderObj(row_value.Item("faultzone_id"), 0, return_total_rows))
                    ElseIf incoming_fz_template.Tables(0).Rows(i + 1).Item("test_ordering_seq") = 0 Then
                        return_list_of_borders.Add(New borderObj(row_value.Item("faultzone_id"), 0, return_total_rows))
                    End If
                    i += 1
                    return_total_rows += 1

                End If
                row_value = Nothing
            Catch ex As Exception
                ' A failing row is skipped but still takes a sheet row, so the count stays aligned
                ' with the rows written later.
                i += 1
                return_total_rows += 1
            End Try
        Loop Until i > incoming_fz_template.Tables(0).Rows.Count - 1
        ' After the loop the count gains one more row, and the last zone gets a further type 0
        ' entry at that row. For three rows of one zone with seq 0,1,2, entries fall at rows 3 and
        ' 4 and RowCount is 5.
        return_total_rows += 1
        return_list_of_borders.Add(New borderObj(incoming_fz_template.Tables(0).Rows(i - 1).Item("faultzone_id"), 0, return_total_rows - 1))

        ' An entry followed by another zone's entry, and the final entry, is forced to type 0, so
        ' the last entry of each zone in the list is type 0 even if it was recorded as type 1.
        For list_counter = 0 To return_list_of_borders.Count - 1
            If (list_counter + 1) < return_list_of_borders.Count Then
                If return_list_of_borders(list_counter).FZ_ID <> return_list_of_borders(list_counter + 1).FZ_ID Then
                    return_list_of_borders(list_counter).BORDER_TYPE = 0
                End If
            Else
                return_list_of_borders(list_counter).BORDER_TYPE = 0
            End If
        Next


        Try
            Dim lastIndex As Integer = 0
            ' Each type 0 entry's length is its row minus the previous type 0 row, starting from 0
            ' for the heading. Two two-row zones give entries at rows 2 and 4 with lengths 2 and
            ' 2, plus the closing entry at 5 with length 1.
            For counter = 0 To return_list_of_borders.Count - 1
                If return_list_of_borders(counter).BORDER_TYPE = 0 Then
                    return_list_of_borders(counter).FZ_ROW_LENGTH = return_list_of_borders(counter).ROW_INDEX - lastIndex
                    lastIndex = return_list_of_borders(counter).ROW_INDEX
                End If

            Next


        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Reloads a new DataSet into the grid FormInitialize built, without rebuilding the layout, so
    ''' the new data must fit the same template rows. It repeats the asset copy, grid fill, health
    ''' and nameplate steps, and appends report info to the existing chart DataSet. Errors are not
    ''' caught here and propagate to the caller.
    ''' </summary>
    Public Function RefreshFaultZone(ByVal faultzone_dataset As DataSet) As Boolean

        Dim dr As DataRow


        _dsFaultZones = faultzone_dataset

        dr = _dsFaultZones.Tables("AssetInfo").Rows(0)
        _AssetUUID = dr.Item("AssetUUID").ToString
        _AssetOrgSite = dr("AssetOrgSite")
        _AssetTypeID = dr("AssetTypeID")
        _AssetName = dr("AssetName")
        _AssetLocation = dr("AssetLocation")
        _ASDBID = dr("as_db_id")
        _ASDBSite = dr("as_db_site")
        _ASTypeCode = dr("as_type_code")
        _UserAssetID = dr("user_asset_id")

        Me.Text = MultiLang.TranslateFormat("Fault Zone Report | {0}", _AssetName)
        Load_gridFaultZone()
        UpdateHealthLevel(False)
        InitializeNamePlateData()

        AddReportInfo()
        ' Stamps the label with the current local time in the default format, where FormInitialize
        ' shows the newest test date instead.
        lblTimeGeneratedVal.Text = Now.ToString
        Me.isFormInitialize = True

        Return True

    End Function

    ''' <summary>
    ''' Writes the Abstract and Details rows into the sheet laid out by generateFZSheet. For each
    ''' zone it fills the name and condition cells and copies their tags down the merged rows. It
    ''' then writes one row per test, plus a title row whenever the SubZone changes. A loading form
    ''' shows progress, and errors are displayed rather than thrown.
    ''' </summary>
    Private Sub Load_gridFaultZone()
        Dim defaultRowCount As Short
        Dim conditionCode As ConditionCellTag
        Dim cell As New FarPoint.Win.Spread.CellType.TextCellType
        Dim sheetCell As FarPoint.Win.Spread.Cells
        Dim nextRow As Short
        Dim subZone As String
        Dim rowDetail As DataRow
        Dim testDate As Date
        Dim selectRows() As DataRow

        Dim loading = New loadingForm
        ' The progress maximum is the number of zones, advanced once per Abstract row.
        loading.SetPBMaxValue(_dsFaultZones.Tables("Abstract").Rows.Count)

        loading.Show()
        Try

            sheetCell = _gridFaultZone.ActiveSheet.Cells

            ' Data starts at row 1 under the headings, and the counter runs on across zones
            ' without jumping to layout start rows, so the rows written per zone must equal the
            ' rows the layout gave it.
            defaultRowCount = 1

            For Each rowAbstract As DataRow In _dsFaultZones.Tables("Abstract").Rows
                ' DoEvents lets the loading form repaint and the message loop run between steps,
                ' so other handlers can run while the grid is only partly filled.
                System.Windows.Forms.Application.DoEvents()
                subZone = ""
                For counter As Short = 0 To 5
                    ' All six cells of the zone's first row are reset to one shared text cell type
                    ' before being filled.
                    sheetCell(defaultRowCount, counter).CellType = cell

                Next
                conditionCode = New ConditionCellTag
                loading.SetLabelAndIncrementProgressBar(MultiLang.TranslateFormat("Loading Faultzone : {0}", rowAbstract("FaultZone")))
                sheetCell(defaultRowCount, 0).Text = CStr(rowAbstract("FaultZone"))
                ' The column 0 tag holds FaultZone_ID for the description click and tooltip; the
                ' column 5 tag below holds a ConditionCellTag with the id and severity rank for
                ' the recommendation.
                sheetCell(defaultRowCount, 0).Tag = rowAbstract("FaultZone_ID")

                conditionCode.FaultZone_ID = CStr(rowAbstract("FaultZone_ID"))
                conditionCode.Severity_Rank = CStr(rowAbstract("severity_rank"))

                sheetCell(defaultRowCount, 5).Tag = conditionCode
                sheetCell(defaultRowCount, 5).Text = CStr(rowAbstract("Condition"))

                ' backColor and foreColor hold Win32 color integers, red in the low byte, so 255
                ' gives pure red.
                sheetCell(defaultRowCount, 5).BackColor = System.Drawing.ColorTranslator.FromWin32(CInt(rowAbstract("backColor")))
                sheetCell(defaultRowCount, 5).ForeColor = System.Drawing.ColorTranslator.FromWin32(CInt(rowAbstract("foreColor")))

                ' RowSpan comes from generateFZSheet; the zone id and condition tag are copied to
                ' every row under the merged cells, so a click or hover on any of those rows finds
                ' them. RowSpan 3 starting at row 1 tags rows 2 and 3.
                For nextRow = 1 To CShort(sheetCell(defaultRowCount, 0).RowSpan - 1)
                    System.Windows.Forms.Application.DoEvents()
                    sheetCell(CShort(defaultRowCount + nextRow), 0).Tag = rowAbstract("FaultZone_ID")
                    sheetCell(CShort(defaultRowCount + nextRow), 5).Tag = conditionCode
                    System.Windows.Forms.Application.DoEvents()
                Next
                If rowAbstract("bold") = True Then
                    sheetCell(defaultRowCount, 5).Font = New System.Drawing.Font(sheetCell(defaultRowCount, 5).Font, FontStyle.Bold)

                Else
                    sheetCell(defaultRowCount, 5).Font = New System.Drawing.Font(sheetCell(defaultRowCount, 5).Font, FontStyle.Regular)
                End If

                ' Details are matched to the zone by name; single quotes are doubled for the
                ' filter expression, so Motor's End becomes Motor''s End.
                selectRows = _dsFaultZones.Tables("Details").Select("FaultZone='" & CStr(rowAbstract("FaultZone")).Replace("'", "''") & "'")

                For Each rowDetail In selectRows
                    System.Windows.Forms.Application.DoEvents()

                    ' A test without a SubZone goes into column 1 on the current row, colored
                    ' across columns 1 to 4.
                    If rowDetail("SubZone") = "" Then
                        sheetCell(defaultRowCount, 1).Text = CStr(rowDetail("TestTypeLabel"))
                        sheetCell(defaultRowCount, 1, defaultRowCount, 4).BackColor = System.Drawing.ColorTranslator.FromWin32(CInt(rowDetail("backColor")))
                        sheetCell(defaultRowCount, 1, defaultRowCount, 4).ForeColor = System.Drawing.ColorTranslator.FromWin32(CInt(rowDetail("foreColor")))
                    ElseIf subZone <> rowDetail("SubZone") Then


                        ' A new SubZone writes its name in column 1 and moves down a row, so the
                        ' test lands in column 2 beneath it; this is the extra row buildBorderList
                        ' counts.
                        sheetCell(defaultRowCount, 1).Text = CStr(rowDetail("SubZone"))
                        subZone = CStr(rowDetail("SubZone"))
                        defaultRowCount = CShort(defaultRowCount + 1)


                        sheetCell(defaultRowCount, 2).Text = CStr(rowDetail("TestTypeLabel"))
                        sheetCell(defaultRowCount, 2, defaultRowCount, 4).BackColor = System.Drawing.ColorTranslator.FromWin32(CInt(rowDetail("backColor")))
                        sheetCell(defaultRowCount, 2, defaultRowCount, 4).ForeColor = System.Drawing.ColorTranslator.FromWin32(CInt(rowDetail("foreColor")))

                    Else
                        ' Further tests of the same sub-zone go straight into column 2 on the
                        ' current row.
                        sheetCell(defaultRowCount, 2).Text = CStr(rowDetail("TestTypeLabel"))
                        sheetCell(defaultRowCount, 2, defaultRowCount, 4).BackColor = System.Drawing.ColorTranslator.FromWin32(CInt(rowDetail("backColor")))
                        sheetCell(defaultRowCount, 2, defaultRowCount, 4).ForeColor = System.Drawing.ColorTranslator.FromWin32(CInt(rowDetail("foreColor")))

                    End If

                    Try ' To test for dates and Format to 2 decimal points
                        Dim parsedValue As Double
                        ' And binds tighter than Or, so a value is shown with two decimals if Val
                        ' gives non-zero, or if the class is not MCE and the text parses as a
                        ' number. Thus 7.1 shows 7.10, and 0 outside MCE shows 0.00. For MCE a 0
                        ' is shown as its raw text, and text that does not parse is kept as is.
                        If Val(rowDetail("Value")) <> 0 Or rowDetail("tech_class_name") <> "MCE" And Double.TryParse(rowDetail("Value").ToString, parsedValue) Then
                            sheetCell(defaultRowCount, 3).Text = Format(Val(rowDetail("Value")), "0.00")
                        Else
                            sheetCell(defaultRowCount, 3).Text = CStr(rowDetail("Value"))

                        End If


                        ' The column 1 tag carries the test's Tag value used by the Value and Date
                        ' clicks and tooltips; DBNull becomes Nothing so their Is Nothing checks
                        ' skip the row.
                        If rowDetail("Tag") Is DBNull.Value Then
                            sheetCell(defaultRowCount, 1).Tag = Nothing
                        Else
                            sheetCell(defaultRowCount, 1).Tag = rowDetail("Tag")
                        End If

                        ' The column 2 tag is the whole Details row; the Test Type and Sub Test
                        ' Type clicks read the base type id from it.
                        sheetCell(defaultRowCount, 2).Tag = rowDetail

                        If rowDetail("bold") = True Then
                            sheetCell(defaultRowCount, 1, defaultRowCount, 4).Font = New System.Drawing.Font(sheetCell(defaultRowCount, 1).Font, FontStyle.Bold)
                        Else
                            sheetCell(defaultRowCount, 1, defaultRowCount, 4).Font = New System.Drawing.Font(sheetCell(defaultRowCount, 1).Font, FontStyle.Regular)
                        End If


                        ' A non-empty TestDate is parsed by General.convertTestDateTime and then
                        ' converted for display; an empty one leaves the date cell blank.
                        If rowDetail("TestDate") <> "" Then
                            testDate = General.convertTestDateTime(CType(rowDetail("TestDate"), String), 0)
                            sheetCell(defaultRowCount, 4).Text = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(testDate)
                        Else
                            sheetCell(defaultRowCount, 4).Text = ""
                        End If
                    Catch ex As Exception

                    End Try
                    ' The row advances even when a cell step above failed, so later tests still
                    ' land on their own rows.
                    defaultRowCount = CShort(defaultRowCount + 1)
                    System.Windows.Forms.Application.DoEvents()
                Next

                System.Windows.Forms.Application.DoEvents()

            Next rowAbstract
        Catch ex As Exception
            ' Errors are shown and the loop stops, but the loading form below is closed on either
            ' path.
            Debug.DisplayError(ex)

        End Try
        loading.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the nameplate panel from the asset's summary and stores the grid inside it in
    ''' gridNamePlate. Errors are rethrown.
    ''' </summary>
    Private Sub InitializeNamePlateData()
        Dim np_panel As Panel

        Try
            PanelNP.Controls.Clear()
            np_panel = Spreads.CreateNamePlatePanel(MyBase.UI, PdO.getBelmeMexAssetSummaryList(_AssetOrgSite, _AssetUUID), True, True, True, Nothing, False, Nothing)
            ' The first child of the created panel is taken as the nameplate spread, so the panel
            ' must place that spread at index 0.
            gridNamePlate = np_panel.Controls(0)
            PanelNP.Controls.Add(np_panel)
            np_panel.Dock = DockStyle.Fill

        Catch ex As Exception

            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Appends five rows to ReportInfo: Title, Reporter, CreatedDate, AssetName and AssetLocation.
    ''' Their display names come from the DataAnalysis_Header row of the report label definitions.
    ''' Each call adds another five rows, and any error, including a missing table, is swallowed.
    ''' </summary>
    Private Sub AddReportInfo()
        Dim dt As DataTable
        Dim dr As DataRow
        Dim translate_dataset As DataSet

        Try
            dt = _dsChartXML.Tables("ReportInfo")
            translate_dataset = Report.getReportLabelDef

            dr = dt.NewRow
            dr.Item("Name") = "Title"
            dr.Item("Display_Name") = translate_dataset.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            dr.Item("Value") = Me.Text
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr.Item("Name") = "Reporter"
            dr.Item("Display_Name") = translate_dataset.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            ' The reporter is the name of the agent in the UI's active selection.
            dr.Item("Value") = UI.activeSelection.agent.agent_name
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr.Item("Name") = "CreatedDate"
            dr.Item("Display_Name") = translate_dataset.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' The slashes in MM/dd/yyyy are replaced by the current culture's date separator.
            dr.Item("Value") = Format(Now, "MM/dd/yyyy")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr.Item("Name") = "AssetName"
            dr.Item("Display_Name") = translate_dataset.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            dr.Item("Value") = _AssetName
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr.Item("Name") = "AssetLocation"
            dr.Item("Display_Name") = translate_dataset.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            dr.Item("Value") = _AssetLocation
            dt.Rows.Add(dr)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub AddChartInfo()

        Try


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Dispatches a click by column. Column 0 shows the zone description, columns 1 and 2 the test
    ''' description, column 3 opens the test history, column 4 the raw data and column 5 the
    ''' recommendation. Each action needs the matching cell tag set by Load_gridFaultZone.
    ''' </summary>
    Private Sub gridFaultZone_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs)
        Dim rowIndex As Short
        Dim colIndex As Short
        Dim cells As FarPoint.Win.Spread.Cells
        Dim belmemex_mloc_base_type_id As String

        Try
            rowIndex = e.Row
            colIndex = e.Column

            cells = _gridFaultZone.ActiveSheet.Cells
            Cursor.Current = Cursors.WaitCursor

            Select Case colIndex
                Case 0
                    If Not cells(rowIndex, 0).Tag Is Nothing Then
                        DisplayFZDescription(cells(rowIndex, 0).Tag)
                    End If

                Case 1
                    If Not cells(rowIndex, 2).Tag Is Nothing Then
                        ' The Tag here is a DataRow, indexed late-bound by column name.
                        belmemex_mloc_base_type_id = cells(rowIndex, 2).Tag("belmemex_mloc_base_type_id")
                        DisplayMlocDescription(belmemex_mloc_base_type_id)
                    End If

                Case 2
                    If Not cells(rowIndex, 2).Tag Is Nothing Then
                        belmemex_mloc_base_type_id = cells(rowIndex, 2).Tag("belmemex_mloc_base_type_id")
                        DisplayMlocDescription(belmemex_mloc_base_type_id)
                    End If
                Case 3
                    'Open Fault Zone And Show Test Type List Tree
                    If Not cells(rowIndex, 1).Tag Is Nothing Then
                        showTestSelectionTestHistory(cells(rowIndex, 1).Tag)
                    End If
                Case 4
                    'display raw data
                    If Not cells(rowIndex, 1).Tag Is Nothing Then
                        ' Raw data is not opened for test_type_id 5 through 8; MouseMove shows a
                        ' matching tooltip for those rows.
                        If Not (cells(rowIndex, 1).Tag("test_type_id") >= 5 And cells(rowIndex, 1).Tag("test_type_id") <= 8) Then
                            showTestSelectionRawData(cells(rowIndex, 1).Tag)
                        End If
                    End If
                Case 5
                    'Open Fault Zone No test list
                    If Not cells(rowIndex, 5).Tag Is Nothing Then
                        ' The Tag is a ConditionCellTag, read late-bound because the Tag property
                        ' is typed Object.
                        DisplayFZRecommendation(cells(rowIndex, 5).Tag.FaultZone_ID, CStr(cells(rowIndex, 5).Tag.Severity_Rank))
                    End If
            End Select

        Catch ex As Exception
            ' Any error is logged and also reported to the user; the cursor is restored to the
            ' arrow after either path.
            Debug.DisplayError(ex, "Error Initializing grid")
            MessageBox.Show(MultiLang.TranslateFormat("An error occurred while trying to initialize the function.{0}Please reopen this form and try again", Environment.NewLine), _
                MultiLang.Translate("Grid Initializing error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Cursor.Current = Cursors.Arrow
    End Sub

    Private Sub gridFaultZone_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _gridFaultZone.Select()
        _gridFaultZone.SetCursor(FarPoint.Win.Spread.CursorType.Normal, System.Windows.Forms.Cursors.Arrow)
    End Sub

    ''' <summary>
    ''' Sets a tooltip and hand cursor that describe what a click in the cell under the pointer
    ''' would do, following the same column rules as CellClick. When no action applies, the
    ''' translated cell text is used. Work is repeated only when the pointer enters a different
    ''' cell.
    ''' </summary>
    Private Sub gridFaultZone_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim cellX As Short
        Dim cellY As Short
        Dim message As String

        Try
            ' Hit-tests the first viewport at the pointer position to find the row and column
            ' under the mouse.
            Dim srcRange As FarPoint.Win.Spread.Model.CellRange = _gridFaultZone.GetCellFromPixel(0, 0, e.X, e.Y)
            cellY = srcRange.Row
            cellX = srcRange.Column

            ' Moving within the same cell returns early, avoiding repeated handler calls on every
            ' mouse move.
            If _ToolTipRow = cellY And _ToolTipCol = cellX Then
                Return
            Else
                _ToolTipRow = cellY
                _ToolTipCol = cellX
            End If

            Dim set_tool_tip As Boolean = True
            Dim cur_cell As FarPoint.Win.Spread.Cell
            Dim test_url As List(Of String)

            With _gridFaultZone.ActiveSheet.Cells
                Select Case cellX
                    Case 0  'Display pop up for faultzonedescription
                        If Not (.Get(cellY, 0).Tag Is Nothing) Then
                            cur_cell = .Get(cellY, 0)
                            ' Each handler call returns a list whose item 1 is the display name
                            ' used in the tooltip; the same lists fill the footer labels on click.
                            test_url = _faultZoneMsgHandler.DisplayFZDescription(cur_cell.Tag)
                            message = MultiLang.TranslateFormat("View {0} Description", test_url(1))
                            ToolTip.SetToolTip(_gridFaultZone, message)
                            _gridFaultZone.SetCursor(FarPoint.Win.Spread.CursorType.Normal, System.Windows.Forms.Cursors.Hand)
                        Else
                            set_tool_tip = False
                        End If

                    Case 1  'Display generic pop up comment for MLOC
                        If Not (.Get(cellY, 2).Tag Is Nothing) Then
                            test_url = _faultZoneMsgHandler.DisplayMlocDescription(.Get(cellY, 2).Tag("belmemex_mloc_base_type_id"))
                            message = MultiLang.TranslateFormat("View {0} Description", test_url(1))
                            ToolTip.SetToolTip(_gridFaultZone, message)
                            _gridFaultZone.SetCursor(FarPoint.Win.Spread.CursorType.Normal, System.Windows.Forms.Cursors.Hand)
                        Else
                            set_tool_tip = False
                        End If

                    Case 2  'Display generic pop up comment for MLOC
                        If Not (.Get(cellY, 2).Tag Is Nothing) Then
                            test_url = _faultZoneMsgHandler.DisplayMlocDescription(.Get(cellY, 2).Tag("belmemex_mloc_base_type_id"))
                            message = MultiLang.TranslateFormat("View {0} Description", test_url(1))
                            ToolTip.SetToolTip(_gridFaultZone, message)
                            _gridFaultZone.SetCursor(FarPoint.Win.Spread.CursorType.Normal, System.Windows.Forms.Cursors.Hand)
                        Else
                            set_tool_tip = False
                        End If

                    Case 3  'Display generic pop up 
                        If Not (.Get(cellY, 1).Tag Is Nothing) Then
                            message = MultiLang.TranslateFormat("Open {0} Test History", .Get(cellY, 1).Tag("test_name"))
                            ToolTip.SetToolTip(_gridFaultZone, message)
                            _gridFaultZone.SetCursor(FarPoint.Win.Spread.CursorType.Normal, System.Windows.Forms.Cursors.Hand)
                        Else
                            set_tool_tip = False
                        End If


                    Case 4  'open up raw data
                        If Not (.Get(cellY, 1).Tag Is Nothing) Then
                            ' For test types 5 to 8 the tooltip says raw data is unavailable and
                            ' the cursor stays an arrow, matching the click handler, which ignores
                            ' these rows.
                            If (.Get(cellY, 1).Tag("test_type_id") >= 5 And .Get(cellY, 1).Tag("test_type_id") <= 8) Then
                                message = MultiLang.TranslateFormat("Raw Data is not available for {0}", .Get(cellY, 1).Tag("test_name"))
                                _gridFaultZone.SetCursor(FarPoint.Win.Spread.CursorType.Normal, System.Windows.Forms.Cursors.Arrow)
                            Else
                                message = MultiLang.TranslateFormat("Open {0} Raw Data", .Get(cellY, 1).Tag("test_name"))
                                _gridFaultZone.SetCursor(FarPoint.Win.Spread.CursorType.Normal, System.Windows.Forms.Cursors.Hand)
                            End If

                            ToolTip.SetToolTip(_gridFaultZone, message)

                        Else
                            set_tool_tip = False
                        End If

                    Case 5  'Display generic pop up comment for faultzone rec
                        If Not (.Get(cellY, 5).Tag Is Nothing) Then
                            ' The tooltip takes its name from the zone description lookup, while a
                            ' click on this column shows the recommendation.
                            test_url = _faultZoneMsgHandler.DisplayFZDescription(.Get(cellY, 5).Tag.FaultZone_ID)
                            message = MultiLang.TranslateFormat("View {0} Recommendation", test_url(1))
                            ToolTip.SetToolTip(_gridFaultZone, message)
                            _gridFaultZone.SetCursor(FarPoint.Win.Spread.CursorType.Normal, System.Windows.Forms.Cursors.Hand)
                        Else
                            set_tool_tip = False
                        End If


                    Case Else
                        set_tool_tip = False
                End Select

                ' Cells with no action fall back to their own translated text as the tooltip.
                If set_tool_tip = False Then
                    Try
                        If .Get(cellY, cellX).Text Is DBNull.Value Then
                            message = ""
                        Else
                            message = MultiLang.Translate(.Get(cellY, cellX).Text)
                        End If
                    Catch ex As Exception
                        ' If reading or translating the text fails, the tooltip shows the column
                        ' and row numbers instead.
                        message = MultiLang.TranslateFormat("In Development -  Action To Be Determined (c{0},r{1})", cellX, cellY)
                    End Try
                    ToolTip.SetToolTip(_gridFaultZone, message)
                    _gridFaultZone.SetCursor(FarPoint.Win.Spread.CursorType.Normal, System.Windows.Forms.Cursors.Hand)
                End If
            End With
        Catch ex As Exception
            ' Any other error just resets the cursor to an arrow without changing the tooltip.
            _gridFaultZone.SetCursor(FarPoint.Win.Spread.CursorType.Normal, System.Windows.Forms.Cursors.Arrow)
        End Try
    End Sub


    ''' <summary>
    ''' Clears the tooltip and resets the cached cell to -1, so re-entering any cell rebuilds its
    ''' tooltip.
    ''' </summary>
    Private Sub gridFaultZone_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ToolTip.SetToolTip(_gridFaultZone, "")
        _ToolTipRow = -1
        _ToolTipCol = -1
        _gridFaultZone.SetCursor(FarPoint.Win.Spread.CursorType.Normal, System.Windows.Forms.Cursors.Arrow)
    End Sub
    ''' <summary>
    ''' Shows the asset's health name and color in lblValCond and stores the name in _healthName. If
    ''' either the name or the color is empty, both are looked up first; any failure is swallowed
    ''' and leaves the label unchanged.
    ''' </summary>
    Public Sub UpdateHealthLevel(Optional ByVal internal_change As Boolean = True, Optional ByVal health_name As String = "", Optional ByVal health_rgb_color As String = "")
        Dim iColor As Integer

        Try
            If health_name = "" Or health_rgb_color = "" Then
                ' The lookup passes pdo, the org site and UUID, _healthLevel and both strings to
                ' General.GetHealthLevel; the strings are then used as they stand after that call.
                Call General.GetHealthLevel(pdo, _AssetOrgSite, _AssetUUID, _healthLevel, health_name, health_rgb_color, -1)
            End If

            _healthName = health_name
            lblValCond.Text = health_name

            ' The RGB string becomes an integer through General.convertRGBStringToInteger and is
            ' then read as a Win32 color.
            iColor = General.convertRGBStringToInteger(health_rgb_color)
            lblValCond.BackColor = System.Drawing.ColorTranslator.FromWin32(iColor)


            If internal_change Then

            End If
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Fills the footer from the handler's three-item list: item 0 as heading, item 1 as name, item
    ''' 2 as body text. Errors appear in a message box instead of propagating.
    ''' </summary>
    Private Sub DisplayMlocDescription(ByVal belmemex_mloc_base_type_id As String)
        Dim footer_text As List(Of String)

        Try
            footer_text = _faultZoneMsgHandler.DisplayMlocDescription(belmemex_mloc_base_type_id)
            lblRecDesc.Text = footer_text(0)
            lblFaultZone.Text = footer_text(1)
            rtbRecDesc.Text = footer_text(2)

        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Error Showing FaultZone Description"), _
        MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    ''' <summary>
    ''' Same footer as the description for tests, but the heading is the fixed translated word
    ''' Description instead of item 0.
    ''' </summary>
    Private Sub DisplayFZDescription(ByVal faultzone_id As String)
        Dim footer_text As List(Of String)

        Try
            footer_text = _faultZoneMsgHandler.DisplayFZDescription(faultzone_id)
            lblRecDesc.Text = MultiLang.Translate("Description")
            lblFaultZone.Text = footer_text(1)
            rtbRecDesc.Text = footer_text(2)

        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Error Showing FaultZone Description"), _
       MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Asks the handler for the zone's recommendation at the given severity rank, passed as the
    ''' string stored in ConditionCellTag, and shows the three returned items in the footer.
    ''' </summary>
    Private Sub DisplayFZRecommendation(ByVal faultzone_id As String, ByVal severity_rank As String)

        Dim footer_text As List(Of String)

        Try
            footer_text = _faultZoneMsgHandler.DisplayFZRecommendation(faultzone_id, severity_rank)
            lblRecDesc.Text = footer_text(0)
            lblFaultZone.Text = footer_text(1)
            rtbRecDesc.Text = footer_text(2)

        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Error Showing FaultZone Recommendation"), _
        MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the nameplate only when UUID and org site match this form's asset; errors go to
    ''' Debug.DisplayError.
    ''' </summary>
    Public Sub UpdateAssetNamePlate(ByVal asset_UUID As String, ByVal asset_org_site As String, _
                                  ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String)
        Try
            If _AssetUUID = asset_UUID And _AssetOrgSite = asset_org_site Then
                InitializeNamePlateData()

            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Changes only the title; _AssetName keeps the old value until the next load reads AssetInfo
    ''' again, so report info and composed messages still use the old name.
    ''' </summary>
    Public Sub UpdateAssetName(ByVal asset_UUID As String, ByVal asset_org_site As String, _
                              ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, _
                              ByVal new_name As String)
        If _AssetUUID = asset_UUID And _AssetOrgSite = asset_org_site Then
            Me.Text = MultiLang.TranslateFormat("Fault Zone Report | {0}", new_name)
        End If

    End Sub
#End Region

#Region "IFormStackable implementation"
    ''' <summary>
    ''' The stacked-form close follows the normal Close path.
    ''' </summary>
    Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
        Me.Close()
    End Sub

    ''' <summary>
    ''' Overloads hides the base Show() for callers using this type or the interface, and makes the
    ''' same base call as showForm.
    ''' </summary>
    Public Overloads Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
        MyBase.Show(False)
    End Sub
#End Region

    ''' <summary>
    ''' condition code tag to determine the fault_zone_id and severity_rank
    ''' </summary>
    ''' <remarks></remarks>

    Private Class ConditionCellTag
        ''' <summary>
        ''' Both values are kept as strings from the Abstract row; Severity_Rank is passed to
        ''' DisplayFZRecommendation and FaultZone_ID to both the recommendation and the description
        ''' lookup.
        ''' </summary>
        Public Severity_Rank As String
        Public FaultZone_ID As String
    End Class

    ''' <summary>
    ''' One border list entry: FZ_ID is the zone, BORDER_TYPE 0 ends a zone and 1 ends a sub-zone,
    ''' and ROW_INDEX is the sheet row that carries the closing rule.
    ''' </summary>
    Private Class borderObj
        Public FZ_ID As Integer
        Public BORDER_TYPE As Integer
        Public ROW_INDEX As Integer
        ''' <summary>
        ''' Filled only for type 0 entries, in buildBorderList's final pass; type 1 entries keep 0,
        ''' and generateFZSheet reads it as the zone's row span.
        ''' </summary>
        Public FZ_ROW_LENGTH As Integer = 0


        Public Sub New(ByVal faultzone_id_val As Integer, ByVal border_type_val As Integer, ByVal row_index_val As Integer)
            FZ_ID = faultzone_id_val
            BORDER_TYPE = border_type_val
            ROW_INDEX = row_index_val
        End Sub
    End Class
#End Region


End Class
End Namespace
