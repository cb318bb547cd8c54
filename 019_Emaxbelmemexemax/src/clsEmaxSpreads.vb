' Builds a fixed-layout power results report on a FarPoint spread sheet from the active test's
' calculated values and its alert/alarm data. SetActiveTestData must supply the test and its UI
' and data references first. Getspread then runs BuildPowerResults for form "1314" or "2114",
' which runs the power calculation, rates the alert/alarm data, recreates the sheet and fills the
' voltage, current and power grids, plus the efficiency and impedance grids for "1314" only. Each
' value cell is looked up by measurement type ID, which sets its number format and background
' colour; total RMS cells take their text from the test's values and copy the format of the cell
' to their left. The sheet, the alert/alarm data set and the base font are class fields shared by
' every helper, so the sheet must be created before any fill method runs.
Imports System.Data
Imports System.Drawing.Printing
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType

Imports System.IO.Path
Imports belmemex.util

''' <summary>
''' Holds per-report state between calls: each Getspread call replaces the sheet and the alert/alarm
''' data, so one instance builds one report at a time.
''' </summary>
Public Class clsEmaxSpreads


#Region "Declarations"

    Private spreading As Object
    Private UI As Object
    Private PDO As Object

    ''' <summary>
    ''' Set through SetActiveTestData; every fill step reads settings and vType values from its com
    ''' member, so it must be set before Getspread.
    ''' </summary>
    Private atd As ZenroLin.belmemex.emax.ActiveTestData
    ''' <summary>
    ''' The sheet every helper writes to; InitPowerResultsReportSpread replaces it on each report
    ''' build, so helpers run before that act on the previous sheet or on Nothing.
    ''' </summary>
    Private ss As FarPoint.Win.Spread.SheetView

    ''' <summary>
    ''' Set to the "Alert Alarm" component at the start of BuildPowerResults.
    ''' </summary>
    Private AA As Object

    ''' <summary>
    ''' Alert/alarm batch data: table 0 receives one row per measurement, and
    ''' FillCellFromAABatchData reads its "AABatchData" table cell by cell.
    ''' </summary>
    Private dsAATemplateData As System.Data.DataSet

    ''' <summary>
    ''' Base font for headers and value cells; Getspread resets it to the control default and
    ''' InitPowerResultsReportSpread narrows it to 7 pt bold of the same family.
    ''' </summary>
    Dim defFont As System.Drawing.Font
#End Region


#Region "Properties"
    ''' <summary>
    ''' Also caches the UI and data-access references from the test data, which BuildPowerResults
    ''' and getAATemplateDataSet rely on.
    ''' </summary>
    Public WriteOnly Property SetActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Set(ByVal value As ZenroLin.belmemex.emax.ActiveTestData)
            Me.atd = value
            UI = atd.GetUIRef
            PDO = atd.GetPDORef
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Returns True only when a report was built; an unknown form ID, or a power calculation that
    ''' fails, returns False and leaves the spread untouched. Errors pass up to the caller.
    ''' </summary>
    Public Function Getspread(ByVal FormID As String, ByRef spread As FarPoint.Win.Spread.FpSpread) As Boolean
        Try
            ' Reset on each call so the report's font family follows the current Windows Forms
            ' default.
            defFont = System.Windows.Forms.Control.DefaultFont

            Dim success As Boolean = False

            Select Case FormID
                Case "1314", "2114" 'Transient Monitor Report
                    success = BuildPowerResults(spread, FormID)
                Case Else

            End Select

            Return success
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Gives a cell a border while keeping a single line between neighbours: a side the neighbour
    ''' already draws is left off, and a neighbour's line toward this cell is moved onto this cell.
    ''' LineThickness -1 keeps the cell's current thickness, or 1 if it has none; cr defaults to
    ''' black. Example: for cell (2,3), whose upper neighbour has a bottom line and whose right
    ''' neighbour has a left line, the cell gets no top side but gets a right side, and (2,4) is
    ''' redrawn without its left side. Errors are shown, not thrown.
    ''' </summary>
    Public Function formatSelectedCell_SingleLineBorder(ByRef selectedcell As FarPoint.Win.Spread.Cell, Optional LineThickness As Integer = -1, Optional cr As Object = Nothing) As Boolean
        Try
            If LineThickness = -1 Then
                If IsNothing(selectedcell.Border) = False Then
                    Dim b As FarPoint.Win.LineBorder = selectedcell.Border
                    LineThickness = b.Thickness
                Else
                    LineThickness = 1
                End If
            End If

            If IsNothing(cr) Then
                cr = Color.Black
            End If

            ' Int16 indexes limit this to 32767 rows and columns; the report sheet is 8 by 31.
            Dim rowindex As Int16 = selectedcell.Row.Index
            Dim colindex As Int16 = selectedcell.Column.Index

            ' All four start False and the checks below set them. In row 0 and column 0 the top
            ' and left checks are skipped, so those sides stay off, while cells in the last row
            ' and column always get their bottom and right sides.
            Dim leftBorder As Boolean
            Dim topBorder As Boolean
            Dim rightBorder As Boolean
            Dim bottomBorder As Boolean

            'aboveCell
            If rowindex > 0 Then
                Dim aboveCell As FarPoint.Win.Spread.Cell = ss.Cells(rowindex - 1, colindex)
                Dim b As FarPoint.Win.LineBorder = aboveCell.Border
                If IsNothing(b) = False Then
                    If b.Bottom = True Then
                        topBorder = False
                    Else
                        topBorder = True
                    End If
                Else
                    topBorder = True
                End If
            End If

            'LeftCell
            If colindex > 0 Then
                Dim leftCell As FarPoint.Win.Spread.Cell = ss.Cells(rowindex, colindex - 1)
                Dim b As FarPoint.Win.LineBorder = leftCell.Border
                If IsNothing(b) = False Then
                    If b.Right = True Then
                        leftBorder = False
                    Else
                        leftBorder = True
                    End If
                Else
                    leftBorder = True
                End If
            End If

            'RightCell
            If colindex < ss.ColumnCount - 1 Then
                Dim rightCell As FarPoint.Win.Spread.Cell = ss.Cells(rowindex, colindex + 1)
                Dim b As FarPoint.Win.LineBorder = rightCell.Border
                If IsNothing(b) = False Then
                    If b.Left = True Then
                        rightBorder = True
                        b = rightCell.Border
                        ' The neighbour's left line is handed over to this cell's right side: the
                        ' neighbour is rebuilt with its thickness and other sides but no left
                        ' side, and it is recoloured to cr.
                        Me.setCell_LineBorder(rightCell, cr, b.Thickness, False, b.Top, b.Right, b.Bottom)
                    Else
                        rightBorder = False
                    End If
                Else
                    rightBorder = True
                End If
            Else
                rightBorder = True
            End If

            'BelowCell
            If rowindex < ss.RowCount - 1 Then
                Dim belowCell As FarPoint.Win.Spread.Cell = ss.Cells(rowindex + 1, colindex)
                Dim b As FarPoint.Win.LineBorder = belowCell.Border
                If IsNothing(b) = False Then
                    If b.Top = True Then
                        bottomBorder = True
                        b = belowCell.Border
                        ' Same hand-over for the cell below: its top side is dropped and this cell
                        ' draws the bottom line instead.
                        Me.setCell_LineBorder(belowCell, cr, b.Thickness, b.Left, False, b.Right, b.Bottom)
                    Else
                        bottomBorder = False
                    End If
                Else
                    bottomBorder = True
                End If
            Else
                bottomBorder = True
            End If


            ' Applied last, after any neighbour was rebuilt, with the thickness and colour
            ' resolved at the top.
            Me.setCell_LineBorder(selectedcell, cr, LineThickness, leftBorder, topBorder, rightBorder, bottomBorder)

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Function
    ''' <summary>
    ''' Replaces the whole border of the cell, so any side not passed as True is removed.
    ''' </summary>
    Private Sub setCell_LineBorder(ByRef cell As FarPoint.Win.Spread.Cell, c As System.Drawing.Color, size As Integer, left As Boolean, top As Boolean,
                                   right As Boolean, bottom As Boolean)
        Try

            cell.Border = New FarPoint.Win.LineBorder(c, size, left, top, right, bottom)

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes a centred label into the top-left cell of a merged block of colSpanCount by
    ''' rowSpanCount cells, in defFont's family and size, which is 7 pt after
    ''' InitPowerResultsReportSpread. With empty text it gives the blank corner cell of a grid the
    ''' header font.
    ''' </summary>
    Private Sub setSectionHeader(text As String, startRow As Int16, startCol As Int16, Optional colSpanCount As Int16 = 1, Optional rowSpanCount As Int16 = 1, Optional isBold As Boolean = True)
        Try
            Dim c = ss.Cells(startRow, startCol)
            c.ColumnSpan = colSpanCount
            c.RowSpan = rowSpanCount
            c.HorizontalAlignment = Spread.CellHorizontalAlignment.Center
            c.Text = text

            If isBold = True Then
                c.Font = New Font(defFont.FontFamily, defFont.Size, FontStyle.Bold)
            Else
                c.Font = New Font(defFont.FontFamily, defFont.Size, FontStyle.Regular)
            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies one row per measurement into table 0 of dsAATemplateData, which getCalcAATemplate
    ''' must have filled first. An unsaved test under review reads the template's "mevent_num_data"
    ''' table and gets no baseline; otherwise the saved "q_belmemex_test_scalar_data" rows are used,
    ''' and baseline values are added when a baseline test exists. Errors are shown, not thrown, so
    ''' a failure part way leaves the rows added so far.
    ''' </summary>
    Private Sub AddAlertAlarmToAATemplateData()
        Dim vals() As System.Data.DataRow
        Dim row As System.Data.DataRow
        Try


            Dim dsLast As New DataSet
            Dim calcBaseDate As String = ""
            Dim ds As DataSet
            Dim cnt As Integer
            Dim nRow As DataRow
            Dim gotBaseline As Boolean
            Dim qtDatasetBDRef As String = ""

            ' This check picks the data set and whether to look for a baseline; the matching check
            ' below picks the table inside it, so the two must stay identical.
            If atd.com.m_Mode = ZenroLin.belmemex.emax.Mode.analysze And atd.com.m_IsTestSaved() = False Then ' when mode is reviewing
                ds = atd.com.m_TestDataTemplate
            Else
                ds = atd.com.m_TestDataDataSet
                ' The only place gotBaseline can become True; the baseline's rows are then read
                ' from dsLast.
                gotBaseline = Global.belmemex.util.General.isTestEventBaselineExist(atd.GetPDORef, atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, "", atd.com.m_BelmemexAssetSectionId,
                                                                    atd.com.m_TestTypeId, "", "", False, qtDatasetBDRef, calcBaseDate, dsLast)

            End If

            If atd.com.m_Mode = ZenroLin.belmemex.emax.Mode.analysze And atd.com.m_IsTestSaved() = False Then
                ' An empty filter returns every row of the table.
                vals = ds.Tables("mevent_num_data").Select("")

            Else
                ' Saved tests, and any mode other than review, read the stored scalar rows.
                vals = ds.Tables("q_belmemex_test_scalar_data").Select("")
            End If

            For Each row In vals

                nRow = dsAATemplateData.Tables(0).NewRow
                nRow("asset_org_site") = atd.com.m_AssetOrgSite
                nRow("asset_UUID") = atd.com.m_AssetUUID
                nRow("belmemex_mloc_id") = row("belmemex_mloc_id")
                nRow("belmemex_mloc_type_id") = row("belmemex_mloc_type_id")
                nRow("belmemex_as_sect_id") = row("belmemex_as_sect_id")
                nRow("data_value") = row("Data_Value")
                nRow("data_status") = row("lc_Status")

                cnt = row.Item("decimal_point")

                nRow("severity_rank") = DBNull.Value
                nRow("Display_label") = row.Item("Data_Value")
                nRow("belmemex_ml_name") = row.Item("belmemex_ml_name")
                If gotBaseline = True Then
                    ' Baselines are matched by belmemex_mloc_type_id, and only the first matching
                    ' row is used.
                    Dim vals2() As DataRow = dsLast.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & row.Item("belmemex_mloc_type_id"))
                    If vals2.Length > 0 Then
                        nRow("baseline_value") = vals2(0).Item("data_value")
                        nRow("baseline_status") = vals2(0).Item("lc_status")
                        nRow("baseline_display_label") = vals2(0).Item("data_value")

                    End If

                End If

                dsAATemplateData.Tables(0).Rows.Add(nRow)
            Next

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills one value cell from the AABatchData row whose belmemex_mloc_type_id matches. An ID
    ''' below zero ("-1", and also "-1 ", since Val ignores the trailing space) skips the lookup.
    ''' Such a cell gets only the border, a white background, black regular text and centring, and
    ''' the caller sets its text.
    ''' </summary>
    Private Sub FillCellFromAABatchData(ByVal c As FarPoint.Win.Spread.Cell, belmemex_mloc_type_id As String, Optional defaultDecimal As Byte = 2)
        ' Starts white; only a found row with a non-null status replaces it with that row's
        ' display_color.
        Dim bgColor As Integer = Global.belmemex.util.General.convertRGBStringToInteger("255,255,255")
        Dim fgcolor As Color = Color.Black
        formatSelectedCell_SingleLineBorder(c)
        Dim bgWhite As Boolean
        If Val(belmemex_mloc_type_id) >= 0 Then
            ' The ID is compared as quoted text, so it must match the stored value exactly, and
            ' only the first matching row is used.
            Dim vals() As DataRow = dsAATemplateData.Tables("AABatchData").Select("belmemex_mloc_type_id='" & belmemex_mloc_type_id & "'")
            If vals.Length > 0 AndAlso IsDBNull(vals(0).Item("data_status")) = False Then
                ' The status text is converted for comparison with 0 and 1: 0 shows data_value in
                ' a number cell with the row's Precision decimals, 1 shows display_label in a text
                ' cell, and any other status clears the text.
                Select Case vals(0).Item("data_status").ToString
                    Case 0
                        Dim ct As New NumberCellType
                        c.Text = vals(0).Item("data_value")
                        ct.DecimalPlaces = vals(0).Item("Precision")
                        c.CellType = ct


                    Case 1
                        c.CellType = New TextCellType
                        c.Text = vals(0).Item("display_label")
                    Case Else
                        c.Text = ""
                End Select
                bgColor = Global.belmemex.util.General.convertRGBStringToInteger(vals(0).Item("display_color"))
                ' A value of 255 is pure red under ColorTranslator.FromWin32, which reads red from
                ' the low byte; such cells get white bold text.
                If bgColor = 255 Then
                    fgcolor = Color.White
                    bgWhite = True
                End If
                ' Keeps the matched alert/alarm row on the cell's Tag.
                c.Tag = vals(0)
            Else
                c.Text = ""

            End If
        End If
        ' Bold only on the red background; either way the font keeps defFont's family and 7 pt
        ' size.
        If bgWhite = False Then
            c.Font = New Font(defFont, FontStyle.Regular)
        Else
            c.Font = New Font(defFont, FontStyle.Bold)
        End If
        c.HorizontalAlignment = Spread.CellHorizontalAlignment.Center
        ' bgColor is a Win32 colour value, which is why FromWin32 is used to turn it into a Color.
        c.BackColor = Drawing.ColorTranslator.FromWin32(bgColor)
        c.ForeColor = fgcolor

    End Sub

    ''' <summary>
    ''' Returns a cell type without applying it: a new number type with defDecimalPlaces decimals
    ''' when the cell's value is nonzero, otherwise the cell's current type. An empty value compares
    ''' as zero; a value that can't be compared numerically raises an error that is shown before the
    ''' current type is returned.
    ''' </summary>
    Private Function getCellTypeDefaulNumPlaces(ByVal cell As FarPoint.Win.Spread.Cell, Optional defDecimalPlaces As Int16 = 2)
        Try
            If cell.Value <> 0 Then
                Dim ct As New FarPoint.Win.Spread.CellType.NumberCellType
                ct.DecimalPlaces = defDecimalPlaces
                Return ct
            Else
                Return cell.CellType
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return cell.CellType
        End Try
    End Function

#Region "Power Results"
    ''' <summary>
    ''' Runs the power calculation first and returns False if it fails, before the sheet is touched.
    ''' Otherwise it rates the alert/alarm data, recreates the sheet, fills the grids, then sizes
    ''' and skins the sheet. The grids are separated by blank rows or the narrow column 5, so their
    ''' fill order doesn't change how borders are shared. Errors are shown and rethrown.
    ''' </summary>
    Private Function BuildPowerResults(ByRef fp As FarPoint.Win.Spread.FpSpread, formID As String) As Boolean
        Try

            AA = UI.getComponentRef("Alert Alarm")

            Dim rtn As Boolean
            Dim ro As ReferenceObjects = ReferenceObjects.CreateReferenceObject(UI)
            ' The calculation gets the reference objects and the active test data; its result
            ' alone decides whether a report is built.
            Dim power As New Global.Emax.belmemex.emax.calculations.Power(ro, atd)
            rtn = power.Calc_PowerResults(1)
            If rtn = False Then
                Exit Function
            End If
            ' Must run before any grid is filled, since every value cell is looked up in the data
            ' it builds.
            getAATemplateDataSet()
            ' Creates ss; every later step writes to this new sheet.
            InitPowerResultsReportSpread(fp)
            Dim cell As FarPoint.Win.Spread.Cells = ss.Cells
            ' Grid origins as (row, column): voltage (0,0) through row 13, current (16,0) through
            ' row 23, power (25,0) through row 30, the last of the 31 rows; efficiency (0,6) and
            ' impedance (9,6) use columns 6 and 7.
            FillCurrentGrid(cell, 16, 0)
            FillPowerGrid(cell, 25, 0)
            FillVoltageGrid(cell, 0, 0)
            ' Form 2114 blanks the HVF label and value at (6,3) and (6,4) and the % NEMA Derating
            ' row 7, removing their borders, and leaves out the efficiency and impedance grids.
            If formID = "2114" Then
                ss.Cells(6, 3).Value = ""
                ss.Cells(6, 3).ResetBorder()
                ss.Cells(6, 4).Value = ""
                ss.Cells(6, 4).ResetBorder()

                ss.Cells(7, 0).Value = ""
                ss.Cells(7, 0).ResetBorder()
                ss.Cells(7, 1).Value = ""
                ss.Cells(7, 1).ResetBorder()
                ss.Cells(7, 2).Value = ""
                ss.Cells(7, 2).ResetBorder()
                ss.Cells(7, 4).Value = ""
                ss.Cells(7, 4).ResetBorder()
            Else
                FillEfficiencyGrid(cell, 0, 6)
                FillImpedenceGrid(cell, 9, 6)
            End If

            ' Sizing runs after all cells are filled, since preferred widths and heights depend on
            ' the cell contents.
            finalizePowerResultsReportSpread()
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Removes every sheet from the control and adds one new sheet as ss, so each build starts from
    ''' empty cells. 8 columns by 31 rows hold the layout exactly: voltage, current and power in
    ''' columns 0 to 4, a gap in column 5, efficiency and impedance in 6 and 7.
    ''' </summary>
    Private Sub InitPowerResultsReportSpread(ByRef fp As FarPoint.Win.Spread.FpSpread)
        fp.Sheets.Clear()


        ss = New FarPoint.Win.Spread.SheetView
        fp.Sheets.Add(ss)

        Dim defFontSize As Single = 7.0

        ' Headers and value cells both derive their font from this, so the whole report is drawn
        ' at 7 pt.
        defFont = New Font(defFont.FontFamily, defFontSize, FontStyle.Bold)


        ss.ColumnCount = 8
        ss.RowCount = 31
    End Sub

    ''' <summary>
    ''' Widens each column to its preferred width plus 10 and each row to its preferred height plus
    ''' 2, then shrinks column 5 to 5 as the gap between the left and right grids. The new skin
    ''' copies the active skin's colours and header settings but turns grid lines off, so only
    ''' borders set on cells are drawn. Errors are shown, not thrown.
    ''' </summary>
    Private Sub finalizePowerResultsReportSpread()
        Try
            Dim gridPadding As Int16 = 10
            For iCol = 0 To ss.ColumnCount - 1
                ss.Columns(iCol).Width = ss.Columns(iCol).GetPreferredWidth + gridPadding
            Next
            ss.Columns(5).Width = 5

            gridPadding = 2
            For iRow = 0 To ss.RowCount - 1
                ss.Rows(iRow).Height = ss.Rows(iRow).GetPreferredHeight + gridPadding
            Next

            Dim emaxSkin = ss.ActiveSkin


            Dim txtSkin = New FarPoint.Win.Spread.SheetSkin("basic",
                                                          emaxSkin.BackColor, emaxSkin.CellBackColor,
                                                          emaxSkin.CellForeColor, emaxSkin.GridLineColor, Spread.GridLines.None,
                                                          emaxSkin.HeaderBackColor, emaxSkin.HeaderForeColor,
                                                          emaxSkin.SelectionBackColor, emaxSkin.SelectionForeColor,
                                                          emaxSkin.EvenRowBackColor, emaxSkin.OddRowBackColor,
                                                          emaxSkin.FlatColumnHeader, emaxSkin.FlatRowHeader, emaxSkin.HeaderFontBold, True, False)

            ss.ActiveSkin = txtSkin
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Fills all five grids at the same origins as the 1314 report on the current ss, with no
    ''' form-specific blanking.
    ''' </summary>
    Private Sub FillPowerResultsReportSpread()
        Try

            Dim cell As FarPoint.Win.Spread.Cells = ss.Cells
            FillVoltageGrid(cell, 0, 0)
            FillCurrentGrid(cell, 16, 0)
            FillPowerGrid(cell, 25, 0)
            FillEfficiencyGrid(cell, 0, 6)
            FillImpedenceGrid(cell, 9, 6)
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes cell (r, c) look like its left neighbour: same cell type, so a number cell keeps its
    ''' decimals, same colours, and bold or regular weight in the neighbour's font, then the shared
    ''' single border unless isSingleBorder is False. The total RMS cells use it so they match the
    ''' fundamental RMS cell beside them. c must be at least 1.
    ''' </summary>
    Private Sub copyLeftCellFormat(cell As FarPoint.Win.Spread.Cells, r As Int16, c As Int16, Optional isSingleBorder As Boolean = True)
        Try
            cell(r, c).CellType = cell(r, c - 1).CellType
            cell(r, c).BackColor = cell(r, c - 1).BackColor
            cell(r, c).ForeColor = cell(r, c - 1).ForeColor

            If cell(r, c - 1).Font.Bold = True Then
                cell(r, c).Font = New Font(cell(r, c - 1).Font, FontStyle.Bold)
            Else
                cell(r, c).Font = New Font(cell(r, c - 1).Font, FontStyle.Regular)
            End If

            If isSingleBorder = True Then
                formatSelectedCell_SingleLineBorder(cell(r, c))
            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Fills the voltage grid from (startRow, startCol): a five-column title, a heading row, three
    ''' line-to-line rows with their average and imbalance, HVF beside the imbalance and % NEMA
    ''' Derating on the next row, then after a blank row the same set for line-to-neutral voltages.
    ''' Numbered IDs are looked up in the alert/alarm data; each -1 cell gets its total RMS text
    ''' from atd.com.vType and the format of its left neighbour. Errors are rethrown.
    ''' </summary>
    Private Sub FillVoltageGrid(cell As FarPoint.Win.Spread.Cells, startRow As Integer, startCol As Integer)
        Try
            Dim r, c As Integer
            Dim ct As New NumberCellType


            r = startRow
            c = startCol
            setSectionHeader(MultiLang.Translate("VOLTAGE"), r, c, 5)

            r += 1
            c = startCol
            setSectionHeader("", r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("Fund RMS"), r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("Tot RMS"), r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("C.F."), r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("THD"), r, c)

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Voltage 1-2"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "87")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            ' The -1 call above only gave this cell its border and default look; the text comes
            ' from the test values.
            cell(r, c).Text = atd.com.vType.VoltLtLTotRMS1_1
            Me.copyLeftCellFormat(cell, r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "85")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "86")

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Voltage 2-3"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "156")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1 ")
            cell(r, c).Text = atd.com.vType.VoltLtLTotRMS2_5
            Me.copyLeftCellFormat(cell, r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "154")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "158")


            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Voltage 1-3"), r, c)
            c = 1
            Me.FillCellFromAABatchData(cell(r, c), "155")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.VoltLtLTotRMS3_9
            Me.copyLeftCellFormat(cell, r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "153")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "157")


            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Average"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "9")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.VoltLtLTotRMSavg_102
            Me.copyLeftCellFormat(cell, r, c)


            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("% Imbalance"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "82")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.VoltLtLTotRMSImbal_103
            Me.copyLeftCellFormat(cell, r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("HVF"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "33")

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("% NEMA Derating"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "44")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "43")

            ' Skips a row, leaving an empty row between the line-to-line and line-to-neutral
            ' sections.
            r += 2
            c = startCol
            setSectionHeader(MultiLang.Translate("Voltage 1"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "79")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.VoltLtNTotRMS1_18
            Me.copyLeftCellFormat(cell, r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "78")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "80")

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Voltage 2"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "149")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.VoltLtNTotRMS2_22
            Me.copyLeftCellFormat(cell, r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "147")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "151")

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Voltage 3"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "150")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.VoltLtNTotRMS3_26
            Me.copyLeftCellFormat(cell, r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "148")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "152")

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Average"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "8")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.VoltLtNTotRMSavg_104
            Me.copyLeftCellFormat(cell, r, c)


            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("% Imbalance"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "81")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.VoltLtNTotRMSImbal_105
            Me.copyLeftCellFormat(cell, r, c)


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the voltage grid for three phase currents, their average, imbalance and %
    ''' FLA; the phase rows also look up crest factor and THD, and each total RMS cell gets its text
    ''' from atd.com.vType with the format of its left neighbour.
    ''' </summary>
    Private Sub FillCurrentGrid(cell As FarPoint.Win.Spread.Cells, startRow As Integer, startCol As Integer)
        Try
            Dim r, c As Integer

            r = startRow
            c = startCol
            setSectionHeader(MultiLang.Translate("CURRENT"), r, c, 5)

            r += 1
            c = startCol
            setSectionHeader("", r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("Fund RMS"), r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("Tot RMS"), r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("C.F."), r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("THD"), r, c)

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Current 1"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "16")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.CurrentTotRMS1_32
            Me.copyLeftCellFormat(cell, r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "18")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "17")


            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Current 2"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "121")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.CurrentTotRMS2_36
            Me.copyLeftCellFormat(cell, r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "125")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "123")


            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Current 3"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "122")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.CurrentTotRMS3_40
            Me.copyLeftCellFormat(cell, r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "126")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "124")


            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Average"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "6")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.CurrentTotRMSavg_44
            Me.copyLeftCellFormat(cell, r, c)


            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("% Imbalance"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "19")
            getCellTypeDefaulNumPlaces(cell(r, c))
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.CurrentTotRMSImbal_106
            Me.copyLeftCellFormat(cell, r, c)


            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("% FLA"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "2")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "-1")
            cell(r, c).Text = atd.com.vType.CurrentTotRMSImbalFLA_46
            Me.copyLeftCellFormat(cell, r, c)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' A two-column grid holding one looked-up % Imbalance value under the Real heading.
    ''' </summary>
    Private Sub FillImpedenceGrid(cell As FarPoint.Win.Spread.Cells, startRow As Integer, startCol As Integer)
        Try
            Dim r, c As Integer

            r = startRow
            c = startCol
            setSectionHeader(MultiLang.Translate("IMPEDANCE"), r, c, 2)

            r += 1
            c = startCol
            setSectionHeader("", r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("Real"), r, c)

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("% Imbalance"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "59")

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Four lookups per row, for kW, kVAR, kVA and power factor, for each phase and the total; no
    ''' cell in this grid takes its text from atd.com.vType.
    ''' </summary>
    Private Sub FillPowerGrid(cell As FarPoint.Win.Spread.Cells, startRow As Integer, startCol As Integer)
        Try
            Dim r, c As Integer

            r = startRow
            c = startCol
            setSectionHeader(MultiLang.Translate("POWER"), r, c, 5)

            r += 1
            c = startCol
            setSectionHeader("", r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("kW"), r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("kVAR"), r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("kVA"), r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("Pf"), r, c)

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Phase 1"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "53")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "52")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "51")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "54")


            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Phase 2"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "141")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "139")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "137")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "143")

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Phase 3"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "142")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "140")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "138")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "144")

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Total"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "69")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "68")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "67")
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "70")

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Two-column grid of efficiency, HP output, kW output and torque values, each first looked up
    ''' in the alert/alarm data.
    ''' </summary>
    Private Sub FillEfficiencyGrid(cell As FarPoint.Win.Spread.Cells, startRow As Integer, startCol As Integer)
        Try
            Dim r As Integer
            Dim c As Integer

            r = startRow
            c = startCol
            setSectionHeader(MultiLang.Translate("EFFICIENCY"), r, c, 2)

            r += 1
            c = startCol
            setSectionHeader("", r, c)
            c += 1
            setSectionHeader(MultiLang.Translate("kW"), r, c)

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Efficiency"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "27")

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("HP Output"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "47")

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("kW Output"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "47")
            Dim TextCT As New TextCellType
            ' The HP Output cell above used the same lookup; unless it came out as a text cell
            ' (status 1, a label), this cell's text is replaced by the calculated kW output from
            ' atd.com.vType.
            Dim cellctype As Object = cell(r - 1, c).CellType
            If cellctype.GetType IsNot TextCT.GetType Then 'For 2114 report same field has text type cell
                cell(r, c).Text = atd.com.vType.OutputKW_79
            End If

            r += 1
            c = startCol
            setSectionHeader(MultiLang.Translate("Torque Output (ft.-lb.)"), r, c)
            c += 1
            Me.FillCellFromAABatchData(cell(r, c), "110")

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The alert/alarm data of the shown results: the "Alert Alarm" component's empty batch (dsAATemplateData),
    ''' one row a measurement (AddAlertAlarmToAATemplateData), rated against the asset's alert/alarm
    ''' settings by its type's global rules (calcAABatch, as 037 rates them), so each cell can take its colour.
    ''' </summary>
    Private Sub getAATemplateDataSet()
        Dim alert_alarm As Object = UI.getComponentRef("Alert Alarm")
        dsAATemplateData = alert_alarm.getCalcAATemplate()
        AddAlertAlarmToAATemplateData()
        Dim settings As DataSet = General.GetAASettingsDataSet(PDO, atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, "")
        alert_alarm.calcAABatch(dsAATemplateData, settings, PDO.getAAMlocsByBelmemexList(atd.com.m_AssetTypeID))
    End Sub
End Class
