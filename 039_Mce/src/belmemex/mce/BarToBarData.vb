' Shows a bar-to-bar test history in a form: a grid of bar ranges with their values, a chart of
' the same points, and menu actions to print, export to Excel or compose a diagnostic message.
' updateAssetInfo sets the asset name and title only when all five identifiers it receives match
' this form's asset. FillOutDataGrid resizes the grid to one header row plus one row per test,
' then writes each range and value and plots a matching chart point. Clicking a grid row reads the
' range start back out to move the chart's vertical line and highlight the row. The resize handler
' saves axis unit spacing on Normal-to-Maximized and writes it back on Maximized-to-Normal.
Imports System.Resources
Imports belmemex.util

Imports Microsoft.VisualBasic.ControlChars

Imports C1.Win.C1Chart
Imports belmemex.util.selection

Namespace belmemex.mce
Partial Public Class BarToBarData
    Inherits Global.belmemex.util.BelmemexForm

#Region "Member Variables"
    Public reBar As New System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The strip that initMenu fills with File and Edit menus and installs as the form's main menu.
    ''' </summary>
    Dim menuBar As New System.Windows.Forms.MenuStrip
#End Region


#Region "Properties"


    ''' <summary>
    ''' Stores the value in m_ChartID exactly as given, with no type conversion or check.
    ''' </summary>
    Public WriteOnly Property setChartID As Object
        Set(value As Object)
            m_ChartID = value
        End Set
    End Property

    ''' <summary>
    ''' Chart group index 0 receives every bar-to-bar point, and slider scrolling and zoom act on
    ''' it.
    ''' </summary>
    Private ChGroup_Prm As Byte = 0
    Private ChGroup_Sec As Byte = 1

    ''' <summary>
    ''' After base handling, registers this form as the selected one in UI.openFormData by its hash
    ''' code and makes its name the active selection group.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        UI.openFormData.selectedForm(MyBase.GetHashCode)
        UI.activeFormSelectionGroup = name
    End Sub

    Public WriteOnly Property setParentForm As Object
        Set(value As Object)
            PForm = value
        End Set
    End Property

#End Region


#Region "Subs and functions"

    ''' <summary>
    ''' Acts as a filter for broadcast updates: a mismatch on any one of the asset UUID, org site,
    ''' db id, db site or type code leaves the form untouched. dsAsset must contain an "asset" table
    ''' with at least one row, because the name is read from row 0.
    ''' </summary>
    Public Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, _
                               ByVal as_db_id As String, ByVal as_type_code As String, ByVal dsAsset As DataSet)

        'Update the data only if this is the form to be updated
        If _
            asset_UUID <> AssetUUID _
            Or asset_org_site <> AssetOrgSite _
            Or as_db_id <> m_as_db_id _
            Or as_db_site <> m_as_db_site _
            Or as_type_code <> m_as_type_code _
            Then
            Exit Sub
        End If


        'Init AssetName
        AssetName = dsAsset.Tables("asset").Rows(0).Item("user_tag_ident")

        'add test_type name to form title
        Me.Text = Translate("Data History | ") & TestName & " (" & AssetName & " - " & _
           FormatedDisDT & ")"

    End Sub

    ''' <summary>
    ''' Appends seven Name/Display_Name/Value rows to m_dsChart's ReportInfo table. Every display
    ''' label comes from row 0 of DataAnalysis_Header in the label definitions, and the values come
    ''' from the form's current state, so the Title row holds whatever caption the form has when
    ''' this runs.
    ''' </summary>
    Private Sub AddReportInfo()

        Dim D1 As DataTable
        Dim NewRow As DataRow
        Dim mcedata As DataSet

        mcedata = Report.getReportLabelDef

        ''''add Report Info to ds''''
        D1 = m_dsChart.Tables("ReportInfo")

        NewRow = D1.NewRow
        NewRow("Name") = "Title"
        NewRow("Display_Name") = mcedata.Tables("DataAnalysis_Header").Rows(0).Item("Title")
        NewRow("Value") = Me.Text
        D1.Rows.Add(NewRow)

        NewRow = D1.NewRow
        NewRow("Name") = "TestName"
        NewRow("Display_Name") = mcedata.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
        NewRow("Value") = TestName
        D1.Rows.Add(NewRow)

        NewRow = D1.NewRow
        NewRow("Name") = "Reporter"
        NewRow("Display_Name") = mcedata.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
        NewRow("Value") = AgentName
        D1.Rows.Add(NewRow)

        NewRow = D1.NewRow
        NewRow("Name") = "CreatedDate"
        NewRow("Display_Name") = mcedata.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
        ' The created date is the current local date formatted month/day/year, while the test date
        ' reuses the already formatted FormatedDisDT string.
        NewRow("Value") = Format(Now, "MM/dd/yyyy")
        D1.Rows.Add(NewRow)

        NewRow = D1.NewRow
        NewRow("Name") = "TestDate"
        NewRow("Display_Name") = mcedata.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
        NewRow("Value") = FormatedDisDT
        D1.Rows.Add(NewRow)

        NewRow = D1.NewRow
        NewRow("Name") = "AssetName"
        NewRow("Display_Name") = mcedata.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
        NewRow("Value") = AssetName
        D1.Rows.Add(NewRow)

        NewRow = D1.NewRow
        NewRow("Name") = "AssetLocation"
        NewRow("Display_Name") = mcedata.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
        NewRow("Value") = AssetLocation
        D1.Rows.Add(NewRow)

    End Sub

    ''' <summary>
    ''' Appends one GraphInfo row describing the chart as an XY plot named "Bar To Bar". ShowGraph
    ''' is stored as the string "True", Scale is left empty, and only the scale label is taken from
    ''' the DataAnalysis_Report definitions.
    ''' </summary>
    Private Sub AddGraphInfo()

        Dim mceData As DataSet
        Dim D3 As DataTable
        Dim NewRow As DataRow

        mceData = Report.getReportLabelDef

        D3 = m_dsChart.Tables("GraphInfo")

        NewRow = D3.NewRow

        NewRow("ShowGraph") = "True"
        NewRow("Name") = "Bar To Bar"
        NewRow("Type") = "XYPlot"
        NewRow("Displayed_Data") = "Bars"
        NewRow("Scale_Display_Name") = mceData.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
        NewRow("Scale") = ""

        D3.Rows.Add(NewRow)

    End Sub
    ''' <summary>
    ''' Row 0 of the sheet is reserved for the header, so the sheet is first trimmed or grown one
    ''' row at a time at its end until it has NumOfTests + 1 rows. FirstBarNum and ResisVal must
    ''' each hold at least NumOfTests entries.
    ''' </summary>
    Private Sub FillOutDataGrid(ByVal SpanValue As Integer, ByVal NumOfTests As Integer, ByVal FirstBarNum() As Single, ByVal ResisVal() As Single)

        Dim XArray(24) As String
        Dim index As Integer = 0
        Dim length As Integer = NumOfTests
        Dim span As Integer = SpanValue
        Dim dataGridRows As Integer
        Dim loopMax As Integer
        Dim start As Integer
        Dim [end] As Integer
        Dim entry As String
        loopMax = length
        dataGridRows = DataGrid.ActiveSheet.RowCount
        If dataGridRows > loopMax + 1 Then
            Do While DataGrid.ActiveSheet.RowCount > loopMax + 1
                dataGridRows = DataGrid.ActiveSheet.RowCount
                DataGrid.ActiveSheet.RemoveRows(dataGridRows - 1, 1)
            Loop
        ElseIf (dataGridRows < loopMax + 1) Then
            Do While DataGrid.ActiveSheet.RowCount < loopMax + 1
                dataGridRows = DataGrid.ActiveSheet.RowCount
                DataGrid.ActiveSheet.AddRows(dataGridRows, 1)
            Loop
        End If

        For i As Integer = 0 To loopMax - 1
            ' FirstBarNum values are Single but are assigned to Integer, so any fractional bar
            ' number is rounded. Example: FirstBarNum(0) = 5 and SpanValue = 3 give the text "5 -
            ' 8" in row 1, and the chart point is placed at x = 4, the start minus one.
            start = FirstBarNum(i)
            [end] = FirstBarNum(i) + SpanValue
            entry = start.ToString() & " - " & [end].ToString()
            DataGrid.ActiveSheet.Cells(i + 1, 0).Text = entry
            ' The value column shows ClsUtil.ExponentToDecimal's text for the number, while the
            ' chart receives the numeric value through Val.
            DataGrid.ActiveSheet.Cells(i + 1, 1).Text = ClsUtil.ExponentToDecimal(ResisVal(i))

            'add point to graph

            charting.GraphBarToBar_AddTestPoint(Chart, ChGroup_Prm, start - 1, Val(ResisVal(i)))
        Next
        ' Scrolls the grid back to its top-left cell once all rows are written.
        DataGrid.ShowCell(0, 0, 0, 0, _
                         FarPoint.Win.Spread.VerticalPosition.Top, _
                         FarPoint.Win.Spread.HorizontalPosition.Left)

    End Sub
    ''' <summary>
    ''' Builds the File menu (Print Preview, Print..., Save Data to Excel, Exit) and the Edit menu
    ''' (Compose Message) with translated captions. Each item is wired directly to its handler when
    ''' it is constructed.
    ''' </summary>
    Private Sub initMenu()

        Dim mnuFile As System.Windows.Forms.ToolStripMenuItem
        mnuFile = menuBar.Items.Add("&" & Translate("File"))
        'File-print
        Dim printMenu As New System.Windows.Forms.ToolStripMenuItem(Translate("Show In Clipboard"), Nothing, New EventHandler(AddressOf printMenu_Click))
        Dim printPreviewMenu As New System.Windows.Forms.ToolStripMenuItem(Translate("Print Preview"), Nothing, New EventHandler(AddressOf printPreviewMenu_Click))

        Dim saveAsFileMenu As New System.Windows.Forms.ToolStripMenuItem(Translate("Print..."), Nothing, New EventHandler(AddressOf printMenu_Click))

        Dim saveAsExcel As New System.Windows.Forms.ToolStripMenuItem(Translate("Save Data to Excel..."), Nothing, New EventHandler(AddressOf saveAsExcelMenu_Click))
        ' Exit is also reachable with Ctrl+X through the item's shortcut key.
        Dim exitMenu As New System.Windows.Forms.ToolStripMenuItem(Translate("Exit"), Nothing, New EventHandler(AddressOf exitMenu_Click), System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X)

        mnuFile.DropDownItems.Add(printPreviewMenu)
        mnuFile.DropDownItems.Add(saveAsFileMenu)
        mnuFile.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator())
        mnuFile.DropDownItems.Add(saveAsExcel)
        mnuFile.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator())
        mnuFile.DropDownItems.Add(exitMenu)

        Dim mnuEdit As System.Windows.Forms.ToolStripMenuItem = menuBar.Items.Add(Translate("Edit"))
        Dim NotesMenu As New System.Windows.Forms.ToolStripMenuItem(Translate("Compose Message"), Nothing, New EventHandler(AddressOf NotesMenu_Click))
        mnuEdit.DropDownItems.Add(NotesMenu)

        Me.Controls.Add(menuBar)
        Me.MainMenuStrip = menuBar

    End Sub
    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub

    ''' <summary>
    ''' Prints the form through print with no argument.
    ''' </summary>
    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)


        Me.print()

    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The Print Preview item passes True to print, while the Print... item calls it with no
        ' argument.
        Me.print(True)

    End Sub

    ''' <summary>
    ''' Export from the menu is delegated to MceInterface, which receives the grid, this form's
    ''' asset keys, the motor section and span label texts, and the form caption.
    ''' </summary>
    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MceInterface.GetInstance.SaveBarToBarDataToExcel(DataGrid, AssetUUID, AssetOrgSite, lblValMotSect.Text, lblValSpan.Text, Me.Text)
    End Sub

    Private Sub exitMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds a standalone workbook with the grid copy on the left and, past one blank column, a
    ''' block of label/value pairs: a nameplate header, the motor type, one row per asset summary
    ''' row, then Motor Section and Span. The asset is taken from UI.activeSelection.testHistory,
    ''' not from this form's AssetUUID. Cancelling the save dialog disposes it and returns before
    ''' any data is read.
    ''' </summary>
    Public Sub saveAsExcel()

        'First get the file name.
        Dim fd As New SaveFileDialog()
        Dim fpItems As FarPoint.Win.Spread.FpSpread
        Dim dsBelmemexAssets As DataSet
        Dim asset_org_site As String
        Dim asset_uuid As String
        Dim row As Integer
        Dim column As Integer
        Dim mySheet As FarPoint.Win.Spread.SheetView
        Dim numRows As Integer
        Dim currCol As Integer
        Dim currentRow As Integer

        fd.DefaultExt = "xls"
        fd.CheckFileExists = False
        fd.InitialDirectory = UI.GetFileSaveLocation
        fd.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
        fd.Title = Translate("Save Data")
        ' The suggested file name carries a timestamp to the second, so repeated exports do not
        ' propose the same name.
        fd.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"

        If (fd.ShowDialog() <> System.Windows.Forms.DialogResult.OK) Then
            fd.Dispose()
            Exit Sub
        End If

        ' Remembers the chosen folder as the default for later save dialogs.
        UI.UpdateDefaultSaveLocation(fd.FileName)

        fpItems = New FarPoint.Win.Spread.FpSpread()
        asset_org_site = UI.activeSelection.testHistory.asset_org_site
        asset_uuid = UI.activeSelection.testHistory.asset_UUID
        dsBelmemexAssets = PdO.getBelmeMexAssetSummaryList(asset_org_site, asset_uuid)
        mySheet = New FarPoint.Win.Spread.SheetView

        ' numRows is the number of nameplate summary rows, or 3 when the query returned no summary
        ' table.
        If dsBelmemexAssets.Tables.Contains("q_belmemex_as_sum") = True Then
            numRows = dsBelmemexAssets.Tables("q_belmemex_as_sum").Rows.Count
        Else
            numRows = 3
        End If

        ' The extra five columns leave room for the blank separator column and the label and value
        ' columns of the nameplate block.
        mySheet.ColumnCount = DataGrid.Sheets(0).ColumnCount + 5

        'If there are fewer rows than 19, we set the number of
        'rows to 20 so that there will be room for the entries in
        'the name plate table

        mySheet.RowCount = DataGrid.Sheets(0).RowCount + numRows
        ' Example: a grid of 10 rows plus 3 summary rows gives 13, which is below 19, so the sheet
        ' is raised to 20 rows.
        If mySheet.RowCount < 19 Then mySheet.RowCount = 20

        mySheet.SheetName = Me.Text()

        'Copy the data from the spreadsheet to the mySheet
        For row = 0 To DataGrid.Sheets(0).RowCount - 1 Step 1
            For column = 0 To DataGrid.Sheets(0).ColumnCount - 1 Step 1
                mySheet.Cells(row, column).Value = DataGrid.Sheets(0).Cells(row, column).Value
            Next
        Next
        'Add the name plate information
        currCol = DataGrid.Sheets(0).ColumnCount + 1
        ' currCol is one past the grid's last column, so one empty column separates the data from
        ' the nameplate block. Example: a 2-column grid puts labels in column 3 and values in
        ' column 4.
        Dim motorType As String
        Dim assetTypeId As Integer
        Try
            If (dsBelmemexAssets.Tables.Contains("q_belmemex_as_sum")) Then
                ' The asset type id is read from row 0 of the "asset" table returned for this
                ' asset UUID.
                Dim dsAssets As DataSet = PdO.getAssetsList("", asset_uuid)
                'we need to find out if the desired asset is AC Motor, Sync Motor, Wound Rotor Motor,
                'DC Motor, AC Generator, Synchronous Generator, Wound Rotor Generator, or DC Generator.
                assetTypeId = dsAssets.Tables("asset").Rows(0).Item("belmemex_as_type_id")
                ' Merges row 0 across the label and value columns so the nameplate header spans
                ' both.
                mySheet.Models.Span.Add(0, currCol, 1, 2)
                mySheet.Cells(0, currCol).Value = Translate("Nameplate Information")
                mySheet.Cells(0, currCol).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                mySheet.Cells(1, currCol).Value = Translate("Type")

                'Determine what type of motor it is so that the correct value can be put in the spreadsheet
                Select Case assetTypeId
                    ' Type ids 1 through 8 map to short motor or generator names, and any other id
                    ' shows N/A.
                    Case 1 : motorType = Translate("AC Mtr.")
                    Case 2 : motorType = Translate("Sync Mtr.")
                    Case 3 : motorType = Translate("Wound Mtr.")
                    Case 4 : motorType = Translate("DC Mtr.")
                    Case 5 : motorType = Translate("AC Gen.")
                    Case 6 : motorType = Translate("Sync Gen.")
                    Case 7 : motorType = Translate("Wound Gen.")
                    Case 8 : motorType = Translate("DC Gen.")
                    Case Else : motorType = Translate("N/A")
                End Select
                mySheet.Cells(1, currCol + 1).Value = motorType
                mySheet.Cells(1, currCol).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                mySheet.Cells(1, currCol + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                ' Rows 0 and 1 hold the header and the type, so the summary pairs start at row 2.
                currentRow = 2

                For Each row1 As DataRow In dsBelmemexAssets.Tables("q_belmemex_as_sum").Rows
                    mySheet.Cells(currentRow, currCol).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    mySheet.Cells(currentRow, currCol + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    mySheet.Cells(currentRow, currCol).Value = row1.Item("belmemex_point_name_abbr").ToString()
                    mySheet.Cells(currentRow, currCol + 1).Value = row1.Item("data_value").ToString()
                    currentRow += 1
                Next
                ' Skips one row so a blank line separates the summary pairs from Motor Section and
                ' Span.
                currentRow += 1
            End If

        Catch ex As Exception

        End Try
        ' When the summary table is absent, currentRow is still 0, so Motor Section and Span are
        ' written into rows 0 and 1 of the label and value columns.
        mySheet.Cells(currentRow, currCol).Value = Translate("Motor Section")
        mySheet.Cells(currentRow, currCol + 1).Value = lblValMotSect.Text
        mySheet.Columns(currCol + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        currentRow += 1

        mySheet.Cells(currentRow, currCol).Value = Translate("Span")
        mySheet.Cells(currentRow, currCol + 1).Value = lblValSpan.Text
        mySheet.Columns(currCol + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        currentRow += 1

        'determine the appropriate width
        Dim maxWidth As Integer = 0
        ' Finds the largest preferred width among all columns and then applies it to every column,
        ' so all columns end up the same width.
        Try
            For i As Integer = 0 To mySheet.ColumnCount - 1
                If maxWidth < mySheet.Columns(i).GetPreferredWidth() Then maxWidth = mySheet.Columns(i).GetPreferredWidth()
            Next
        Catch ex As Exception
            maxWidth = maxWidth
        End Try
        For i As Integer = 0 To mySheet.ColumnCount - 1
            mySheet.Columns(i).Width = maxWidth
        Next
        ' The sheet is unprotected before it is added and saved.
        mySheet.Protect = False
        fpItems.Sheets.Add(mySheet)

        ' SaveExcel reports failure by returning False. The user then sees a message, and both the
        ' spread and the dialog are disposed either way.
        If fpItems.SaveExcel(fd.FileName) = False Then
            MessageBox.Show(Translate("An error occurred while attempting to save to excel"))
        End If
        fpItems.Dispose()
        fd.Dispose()


    End Sub

    ''' <summary>
    ''' Fills a composeDiagnosticMsg with this form's org site, section id, asset name and UUID and
    ''' message type 1, then hands it to the Messaging component.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim myComposeMsg As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Dim myForm As Object
        Try
            myForm = UI.getComponentRef("Messaging")

            myComposeMsg.AssetOrgSite = AssetOrgSite
            myComposeMsg.MsgTypeId = 1
            myComposeMsg.BelmemexAssetSectionId = BelmemexAssetSectionId
            myComposeMsg.AssetName = AssetName
            myComposeMsg.AssetUUID = AssetUUID

            ' The call is late-bound by method name. Any failure, including a missing "Messaging"
            ' component, is reported and nothing is composed.
            myForm.methodInterface("composeDiagnosticMsg", myComposeMsg)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Scrolls the X axis of the primary chart group to match the slider position.
    ''' </summary>
    Private Sub GraphSlider_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphSlider.ValueChanged

        Charting.SliderScroll(Chart.ChartArea.AxisX, Chart.ChartGroups(ChGroup_Prm), GraphSlider)

    End Sub

    ''' <summary>
    ''' Zooms the X axis of the primary group to the level chosen by the combo's selected index,
    ''' passing the slider along with it.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged

        Charting.ChartZoom(Chart.ChartArea.AxisX, Chart.ChartGroups(ChGroup_Prm), cboScale.SelectedIndex, GraphSlider)

    End Sub

    ''' <summary>
    ''' Runs on mouse-up over the grid. Header row 0 is ignored. The text before the first "-" is
    ''' parsed as the start bar, relying on the "start - end" format written by FillOutDataGrid.
    ''' Example: "5 - 8" moves the vertical line to x = 4, the same start - 1 used when the point
    ''' was plotted.
    ''' </summary>
    Private Sub DataGrid_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid.MouseUp

        Dim row As Integer = DataGrid.ActiveSheet.ActiveCell.Row.Index

        If row < 1 Then Exit Sub

        Dim cell As String = DataGrid.ActiveSheet.Cells(row, 0).Text

        Dim xPos As Integer = CType(cell.Substring(0, cell.IndexOf("-")).Trim, Integer)
        MceInterface.GetInstance.MoveVerticleLine(Me, xPos - 1)

        HighLightRow(row)

    End Sub

    ''' <summary>
    ''' Grid row currently painted as highlighted. Because row 0 is the header, 0 means nothing is
    ''' highlighted.
    ''' </summary>
    Public LastSelected As Integer

    ''' <summary>
    ''' Colours rows by making each one the active row in turn. The previous row is reset to white
    ''' and the new one painted light steel blue, so the active row index changes as a side effect.
    ''' Passing 0 only clears the old highlight.
    ''' </summary>
    Private Sub HighLightRow(ByVal RowIndex As Integer)

        With DataGrid.ActiveSheet

            If LastSelected > 0 Then
                .ActiveRowIndex = LastSelected
                .ActiveRow.BackColor = Color.White
            End If

            If RowIndex > 0 Then
                .ActiveRowIndex = RowIndex
                .ActiveRow.BackColor = Color.LightSteelBlue
            End If

            LastSelected = RowIndex

        End With

    End Sub
    ''' <summary>
    ''' While the left button is held, a drag starts if Ctrl is the only modifier pressed or the
    ''' pointer is over the plot area. Because Or does not short-circuit, the chart region lookup
    ''' runs in both cases.
    ''' </summary>
    Private Sub Chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart.MouseMove

        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        '*** CONTROL MOVE functionality begin ***

        'determine if needs to initiate drag and drop
        'when left button down and either CTRD key + mouse move or mouse move over/on curve
        If System.Windows.Forms.Control.ModifierKeys = Keys.Control Or Chart.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.PlotArea Then

            'drag and drop code follows
            Dim myData As Object = MyBase.UI
            ' The payload comes from MCEGraphing.SetDragDropGraphInUI, built from the UI, the
            ' chart and this form's asset and test fields, and every drop effect is allowed.
            DoDragDrop(MCEGraphing.SetDragDropGraphInUI(myData, Chart, "100101", _
                    AssetOrgSite, AssetUUID, TestTypeId, GMTDateTime, BelmemexAssetSectionId, PdO, FormatedDisDT, AssetName, "Bar To Bar"), DragDropEffects.All)
        End If

    End Sub

    ''' <summary>
    ''' Starts as Minimized so that the first Resize event reporting any other state passes the
    ''' change check below.
    ''' </summary>
    Dim LastWindowState As System.Windows.Forms.FormWindowState = FormWindowState.Minimized
    ''' <summary>
    ''' Reacts only when the window state changes. Resizing within the same state returns at once.
    ''' </summary>
    Private Sub BarToBarData_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.Resize


        If Me.WindowState = Me.LastWindowState Then Return
        ' Only a Normal-to-Maximized change snapshots the six unit values. If the form becomes
        ' Maximized from any other state, the saved values are not refreshed here.
        If _
            Me.WindowState = FormWindowState.Maximized And
            Me.LastWindowState = FormWindowState.Normal _
            Then
            If Not Chart Is Nothing Then
                Me.prevXMajor = Chart.ChartArea.AxisX.UnitMajor
                Me.prevXMinor = Chart.ChartArea.AxisX.UnitMinor
                Me.prevYMajor = Chart.ChartArea.AxisY.UnitMajor
                Me.prevYMinor = Chart.ChartArea.AxisY.UnitMinor
                Me.prevY2Major = Chart.ChartArea.AxisY2.UnitMajor
                Me.prevY2Minor = Chart.ChartArea.AxisY2.UnitMinor
            End If

        End If

        'hacks preventing zoom lost when in full screen mode 
        If _
            Me.WindowState = FormWindowState.Normal _
            And
            Me.LastWindowState = FormWindowState.Maximized _
            Then
            ' The saved spacing is written back first, then automatic major, minor and origin are
            ' enabled on all three axes, and the form is updated and repainted.
            If Not Chart Is Nothing Then

                Chart.ChartArea.AxisX.UnitMajor = Me.prevXMajor
                Chart.ChartArea.AxisX.UnitMinor = Me.prevXMinor
                Chart.ChartArea.AxisY.UnitMajor = Me.prevYMajor
                Chart.ChartArea.AxisY.UnitMinor = Me.prevYMinor
                Chart.ChartArea.AxisY2.UnitMajor = Me.prevY2Major
                Chart.ChartArea.AxisY2.UnitMinor = Me.prevY2Minor

                Chart.ChartArea.AxisX.AutoMajor = True
                Chart.ChartArea.AxisX.AutoMinor = True
                Chart.ChartArea.AxisX.AutoOrigin = True
                Chart.ChartArea.AxisY.AutoMajor = True
                Chart.ChartArea.AxisY.AutoMinor = True
                Chart.ChartArea.AxisY.AutoOrigin = True
                Chart.ChartArea.AxisY2.AutoMajor = True
                Chart.ChartArea.AxisY2.AutoMinor = True
                Chart.ChartArea.AxisY2.AutoOrigin = True

                Me.Update()
                Me.Refresh()
            End If
        End If

        ' Records the state so the next Resize can detect a transition.
        Me.LastWindowState = Me.WindowState

    End Sub

#End Region

End Class
End Namespace
