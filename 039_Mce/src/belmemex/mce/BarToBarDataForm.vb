' Shows one asset test's bar-to-bar data as a grid of bar ranges with a value per row, and plots
' the same values as points on a chart. FillOutDataGrid sizes the grid to one header row plus one
' row per test, writes each row and adds its chart point. A click on a grid row parses the start
' bar back out of the row text to move the chart's vertical indicator and highlight that row.
' saveAsExcel copies the grid into a new sheet and adds a nameplate and summary block beside it.
' The asset key fields are shared by asset updates, export, the notes message and chart drag-drop.
Imports belmemex.util
Namespace belmemex.mce
Partial Public Class BarToBarDataForm
    Implements ZenroLin.Simplified.IFormStackable
#Region "Const."
    ''' <summary>
    ''' AssetManager and charting are typed Object, so calls such as
    ''' charting.GraphBarToBar_AddTestPoint are resolved at run time.
    ''' </summary>
    Dim AssetManager As Object
    Dim charting As Object
    Dim TestData As DataSet
    Dim BaselineTestData As DataSet
    ''' <summary>
    ''' AssetSiteId and AssetUUID, together with the three m_as_ fields below, form the key that
    ''' updateAssetInfo must match before it changes the form.
    ''' </summary>
    Dim AssetSiteId As String
    Dim AssetUUID As String
    Dim AssetName As String
    Dim AssetLocation As String
    Dim AgentName As String
    Dim GMTDateTime As String
    Dim FormatedDisDT As String
    Dim BelmemexAssetSectionId As Integer
    Dim BelmemexAssetSectionName As String
    Dim BelmemexTechClassName As String
    Dim TestName As String
    Dim TestTypeId As Integer
    Dim TechTypeId As String
    Dim CalcAATemplateDataSet As DataSet
    Private m_HealthName As String
    Private m_HealthColor As Integer
    Private m_HealthLevelID As Integer
    Private m_as_db_id As String
    Private m_as_db_site As String
    Private m_as_type_code As String
    ''' <summary>
    ''' Group 0 is the chart group that receives the test points and that the slider and zoom
    ''' handlers act on.
    ''' </summary>
    Dim ChGroup_Prm As Byte = 0
    Dim ChGroup_Sec As Byte = 1
    Dim cLine As C1.Win.C1Chart.ChartDataSeries
    Dim cLineVerticle_Ind As C1.Win.C1Chart.ChartDataSeries
    Public PForm As Object
    ''' <summary>
    ''' Grid row that is currently highlighted. Row 0 is the header, so 0 means no data row is
    ''' highlighted.
    ''' </summary>
    Dim LastSelected As Integer
    Dim m_dsChart As DataSet
    Dim m_ChartID
#End Region
    Dim references As ReferenceObjects
    Dim selectedTest As ZenroLin.TestDataIdentifierArgs
    ''' <summary>
    ''' UI and pdo both read through references, which the constructor sets, so they depend on that
    ''' object being present.
    ''' </summary>
    Private ReadOnly Property UI As Object
        Get
            Return references.UI
        End Get
    End Property
    Private ReadOnly Property pdo As Object
        Get
            Return references.Pdo
        End Get
    End Property
#Region "Constructor and initializer"
    ''' <summary>
    ''' references and selectedTest are stored before InitializeComponent runs.
    ''' </summary>
    Public Sub New(ByRef referenceObject As ReferenceObjects, ByVal dataArgs As ZenroLin.TestDataIdentifierArgs)
        references = referenceObject
        selectedTest = dataArgs
        InitializeComponent()
    End Sub
    Public WriteOnly Property setChartID()
        Set(ByVal value)
            m_ChartID = value
        End Set
    End Property
    Protected Overrides Sub OnGotFocus(e As System.EventArgs)
        ' Records this form's hash code as the selected form and Mce.name as the active selection
        ' group in the shared UI state, then lets the base class handle focus.
        UI.openFormData.selectedForm = Me.GetHashCode()
        UI.activeFormSelectionGroup = Mce.name
        MyBase.OnGotFocus(e)
    End Sub
#End Region
#Region "Methods/functions"
    Public WriteOnly Property setParentForm()
        Set(ByVal value)
            PForm = value
        End Set
    End Property

    Public Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal dsAsset As DataSet)
        'only if the same asset

        If asset_UUID <> AssetUUID Or asset_org_site <> AssetSiteId Or as_db_id <> m_as_db_id Or as_db_site <> m_as_db_site Or as_type_code <> m_as_type_code Then Exit Sub

        ' Reads the first row of the asset table, so dsAsset must hold at least one asset row.
        AssetName = dsAsset.Tables("asset").Rows(0).Item("user_tag_ident")

        Text = MultiLang.Translate("Data History | ") & TestName & " (" & AssetName & " - " & FormatedDisDT & ")"

    End Sub

    ' Fill Out the grid
    Private Sub FillOutDataGrid(ByVal SpanValue As Integer, ByVal NumOfTests As Integer, ByVal FirstBarNum() As Single, ByVal ResisVal() As Single)

        Dim iX As Integer
        'set number of rows through numtests
        Dim BarNum As Integer
        Dim TestNum As Integer
        Dim Span As Integer
        Dim EndBarNum As Integer
        Dim Value As Integer
        Dim nRowCount As Integer

        Dim StartBarNum As Integer
        Dim StopBarNum As Integer
        Dim StringInfo As String
        Dim nNumOfTests As Integer


        BarNum = 0
        TestNum = NumOfTests
        Span = SpanValue

        ' Fill Out the Data grid 
        nRowCount = DataGrid.ActiveSheet.RowCount
        'Have to start at 1 because of the Header row at 0
        nNumOfTests = TestNum
        'Make it so the grid only has enough rows to fix the data plus 1 for header row
        If (nRowCount > (nNumOfTests + 1)) Then
            ' RowCount is read again on each pass and the last row is removed until the count is
            ' NumOfTests+1. Example: 6 rows with 3 tests leaves 4 rows.
            Do While (DataGrid.ActiveSheet.RowCount > (nNumOfTests + 1))

                nRowCount = DataGrid.ActiveSheet.RowCount
                Me.DataGrid.ActiveSheet.RemoveRows(nRowCount - 1, 1)
            Loop
        ElseIf (nRowCount < (nNumOfTests + 1)) Then
            ' Adds rows at the end one at a time until the header plus one row per test exist.
            Do While (DataGrid.ActiveSheet.RowCount < (nNumOfTests + 1))

                nRowCount = DataGrid.ActiveSheet.RowCount
                DataGrid.ActiveSheet.AddRows(nRowCount, 1)
            Loop

        End If

        For iX = 0 To TestNum - 1
            StartBarNum = CInt(FirstBarNum(iX))
            ' CInt rounds a Single to the nearest integer, with ties going to the even value. A
            ' fractional first bar therefore shows as a whole bar number.
            StopBarNum = CInt(FirstBarNum(iX) + SpanValue)

            StringInfo = StartBarNum.ToString + " - " + StopBarNum.ToString
            BarNum = iX + 1

            Me.DataGrid.ActiveSheet.Cells(iX + 1, 0).Text = StringInfo
            ' The value is shown in decimal form through ClsUtil.ExponentToDecimal.
            Me.DataGrid.ActiveSheet.Cells(iX + 1, 1).Text = ClsUtil.ExponentToDecimal(ResisVal(iX))

            ' The x position is the zero-based bar (StartBarNum - 1), the same offset that
            ' DataGrid_Click passes to MoveVerticleLine.
            charting.GraphBarToBar_AddTestPoint(Chart, ChGroup_Prm, StartBarNum - 1, Val(ResisVal(iX)))


        Next
        ' Scrolls the grid back to its top-left cell after it is refilled.
        DataGrid.ShowCell(0, 0, 0, 0, FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)

    End Sub

#End Region
#Region "Menu Actions"
    'these two menu items are not active now
    Private Sub showInClipBoardMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(True)
    End Sub

    Private Sub print(ByVal IsPreview As Boolean)
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The menu hands the grid, asset key, section and span labels, and title to MceInterface
        ' instead of calling saveAsExcel.
        MceInterface.GetInstance.SaveBarToBarDataToExcel(DataGrid, AssetUUID, AssetSiteId, lblValMotSect.Text, lblValSpan.Text, Me.Text)
    End Sub

    Private Sub exitMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

#End Region
#Region "Actions"
    'create and save to excel file
    Public Sub saveAsExcel()
        Dim fileDialog As New SaveFileDialog
        fileDialog.DefaultExt = "xls"
        fileDialog.CheckFileExists = False
        fileDialog.InitialDirectory = UI.GetFileSaveLocation()
        fileDialog.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
        fileDialog.Title = MultiLang.Translate("Save Data")
        ' The default name carries a 14-digit year-to-second timestamp, so repeated saves get
        ' different default names.
        fileDialog.FileName = "data_" & Format(Now(), "yyyyMMddHHmmss") & ".xls"
        If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Remembers the chosen location so later save dialogs open there.
            UI.UpdateDefaultSaveLocation(fileDialog.FileName)
            Dim MainFPSpread As New FarPoint.Win.Spread.FpSpread
            Dim mainSheet As FarPoint.Win.Spread.SheetView


            ' The summary is read for the form's own asset fields.
            Dim dsAsummary As DataSet = Me.pdo.getBelmeMexAssetSummaryList(AssetSiteId, AssetUUID)
            mainSheet = New FarPoint.Win.Spread.SheetView
            Dim nHeadrows As Integer
            Dim bHasSummaryData As Boolean
            ' get summary table rows
            bHasSummaryData = dsAsummary.Tables.Contains("q_belmemex_as_sum")
            If bHasSummaryData = True Then
                nHeadrows = dsAsummary.Tables("q_belmemex_as_sum").Rows.Count
            Else ' set to 3 in case nothing
                nHeadrows = 3
            End If
            ' leave space for header - set to at least 4 rows for header
            mainSheet.ColumnCount = (DataGrid.Sheets(0).ColumnCount + 5)
            ' Example: a 5-row grid with 8 summary rows gives 13 rows, which is raised to 20. A
            ' count of exactly 19 is kept as it is.
            mainSheet.RowCount = DataGrid.Sheets(0).RowCount + nHeadrows

            If mainSheet.RowCount < 19 Then mainSheet.RowCount = 20
            mainSheet.SheetName = Me.Text
            'COPY OTHER DATA
            For nRow = 0 To DataGrid.Sheets(0).RowCount - 1
                For nCol = 0 To DataGrid.Sheets(0).ColumnCount - 1
                    mainSheet.Cells(nRow, nCol).Value = DataGrid.Sheets(0).Cells(nRow, nCol).Value
                Next

            Next
            ' Leaves one blank column after the grid. Example: a 2-column grid puts labels in
            ' column 3 and values in column 4, inside the five extra columns added above.
            Dim LabelCol As Integer = DataGrid.Sheets(0).ColumnCount + 1
            Dim HeaderRow As Integer
            ' If reading the asset list fails, a message is shown but the export continues.
            ' HeaderRow then holds however far the block got.
            Try

                If bHasSummaryData = True Then
                    Dim DeviceTypeStr As String
                    '   gather data into excel sheet
                    Dim DsDev As DataSet
                    Dim nAssetTypeId As Integer
                    DsDev = Me.pdo.getAssetsList(AssetSiteId, AssetUUID)
                    ' Only the first asset row's type id is used.
                    nAssetTypeId = DsDev.Tables("asset").Rows(0).Item("belmemex_as_type_id")

                    mainSheet.Models.Span.Add(0, LabelCol, 1, 2)
                    mainSheet.Cells(0, LabelCol).Value = MultiLang.Translate("Nameplate Information")
                    mainSheet.Cells(0, LabelCol).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center

                    mainSheet.Cells(1, LabelCol).Value = MultiLang.Translate("Type")

                    ' Type ids 1 to 8 map to motor and generator labels. Any other id shows N/A.
                    Select Case nAssetTypeId
                        Case 1
                            DeviceTypeStr = MultiLang.Translate("AC Mtr.")
                        Case 2
                            DeviceTypeStr = MultiLang.Translate("Sync Mtr.")
                        Case 3
                            DeviceTypeStr = MultiLang.Translate("Wound Mtr.")
                        Case 4
                            DeviceTypeStr = MultiLang.Translate("DC Mtr.")
                        Case 5
                            DeviceTypeStr = MultiLang.Translate("AC Gen.")
                        Case 6
                            DeviceTypeStr = MultiLang.Translate("Sync Gen.")
                        Case 7
                            DeviceTypeStr = MultiLang.Translate("Wound Gen.")
                        Case 8
                            DeviceTypeStr = MultiLang.Translate("DC Gen.")
                        Case Else
                            DeviceTypeStr = MultiLang.Translate("N/A")
                    End Select
                    mainSheet.Cells(1, LabelCol + 1).Value = DeviceTypeStr
                    mainSheet.Cells(1, LabelCol).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    mainSheet.Cells(1, LabelCol + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right

                    ' Summary pairs start at row 2, under the title and Type rows. After the loop,
                    ' one blank row is skipped. Example: 4 summary rows fill rows 2 to 5, and the
                    ' next label goes on row 7.
                    HeaderRow = 2
                    For Each AsummRow As DataRow In dsAsummary.Tables("q_belmemex_as_sum").Rows
                        mainSheet.Cells(HeaderRow, LabelCol).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                        mainSheet.Cells(HeaderRow, LabelCol + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                        mainSheet.Cells(HeaderRow, LabelCol).Value = AsummRow.Item("belmemex_point_name_abbr").ToString
                        mainSheet.Cells(HeaderRow, LabelCol + 1).Value = AsummRow.Item("data_value").ToString
                        HeaderRow = HeaderRow + 1
                    Next
                    HeaderRow = HeaderRow + 1
                End If
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("An error occurred while reading the asset information. The header may be incomplete."))

            End Try
            ' With no summary table, HeaderRow is still the Integer default 0, so Motor Section
            ' and Span land in rows 0 and 1.
            mainSheet.Cells(HeaderRow, LabelCol).Value = MultiLang.Translate("Motor Section")
            mainSheet.Cells(HeaderRow, LabelCol + 1).Value = lblValMotSect.Text
            mainSheet.Columns(LabelCol + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            HeaderRow = HeaderRow + 1
            mainSheet.Cells(HeaderRow, LabelCol).Value = MultiLang.Translate("Span")
            mainSheet.Cells(HeaderRow, LabelCol + 1).Value = lblValSpan.Text
            mainSheet.Columns(LabelCol + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            HeaderRow = HeaderRow + 1

            ' Set columns to best Width

            Dim LargestWidth As Integer
            LargestWidth = 0
            ' Finds the widest preferred width of any column. If measuring throws, the widest
            ' width found so far is kept.
            Try
                ' calc
                For nColumn As Integer = 0 To mainSheet.ColumnCount - 1

                    If LargestWidth < mainSheet.Columns(nColumn).GetPreferredWidth() Then
                        LargestWidth = mainSheet.Columns(nColumn).GetPreferredWidth()
                    End If
                Next
            Catch ex As Exception
                LargestWidth = LargestWidth
            End Try

            ' set
            For nCol As Integer = 0 To mainSheet.ColumnCount - 1
                mainSheet.Columns(nCol).Width = LargestWidth
            Next

            mainSheet.Protect = False
            MainFPSpread.Sheets.Add(mainSheet)
            ' SaveExcel reports failure through its return value, not an exception, so the result
            ' is checked.
            If Not MainFPSpread.SaveExcel(fileDialog.FileName) Then
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
            End If
        End If
    End Sub
    Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim diagObj As Object
        ' The message is sent through the Messaging component's late-bound methodInterface, using
        ' MsgTypeId 1 and the form's asset and test fields.
        Dim sg As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg

        Try
            diagObj = Me.UI.getComponentRef("Messaging")
            sg.AssetOrgSite = AssetSiteId
            sg.MsgTypeId = 1
            sg.BelmemexAssetSectionId = BelmemexAssetSectionId
            sg.TestTypeID = TestTypeId
            sg.AssetName = AssetName
            sg.AssetUUID = AssetUUID
            ' Any failure while composing the message is reported to the user.
            diagObj.methodInterface("composeDiagnosticMsg", sg)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while opening the message."))
        End Try


    End Sub
#End Region
    Private Sub GraphSlider_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GraphSlider.ValueChanged
        ' Scrolling is handed to the charting object for the x axis of the primary group.
        charting.SliderScroll(Chart.ChartArea.AxisX, Chart.ChartGroups(ChGroup_Prm), GraphSlider)
    End Sub
    'handle zoom events from the dropdown box
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScale.SelectedIndexChanged
        Dim ScaleBox As ComboBox
        ScaleBox = cboScale
        ' The selected combo index is passed as the zoom level, together with the slider so
        ' charting can adjust it.
        charting.ChartZoom(Chart.ChartArea.AxisX, Chart.ChartGroups(ChGroup_Prm), ScaleBox.SelectedIndex, GraphSlider)
    End Sub

    'handle the click event of the grid
    Private Sub DataGrid_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid.MouseUp
        Dim SpanData As String
        Dim RowClicked As Integer
        Dim BarNum As Integer
        ' Double click can Happen Before a Show, need to wait until something is Selected 
        RowClicked = DataGrid.ActiveSheet.ActiveCell.Row.Index
        If (RowClicked < 1) Then
            Exit Sub
        End If
        'Get text of bar clicked 
        SpanData = DataGrid.ActiveSheet.Cells(RowClicked, 0).Text
        'get just bar number
        BarNum = CInt(SpanData.Substring(0, SpanData.IndexOf("-")).Trim)
        MoveVerticleLine((BarNum - 1))
        Call HighLightRow(RowClicked)

    End Sub
    ''' <summary>
    ''' Only the active row can be colored, so the previous row is made active to reset it to white
    ''' and then the new row is made active. As a result, the active row ends on RowIndex whenever
    ''' it is above 0.
    ''' </summary>
    Private Sub HighLightRow(ByVal RowIndex As Integer)
        Dim BarToBarSheet As FarPoint.Win.Spread.SheetView
        BarToBarSheet = DataGrid.ActiveSheet
        If LastSelected > 0 Then
            BarToBarSheet.ActiveRowIndex = LastSelected
            BarToBarSheet.ActiveRow.BackColor = Color.White
        End If

        If RowIndex > 0 Then
            BarToBarSheet.ActiveRowIndex = RowIndex
            BarToBarSheet.ActiveRow.BackColor = Color.LightSteelBlue
        End If
        ' Stored even when RowIndex is 0, which clears the highlight state.
        LastSelected = RowIndex

    End Sub


    Private Sub Chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart.MouseMove
        ' A drag starts when the left button moves while Control is held or while the pointer is
        ' over the chart header. The payload is built by MCEGraphing from the chart and the asset
        ' and test fields.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Control.ModifierKeys = Keys.Control Or Chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.Header Then
                Me.DoDragDrop(MCEGraphing.SetDragDropGraphInUI(UI, Chart, "100101", _
                AssetSiteId, AssetUUID, TestTypeId, GMTDateTime, BelmemexAssetSectionId, Me.pdo, FormatedDisDT, AssetName, "Bar To Bar"), DragDropEffects.All)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lets the form stack close this form through the IFormStackable interface.
    ''' </summary>
    Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
        Me.Close()
    End Sub
    ''' <summary>
    ''' Shadows the base Show so the IFormStackable Show maps to the ordinary form display.
    ''' </summary>
    Public Shadows Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
        MyBase.Show()
    End Sub

End Class
End Namespace
