' Shows a summary window for one asset in three areas: the left group box lists the latest tests
' grouped by tech class and then by section, with each test name and its date as links; the fault
' zone group box shows a coloured name label and condition label per fault zone; and the right
' group box holds a nameplate panel. The asset's identifiers are stored through the properties and
' must be set, together with the PdO and UI references, before the form loads, because the Load
' event calls loadLabels. A refresh clears both group boxes, builds the test list, requests fault
' zones from the Diagnostic component, and then draws the nameplate only when that request
' returned a dataset, recording the outcome in isPassed. Link clicks carry the test's DataRow in
' the label Tag and lead to test history, to raw data through the tech class component, or to the
' fault zone report.
Imports belmemex.util
Imports belmemex.util.selection
Imports belmemex.util.methodInterfaceObjects
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports AssetManager.belmemex.util

Namespace belmemex.assetmanager

Public Class FormAssetSummary
    Inherits BelmemexForm
#Region "Properties"
    ''' <summary>
    ''' Fetched again before each fault zone request rather than being kept from the first lookup.
    ''' </summary>
    Private _Diagnostic As Object ' used to get the diagnostic component ref to use method interface for viewing the fault zones associated with the asset
    ''' <summary>
    ''' Obtained once per form from AssetInterface.GetInstance and used for nameplate editing and
    ''' test history.
    ''' </summary>
    Private _assetInterface As AssetInterface = AssetInterface.GetInstance()
    ''' <summary>
    ''' Asset identity fields; test queries, fault zone requests and the update filters all read
    ''' them, so they must be filled through the properties before the form loads.
    ''' </summary>
    Private _asset_org_siteVal As String = ""
    Private _asset_UUIDVal As String = ""
    Private _asset_nameVal As String = ""
    Private _belmemexAssetTypeIDVal As String = ""
    ''' <summary>
    ''' Filled only through the write-only properties; updateAssetInfo compares them with its
    ''' arguments, and the fault zone and history requests pass them on.
    ''' </summary>
    Private _as_db_siteVal As String
    Private _as_db_idVal As String
    Private _as_type_codeVal As String
    Private _user_as_tagVal As String
    ''' <summary>
    ''' Each array starts with one empty slot. AddToLabel keeps index 0 unused and stores fault zone
    ''' n at index n, so a length above 1 means labels from an earlier run are on screen.
    ''' </summary>
    Private _lblFaultZone(0) As LinkLabel
    Private _lblCondition(0) As LinkLabel
    ''' <summary>
    ''' Set to True only when loadStatusListView adds the nameplate panel. Every failure path and
    ''' loadLabels reset it to False.
    ''' </summary>
    Private _isPassed As Boolean = False
    ''' <summary>
    ''' Result of the last GetFaultZones call; loadStatusListView draws the nameplate only while
    ''' this is not Nothing.
    ''' </summary>
    Private _dsFaultZones As DataSet
    Private _assetManagerChildRef As Object
#End Region 'Properties

#Region "Constructor/Designer"
    ''' <summary>
    ''' ConditionCodeControl1 exists only after InitializeComponent, so its Initialize call with the
    ''' active asset must stay after that call.
    ''' </summary>
    Public Sub New(ByRef reference_objects As ReferenceObjects)
        ' The method is required for the Windows Form Designer.
        MyBase.New(reference_objects)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        ConditionCodeControl1.Initialize(reference_objects, reference_objects.ActiveAsset, Nothing)

    End Sub

    ''' <summary>
    ''' Must be called before the form loads, since the test list and the nameplate query both go
    ''' through PdO.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo_ref As Object)
        PdO = pdo_ref
    End Sub
    ''' <summary>
    ''' Lets callers check, after loadLabels or a refresh, whether the nameplate panel was actually
    ''' drawn.
    ''' </summary>
    Public ReadOnly Property isPassed() As Boolean
        Get
            Return _isPassed
        End Get
    End Property
#End Region 'Constructor/Designer

#Region "Propertes"
    Public WriteOnly Property as_db_site() As String
        Set(ByVal value As String)
            _as_db_siteVal = value
        End Set
    End Property
    Public WriteOnly Property as_db_id() As String
        Set(ByVal value As String)
            _as_db_idVal = value
        End Set
    End Property
    Public WriteOnly Property as_type_code() As String
        Set(ByVal value As String)
            _as_type_codeVal = value
        End Set
    End Property
    Public WriteOnly Property setAssetManagerChildRef() As Object
        Set(ByVal value As Object)
            _assetManagerChildRef = value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before any fault zone or raw data action, because those look up components
    ''' through it.
    ''' </summary>
    Public Sub setUiRef(ByRef UI_obj As Object)
        UI = UI_obj
    End Sub
    Public Property asset_UUID() As String
        Get
            Return _asset_UUIDVal
        End Get
        Set(ByVal Value As String)
            _asset_UUIDVal = Value
        End Set
    End Property
    Public Property asset_org_site As String
        Get
            Return _asset_org_siteVal
        End Get
        Set(ByVal Value As String)
            _asset_org_siteVal = Value
        End Set
    End Property
    Public Property asset_name() As String
        Get
            Return _asset_nameVal
        End Get
        Set(ByVal Value As String)
            _asset_nameVal = Value
        End Set
    End Property
    Public Property asset_type_id() As String
        Get
            Return _belmemexAssetTypeIDVal
        End Get
        Set(ByVal Value As String)
            _belmemexAssetTypeIDVal = Value
        End Set
    End Property
    Public Property user_as_tag() As String
        Get
            Return _user_as_tagVal
        End Get
        Set(ByVal Value As String)
            _user_as_tagVal = Value
        End Set
    End Property
#End Region 'Propertes

#Region "Methods"
    ''' <summary>
    ''' Performs a full refresh: it clears both group boxes, then redraws the tests, the fault zones
    ''' and the nameplate. Any exception that those steps do not handle themselves shows a load
    ''' error, and the cursor is reset afterwards either way.
    ''' </summary>
    Public Sub loadLabels()
        If Not Me.Visible Then Return ' on autonompus updated this allows the form not to refresh. Feature not a bug. Only viewable forms can be refreashed.
        ' Reset first so that isPassed stays False unless this run reaches the nameplate.
        _isPassed = False
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Controls from the previous asset are disposed, not just removed, before the new ones are
        ' built.
        ClearAndDispose(GroupBoxRight.Controls)
        ClearAndDispose(GroupBoxLeft.Controls)
        Try
            ' Fault zones must be fetched before the nameplate is drawn, because
            ' loadStatusListView draws it only when GetFaultZones has stored the fault zones
            ' (_dsFaultZones).
            getLatestTestsDisplay()
            ' get fault zones and draw them
            GetFaultZones()
            ' draw the nameplate
            loadStatusListView()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Unable to load the StatusListView - FormAssetSummary - start – Press ""Ctrl C"" to Copy this Text to Clipboard"), MultiLang.Translate("Load Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.AppStarting

    End Sub
    ''' <summary>
    ''' Refreshes the form after a notification that an asset changed. It acts only when all five
    ''' identifiers equal the ones this form holds, so notifications for other assets are ignored.
    ''' </summary>
    Public Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal asset_dataset As DataSet)
        ' Or does not short-circuit, so every comparison is evaluated; a single mismatch is enough
        ' to return.
        If asset_UUID <> _asset_UUIDVal Or asset_org_site <> _asset_org_siteVal Or as_db_id <> _as_db_idVal Or as_db_site <> _as_db_siteVal Or as_type_code <> _as_type_codeVal Then Return
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ClearAndDispose(GroupBoxRight.Controls)
        ClearAndDispose(GroupBoxLeft.Controls)
        ' The title uses the first row of the dataset's asset table. An empty table raises here,
        ' after the group boxes were already cleared, and the exception reaches the caller.
        Text = MultiLang.TranslateFormat("Asset Summary - Asset Name: {0}", asset_dataset.Tables("asset").Rows(0).Item("user_tag_ident"))

        ' Unlike loadLabels, these two calls sit outside the Try, and neither a visibility check
        ' nor a reset of isPassed comes first. An exception from the fault zone request therefore
        ' propagates to the caller; only the nameplate step is guarded.
        getLatestTestsDisplay()
        ' get fault zones and draw them
        GetFaultZones()
        ' draw namelate
        Try
            loadStatusListView()
        Catch ex As Exception
            ' The cursor is restored before the dialog opens so the message box is not shown under
            ' the wait cursor.
            Cursor.Current = Cursors.AppStarting
            MessageBox.Show(MultiLang.Translate("Unable to load the StatusListView - FormAssetSummary - start – Press ""Ctrl C"" to Copy this Text to Clipboard"), MultiLang.Translate("Load Error Asset Info"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.AppStarting

    End Sub
    ''' <summary>
    ''' Takes a snapshot of the children first: disposing a control detaches it from its parent,
    ''' which would shift the collection while it was being iterated. With an empty collection the
    ''' array has an upper bound of -1, so nothing is disposed.
    ''' </summary>
    Private Sub ClearAndDispose(ByVal controls As Control.ControlCollection)
        Dim old(controls.Count - 1) As Control
        For k As Integer = 0 To controls.Count - 1
            old(k) = controls(k)
        Next k
        controls.Clear()
        For Each c As Control In old
            c.Dispose()
        Next c
    End Sub
    ''' <summary>
    ''' Builds the same request as LoadFaultZone but with showreport False, and here the returned
    ''' dataset is kept and drawn.
    ''' </summary>
    Private Sub GetFaultZones()
        ' creates the fault zone request for the given asset
        Dim _faultZonesbyAsset As New FaultZonesByAsset
        _faultZonesbyAsset.showreport = False
        _faultZonesbyAsset.AssetUUID = _asset_UUIDVal
        _faultZonesbyAsset.AssetOrgSite = _asset_org_siteVal
        _faultZonesbyAsset.BelmeMexAssetTypeID = _belmemexAssetTypeIDVal
        _faultZonesbyAsset.AssetName = _asset_nameVal
        _faultZonesbyAsset.AssetLocation = ActiveAsset.asset_location

        _faultZonesbyAsset.as_db_site = _as_db_siteVal
        _faultZonesbyAsset.as_db_id = _as_db_idVal
        _faultZonesbyAsset.as_Type_Code = _as_type_codeVal
        _faultZonesbyAsset.UserAssetTag = _user_as_tagVal

        ' draws the faultzones label
        'Added as part of Fault Zone restriction
        Me._Diagnostic = Me.UI().getComponentRef("Diagnostic")
        ' The result feeds the fault zone labels, and the nameplate panel is drawn only with it. Nothing
        ' leaves both empty and shows "No Test Data".
        Me._dsFaultZones = Me._Diagnostic.methodInterface("FaultZonesByAsset", _faultZonesbyAsset) ' this method interface returns the fault zones dataset
        ' AddToLabel removes the previous labels first and returns right after that when the
        ' result is Nothing, which leaves the group empty.
        Me.AddToLabel(_dsFaultZones)

    End Sub
    ''' <summary>
    ''' Draws two link labels for each row of the Abstract table: the zone name at Left 30 and its
    ''' condition beside it. Both take their colour from the row's backcolor and both open the fault
    ''' zone report when clicked.
    ''' </summary>
    Private Sub AddToLabel(ByRef faultzones_dataset As DataSet)
        ' this sub adds new fault zones to the faultzones group box
        Dim i As Integer
        Dim _fault_zone_rows() As DataRow
        ' A length above 1 means an earlier run drew labels; they are taken out of the group
        ' before the arrays go back to a single empty slot.
        If _lblFaultZone.Length > 1 Then
            For i = 0 To _lblFaultZone.Length - 1
                GroupFaultZone.Controls.Remove(_lblFaultZone(i))
            Next i
            For i = 0 To _lblCondition.Length - 1
                GroupFaultZone.Controls.Remove(_lblCondition(i))
            Next i
            ReDim _lblFaultZone(0)
            ReDim _lblCondition(0)
        End If
        If faultzones_dataset Is Nothing Then Return
        ' Select with no filter returns every row of the Abstract table, and the labels follow
        ' that order from top to bottom.
        _fault_zone_rows = faultzones_dataset.Tables("Abstract").Select

        ' One extra slot is added so that row i - 1 maps to label i with index 0 left empty. With
        ' no rows the arrays keep length 1 and nothing is drawn.
        ReDim _lblFaultZone(_fault_zone_rows.Length)
        ReDim _lblCondition(_fault_zone_rows.Length)

        For i = 1 To _fault_zone_rows.Length
            _lblFaultZone(i) = New LinkLabel

            With _lblFaultZone(i)

                .Height = 24
                .Width = 112
                .Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                ' backcolor holds a Win32 colour integer that FromWin32 converts; a null or
                ' non-numeric value makes CInt raise and stops the drawing.
                .BackColor = System.Drawing.ColorTranslator.FromWin32(CInt(_fault_zone_rows(i - 1).Item("backcolor")))
                .Text = CStr(_fault_zone_rows(i - 1).Item("FaultZone"))
                ' Rows are stacked 24 pixels apart from the group's own Top: with Top 8, label 1
                ' sits at 32 and label 2 at 56.
                .Top = GroupFaultZone.Top + (i * _lblFaultZone(i).Height)
                .Left = 30
                .TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                .Visible = True
                AddHandler _lblFaultZone(i).LinkClicked, AddressOf LoadFaultZone
                GroupFaultZone.Controls.Add(_lblFaultZone(i))
            End With
        Next
        For i = 1 To _fault_zone_rows.Length
            _lblCondition(i) = New LinkLabel

            With _lblCondition(i)

                .Height = 24
                .Width = 125
                .Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                .BackColor = System.Drawing.ColorTranslator.FromWin32(CInt(_fault_zone_rows(i - 1).Item("backcolor")))
                .Text = CStr(_fault_zone_rows(i - 1).Item("Condition"))
                .Top = GroupFaultZone.Top + (i * _lblCondition(i).Height)
                ' Left is the label width of 125 plus the group's Left; with the group at 12, the
                ' condition starts at 137.
                .Left = _lblCondition(i).Width + GroupFaultZone.Left
                .TextAlign = System.Drawing.ContentAlignment.MiddleRight
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                .Visible = True
                AddHandler _lblCondition(i).LinkClicked, AddressOf LoadFaultZone
                GroupFaultZone.Controls.Add(_lblCondition(i))
            End With
        Next

    End Sub
    ''' <summary>
    ''' Link handler that starts nameplate editing through the asset interface; no asset identity is
    ''' passed from this form.
    ''' </summary>
    Public Sub LoadNP(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        _assetInterface.editNamePlate()

    End Sub

    ''' <summary>
    ''' Redraws only the nameplate panel and reuses the stored fault zone dataset. The match uses
    ''' UUID and org site alone, so a call for any other asset does nothing.
    ''' </summary>
    Public Sub UpdateAssetNamePlate(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String)

        If _asset_UUIDVal = asset_UUID And _asset_org_siteVal = asset_org_site Then 'Update only current asset
            loadStatusListView()
        End If

    End Sub

    ''' <summary>
    ''' Handles clicks on every fault zone and condition label. It rebuilds the request from this
    ''' form's fields with showreport True, so which label was clicked does not change what is
    ''' requested.
    ''' </summary>
    Public Sub LoadFaultZone(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim _faultZonesbyAsset As New FaultZonesByAsset
        _faultZonesbyAsset.showreport = True
        _faultZonesbyAsset.AssetUUID = _asset_UUIDVal
        _faultZonesbyAsset.AssetOrgSite = _asset_org_siteVal
        _faultZonesbyAsset.BelmeMexAssetTypeID = _belmemexAssetTypeIDVal
        _faultZonesbyAsset.AssetName = _asset_nameVal
        _faultZonesbyAsset.AssetLocation = ActiveAsset.asset_location

        _faultZonesbyAsset.as_db_site = _as_db_siteVal
        _faultZonesbyAsset.as_db_id = _as_db_idVal
        _faultZonesbyAsset.as_Type_Code = _as_type_codeVal
        _faultZonesbyAsset.UserAssetTag = _user_as_tagVal

        'Added as part of Fault Zone restriction
        _Diagnostic = Me.UI.getComponentRef("Diagnostic")
        'Updated Fault Zone call - only using method interface. no need to return as the asset will automatically update the faultzones panel
        Me._Diagnostic.methodInterface("FaultZonesByAsset", _faultZonesbyAsset)
    End Sub
    Private Sub getLatestTestsDisplay()
        Try

            ' Returns one row per latest test. The columns read below (tech class, section, names,
            ' MaxOfgmt_event and test type) must all be present.
            Dim _dsAllLastTests As DataSet = PdO.getLatestTestsByAssetList(_asset_org_siteVal, _asset_UUIDVal)
            Dim lastest_test_tech_classList As New ArrayList 'Gets the ID for each belmemex_tech_class
            Dim drTestRow As DataRow
            Dim i As Integer

            ' Collects the distinct tech class IDs in first-seen order, which fixes the
            ' top-to-bottom order of the class headers.
            For Each drTestRow In _dsAllLastTests.Tables(0).Rows

                'if number is not in the arraylist, add it to
                If Not lastest_test_tech_classList.Contains(drTestRow.Item("belmemex_tech_class_id")) Then lastest_test_tech_classList.Add(drTestRow.Item("belmemex_tech_class_id"))
            Next

            'This block of code will run through each tech_class ID to create the Parent link
            Dim topPosition As Integer = GroupBoxRight.Top + 25
            ' This width is declared outside the class loop, so the date column keeps the widest
            ' date measured in any earlier section too.
            Dim no_timeWidth As Integer
            Dim lnkParentName As LinkLabel
            Dim lnkLinkParentRow As DataRow
            For i = 0 To lastest_test_tech_classList.Count - 1
                ' Selects every row of this class. At least one exists because the ID came from
                ' the same table, so index 0 is present.
                Dim ParentRows() As DataRow = _dsAllLastTests.Tables(0).Select("belmemex_tech_class_id = " & lastest_test_tech_classList(i))
                ' The class header has a silver background, five spaces of indent and width 300,
                ' and gets no click handler.
                lnkParentName = makeLinkLabel(ParentRows(0).Item("belmemex_class_name"), "     ", True, Color.Blue, 300, ParentRows(0))
                lnkParentName.Top = topPosition
                lnkParentName.Left = 20
                lnkParentName.Height = 15
                Dim belmemex_as_sectList As New ArrayList 'Gets the ID for belmemex_as_sect
                Dim dr As DataRow

                For Each dr In ParentRows

                    'if number is not in the arraylist, add it to
                    If Not belmemex_as_sectList.Contains(dr.Item("belmemex_as_sect_id")) Then belmemex_as_sectList.Add(dr.Item("belmemex_as_sect_id"))
                Next

                GroupBoxLeft.Controls.Add(lnkParentName)
                ' Each drawn line moves the cursor down 20 pixels: a class with one section
                ' holding two tests takes 20 + 20 + 2 × 20 = 80 pixels.
                topPosition = topPosition + 20


                'This block of code runs through each selection label
                'on the left and create its parent link
                For j = 0 To belmemex_as_sectList.Count - 1

                    'Method call includes date and needs to come out
                    Dim SectionRows() As DataRow = _dsAllLastTests.Tables(0).Select("belmemex_tech_class_id = '" & lastest_test_tech_classList(i) & "' and belmemex_as_sect_id = " & belmemex_as_sectList(j))
                    ' The section line uses ten spaces of indent and black link colour, and gets
                    ' no click handler.
                    Dim lnkSectionName As LinkLabel = makeLinkLabel2(CStr(SectionRows(0).Item("belmemex_as_sect_name")), "          ", False, Color.Black, 200, SectionRows(0))
                    lnkSectionName.Top = topPosition
                    lnkSectionName.Left = 20
                    lnkSectionName.Height = 15
                    GroupBoxLeft.Controls.Add(lnkSectionName)
                    topPosition = topPosition + 20

                    Dim row As DataRow

                    ' fixes to left justify test name and test date text
                    Dim lnkTestname As New LinkLabel
                    ' This Graphics object is used only to measure text widths and is disposed
                    ' after the section's rows.
                    Dim g As Graphics = lnkTestname.CreateGraphics()
                    Dim test_name_width, top_max_time_width As Integer
                    ' The test name column width starts again at 150 for each section and can only
                    ' grow.
                    test_name_width = 150
                    Dim link_size_needed As Integer
                    ' Upper bounds of Count - 1 give exactly one slot per test row in the section.
                    Dim lnkTestNameArray(SectionRows.GetUpperBound(0)) As LinkLabel
                    Dim lnkMaxTimeArray(SectionRows.GetUpperBound(0)) As LinkLabel
                    Dim full_array_i As Integer = 0
                    Dim lnkTestdate As LinkLabel
                    For Each row In SectionRows
                        lnkTestname = makeLinkLabel(CStr(row.Item("test_name")), "               ", False, Color.Blue, 150, row)
                        Dim TheDate As String = row.Item("MaxOfgmt_event")
                        ' Only the first 19 characters of the stored value are kept before CDate
                        ' parses them. A shorter string raises here and ends the whole display
                        ' through the Catch.
                        TheDate = TheDate.Substring(0, 19)

                        Dim time_stamp As String = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(TheDate))
                        lnkTestdate = makeLinkLabel2(time_stamp, "", False, Color.Blue, 200, row)
                        lnkTestname.Top = topPosition
                        lnkTestname.Left = 20
                        lnkTestname.Height = 15
                        AddHandler lnkTestname.LinkClicked, AddressOf LoadTestHistory

                        lnkTestdate.Top = topPosition
                        ' This is a temporary position; the loop after this one moves every date
                        ' label to the right edge of the test name column.
                        lnkTestdate.Left = 125
                        lnkTestdate.Height = 15
                        AddHandler lnkTestdate.LinkClicked, AddressOf LoadRawData
                        GroupBoxLeft.Controls.Add(lnkTestname)
                        GroupBoxLeft.Controls.Add(lnkTestdate)
                        ' The measurement includes the fifteen-space indent plus 20 pixels of
                        ' padding; a measured 180, for example, raises the column width to 200.
                        link_size_needed = General.MeasureDisplayStringWidth(g, lnkTestname.Text, lnkTestname.Font).Width + 20
                        If test_name_width < link_size_needed Then test_name_width = link_size_needed

                        ' Dates get 10 pixels of padding, and the widest one sets the shared width
                        ' of the date column.
                        link_size_needed = General.MeasureDisplayStringWidth(g, lnkTestdate.Text, lnkTestdate.Font).Width + 10
                        If no_timeWidth < link_size_needed Then no_timeWidth = link_size_needed

                        lnkTestNameArray(full_array_i) = lnkTestname
                        lnkMaxTimeArray(full_array_i) = lnkTestdate
                        full_array_i += 1
                        topPosition = topPosition + 20
                    Next row
                    g.Dispose()

                    Dim single_max_time As LinkLabel = Nothing

                    ' Every test label in the section gets the common width. The loop variable
                    ' ends on the last label, whose Right edge (20 + width) becomes the date
                    ' column's Left.
                    For Each single_test_name As LinkLabel In lnkTestNameArray
                        single_max_time = single_test_name
                        single_max_time.Width = test_name_width  ' set all labels to the same width
                    Next single_test_name

                    ' for the date
                    top_max_time_width = single_max_time.Right
                    ' A name column width of 200, for example, puts every date at Left 220.
                    For Each single_max_time In lnkMaxTimeArray
                        single_max_time.Left = top_max_time_width
                        single_max_time.Width = no_timeWidth  ' set all labels to the same width
                    Next single_max_time

                Next j

            Next i

        Catch ex As Exception
            ' Labels added before the failure stay in the left group box.
            _isPassed = False
            MessageBox.Show(MultiLang.Translate("Error displaying tests"), MultiLang.Translate("Asset Summary"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try


    End Sub
#Region "Show Raw Data"
    ''' <summary>
    ''' Clears the right group box itself so this method also works when UpdateAssetNamePlate calls
    ''' it on its own.
    ''' </summary>
    Private Sub loadStatusListView()

        'Clears leftGroup box control for the next Asset's status display and test types
        Try

            'Clearing the drawing surface
            ClearAndDispose(GroupBoxRight.Controls)
            'Loading the diagraminformation and displaying it
            If Not _dsFaultZones Is Nothing Then
                ' Fetches the summary list for this asset from PdO and turns it into a panel; the
                ' argument left blank takes its declared default.
                Dim statusListview As Panel = Spreads.CreateNamePlatePanel(UI(), PdO.getBelmeMexAssetSummaryList(_asset_org_siteVal, _asset_UUIDVal), false, true, false,,true)
                statusListview.DockPadding.Left = 10
                GroupBoxRight.Controls.Add(statusListview)
                statusListview.Dock = DockStyle.Fill
                _isPassed = True

            Else
                ' With no fault zone dataset, no nameplate is drawn and the user is told there is
                ' no test data.
                _isPassed = False
                MessageBox.Show(MultiLang.Translate("No Test Data"), MultiLang.Translate("Asset Summary"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            _isPassed = False
            MessageBox.Show(MultiLang.Translate("Error showing nameplate"), MultiLang.Translate("Asset Summary"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub

        End Try

    End Sub
    ''' <summary>
    ''' Name holds the bare text while Text carries the indent prefix. The DataRow stored in Tag is
    ''' what LoadTestHistory and LoadRawData read back on click.
    ''' </summary>
    Private Function makeLinkLabel(ByVal label_text As String, ByVal white_space As String, ByVal is_highighted As Boolean, ByVal fore_color As Color, ByVal label_width As Integer, ByVal label_tag As DataRow) As LinkLabel
        Dim new_link_labelObj As New LinkLabel()
        new_link_labelObj.LinkBehavior = LinkBehavior.NeverUnderline
        new_link_labelObj.Name = label_text
        new_link_labelObj.TabIndex = 1
        new_link_labelObj.TabStop = True
        new_link_labelObj.Width = label_width
        new_link_labelObj.Tag = label_tag
        If is_highighted Then new_link_labelObj.BackColor = Color.Silver
        new_link_labelObj.LinkColor = fore_color

        new_link_labelObj.Text = white_space + label_text

        Return new_link_labelObj
    End Function
    ''' <summary>
    ''' Builds the label the same way as makeLinkLabel; this one is used for section lines and test
    ''' dates.
    ''' </summary>
    Private Function makeLinkLabel2(ByVal label_text As String, ByVal white_space As String, ByVal is_highighted As Boolean, ByVal fore_color As Color, ByVal label_width As Integer, ByVal label_tag As DataRow) As LinkLabel
        Dim new_link_labelObj As New LinkLabel()
        new_link_labelObj.LinkBehavior = LinkBehavior.NeverUnderline
        new_link_labelObj.Name = label_text
        new_link_labelObj.TabIndex = 1
        new_link_labelObj.TabStop = True
        new_link_labelObj.Width = label_width
        new_link_labelObj.Tag = label_tag
        If is_highighted Then new_link_labelObj.BackColor = Color.Silver
        new_link_labelObj.LinkColor = fore_color

        new_link_labelObj.Text = white_space + label_text

        Return new_link_labelObj
    End Function
    ''' <summary>
    ''' sender is read late bound. Its Tag must hold the DataRow set when the label was built,
    ''' otherwise the cast raises here, outside any Try.
    ''' </summary>
    Public Sub LoadTestHistory(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        Dim test_datarow As DataRow = CType(sender.Tag, DataRow) 'There is only one item on the datarow
        showTestHistory(test_datarow)

    End Sub
    Public Sub LoadRawData(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        Dim test_datarow As DataRow = CType(sender.Tag, DataRow) 'There is only one item on the datarow
        showTestSelectionRawData(test_datarow)

    End Sub
    Public Sub showTestHistory(ByVal test_datarow As DataRow)

        Try
            ' Each ID column goes through CInt, and a missing or non-numeric value lands in the
            ' Catch and shows the "not available" message.
            _assetInterface.showTestHistoryByTestTypeInterface(_asset_org_siteVal, _asset_UUIDVal, _as_db_siteVal, _as_db_idVal, _as_type_codeVal, _asset_nameVal, CInt(test_datarow.Item("belmemex_tech_class_id")), CInt(test_datarow.Item("test_type_id")), CInt(test_datarow.Item("belmemex_as_sect_id")))
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("The Selected Component is Not Available"), MultiLang.Translate("Component Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Order matters here: the shared selection's testHistory is filled completely before the
    ''' component's data method runs, so that method sees this test's details.
    ''' </summary>
    Public Sub showTestSelectionRawData(ByVal test_datarow As DataRow)

        UI.activeSelection.nodetype = "asset" 'This should keep asset copy from disabeling

        ' call the raw data button selection event maser component and get refrence to the call
        Try
            ' The component is looked up by the row's tech class ID and is called late bound. Any
            ' member it lacks, or a failed lookup, lands in the Catch.
            Dim sumControl As Object = UI.getComponentRef(test_datarow.Item("belmemex_tech_class_id"))
            sumControl.loadConfigEmaxXml()

            Dim belmemexTechSummaryVar As New belmemexTechSummaryAttribs
            belmemexTechSummaryVar.test_type_id = CStr(test_datarow.Item("test_type_id"))
            belmemexTechSummaryVar.belmemex_as_sect_id = CStr(test_datarow.Item("belmemex_as_sect_id"))
            belmemexTechSummaryVar.belmemex_as_sect_name = CStr(test_datarow.Item("belmemex_as_sect_name"))
            belmemexTechSummaryVar.belmemex_class_name = CStr(test_datarow.Item("belmemex_class_name"))
            belmemexTechSummaryVar.test_name = CStr(test_datarow.Item("test_name"))
            ' The enabled flags and method names are all looked up by the test type ID of the
            ' clicked row.
            belmemexTechSummaryVar.dataButtonSelected = sumControl.isDataEnabled(belmemexTechSummaryVar.test_type_id)
            belmemexTechSummaryVar.dataMethodCall = CStr(sumControl.getMethodName("Data", belmemexTechSummaryVar.test_type_id))

            belmemexTechSummaryVar.testSelectionButtonSelected = sumControl.isTestEnabled(belmemexTechSummaryVar.test_type_id)
            belmemexTechSummaryVar.testSelectionMethodCall = sumControl.getMethodName("Test", belmemexTechSummaryVar.test_type_id)

            ' set the diagraph selection in case its diagnostic
            Dim th As global.belmemex.util.selection.ActiveSelection = MyBase.References.ActiveSelection
            th.testHistory.gmt_date_time = CStr(test_datarow.Item("MaxOfgmt_event"))
            th.testHistory.belmemex_as_sect_id = CStr(test_datarow.Item("belmemex_as_sect_id"))
            th.testHistory.belmemex_as_sect_name = CStr(test_datarow.Item("belmemex_as_sect_name"))
            th.testHistory.belmemex_class_name = CStr(test_datarow.Item("belmemex_class_name"))
            th.testHistory.test_name = CStr(test_datarow.Item("test_name"))
            th.testHistory.test_name = belmemexTechSummaryVar.test_name
            th.testHistory.test_type_id = CStr(test_datarow.Item("test_type_id"))

            th.testHistory.asset_org_site = _asset_org_siteVal
            th.testHistory.asset_UUID = _asset_UUIDVal
            ' Asset details beyond UUID and org site come from ActiveAsset rather than from this
            ' form's fields.
            th.testHistory.asset_name = ActiveAsset.name
            th.testHistory.as_db_site = ActiveAsset.as_db_site
            th.testHistory.as_db_id = ActiveAsset.as_db_id
            th.testHistory.as_type_code = ActiveAsset.as_type_code
            th.testHistory.lc_color_code = ActiveAsset.lc_color_code
            th.testHistory.belmemex_health_name = ActiveAsset.belmemex_health_name
            th.testHistory.lc_health_level_id = ActiveAsset.lc_health_level_id
            th.testHistory.assetSummaryPanel = ActiveAsset.assetSummaryPanel
            ' Runs the method the component named for its Data entry, passing a new empty Object
            ' as the argument.
            sumControl.methodInterface(belmemexTechSummaryVar.dataMethodCall, New Object)

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Raw Data not available"), MultiLang.Translate("Component Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The full exception text is shown only in diagnostic mode, on top of the plain
            ' message.
            If UI.isDiagnosticMode Then MessageBox.Show(ex.ToString(), MultiLang.Translate("Component Selected"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region 'Show Raw Data
#End Region 'Methods
    ''' <summary>
    ''' Clears the reference held in clsFormRef before the base handler runs, so it no longer points
    ''' at this closing form.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        clsFormRef.AssetSummary = Nothing
        MyBase.OnClosing(e)
    End Sub
    ''' <summary>
    ''' Draws the content when the form first loads; loadLabels itself returns early while the form
    ''' is not visible.
    ''' </summary>
    Private Sub FormAssetSummary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.loadLabels()
    End Sub
    ''' <summary>
    ''' The setter stores the value only when TRANSLATION_MODE is defined as True. Otherwise
    ''' assignments are ignored and the getter keeps returning the base value.
    ''' </summary>
    Public Overrides Property MaximumSize() As Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(ByVal value As Size)
#If TRANSLATION_MODE = True Then
            MyBase.MaximumSize = value
#End If
        End Set
    End Property

End Class
End Namespace
