' Displays step-voltage test results in two charts, one for current against voltage and one for
' current against time, next to a nameplate panel. initMenu builds the menus in code. The Graph
' Option toggles change chart visibility, legend entries and the splitter position, which
' calcChartWidth recomputes after every toggle and resize. Scale combos and sliders zoom and
' scroll axes through the charting helper, and chkSyncCont can keep both charts in step. The form
' also writes chart data to a spreadsheet, saves chart images, fills report tables in m_dsChart,
' starts chart drag-and-drop, and keeps axis units across maximize and restore.
Imports C1.Win.C1Chart

Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports belmemex.util.methodInterfaceObjects
Imports belmemex.util

Namespace belmemex.mce
    Partial Public Class StepVoltageData : Inherits BelmemexForm
        ''' <summary>
        ''' The base constructor runs before InitializeComponent, so the designer controls are
        ''' created only after the base form is set up with the reference objects.
        ''' </summary>
        Public Sub New(ByRef referenceObject As ReferenceObjects)
            MyBase.New(referenceObject, True)
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub
#Region "Menu"
        ''' <summary>
        ''' menuBar gets its items only in initMenu; calcChartWidth treats an empty item list as
        ''' "menus not built yet" and skips the splitter logic that reads the option items.
        ''' </summary>
        Private reBar As New ToolStripMenuItem
        Private menuBar As New MenuStrip

        ''' <summary>
        ''' Creates the option menu items that the toggle handlers, calcChartWidth and
        ''' UpdateGraphInfo read, so it must run before any of them use those items. The starting
        ''' state is both charts shown with overlay off.
        ''' </summary>
        Private Sub initMenu()

            Dim menuFile As ToolStripMenuItem = CType(
                menuBar.Items.Add("&" & MultiLang.Translate("File")), ToolStripMenuItem)
            Dim showInClipBoardMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, New EventHandler(AddressOf showInClipBoardMenu_Click))
            Dim saveBitmapMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf saveBitmapMenu_Click))
            Dim printPreviewMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf printPreviewMenu_Click))
            Dim printMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf printMenu_Click))
            Dim saveAsExcelMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, New EventHandler(AddressOf saveAsExcelMenu_Click))
            ' Ctrl+X closes the form through exitMenu_Click.
            Dim exitMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, New EventHandler(AddressOf exitMenu_Click), Keys.X Or Keys.Control)
            menuFile.DropDownItems.Add(saveBitmapMenu)
            menuFile.DropDownItems.Add(printPreviewMenu)
            menuFile.DropDownItems.Add(printMenu)
            menuFile.DropDownItems.Add(New ToolStripSeparator)
            menuFile.DropDownItems.Add(saveAsExcelMenu)
            menuFile.DropDownItems.Add(New ToolStripSeparator)

            menuFile.DropDownItems.Add(exitMenu)

            Dim menuEdit As ToolStripMenuItem = CType(
                menuBar.Items.Add(MultiLang.Translate("Edit")), ToolStripMenuItem)

            '>>>>>>>>>> MenuItem for Option
            Dim menuOptions As ToolStripMenuItem = CType(
                menuBar.Items.Add(MultiLang.Translate("Graph Option")), ToolStripMenuItem)
            ' These option items are class fields rather than locals, because later handlers
            ' inspect and change their Checked and Enabled state.
            showAsOverlayGraphMenu = New ToolStripMenuItem(MultiLang.Translate("Overlay Graphs"), Nothing, New EventHandler(AddressOf showAsOverlayGraphMenu_Click))
            showChartVoltageMenu = New ToolStripMenuItem(MultiLang.Translate("Show Current/Voltage"), Nothing, New EventHandler(AddressOf showChartVoltageMenu_Click))
            showChartTimeMenu = New ToolStripMenuItem(MultiLang.Translate("Show Current/Time"), Nothing, New EventHandler(AddressOf showChartTimeMenu_Click))
            With menuOptions.DropDownItems
                .Add(showChartVoltageMenu)
                .Add(showChartTimeMenu)
                .Add(showAsOverlayGraphMenu)
                .Add(New ToolStripSeparator)
            End With
            ' With both charts checked, calcChartWidth splits the chart area evenly between them.
            showChartVoltageMenu.Checked = True
            showChartTimeMenu.Checked = True
            showAsOverlayGraphMenu.Checked = False
            Dim menuLineStyle As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Line Style"))
            Dim lineStyleMenu As ToolStripMenuItem = CType(menuOptions.DropDownItems.Add(MultiLang.Translate("Line Style")), ToolStripMenuItem)
            ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New EventHandler(AddressOf ShowPatternsMenu_Click))
            ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New EventHandler(AddressOf ShowMarkersMenu_Click))
            With lineStyleMenu
                .DropDownItems.Add(ShowPatternsMenu)
                .DropDownItems.Add(ShowMarkersMenu)
            End With
            Dim menuNotes As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf NotesMenu_Click))
            menuEdit.DropDownItems.Add(menuNotes)

            ' The strip is added to the form's controls, so it is drawn on the form.
            Me.Controls.Add(menuBar)
            Me.MainMenuStrip = menuBar
            Me.MainMenuStrip = New MenuStrip
        End Sub

        ''' <summary>
        ''' Builds a path under the Icons folder beside the assembly, e.g. "a.png" becomes
        ''' AssemblyLocation\Icons\a.png.
        ''' </summary>
        Private Function FullPathLocation(ByVal fileName As String) As String
            Return System.IO.Path.Combine(AssemblyLocation, "Icons", fileName)
        End Function
        ''' <summary>
        ''' Close is followed by an explicit Dispose of the form.
        ''' </summary>
        Private Sub Close_Click(sender As Object, e As EventArgs)
            Close()
            Dispose()
        End Sub
        Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        End Sub
        Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        End Sub
        ''' <summary>
        ''' Uses the caption as the chart header. If the caption has exactly one "|", only the
        ''' trimmed text after it is used, e.g. "Data History | Step Voltage (M1 - date)" gives
        ''' "Step Voltage (M1 - date)". Headers are shown only while saving and are hidden again in
        ''' both the normal and the error path, so they never stay on screen. Any exception is
        ''' swallowed.
        ''' </summary>
        Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim Header As String = Text
                Dim Report_Title As String() = Header.Split("|"c)
                If Report_Title.Length = 2 Then Header = Report_Title(1).Trim
                ChartVoltage.Header.Text = Header
                ChartVoltage.Header.Visible = True

                ChartTime.Header.Text = Header
                ChartTime.Header.Visible = True

                ' Both charts go to one save call, with "_Time" passed as the suffix for the time
                ' chart.
                charting.saveChartToFileDialog(ChartVoltage, Header, ChartTime, "_Time")

                ChartVoltage.Header.Visible = False
                ChartTime.Header.Visible = False
            Catch ex As System.Exception
                ChartVoltage.Header.Visible = False
                ChartTime.Header.Visible = False

            End Try

        End Sub
        ''' <summary>
        ''' print(False) prints directly, and print(True) from the preview menu shows a preview
        ''' first.
        ''' </summary>
        Private Sub printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            print(False)
        End Sub
        Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            print(True)
        End Sub

        ''' <summary>
        ''' Lays out one sheet. Rows 0-4 of columns 0-1 hold the test labels. Columns 3-4 hold an
        ''' optional nameplate block. Below both sits a header row with Current/Voltage in columns
        ''' 0-1 and Time/Current in columns 3-4, and the two series run side by side under it.
        ''' </summary>
        Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim saveFile As New SaveFileDialog

            saveFile.DefaultExt = "xml"

            saveFile.CheckFileExists = False

            saveFile.InitialDirectory = UI.GetFileSaveLocation()

            saveFile.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            saveFile.Title = MultiLang.Translate("Save Data")
            saveFile.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"

            ' Cancelling exits before any sheet is built. OK remembers the chosen folder as the
            ' next default save location.
            Dim result As Boolean = saveFile.ShowDialog() = DialogResult.OK
            If result Then
                UI.UpdateDefaultSaveLocation(saveFile.FileName)
            Else
                Exit Sub
            End If

            Dim mySheet As New FpSpread
            Dim mysheetview As New SheetView
            Dim row As Integer = 0
            Dim numCellType As New NumberCellType
            ' Applied to the current columns only; values show a comma decimal separator and three
            ' decimal places.
            numCellType.DecimalSeparator = ","
            numCellType.DecimalPlaces = 3
            numCellType.LeadingZero = LeadingZero.UseRegional
            mysheetview.Cells(0, 0).Value = MultiLang.Translate("Motor Section")
            mysheetview.Cells(0, 1).Value = lblValMotSect.Text
            mysheetview.Cells(1, 0).Value = MultiLang.Translate("Start")
            mysheetview.Cells(1, 1).Value = lblValStart.Text
            mysheetview.Cells(2, 0).Value = MultiLang.Translate("Total Time(s)")
            mysheetview.Cells(2, 1).Value = lblValTime.Text
            mysheetview.Cells(3, 0).Value = MultiLang.Translate("Increment (v)")
            mysheetview.Cells(3, 1).Value = lblValIncr.Text
            mysheetview.Cells(4, 0).Value = MultiLang.Translate("Final (v)")
            mysheetview.Cells(4, 1).Value = lblValFinal.Text


            ' The nameplate block is added only when the summary query returns the
            ' q_belmemex_as_sum table. Any error inside the block is swallowed, so the export
            ' still goes on without it.
            Dim assetDS As DataSet = PdO.getBelmeMexAssetSummaryList(AssetSiteId, AssetUUID)
            Dim indexCol As Integer = 3

            Try
                If assetDS.Tables.Contains("q_belmemex_as_sum") = True Then
                    Dim availableNamePlateAsset As DataSet = PdO.getAssetsList(AssetSiteId, AssetUUID)
                    ' The type comes from the first row of the asset table.
                    Dim typeID As Integer = availableNamePlateAsset.Tables("asset").Rows(0)("belmemex_as_type_id")

                    ' Merges one row by two columns at (0,3), so the heading spans columns 3 and
                    ' 4.
                    mysheetview.Models.Span.Add(0, indexCol, 1, 2)
                    mysheetview.Cells(0, indexCol).Value = MultiLang.Translate("Nameplate Information")

                    mysheetview.Cells(0, indexCol).HorizontalAlignment = CellHorizontalAlignment.Center
                    mysheetview.Cells(1, indexCol).Value = MultiLang.Translate("Type")
                    Dim strTypeVal As String
                    ' Type IDs 1 to 8 map to motor and generator labels; any other value shows
                    ' N/A.
                    Select Case typeID
                        Case 1
                            strTypeVal = MultiLang.Translate("AC Mtr.")
                        Case 2
                            strTypeVal = MultiLang.Translate("Sync Mtr.")
                        Case 3
                            strTypeVal = MultiLang.Translate("Wound Mtr.")
                        Case 4
                            strTypeVal = MultiLang.Translate("DC Mtr.")
                        Case 5
                            strTypeVal = MultiLang.Translate("AC Gen.")
                        Case 6
                            strTypeVal = MultiLang.Translate("Sync Gen.")
                        Case 7
                            strTypeVal = MultiLang.Translate("Wound Gen.")
                        Case 8
                            strTypeVal = MultiLang.Translate("DC Gen.")
                        Case Else
                            strTypeVal = MultiLang.Translate("N/A")
                    End Select

                    mysheetview.Cells(1, indexCol + 1).Value = strTypeVal
                    mysheetview.Cells(1, indexCol).HorizontalAlignment = CellHorizontalAlignment.Right
                    mysheetview.Cells(1, indexCol + 1).HorizontalAlignment = CellHorizontalAlignment.Right
                    ' Summary rows start at row 2, below the heading and the Type row. Example:
                    ' four summary rows fill rows 2-5 and leave row at 6. The increments below
                    ' then raise it to 8, so the data header lands on row 8 and the data starts on
                    ' row 9.
                    row = 2
                    ' Each summary row writes its point abbreviation in column 3 and its value as
                    ' text in column 4.
                    For Each rowValue As DataRow In assetDS.Tables("q_belmemex_as_sum").Rows
                        mysheetview.Cells(row, indexCol).HorizontalAlignment = CellHorizontalAlignment.Right
                        mysheetview.Cells(row, indexCol + 1).HorizontalAlignment = CellHorizontalAlignment.Right
                        mysheetview.Cells(row, indexCol).Value = rowValue("belmemex_point_name_abbr").ToString
                        mysheetview.Cells(row, indexCol + 1).Value = rowValue("data_value").ToString
                        row = row + 1

                    Next
                    row = row + 1
                End If
            Catch ex As Exception

            End Try
            row = row + 1

            mysheetview.Cells(row, 0).Value = MultiLang.Translate("Current")
            mysheetview.Cells(row, 1).Value = MultiLang.Translate("Voltage")
            mysheetview.Cells(row, 3).Value = MultiLang.Translate("Time")
            mysheetview.Cells(row, 4).Value = MultiLang.Translate("Current")
            row = row + 1
            ' curRow is kept so the time series can restart on the same row as the voltage series,
            ' putting the two side by side.
            Dim curRow As Integer = row

            Try
                ' Writes the first series of the voltage chart's first group: X values go under
                ' the Current heading in column 0 and Y values under Voltage in column 1.
                For i = 0 To ChartVoltage.ChartGroups.Group0.ChartData(0).Length - 1
                    mysheetview.Cells(row, 0).Value = ChartVoltage.ChartGroups.Group0.ChartData(0).X(i)
                    mysheetview.Cells(row, 0).CellType = numCellType

                    mysheetview.Cells(row, 1).Value = ChartVoltage.ChartGroups(0).ChartData.SeriesList(0).Y(i)
                    row = row + 1
                Next
                row = curRow
                ' Group1 is the time chart's secondary group. Its Y values go under Time in column
                ' 3 and its X values under Current in column 4.
                For i = 0 To ChartTime.ChartGroups.Group1.ChartData(0).Length - 1
                    mysheetview.Cells(row, 3).Value = ChartTime.ChartGroups.Group1.ChartData(0).Y(i)
                    mysheetview.Cells(row, 4).Value = ChartTime.ChartGroups.Group1.ChartData(0).X(i)
                    mysheetview.Cells(row, 4).CellType = numCellType
                    row = row + 1
                Next
            Catch ex As Exception
                ' The sheet is still saved afterwards with whatever rows were written before the
                ' error.
                MessageBox.Show(MultiLang.Translate("An error occurred while reading the graph data"))

            End Try

            mysheetview.SheetName = Text
            ' Every column gets the widest preferred width found, e.g. preferred widths 60, 120
            ' and 80 make all columns 120 wide.
            Dim newWidth As Integer = 0
            Try
                For col = 0 To mysheetview.ColumnCount - 1
                    If (newWidth < mysheetview.Columns(col).GetPreferredWidth) Then newWidth = mysheetview.Columns(col).GetPreferredWidth
                Next
            Catch ex2 As Exception
                newWidth = newWidth
            End Try

            For col = 0 To mysheetview.ColumnCount - 1
                mysheetview.Columns(col).Width = newWidth
            Next
            mysheetview.Protect = False


            ' SaveExcel reports failure through its return value, which triggers the message. The
            ' spread control is disposed after the attempt.
            mySheet.Sheets.Add(mysheetview)
            Dim SaveSuccess As Boolean
            SaveSuccess = mySheet.SaveExcel(saveFile.FileName)
            If Not SaveSuccess Then
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
            End If
            mySheet.Dispose()


        End Sub
        Private Sub exitMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.Close()
        End Sub
        ''' <summary>
        ''' Finds the "Messaging" component through UI and passes it a diagnostic message with this
        ''' form's asset and test context and message type 1. The call is late-bound through Object
        ''' by method name. Any failure, such as the component being unavailable, is swallowed.
        ''' </summary>
        Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim componentRef As Object
            Dim diagnosticMsg As New composeDiagnosticMsg

            Try
                componentRef = UI.getComponentRef("Messaging")

                diagnosticMsg.AssetOrgSite = Me.AssetSiteId
                diagnosticMsg.MsgTypeId = 1
                diagnosticMsg.BelmemexAssetSectionId = Me.BelmemexAssetSectionId
                diagnosticMsg.TestTypeID = Me.TestTypeId
                diagnosticMsg.AssetName = Me.AssetName
                diagnosticMsg.AssetUUID = Me.AssetUUID
                componentRef.methodInterface("composeDiagnosticMsg", diagnosticMsg)

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Overlay shows the time chart's primary-group series and its Y axis, forces the time
        ''' chart visible and checked, and disables its menu item so it cannot be hidden while
        ''' overlaid. Turning overlay off clips that series and hides the axis again.
        ''' m_GraphInfoT(2) records which mode is active.
        ''' </summary>
        Private Sub showAsOverlayGraphMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            changeMenuButtonCheck(showAsOverlayGraphMenu)
            If showAsOverlayGraphMenu.Checked = True Then
                ChartTime.ChartArea.AxisY.Visible = True
                ChartTime.ChartGroups(0).ChartData.SeriesList(0).Display = SeriesDisplayEnum.Normal
                showChartTimeMenu.Checked = True
                ChartTime.Visible = True
                showChartTimeMenu.Enabled = False
                cLinelegendVoltage.Display = SeriesDisplayEnum.Normal
                cLinelegendTime.Display = SeriesDisplayEnum.Normal
                m_GraphInfoT(2) = "TimeAndVoltage"
            Else
                ' Each legend entry is hidden only if its own chart is also unchecked, because a
                ' visible chart still needs its entry.
                If showChartVoltageMenu.Checked = False Then cLinelegendVoltage.Display = SeriesDisplayEnum.Hide
                If showChartTimeMenu.Checked = False Then cLinelegendTime.Display = SeriesDisplayEnum.Hide
                ChartTime.ChartArea.AxisY.Visible = False
                ChartTime.ChartGroups(0).ChartData.SeriesList(0).Display = SeriesDisplayEnum.ClipData

                showChartTimeMenu.Enabled = True
                m_GraphInfoT(2) = "Time"
            End If
            calcChartWidth()
        End Sub
        ''' <summary>
        ''' When the voltage chart is hidden, its legend entry stays visible if overlay is on, since
        ''' the overlay still draws that series on the time chart.
        ''' </summary>
        Private Sub showChartVoltageMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            changeMenuButtonCheck(showChartVoltageMenu)
            If showChartVoltageMenu.Checked = True Then
                ChartVoltage.Visible = True
                cLinelegendVoltage.Display = SeriesDisplayEnum.Normal
            Else
                If showAsOverlayGraphMenu.Checked = False Then cLinelegendVoltage.Display = SeriesDisplayEnum.Hide
                ChartVoltage.Visible = False
            End If
            calcChartWidth()
        End Sub
        ''' <summary>
        ''' This item is disabled while overlay is on, so the hide branch only runs with overlay
        ''' off.
        ''' </summary>
        Private Sub showChartTimeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            changeMenuButtonCheck(showChartTimeMenu)
            If showChartTimeMenu.Checked = True Then
                ChartTime.Visible = True
                cLinelegendTime.Display = SeriesDisplayEnum.Normal
            Else
                cLinelegendTime.Display = SeriesDisplayEnum.Hide
                ChartTime.Visible = False
            End If
            calcChartWidth()
        End Sub
#End Region 'Menu Bar

        ''' <summary>
        ''' Write-only; the value is only stored in m_ChartID.
        ''' </summary>
        Public WriteOnly Property setChartID() As Object
            Set(ByVal Value As Object)
                m_ChartID = Value
            End Set
        End Property

        ''' <summary>
        ''' Gaining focus marks this form's selection group as the active one in the shared UI
        ''' object.
        ''' </summary>
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            UI.activeFormSelectionGroup = Mce.name
        End Sub

#Region " functions "
        '[public methods]________________________________________________________________________________
        Protected Overrides Sub OnClosing(e As CancelEventArgs)

        End Sub
        ''' <summary>
        ''' Does nothing unless all five identifiers match this form's asset, so updates meant for
        ''' other assets are ignored. On a match, the asset name is read from the first asset row
        ''' and the caption is rebuilt as "Data History | test (asset - date)". saveBitmapMenu_Click
        ''' later splits that caption on "|".
        ''' </summary>
        Public Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal dsAsset As DataSet)
            If (asset_UUID <> AssetUUID Or
                asset_org_site <> AssetSiteId Or
                as_db_id <> m_as_db_id Or
                as_db_site <> m_as_db_site Or
                as_type_code <> m_as_type_code) Then Exit Sub
            AssetName = dsAsset.Tables("asset").Rows(0).Item("user_tag_ident")
            Text = MultiLang.Translate("Data History | ") & TestName & " (" & AssetName & " - " & FormatedDisDT & ")"

        End Sub
        '[private methods]________________________________________________________________________________
        Private Sub calcChartWidth()
            ' The chart area is the form width minus the nameplate panel. Example: width 1200 and
            ' panel 300 give 900. With both charts shown the splitter goes to 450. With voltage
            ' only it goes to 900, so the voltage chart fills the area. With voltage hidden it
            ' goes to 0. The splitter can be dragged only when both charts are shown.
            Dim intwidth As Long

            intwidth = Width - PanelNamePlate.Width
            If Me.menuBar.Items.Count = 0 Then
                Exit Sub
            Else

                If showChartVoltageMenu.Checked = False Then
                    GraphSplitter.SplitPosition = 0
                    GraphSplitter.Enabled = False
                ElseIf showChartVoltageMenu.Checked = True And showChartTimeMenu.Checked = False Then
                    GraphSplitter.SplitPosition = intwidth
                    GraphSplitter.Enabled = False
                ElseIf showChartTimeMenu.Checked = True And showChartVoltageMenu.Checked = True Then
                    GraphSplitter.SplitPosition = intwidth / 2
                    GraphSplitter.Enabled = True
                End If
            End If

        End Sub
        ''' <summary>
        ''' The items are not created with CheckOnClick, so each handler flips Checked here before
        ''' reading it.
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
        ''' Recomputes the splitter on every resize. On a change of window state it acts only on
        ''' direct switches: going from Normal to Maximized stores both charts' axis unit sizes, and
        ''' going from Maximized back to Normal restores them.
        ''' </summary>
        Private Sub StepVoltageData_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
            calcChartWidth()

            ' Comparing with LastWindowState means a plain size change, with no change of window
            ' state, skips the axis handling.
            If Me.WindowState <> LastWindowState Then
                If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
                    ' change normal to full...
                    If ChartTime IsNot Nothing Then
                        prevXMajor = ChartTime.ChartArea.AxisX.UnitMajor
                        prevXMinor = ChartTime.ChartArea.AxisX.UnitMinor

                        prevYMajor = ChartTime.ChartArea.AxisY.UnitMajor
                        prevYMinor = ChartTime.ChartArea.AxisY.UnitMinor

                        prevY2Major = ChartTime.ChartArea.AxisY2.UnitMajor
                        prevY2Minor = ChartTime.ChartArea.AxisY2.UnitMinor
                    End If
                    If ChartVoltage IsNot Nothing Then
                        prevXMajorChartVoltage = ChartVoltage.ChartArea.AxisX.UnitMajor
                        prevXMinorChartVoltage = ChartVoltage.ChartArea.AxisX.UnitMinor

                        prevYMajorChartVoltage = ChartVoltage.ChartArea.AxisY.UnitMajor
                        prevYMinorChartVoltage = ChartVoltage.ChartArea.AxisY.UnitMinor

                        prevY2MajorChartVoltage = ChartVoltage.ChartArea.AxisY2.UnitMajor
                        prevY2MinorChartVoltage = ChartVoltage.ChartArea.AxisY2.UnitMinor
                    End If
                End If

                If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
                    'change full to normal
                    If ChartTime IsNot Nothing Then
                        ' After the stored units are written back, the axes are switched back to
                        ' automatic major, minor and origin values.
                        ChartTime.ChartArea.AxisX.UnitMajor = prevXMajor
                        ChartTime.ChartArea.AxisX.UnitMinor = prevXMinor

                        ChartTime.ChartArea.AxisY.UnitMajor = prevYMajor
                        ChartTime.ChartArea.AxisY.UnitMinor = prevYMinor

                        ChartTime.ChartArea.AxisY2.UnitMajor = prevY2Major
                        ChartTime.ChartArea.AxisY2.UnitMinor = prevY2Minor

                        ChartTime.ChartArea.AxisX.AutoMajor = True
                        ChartTime.ChartArea.AxisX.AutoMinor = True
                        ChartTime.ChartArea.AxisX.AutoOrigin = True
                        ChartTime.ChartArea.AxisY.AutoMajor = True
                        ChartTime.ChartArea.AxisY.AutoMinor = True
                        ChartTime.ChartArea.AxisY.AutoOrigin = True
                        ChartTime.ChartArea.AxisY2.AutoMajor = True
                        ChartTime.ChartArea.AxisY2.AutoMinor = True
                        ChartTime.ChartArea.AxisY2.AutoOrigin = True
                    End If
                    If ChartVoltage IsNot Nothing Then
                        ChartVoltage.ChartArea.AxisX.UnitMajor = prevXMajorChartVoltage
                        ChartVoltage.ChartArea.AxisX.UnitMinor = prevXMinorChartVoltage

                        ChartVoltage.ChartArea.AxisY.UnitMajor = prevYMajorChartVoltage
                        ChartVoltage.ChartArea.AxisY.UnitMinor = prevYMinorChartVoltage

                        ChartVoltage.ChartArea.AxisY2.UnitMajor = prevY2MajorChartVoltage
                        ChartVoltage.ChartArea.AxisY2.UnitMinor = prevY2MinorChartVoltage

                        ChartVoltage.ChartArea.AxisX.AutoMajor = True
                        ChartVoltage.ChartArea.AxisX.AutoMinor = True
                        ChartVoltage.ChartArea.AxisX.AutoOrigin = True
                        ChartVoltage.ChartArea.AxisY.AutoMajor = True
                        ChartVoltage.ChartArea.AxisY.AutoMinor = True
                        ChartVoltage.ChartArea.AxisY.AutoOrigin = True
                        ChartVoltage.ChartArea.AxisY2.AutoMajor = True
                        ChartVoltage.ChartArea.AxisY2.AutoMinor = True
                        ChartVoltage.ChartArea.AxisY2.AutoOrigin = True

                        ' Forces an immediate repaint once the voltage chart's axes are reset.
                        Me.Update()
                        Refresh()
                    End If
                End If

                ' Stored only on a change of state, so the next comparison sees the state just
                ' entered.
                LastWindowState = Me.WindowState
            End If

        End Sub
        ''' <summary>
        ''' Prepares the legend chart. It copies line style, symbol, label and legend entry from the
        ''' first series of the time chart's primary and secondary groups into legend series 0 and
        ''' 1. It then keeps those legend series as cLinelegendVoltage and cLinelegendTime, which
        ''' the option handlers show and hide, so it must run before those handlers.
        ''' </summary>
        Private Sub InitiateChartLegend()
            Dim objLegendGroup As ChartGroup
            Dim objLegendSeries1 As ChartDataSeries, objLegendSeries2 As ChartDataSeries
            Dim objTimeSeries1 As ChartDataSeries, objTimeSeries2 As ChartDataSeries

            charting.InitializeChartLegends(ChartLegend, ChGroup_Prm, 2, 0)

            objTimeSeries1 = ChartTime.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0)
            objTimeSeries2 = ChartTime.ChartGroups(ChGroup_Sec).ChartData.SeriesList(0)

            objLegendGroup = ChartLegend.ChartGroups(ChGroup_Prm)
            objLegendSeries1 = objLegendGroup.ChartData.SeriesList(0)
            objLegendSeries2 = objLegendGroup.ChartData.SeriesList(1)

            objLegendSeries1.LineStyle = objTimeSeries1.LineStyle
            objLegendSeries1.SymbolStyle = objTimeSeries1.SymbolStyle
            objLegendSeries1.Display = SeriesDisplayEnum.Normal
            objLegendSeries1.Label = objTimeSeries1.Label
            objLegendSeries1.LegendEntry = objTimeSeries1.LegendEntry

            objLegendSeries2.LineStyle = objTimeSeries2.LineStyle
            objLegendSeries2.SymbolStyle = objTimeSeries2.SymbolStyle
            objLegendSeries2.Display = SeriesDisplayEnum.Normal
            objLegendSeries2.Label = objTimeSeries2.Label
            objLegendSeries2.LegendEntry = objTimeSeries2.LegendEntry

            cLinelegendVoltage = objLegendSeries1
            cLinelegendTime = objLegendSeries2

        End Sub
#End Region

#Region " Handle Control "
        ''' <summary>
        ''' One index zooms both of the time chart's axes through the same slider. With sync on,
        ''' setting the voltage combo raises its handler, which writes the same index back here.
        ''' Because that index is unchanged, no further event follows, so the two handlers do not
        ''' loop.
        ''' </summary>
        Private Sub cboScaleCT_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScaleCT.SelectedIndexChanged
            charting.chartzoom(ChartTime.ChartArea.AxisY2, ChartTime.ChartGroups(ChGroup_Sec), cboScaleCT.SelectedIndex, GraphSliderCT)
            charting.chartzoom(ChartTime.ChartArea.AxisY, ChartTime.ChartGroups(ChGroup_Prm), cboScaleCT.SelectedIndex, GraphSliderCT)
            If chkSyncCont.Checked = True Then
                cboScaleCV.SelectedIndex = cboScaleCT.SelectedIndex
            End If

        End Sub
        ''' <summary>
        ''' The voltage chart has a single axis to zoom, the primary group's Y axis.
        ''' </summary>
        Private Sub cboScaleCV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScaleCV.SelectedIndexChanged
            charting.chartzoom(ChartVoltage.ChartArea.AxisY, ChartVoltage.ChartGroups(ChGroup_Prm), cboScaleCV.SelectedIndex, GraphSliderCV)
            If chkSyncCont.Checked = True Then
                cboScaleCT.SelectedIndex = cboScaleCV.SelectedIndex
            End If

        End Sub
        ''' <summary>
        ''' When sync is switched on, the voltage controls take the time controls' scale and slider
        ''' position, and the voltage axis is scrolled at once to match.
        ''' </summary>
        Private Sub chkSyncCont_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSyncCont.CheckedChanged
            If chkSyncCont.Checked = True Then
                cboScaleCV.SelectedIndex = cboScaleCT.SelectedIndex
                GraphSliderCV.Value = GraphSliderCT.Value
                charting.SliderScroll(ChartVoltage.ChartArea.AxisY, ChartVoltage.ChartGroups(ChGroup_Prm), GraphSliderCV)
            End If
        End Sub
#End Region

#Region "Report Graph Saving"
        ''' <summary>
        ''' Appends seven Name/Display_Name/Value rows to the ReportInfo table, which m_dsChart must
        ''' already hold with those columns. Display names come from the first row of the report
        ''' label definitions. CreatedDate is today's date in MM/dd/yyyy, and TestDate is the
        ''' formatted test date.
        ''' </summary>
        Private Sub AddReportInfo()

            Dim nRow As DataRow
            Dim tblInfo As DataTable
            tblInfo = m_dsChart.Tables("ReportInfo")
            Dim ChartLabel As DataSet = Report.getReportLabelDef()

            nRow = tblInfo.NewRow
            nRow("Name") = "Title"
            nRow("Display_Name") = ChartLabel.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            nRow("Value") = Text
            tblInfo.Rows.Add(nRow)

            nRow = tblInfo.NewRow
            nRow("Name") = "TestName"
            nRow("Display_Name") = ChartLabel.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            nRow("Value") = TestName
            tblInfo.Rows.Add(nRow)

            nRow = tblInfo.NewRow
            nRow("Name") = "Reporter"
            nRow("Display_Name") = ChartLabel.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            nRow("Value") = AgentName
            tblInfo.Rows.Add(nRow)

            nRow = tblInfo.NewRow
            nRow("Name") = "CreatedDate"
            nRow("Display_Name") = ChartLabel.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            nRow("Value") = Format(Now, "MM/dd/yyyy")
            tblInfo.Rows.Add(nRow)

            nRow = tblInfo.NewRow
            nRow("Name") = "TestDate"
            nRow("Display_Name") = ChartLabel.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            nRow("Value") = FormatedDisDT
            tblInfo.Rows.Add(nRow)

            nRow = tblInfo.NewRow
            nRow("Name") = "AssetName"
            nRow("Display_Name") = ChartLabel.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            nRow("Value") = AssetName
            tblInfo.Rows.Add(nRow)

            nRow = tblInfo.NewRow
            nRow("Name") = "AssetLocation"
            nRow("Display_Name") = ChartLabel.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            nRow("Value") = AssetLocation
            tblInfo.Rows.Add(nRow)

        End Sub
        ''' <summary>
        ''' Adds exactly two rows: row 0 for current/voltage and row 1 for current/time.
        ''' UpdateGraphInfo rewrites these rows by index, so this order must hold and this method
        ''' must run first.
        ''' </summary>
        Private Sub AddGraphInfo()
            Dim nRow As DataRow
            Dim tblInfo As DataTable
            tblInfo = m_dsChart.Tables("GraphInfo")
            Dim ChartLabel As DataSet = Report.getReportLabelDef()

            nRow = tblInfo.NewRow
            nRow("ShowGraph") = "True"
            nRow("Name") = "Step Voltage"
            nRow("Type") = "XYPlot"
            nRow("Displayed_Data") = "Current/Voltage"
            nRow("Scale_Display_Name") = ChartLabel.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            ' An empty Scale means the report uses the graph's default scale.
            nRow("Scale") = ""   'Use default scale
            tblInfo.Rows.Add(nRow)

            nRow = tblInfo.NewRow
            nRow("ShowGraph") = "True"
            nRow("Name") = "Step Voltage"
            nRow("Type") = "XYPlot"
            nRow("Displayed_Data") = "Current/Time"
            nRow("Scale_Display_Name") = ChartLabel.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            nRow("Scale") = ""   'Use default scale
            tblInfo.Rows.Add(nRow)
        End Sub
        ''' <summary>
        ''' Syncs the two GraphInfo rows with the current menu and combo state. Combo index 0 is
        ''' stored as an empty scale, meaning the default. A hidden chart gets ShowGraph "False".
        ''' </summary>
        Private Sub UpdateGraphInfo()
            Dim nRow As DataRow
            Dim tblInfo As DataTable
            tblInfo = m_dsChart.Tables("GraphInfo")

            'Chart Current/Voltage
            If showChartVoltageMenu.Checked = True Then
                nRow = tblInfo.Rows(0)
                nRow("ShowGraph") = "True"
                nRow("Displayed_Data") = "Current/Voltage"
                If cboScaleCV.SelectedIndex = 0 Then
                    nRow("Scale") = ""
                Else
                    nRow("Scale") = cboScaleCV.SelectedItem
                End If
            Else
                nRow = tblInfo.Rows(0)
                nRow("ShowGraph") = "False"
                nRow("Scale") = ""
            End If

            'Chart Current/Time/Voltage
            If showAsOverlayGraphMenu.Checked = True Then
                nRow = tblInfo.Rows(1)
                nRow("ShowGraph") = "True"
                nRow("Displayed_Data") = "Current/Time/Voltage"
                If cboScaleCV.SelectedIndex = 0 Then
                    nRow("Scale") = ""
                Else
                    nRow("Scale") = cboScaleCV.Text
                End If
            ElseIf showChartTimeMenu.Checked Then
                nRow = tblInfo.Rows(1)
                nRow("ShowGraph") = "True"
                nRow("Displayed_Data") = "Current/Time"
                If cboScaleCT.SelectedIndex = 0 Then
                    nRow("Scale") = ""
                Else
                    nRow("Scale") = cboScaleCT.Text
                End If
            Else
                nRow = tblInfo.Rows(1)
                nRow("ShowGraph") = "False"
                nRow("Scale") = ""
            End If

        End Sub


#End Region

#Region "Graph Slider "
        ''' <summary>
        ''' Scrolls both of the time chart's axes. With sync on, the voltage slider is copied and
        ''' scrolled only when the values differ. Once the two values match, neither slider handler
        ''' changes the other again, which stops them from re-triggering each other.
        ''' </summary>
        Private Sub GraphSliderCT_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphSliderCT.ValueChanged
            charting.SliderScroll(ChartTime.ChartArea.AxisY2, ChartTime.ChartGroups(ChGroup_Sec), GraphSliderCT)
            charting.SliderScroll(ChartTime.ChartArea.AxisY, ChartTime.ChartGroups(ChGroup_Prm), GraphSliderCT)
            If chkSyncCont.Checked = True Then
                If GraphSliderCV.Value <> GraphSliderCT.Value Then
                    GraphSliderCV.Value = GraphSliderCT.Value
                    charting.SliderScroll(ChartVoltage.ChartArea.AxisY, ChartVoltage.ChartGroups(ChGroup_Prm), GraphSliderCV)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Mirror of the time slider handler; the inequality check likewise stops re-triggering
        ''' once both sliders match.
        ''' </summary>
        Private Sub GraphSliderCV_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphSliderCV.ValueChanged
            charting.SliderScroll(ChartVoltage.ChartArea.AxisY, ChartVoltage.ChartGroups(ChGroup_Prm), GraphSliderCV)
            If chkSyncCont.Checked = True Then
                If GraphSliderCT.Value <> GraphSliderCV.Value Then
                    GraphSliderCT.Value = GraphSliderCV.Value
                    charting.SliderScroll(ChartTime.ChartArea.AxisY2, ChartTime.ChartGroups(ChGroup_Sec), GraphSliderCT)
                    charting.SliderScroll(ChartTime.ChartArea.AxisY, ChartTime.ChartGroups(ChGroup_Prm), GraphSliderCT)
                End If
            End If
        End Sub
#End Region

#Region "Mouse Events "
        ''' <summary>
        ''' A drag starts when the left button is held and either Ctrl is down or the pointer is
        ''' over the chart's basic region. The drag payload string comes from MCEGraphing with the
        ''' form's asset and test context. The identifier passed to MCEGraphing depends on whether
        ''' overlay is on.
        ''' </summary>
        Private Sub ChartTime_MouseMove(sender As Object, e As MouseEventArgs) Handles ChartTime.MouseMove
            If e.Button = MouseButtons.Left Then
                If (Control.ModifierKeys = Keys.Control) Or (ChartTime.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.ChartBasic) Then
                    If showAsOverlayGraphMenu.Checked Then
                        Dim di As String
                        di = MCEGraphing.SetDragDropGraphInUI(UI, ChartTime, "100903", AssetSiteId, AssetUUID, TestTypeId, GMTDateTime, BelmemexAssetSectionId, PdO, FormatedDisDT, AssetName, "Step Voltage")
                        DoDragDrop(di, DragDropEffects.All)
                    Else
                        Dim di As String
                        di = MCEGraphing.SetDragDropGraphInUI(UI, ChartTime, "100902", AssetSiteId, AssetUUID, TestTypeId, GMTDateTime, BelmemexAssetSectionId, PdO, FormatedDisDT, AssetName, "Step Voltage")
                        DoDragDrop(di, DragDropEffects.All)
                    End If
                End If
            End If

        End Sub
        ''' <summary>
        ''' Same drag rule as the time chart, but with a single fixed identifier, since this chart
        ''' has no overlay mode.
        ''' </summary>
        Private Sub ChartVoltage_MouseMove(sender As Object, e As MouseEventArgs) Handles ChartVoltage.MouseMove
            Dim di As String
            If e.Button = MouseButtons.Left Then
                If (Control.ModifierKeys = Keys.Control) Or (ChartVoltage.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.ChartBasic) Then
                    di = MCEGraphing.SetDragDropGraphInUI(UI, ChartVoltage, "100901", AssetSiteId, AssetUUID, TestTypeId, GMTDateTime, BelmemexAssetSectionId, PdO, FormatedDisDT, AssetName, "Step Voltage")
                    DoDragDrop(di, DragDropEffects.All)
                End If
            End If
        End Sub
#End Region

#Region "Variables"
        'form variables
        Private m_ChartID As Object
        ''' <summary>
        ''' Holds the ReportInfo and GraphInfo tables that the report methods fill and update.
        ''' </summary>
        Private m_dsChart As DataSet
        ''' <summary>
        ''' A 4-by-1 array of Singles, with indices 0-3 and 0.
        ''' </summary>
        Private m_RawData(,) As Single = New Single(3, 0) {}

        Private m_GraphInfoV(2) As String
        ''' <summary>
        ''' Element 2 is set by the overlay toggle to "TimeAndVoltage" or "Time".
        ''' </summary>
        Private m_GraphInfoT(2) As String
        ''' <summary>
        ''' Chart group indexes: the primary group is drawn against AxisY and the secondary group
        ''' against AxisY2.
        ''' </summary>
        Private ChGroup_Prm As Byte = 0
        Private ChGroup_Sec As Byte = 1
        ''' <summary>
        ''' Voltage chart axis unit sizes, stored when the form maximizes and written back when it
        ''' returns to Normal.
        ''' </summary>
        Private prevXMajorChartVoltage As Double
        Private prevYMajorChartVoltage As Double
        Private prevXMinorChartVoltage As Double
        Private prevYMinorChartVoltage As Double
        Private prevY2MajorChartVoltage As Double
        Private prevY2MinorChartVoltage As Double

        ''' <summary>
        ''' Time chart axis unit sizes, with the same maximize and restore use as the voltage
        ''' chart's values.
        ''' </summary>
        Private prevXMajor As Double
        Private prevYMajor As Double
        Private prevXMinor As Double
        Private prevYMinor As Double
        Private prevY2Major As Double
        Private prevY2Minor As Double

        ''' <summary>
        ''' Starting as Minimized means the first resize into Normal or Maximized only records the
        ''' state, with no stored units and no restore.
        ''' </summary>
        Private LastWindowState As FormWindowState = FormWindowState.Minimized

#End Region

    End Class
End Namespace
