' Shows the fault zone report for one asset. It picks one of seven spreadsheets by asset type and
' fills it from a DataSet's AssetInfo, Abstract and Details tables, then adds a nameplate panel
' and menus. FormInitialize must run first: it stores the dataset, chooses the grid and attaches
' its handlers, builds the menu, copies the asset identity from AssetInfo row 0 into fields, and
' loads the rows. The Refresh item sends those stored fields to a new Diagnostic component and
' hands the returned data to RefreshFaultZone, which clears and reloads the same grid. The same
' fields feed the properties, the message composer and the health update.
Imports BelmemexTypes
Imports System.ComponentModel
Imports belmemex.Common.ApplicationVariables

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports BelmemexTypes.belmemex.Common.ApplicationVariables
Imports belmemex.util
Imports ZenroLin.Simplified

Namespace belmemex.diagnostic

    Partial Public Class FormFaultZones
        Inherits ClsFormControlUtil
        Implements IFormStackable

#Region "User Interface"

        ''' <summary>
        ''' Adds no members to Diagnostic.ConditionCellTag. Load_gridFaultZone creates one per fault
        ''' zone, sets its FaultZone_ID and Severity_Rank, and stores it as the tag of column 5 on
        ''' every row the zone covers.
        ''' </summary>
        Class ConditionCellTag
            Inherits Diagnostic.ConditionCellTag

        End Class


        ''' <summary>
        ''' Always returns False, whatever state the form is in.
        ''' </summary>
        ReadOnly Property ResizeGraphOnlyAllowed As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' This property and the asset properties below only read and write their backing fields.
        ''' FormInitialize and RefreshFaultZone overwrite those fields from AssetInfo row 0, so
        ''' values set from outside last only until the next load.
        ''' </summary>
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
        ''' The backing field is also compared numerically and assigned an integer in
        ''' UpdateAssetHealth.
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
            Set(ByVal value As String)
                _ASDBID = value
            End Set
        End Property

        Public Property as_db_site() As String
            Get
                Return _ASDBSite
            End Get
            Set(ByVal value As String)
                _ASDBSite = value
            End Set
        End Property

        Public Property as_type_code() As String
            Get
                Return _ASTypeCode
            End Get
            Set(ByVal value As String)
                _ASTypeCode = value
            End Set
        End Property

        Public Property healthName() As String
            Get
                Return _healthName
            End Get
            Set(ByVal value As String)
                _healthName = value
            End Set
        End Property
        ''' <summary>
        ''' FormInitialize and RefreshFaultZone set the backing field to True after they finish
        ''' loading. They never set it back to False.
        ''' </summary>
        Public Property isFormInitialize As Boolean
            Get
                Return _isFormInitialized
            End Get
            Set(ByVal Value As Boolean)
                _isFormInitialized = Value
            End Set
        End Property
        Public Property userTagId As String
            Get
                Return _UserAssetID
            End Get
            Set(ByVal value As String)
                _UserAssetID = value
            End Set
        End Property

        ''' <summary>
        ''' Records this form's hash code as the selected form in the shared open-form data, so the
        ''' form counts as selected whenever it gains focus.
        ''' </summary>
        Protected Overrides Sub OnGotFocus(e As System.EventArgs)
            _openFormData.selectedForm = Me.GetHashCode
        End Sub

        Protected Overrides Sub OnClosing(e As CancelEventArgs)

        End Sub

        ''' <summary>
        ''' Builds File, Edit and Options menus with translated captions. The menus call print,
        ''' compose, refresh and health-level handlers, and the bar becomes the form's main menu.
        ''' </summary>
        Private Sub initMenu()
            Dim fileMenu As ToolStripMenuItem  'Class it
            Dim showInClipBoard As ToolStripMenuItem

            Dim printPreview As ToolStripMenuItem

            Dim printMenuItem As ToolStripMenuItem 'Class it

            Dim ExitMenuItem As ToolStripMenuItem  'Class it

            Dim NotesMenuItem As ToolStripMenuItem

            Dim editMenu As ToolStripMenuItem 'Class it

            Dim optionsMenu As ToolStripMenuItem 'Class it

            ' The leading "&" makes the first letter of the translated caption the Alt mnemonic.
            ' Add(String) returns a ToolStripItem, so it is cast to reach DropDownItems.
            fileMenu = DirectCast(menuBar.Items.Add("&" & MultiLang.Translate("File")), ToolStripMenuItem)
            showInClipBoard = New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, AddressOf showInClipBoardMenu_Click)
            printPreview = New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
            printMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
            ' Ctrl+Q closes the form through exitMenu_Click.
            ExitMenuItem = New ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, AddressOf exitMenu_Click,
                                                 Keys.Control Or Keys.Q)

            With fileMenu.DropDownItems
                .Add(printPreview)
                .Add(printMenuItem)
                .Add(New ToolStripSeparator)
                .Add(ExitMenuItem)
            End With

            editMenu = DirectCast(menuBar.Items.Add(MultiLang.Translate("Edit")), ToolStripMenuItem)
            NotesMenuItem = New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click,
                                                  Keys.Control Or Keys.M)

            With editMenu.DropDownItems
                .Add(NotesMenuItem)
            End With

            optionsMenu = DirectCast(menuBar.Items.Add(MultiLang.Translate("Options")), ToolStripMenuItem)

            ' RefreshForm is a form-level field rather than a local, so other members can reach
            ' the item. Ctrl+R runs the same refresh as a click.
            RefreshForm = New ToolStripMenuItem(MultiLang.Translate("Refresh"), Nothing, AddressOf RefreshFormMenu_Click,
                                                        CType(Keys.Control Or Keys.R, System.Windows.Forms.Keys))
            With optionsMenu.DropDownItems
                .Add(RefreshForm)
            End With

            optionsMenu.DropDownItems.Add(New ToolStripSeparator)
            ' Add(String) returns the new item, which is kept in HealthLevelMenu and then passed
            ' with this form to CreateHealthLevelMenu.
            HealthLevelMenu = optionsMenu.DropDownItems.Add(MultiLang.Translate("Set Asset Health"))
            CreateHealthLevelMenu(Me)

            ' The bar must be in Controls to appear. Setting MainMenuStrip also makes it the
            ' form's main menu.
            Me.Controls.Add(menuBar)
            Me.MainMenuStrip = menuBar
        End Sub

        Private Sub showInClipBoardMenu_Click(sender As Object, e As System.EventArgs)

        End Sub

        Private Sub exitMenu_Click(sender As System.Object, e As System.EventArgs)
            Me.Close()
        End Sub

        Private Sub saveBitmapMenu_Click(sender As System.Object, e As System.EventArgs)

        End Sub

        ''' <summary>
        ''' Both print items share print: False for a real print, True for the preview.
        ''' </summary>
        Private Sub printMenu_Click(sender As System.Object, e As System.EventArgs)
            print(False)
        End Sub

        Private Sub printPreviewMenu_Click(sender As System.Object, e As System.EventArgs)
            print(True)
        End Sub

        ''' <summary>
        ''' Sends the asset's org site, name and UUID to the Messaging component through its
        ''' late-bound methodInterface entry "composeDiagnosticMsg". Any exception from the lookup
        ''' or the call is caught and no message is shown.
        ''' </summary>
        Private Sub NotesMenu_Click(sender As Object, e As System.EventArgs)
            Dim mi As methodInterfaceObjects.composeDiagnosticMsg
            Dim messagingRef As Object

            mi = New methodInterfaceObjects.composeDiagnosticMsg
            Try

                messagingRef = UI.getComponentRef("Messaging")
                mi.AssetOrgSite = _AssetOrgSite
                mi.AssetName = _AssetName
                mi.AssetUUID = _AssetUUID

                messagingRef.methodInterface("composeDiagnosticMsg", mi)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Shows a wait cursor while the refresh runs on the calling thread. The cursor is restored
        ''' after the Try block, so it resets whether the refresh succeeds or fails; failures go to
        ''' Debug.DisplayError.
        ''' </summary>
        Private Sub RefreshFormMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

            Try
                Cursor.Current = Cursors.WaitCursor
                ThreadRefreshFaultZone()
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try

            Cursor.Current = Cursors.Default
        End Sub

        ''' <summary>
        ''' Runs synchronously on the caller's thread. It builds a FaultZonesByAsset request from
        ''' the current asset fields with showreport off, and asks a new Diagnostic component for
        ''' fresh fault zone data.
        ''' </summary>
        Private Sub ThreadRefreshFaultZone()
            Dim diagnosticComponent As New Diagnostic
            Dim ConfigurationSettingsData As methodInterfaceObjects.FaultZonesByAsset
            Dim ds As Object

            ' The component needs the Pdo and UI references before methodInterface is called.
            With diagnosticComponent
                .setpdoRef(References.Pdo)
                .setUiRef(UI)

                ConfigurationSettingsData = New methodInterfaceObjects.FaultZonesByAsset
                ConfigurationSettingsData.showreport = False

                ConfigurationSettingsData.AssetUUID = _AssetUUID
                ConfigurationSettingsData.AssetOrgSite = _AssetOrgSite
                ConfigurationSettingsData.BelmeMexAssetTypeID = _AssetTypeID
                ConfigurationSettingsData.AssetName = _AssetName
                ConfigurationSettingsData.AssetLocation = _AssetLocation

                ConfigurationSettingsData.as_db_site = _ASDBSite
                ConfigurationSettingsData.as_db_id = _ASDBID
                ConfigurationSettingsData.as_Type_Code = _ASTypeCode
                ConfigurationSettingsData.UserAssetTag = _UserAssetID

                ' The result comes back as Object and is handed to RefreshFaultZone only when it
                ' is not Nothing. A Nothing result leaves the grid as it was.
                ds = .methodInterface("FaultZonesByAsset", ConfigurationSettingsData)
                If Not (ds Is Nothing) Then
                    RefreshFaultZone(ds)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Flips the item's Checked state: a checked item becomes unchecked and the other way
        ''' round.
        ''' </summary>
        Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
            With menuitem
                If (.Checked) Then
                    .Checked = False
                Else
                    .Checked = True
                End If
            End With
        End Sub

        Private Sub menuBar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
            menuBar.Select()
        End Sub

        ''' <summary>
        ''' Applies a health change pushed for some asset, but only when both UUID and org site
        ''' match this form's asset. For example, a current level of 3 with new_health_level "3"
        ''' exits at once. A non-numeric level throws in CDbl, and the error is shown by
        ''' Debug.DisplayError.
        ''' </summary>
        Public Sub UpdateAssetHealth(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal new_health_name As String, ByVal new_health_color As String, ByVal new_health_level As String)
            Try
                If (_healthLevel = CDbl(new_health_level)) Then
                    Exit Sub
                End If

                ' And evaluates both comparisons. Only the level, the name and the display change
                ' here; the asset identity is left alone.
                If _AssetUUID = asset_UUID And _AssetOrgSite = asset_org_site Then
                    _healthLevel = CInt(new_health_level)
                    _healthName = new_health_name
                    UpdateHealthLevel(False, new_health_name, new_health_color)
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub

        Public Sub showForm()

            Me.Show(False)

        End Sub
#End Region
        ''' <summary>
        ''' Loads the form from fault_zone_dataset. AssetInfo must have at least one row, and
        ''' Details must have at least one row for the last-updated lookup. Any exception, such as a
        ''' missing table or an empty Details, is rethrown to the caller, and the method returns
        ''' True only after every step has finished.
        ''' </summary>
        Public Overloads Function FormInitialize(ByVal fault_zone_dataset As DataSet,
                                                 ByRef fault_zone_message_handler As FaultZoneMessageHandler) As Boolean
            _faultZoneMsgHandler = fault_zone_message_handler

            Try

                ' The grid must be chosen before Load_gridFaultZone writes into _gridFaultZone, so
                ' this call comes first, using the raw AssetTypeID value.
                initgridFaultZone(fault_zone_dataset.Tables("AssetInfo").Rows(0)(
                                  "AssetTypeID"))


                _dsFaultZones = fault_zone_dataset

                initMenu()

                ' The same field copy appears in RefreshFaultZone. Load_gridFaultZone reads
                ' _dsFaultZones, so the dataset is assigned before this block.
                With _dsFaultZones.Tables("AssetInfo").Rows(0)
                    _AssetUUID = .Item("AssetUUID").ToString
                    _AssetOrgSite = .Item("AssetOrgSite")
                    _AssetTypeID = .Item("AssetTypeID")
                    _AssetName = .Item("AssetName")
                    _AssetLocation = .Item("AssetLocation")
                    _ASDBID = .Item("as_db_id")
                    _ASDBSite = .Item("as_db_site")
                    _ASTypeCode = .Item("as_type_code")
                    _UserAssetID = .Item("user_asset_id")
                    Me.Text = MultiLang.TranslateFormat("Fault Zone Report | {0}", _AssetName)
                    Load_gridFaultZone()

                End With

                UpdateHealthLevel(False, "", "")
                InitializeNamePlateData()

                ' The charting component and its dataset are created only here, not on refresh.
                _charting = UI.getComponentRef("Charting")
                _dsChartXML = New DataSet("FaultZone")

                Call _charting.CreateChartDataSet(_dsChartXML)

                AddReportInfo()

                ' An empty filter with the sort "TestDate DESC" returns every Details row ordered
                ' by TestDate descending. Row 0 is then the first one in that order, which gives
                ' the report's last-updated time.
                Dim sortExprTestDate As String = "TestDate DESC"
                Dim testDate As DataRow = _dsFaultZones.Tables("Details").Select(String.Empty, sortExprTestDate)(0)
                Dim lastUpdated As DateTime
                ' An empty TestDate leaves the label blank instead of failing the date conversion.
                If (testDate("TestDate") <> "") Then
                    lastUpdated = testDate("TestDate")
                    lblTimeGeneratedVal.Text = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(lastUpdated)
                Else
                    lblTimeGeneratedVal.Text = ""
                End If

                _isFormInitialized = True

                ' The shown grid is also one of the seven named grids, so it is passed to
                ' TranslateSpreadSheet twice.
                MultiLang.TranslateSpreadSheet(Me.gridACFaultZone)
                MultiLang.TranslateSpreadSheet(Me.gridACGeneratorFaultZone)
                MultiLang.TranslateSpreadSheet(Me.gridDCFaultZone)
                MultiLang.TranslateSpreadSheet(Me.gridDCGeneratorFaultZone)
                MultiLang.TranslateSpreadSheet(Me._gridFaultZone)
                MultiLang.TranslateSpreadSheet(Me.gridSyncFaultZone)
                MultiLang.TranslateSpreadSheet(Me.gridSyncGeneratorFaultZone)
                MultiLang.TranslateSpreadSheet(Me.gridWoundFaultZone)

                TranslateTheTexts()


                Return True

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Passes each caption string through MultiLang.Translate and discards the results. Nothing
        ''' on the form is changed here; any effect happens inside MultiLang.
        ''' </summary>
        Sub TranslateTheTexts()
            MultiLang.Translate("Health Level")
            MultiLang.Translate("Condition Code")
            MultiLang.Translate("Fault Zone")

            MultiLang.Translate("Test Type")
            MultiLang.Translate("Date")
            MultiLang.Translate("Condition Code")

            MultiLang.Translate("Group name")
            MultiLang.Translate("Sub Test Type")
            MultiLang.Translate("Value")
            MultiLang.Translate("Value")
            MultiLang.Translate("Date")
            MultiLang.Translate("Condition Code")
            MultiLang.Translate("Last Updated:")
            MultiLang.Translate("Results")

        End Sub

        ''' <summary>
        ''' Maps the asset type id to its grid, shows and enables only that grid, sizes the panel
        ''' around it, and attaches the grid's mouse and click handlers.
        ''' </summary>
        Public Sub initgridFaultZone(ByVal asset_type_id As String)
            Dim allgrids As Object()
            Dim grid As Short
            ' The String id is compared with Integer cases, so it is converted to a number: "1"
            ' selects the AC grid, and both 3 and 7 select the wound grid. A non-numeric id
            ' throws. An id with no matching case leaves _gridFaultZone unchanged, and if it is
            ' still Nothing, the Height read below fails.
            Select Case asset_type_id
                Case 1
                    _gridFaultZone = gridACFaultZone
                Case 2
                    _gridFaultZone = gridSyncFaultZone
                Case 3, 7
                    _gridFaultZone = gridWoundFaultZone
                Case 4
                    _gridFaultZone = gridDCFaultZone
                Case 5
                    _gridFaultZone = gridACGeneratorFaultZone
                Case 6
                    _gridFaultZone = gridSyncGeneratorFaultZone
                Case 8
                    _gridFaultZone = gridDCGeneratorFaultZone
            End Select

            ' Reference comparison with Is ensures that exactly the selected grid stays visible
            ' and enabled. Every other grid is hidden and disabled.
            allgrids = {gridACFaultZone, gridSyncFaultZone, gridWoundFaultZone, gridDCFaultZone, gridACGeneratorFaultZone,
                gridSyncGeneratorFaultZone, gridDCGeneratorFaultZone}
            For grid = 0 To allgrids.GetUpperBound(0)
                If (_gridFaultZone Is allgrids(grid)) Then
                    allgrids(grid).enabled = True
                    allgrids(grid).visible = True
                Else
                    allgrids(grid).enabled = False
                    allgrids(grid).visible = False
                End If
            Next

            ' The panel sits at (10, 10) with a 40-pixel margin beyond the grid, e.g. a 600x300
            ' grid gives a 640x340 panel.
            PanelGridFaultZone.Top = 10
            PanelGridFaultZone.Left = 10
            PanelGridFaultZone.Height = _gridFaultZone.Height + 40
            PanelGridFaultZone.Width = _gridFaultZone.Width + 40

            ' The sheet is read-only with no block selection, so clicks only reach the handlers
            ' below.
            _gridFaultZone.ActiveSheet.OperationMode = OperationMode.[ReadOnly]
            _gridFaultZone.SelectionBlockOptions = SelectionBlockOptions.None
            ' Each call attaches another set of handlers. FormInitialize calls this once, and
            ' RefreshFaultZone does not call it.
            AddHandler _gridFaultZone.CellClick, AddressOf gridFaultZone_CellClick

            AddHandler _gridFaultZone.MouseEnter, AddressOf gridFaultZone_MouseEnter

            AddHandler _gridFaultZone.MouseLeave, AddressOf gridFaultZone_MouseLeave

            AddHandler _gridFaultZone.MouseMove, AddressOf gridFaultZone_MouseMove

        End Sub

        ''' <summary>
        ''' Replaces the dataset and reloads the grid chosen at initialization; the grid is not
        ''' chosen again, even if the new AssetTypeID differs. The chart dataset is not rebuilt, and
        ''' the time label shows the moment of refresh rather than a test date.
        ''' </summary>
        Public Overloads Function RefreshFaultZone(ByVal faultzone_dataset As DataSet) As Boolean
            _dsFaultZones = faultzone_dataset
            ' Clears rows 1 to the end across all columns and leaves row 0 untouched, matching
            ' Load_gridFaultZone, which starts writing at row 1. The final True limits the clear
            ' to data only, so cell formatting is kept.
            _gridFaultZone.ActiveSheet.ClearRange(1, 0, _gridFaultZone.ActiveSheet.RowCount - 1,
                                                  _gridFaultZone.ActiveSheet.ColumnCount, True)

            With _dsFaultZones.Tables("AssetInfo").Rows(0)
                _AssetUUID = .Item("AssetUUID").ToString
                _AssetOrgSite = .Item("AssetOrgSite")
                _AssetTypeID = .Item("AssetTypeID")
                _AssetName = .Item("AssetName")
                _AssetLocation = .Item("AssetLocation")
                _ASDBID = .Item("as_db_id")
                _ASDBSite = .Item("as_db_site")
                _ASTypeCode = .Item("as_type_code")
                _UserAssetID = .Item("user_asset_id")
                Me.Text = MultiLang.TranslateFormat("Fault Zone Report | {0}", _AssetName)
                Load_gridFaultZone()

            End With

            UpdateHealthLevel(False, "", "")
            InitializeNamePlateData()


            AddReportInfo()
            ' Uses the local clock time of the refresh, unlike FormInitialize, which shows the
            ' newest test date.
            lblTimeGeneratedVal.Text = Now.ToString
            _isFormInitialized = True
            Return True
        End Function

        ''' <summary>
        ''' Writes one block per Abstract row, starting at sheet row 1. Zone name and condition go
        ''' on the block's first row, then one row per Details test, plus one extra row each time a
        ''' new SubZone begins. For example, a zone at row 1 with tests A (no subzone), B and C
        ''' (both subzone S1) puts A on row 1, the S1 heading on row 2, B on row 3 and C on row 4,
        ''' and the next zone starts on row 5.
        ''' </summary>
        Private Sub Load_gridFaultZone()
            Dim lastFaultZone As ConditionCellTag

            Dim textCellType As New FarPoint.Win.Spread.CellType.TextCellType
            Dim cell As Cells
            Dim grid As Short
            Dim last_subzone As String
            Dim subzone As Short

            ' 0fault zone id, 1 group, 2 subzone name, 3 test_type_code, 4 test_type_label, 5 value, 6 formatted value,
            ' 7 condition code, 8 date, 9 style

            Try
                ' grid is the current sheet row, not a grid index.
                cell = _gridFaultZone.ActiveSheet.Cells

                With _dsFaultZones
                    grid = 1
                    For Each faultZoneRow As DataRow In .Tables("Abstract").Rows
                        ' Resetting per zone means the first subzoned test of each zone always
                        ' writes a heading row.
                        last_subzone = ""

                        For col As Short = 0 To 5
                            cell(grid, col).CellType = textCellType
                        Next

                        lastFaultZone = New ConditionCellTag

                        ' Single quotes in the zone name are doubled so the DataTable filter
                        ' string stays valid, e.g. O'Ring becomes 'O''Ring'.
                        Dim details() As DataRow = .Tables("Details").Select("FaultZone='" & CStr(faultZoneRow("FaultZone")).Replace("'", "''") & "'")

                        cell(grid, 0).Text = faultZoneRow("FaultZone")
                        cell(grid, 0).Tag = faultZoneRow("FaultZone_ID")

                        lastFaultZone.FaultZone_ID = faultZoneRow("FaultZone_ID")
                        lastFaultZone.Severity_Rank = faultZoneRow("severity_rank")
                        cell(grid, 5).Tag = lastFaultZone
                        cell(grid, 5).Text = faultZoneRow("Condition")
                        ' The colors are Win32 integer values, converted with
                        ' ColorTranslator.FromWin32.
                        cell(grid, 5).BackColor = Drawing.ColorTranslator.FromWin32(faultZoneRow("backColor"))
                        cell(grid, 5).ForeColor = Drawing.ColorTranslator.FromWin32(faultZoneRow("foreColor"))

                        ' The RowSpan set on column 0 decides how many following rows get the same
                        ' zone id and ConditionCellTag. A click on any row of the span can then
                        ' find its zone. A span of 1 copies nothing.
                        For subzone = 1 To cell(grid, 0).RowSpan - 1
                            cell(grid + subzone, 0).Tag = faultZoneRow("FaultZone_ID")
                            cell(grid + subzone, 5).Tag = lastFaultZone
                        Next

                        If (faultZoneRow("bold") = True) Then
                            cell(grid, 5).Font = New Font(cell(grid, 5).Font, FontStyle.Bold)
                        Else
                            cell(grid, 5).Font = New Font(cell(grid, 5).Font, FontStyle.Regular)
                        End If


                        ' A zone with no detail rows never advances grid, so the next zone is
                        ' written onto the same row.
                        For Each testDataRow As DataRow In details
                            If testDataRow("SubZone") = "" Then
                                cell(grid, 1).Text = testDataRow("TestTypeLabel")
                                cell(grid, 1, grid, 4).BackColor = Drawing.ColorTranslator.FromWin32(testDataRow(
                                                                                                     "backColor"))
                                cell(grid, 1, grid, 4).ForeColor = Drawing.ColorTranslator.FromWin32(testDataRow(
                                                                                                     "foreColor"))

                            Else
                                ' When the subzone changes, its name is written in column 1 of the
                                ' current row and the test moves to the next row, in column 2
                                ' instead of column 1.
                                If last_subzone <> testDataRow("SubZone") Then
                                    cell(grid, 1).Text = testDataRow("SubZone")
                                    last_subzone = testDataRow("SubZone")
                                    grid += 1
                                End If

                                cell(grid, 2).Text = testDataRow("TestTypeLabel")
                                cell(grid, 2, grid, 4).BackColor = Drawing.ColorTranslator.FromWin32(testDataRow(
                                                                                                     "backColor"))
                                cell(grid, 2, grid, 4).ForeColor = Drawing.ColorTranslator.FromWin32(testDataRow(
                                                                                                     "foreColor"))

                            End If
                            Dim dblVal As Double

                            Try
                                ' Values are shown with two decimals when Val finds a non-zero
                                ' leading number, or when the whole value parses as a Double and
                                ' the tech class is not MCE. For example, "3.5" becomes "3.50".
                                ' For MCE, "0" stays as written, and so does any text that doesn't
                                ' parse.
                                If (Val(testDataRow("Value")) <> 0 Or
                                    (testDataRow("tech_class_name") <> "MCE" And Double.TryParse(testDataRow("Value").ToString, dblVal))) Then
                                    cell(grid, 3).Text = Format(Val(testDataRow("Value")), "0.00")
                                Else
                                    cell(grid, 3).Text = testDataRow("Value")
                                End If
                                ' A DBNull Tag becomes Nothing. Column 2 always holds the source
                                ' DataRow, so handlers can read the full test record from it.
                                If testDataRow("Tag") Is System.DBNull.Value Then
                                    cell(grid, 1).Tag = Nothing
                                Else
                                    cell(grid, 1).Tag = testDataRow("Tag")
                                End If
                                cell(grid, 2).Tag = testDataRow


                                If (testDataRow("bold") = True) Then
                                    ' The bold or regular style is applied across columns 1 to 4,
                                    ' built from column 1's current font.
                                    cell(grid, 1, grid, 4).Font = New Font(cell(grid, 1).Font, FontStyle.Bold)
                                Else
                                    cell(grid, 1, grid, 4).Font = New Font(cell(grid, 1).Font, FontStyle.Regular)
                                End If


                                ' Non-empty dates go through General.convertTestDateTime before
                                ' display formatting. Empty ones leave the cell blank.
                                If testDataRow("TestDate") <> "" Then
                                    Dim belmemexTestDt As DateTime = General.convertTestDateTime(testDataRow("TestDate"), 0)
                                    cell(grid, 4).Text = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(belmemexTestDt)

                                Else
                                    cell(grid, 4).Text = ""
                                End If
                            Catch ex As Exception

                            End Try

                            grid += 1
                        Next
                    Next
                End With
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds the nameplate panel from the current dataset each time it is called. Any
        ''' exception is rethrown to FormInitialize or RefreshFaultZone.
        ''' </summary>
        Private Sub InitializeNamePlateData()
            Dim panelTemp As Panel

            Try
                ' Disposing a control removes it from its parent's collection, so the loop runs
                ' from the last index down and the remaining indexes stay valid.
                For i As Integer = Me.PanelNP.Controls.Count - 1 To 0 Step -1
                    Me.PanelNP.Controls(i).Dispose()
                Next
                Me.PanelNP.Controls.Clear()
                panelTemp = Spreads.CreateNamePlatePanel(UI, _dsFaultZones, True, True, True, Nothing,
                                                                  False, Nothing)

                ' Set global spreadsheet to spreadsheet in the control
                gridNamePlate = panelTemp.Controls(0)

                ' Add the panel 
                Me.PanelNP.Controls.Add(panelTemp)

                ' Docking fills PanelNP, so the nameplate resizes with it.
                panelTemp.Dock = DockStyle.Fill
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

    End Class
End Namespace
