' Builds the measurement table for the selected test type and sets up the index arrays that tie
' each grid row to a measurement kind and a pair of leads. FillOutDataGrid is the only method
' here. It writes a label, a NONETAKEN placeholder and a unit into each kept row, and fills
' _testAtLoc and _leadVals at the same row index. It also records which rows hold the
' resistance-to-ground and imbalance results, and removes the grid rows the test does not use. It
' then sizes ProgressBar2 from the row count plus an extra allowance, and composes the window
' title from the test name, asset name and display date-time.
Imports System.Data.SqlClient
Imports C1.Win.C1Chart
Imports ZenroLin
Imports belmemex.util
Imports ZenroLin.Simplified

Namespace belmemex.mce
Partial Public Class StandardTestForm
    Inherits Form
    Implements IFormStackable

#Region "   Private Functions and methods"

    ''' <summary>
    ''' Reads _testTypeId, _sectionType, _doAutoTest, _chargeTime, _assetName and _displayDateTime,
    ''' so these must already hold their values when this runs. It writes _testTypes, _testAtLoc,
    ''' _leadVals, _resCorrLoc, _resImbLoc, _indImbLoc, the grid cells, ProgressBar2.Maximum and the
    ''' form Text. Because it removes grid rows outright, calling it a second time on the same grid
    ''' would work on an already shortened sheet.
    ''' </summary>
    Private Sub FillOutDataGrid()
        ' ReDim here keeps five slots, 0 through 4. The position of each name matters because the
        ' branches below refer to slots by number: 0 is the lead check, 1 resistance to ground, 2
        ' phase-to-phase resistance, 3 phase-to-phase inductance and 4 capacitance to ground.
        ReDim _testTypes(4)
        _testTypes(0) = "LeadCheck"
        _testTypes(1) = "ResToGnd"
        _testTypes(2) = "ResPhToPh"
        _testTypes(3) = "IndPhToPh"
        _testTypes(4) = "CapToGnd"

        ' There is no Case Else. For any other _testTypeId, the arrays, grid rows and progress
        ' maximum stay as they were before this call, and only the auto-test and title steps after
        ' End Select run.
        Select Case _testTypeId
            Case (TestTypeEnum.ACStandard)
                ' ReDim without Preserve discards earlier contents. In each case the upper bound
                ' equals the last grid row the test keeps: 17 gives 18 entries for rows 0 to 17.
                ' Entries this branch does not assign keep the element type's default value.
                ReDim _testAtLoc(17)
                ReDim _leadVals(17, 1)

                ' This title can be replaced by the auto-test title further down, and the asset
                ' and date suffix is appended at the end in every case.
                Text = MultiLang.Translate("AC Standard Test")


                ' For lead-check rows both lead columns hold the same lead. In the labels, leads 1
                ' to 3 are the phase leads and 4 is ground, so this row checks lead 1 only.
                _testAtLoc(0) = _testTypes(0)
                _leadVals(0, 0) = 1
                _leadVals(0, 1) = 1
                DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
                ' Each row uses column 0 for the translated label, column 1 for the reading
                ' (NONETAKEN until a value is written) and column 2 for the unit. Lead-check rows
                ' here get an empty unit.
                DataGrid.ActiveSheet.Cells(0, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(0, 2).Text = ""


                _testAtLoc(1) = _testTypes(0)
                _leadVals(1, 0) = 2
                _leadVals(1, 1) = 2
                DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
                DataGrid.ActiveSheet.Cells(1, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(1, 2).Text = ""


                _testAtLoc(2) = _testTypes(0)
                _leadVals(2, 0) = 3
                _leadVals(2, 1) = 3
                DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Ph 3")
                DataGrid.ActiveSheet.Cells(2, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(2, 2).Text = ""


                _testAtLoc(3) = _testTypes(0)
                _leadVals(3, 0) = 4
                _leadVals(3, 1) = 4
                DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                DataGrid.ActiveSheet.Cells(3, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(3, 2).Text = ""


                ' Although it is written before row 4, this entry sits at index 17, the last row
                ' of the AC table. Grid position comes only from the index, not from the order of
                ' these statements. The pair (1, 4) means phase lead 1 against the ground lead.
                _testAtLoc(17) = _testTypes(1)
                _leadVals(17, 0) = 1
                _leadVals(17, 1) = 4
                DataGrid.ActiveSheet.Cells(17, 0).Text = MultiLang.Translate("Res. Ph 1 to Gnd")
                DataGrid.ActiveSheet.Cells(17, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(17, 2).Text = MultiLang.Translate("Mohm")
                ' _resCorrLoc records which row holds the resistance-to-ground reading, so other
                ' code can find it without searching. Each branch that fills a table sets it to
                ' that table's last row: 17, 9 or 13.
                _resCorrLoc = 17

                ' The capacitance row uses slot 4 of _testTypes with the same lead pair as
                ' resistance to ground, 1 and 4, and reports in pF.
                _testAtLoc(4) = _testTypes(4)
                _leadVals(4, 0) = 1
                _leadVals(4, 1) = 4
                DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Cap. Ph 1 to Gnd")
                DataGrid.ActiveSheet.Cells(4, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(4, 2).Text = MultiLang.Translate("pF")


                ' The three phase-to-phase rows follow the cycle (1,2), (2,3), (3,1), so every
                ' pair of phase leads is measured once and lead 1 appears first and last.
                _testAtLoc(5) = _testTypes(2)
                _leadVals(5, 0) = 1
                _leadVals(5, 1) = 2
                DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Res. Ph 1 to 2")
                DataGrid.ActiveSheet.Cells(5, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(5, 2).Text = OHMS

                _testAtLoc(6) = _testTypes(2)
                _leadVals(6, 0) = 2
                _leadVals(6, 1) = 3
                DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Res. Ph 2 to 3")
                DataGrid.ActiveSheet.Cells(6, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(6, 2).Text = OHMS

                _testAtLoc(7) = _testTypes(2)
                _leadVals(7, 0) = 3
                _leadVals(7, 1) = 1
                DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Res. Ph 3 to 1")
                DataGrid.ActiveSheet.Cells(7, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(7, 2).Text = OHMS

                ' The imbalance row is not a measurement of its own. Its test type is an empty
                ' string, and its _leadVals entries are left at the default from the ReDim above.
                ' Any code that walks _testAtLoc has to allow for a row with no kind and no leads.
                _testAtLoc(8) = ""
                ' _resImbLoc points at the row that receives the resistance imbalance percentage.
                ' Only the AC and resistor bank tables set it; the other branches leave it
                ' unchanged.
                _resImbLoc = 8
                DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Res. Imbalance")
                DataGrid.ActiveSheet.Cells(8, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(8, 2).Text = MultiLang.Translate("%")


                ' The inductance rows repeat the same cyclic lead pairs as the resistance rows at
                ' 5 to 7, using slot 3 of _testTypes and mH as the unit.
                _testAtLoc(9) = _testTypes(3)
                _leadVals(9, 0) = 1
                _leadVals(9, 1) = 2
                DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Ind. Ph 1 to 2")
                DataGrid.ActiveSheet.Cells(9, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(9, 2).Text = MultiLang.Translate("mH")


                _testAtLoc(10) = _testTypes(3)
                _leadVals(10, 0) = 2
                _leadVals(10, 1) = 3
                DataGrid.ActiveSheet.Cells(10, 0).Text = MultiLang.Translate("Ind. Ph 2 to 3")
                DataGrid.ActiveSheet.Cells(10, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(10, 2).Text = MultiLang.Translate("mH")


                _testAtLoc(11) = _testTypes(3)
                _leadVals(11, 0) = 3
                _leadVals(11, 1) = 1
                DataGrid.ActiveSheet.Cells(11, 0).Text = MultiLang.Translate("Ind. Ph 3 to 1")
                DataGrid.ActiveSheet.Cells(11, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(11, 2).Text = MultiLang.Translate("mH")

                _testAtLoc(12) = ""
                ' _indImbLoc is set only in the AC table. The resistor bank, OLDAutoTest and DC
                ' tables have no inductance imbalance row and leave this field unchanged.
                _indImbLoc = 12
                DataGrid.ActiveSheet.Cells(12, 0).Text = MultiLang.Translate("Ind. Imbalance")
                DataGrid.ActiveSheet.Cells(12, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(12, 2).Text = MultiLang.Translate("%")

                ' Rows 13 to 16 repeat the four lead checks from rows 0 to 3 with identical lead
                ' pairs, so the AC table starts and ends with lead checks around the winding
                ' measurements.
                _testAtLoc(13) = _testTypes(0)
                _leadVals(13, 0) = 1
                _leadVals(13, 1) = 1
                DataGrid.ActiveSheet.Cells(13, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
                DataGrid.ActiveSheet.Cells(13, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(13, 2).Text = ""


                _testAtLoc(14) = _testTypes(0)
                _leadVals(14, 0) = 2
                _leadVals(14, 1) = 2
                DataGrid.ActiveSheet.Cells(14, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
                DataGrid.ActiveSheet.Cells(14, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(14, 2).Text = ""


                _testAtLoc(15) = _testTypes(0)
                _leadVals(15, 0) = 3
                _leadVals(15, 1) = 3
                DataGrid.ActiveSheet.Cells(15, 0).Text = MultiLang.Translate("Lead Res. Ph 3")
                DataGrid.ActiveSheet.Cells(15, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(15, 2).Text = ""


                _testAtLoc(16) = _testTypes(0)
                _leadVals(16, 0) = 4
                _leadVals(16, 1) = 4
                DataGrid.ActiveSheet.Cells(16, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                DataGrid.ActiveSheet.Cells(16, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(16, 2).Text = ""

                'set max progress bar value
                ProgressBar2.Maximum = 18
                ' The AC table uses rows 0 to 17, so RemoveRows(18, 4) drops rows 18 to 21. In
                ' every branch the removal range ends at row 21, so the sheet is expected to hold
                ' 22 rows before this runs.
                DataGrid.ActiveSheet.RemoveRows(18, 4)

            Case (TestTypeEnum.OLDAutoTest)
                ' The OLDAutoTest table has ten entries, 0 to 9. It has a single phase-to-phase
                ' resistance row and a single inductance row, and no imbalance rows.
                ReDim _testAtLoc(9)
                ReDim _leadVals(9, 1)

                ' The title text for this case differs from its TestTypeEnum name; only the
                ' translated string is shown to the user.
                Text = MultiLang.Translate("Synchronous Test")

                _testAtLoc(0) = _testTypes(0)
                _leadVals(0, 0) = 1
                _leadVals(0, 1) = 1
                DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
                DataGrid.ActiveSheet.Cells(0, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(0, 2).Text = ""

                _testAtLoc(1) = _testTypes(0)
                _leadVals(1, 0) = 2
                _leadVals(1, 1) = 2
                DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
                DataGrid.ActiveSheet.Cells(1, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(1, 2).Text = ""

                _testAtLoc(2) = _testTypes(0)
                ' Lead 3 is never used in this table. The third lead check goes straight to the
                ' ground lead, 4, so lead numbering stays the same as in the three-phase tables.
                _leadVals(2, 0) = 4
                _leadVals(2, 1) = 4
                DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                DataGrid.ActiveSheet.Cells(2, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(2, 2).Text = ""

                ' As in the AC table, resistance to ground takes the last index, 9, even though it
                ' is written before rows 3 to 8.
                _testAtLoc(9) = _testTypes(1)
                _leadVals(9, 0) = 1
                _leadVals(9, 1) = 4
                DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Res. Ph 1 to Gnd")
                DataGrid.ActiveSheet.Cells(9, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(9, 2).Text = MultiLang.Translate("Mohm")
                _resCorrLoc = 9

                _testAtLoc(3) = _testTypes(4)
                _leadVals(3, 0) = 1
                _leadVals(3, 1) = 4
                DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Cap. Ph 1 to Gnd")
                DataGrid.ActiveSheet.Cells(3, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(3, 2).Text = MultiLang.Translate("pF")

                _testAtLoc(4) = _testTypes(2)
                _leadVals(4, 0) = 1
                _leadVals(4, 1) = 2
                DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Res. Ph 1 to 2")
                DataGrid.ActiveSheet.Cells(4, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(4, 2).Text = OHMS

                _testAtLoc(5) = _testTypes(3)
                _leadVals(5, 0) = 1
                _leadVals(5, 1) = 2
                DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Ind. Ph 1 to 2")
                DataGrid.ActiveSheet.Cells(5, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(5, 2).Text = MultiLang.Translate("mH")

                ' Unlike every other table, the closing lead checks here at rows 6 to 8 show OHMS
                ' in the unit column, while the opening lead checks at rows 0 to 2 show an empty
                ' unit.
                _testAtLoc(6) = _testTypes(0)
                _leadVals(6, 0) = 1
                _leadVals(6, 1) = 1
                DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
                DataGrid.ActiveSheet.Cells(6, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(6, 2).Text = OHMS

                _testAtLoc(7) = _testTypes(0)
                _leadVals(7, 0) = 2
                _leadVals(7, 1) = 2
                DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
                DataGrid.ActiveSheet.Cells(7, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(7, 2).Text = OHMS

                _testAtLoc(8) = _testTypes(0)
                _leadVals(8, 0) = 4
                _leadVals(8, 1) = 4
                DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                DataGrid.ActiveSheet.Cells(8, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(8, 2).Text = OHMS

                'set max progress bar value
                ProgressBar2.Maximum = 10
                ' Ten rows are kept (0 to 9), so RemoveRows(10, 12) removes rows 10 to 21, and
                ' ProgressBar2.Maximum is set to the same count of 10.
                DataGrid.ActiveSheet.RemoveRows(10, 12)

            Case (TestTypeEnum.DCStandard)

                ' The arrays are resized before the section type is checked. If _sectionType
                ' matches none of the four DC branches, both arrays hold only defaults. In that
                ' case no grid cell is written, no rows are removed, ProgressBar2.Maximum is not
                ' set here and _resCorrLoc keeps its earlier value.
                ReDim _testAtLoc(9)
                ReDim _leadVals(9, 1)

                Text = MultiLang.Translate("DC Standard Test")

                ' The four DC branches share one layout: lead checks at 0 to 2 and again at 6 to
                ' 8, capacitance at 3, resistance at 4, inductance at 5 and resistance to ground
                ' at 9. They differ only in the lead prefix used in the labels (F, A, S or I).
                If _sectionType = MotorSectionType.DCField Then

                    _testAtLoc(0) = _testTypes(0)
                    _leadVals(0, 0) = 1
                    _leadVals(0, 1) = 1
                    ' The DC labels name the first two leads by winding prefix, such as F1 and F2,
                    ' but _leadVals still stores 1 and 2, with 4 for ground.
                    DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. F1")
                    DataGrid.ActiveSheet.Cells(0, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(0, 2).Text = ""

                    _testAtLoc(1) = _testTypes(0)
                    _leadVals(1, 0) = 2
                    _leadVals(1, 1) = 2
                    DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. F2")
                    DataGrid.ActiveSheet.Cells(1, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(1, 2).Text = ""

                    _testAtLoc(2) = _testTypes(0)
                    _leadVals(2, 0) = 4
                    _leadVals(2, 1) = 4
                    DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                    DataGrid.ActiveSheet.Cells(2, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(2, 2).Text = ""

                    ' Resistance to ground for the DC field section sits at index 9, the last of
                    ' the ten rows, and _resCorrLoc is set to match just below.
                    _testAtLoc(9) = _testTypes(1)
                    _leadVals(9, 0) = 1
                    _leadVals(9, 1) = 4
                    DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Res. F1 to Gnd")
                    DataGrid.ActiveSheet.Cells(9, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(9, 2).Text = MultiLang.Translate("Mohm")
                    _resCorrLoc = 9

                    _testAtLoc(3) = _testTypes(4)
                    _leadVals(3, 0) = 1
                    _leadVals(3, 1) = 4
                    DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Cap. F1 to Gnd")
                    DataGrid.ActiveSheet.Cells(3, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(3, 2).Text = MultiLang.Translate("pF")

                    _testAtLoc(4) = _testTypes(2)
                    _leadVals(4, 0) = 1
                    _leadVals(4, 1) = 2
                    DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Res. F1 to F2")
                    DataGrid.ActiveSheet.Cells(4, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(4, 2).Text = OHMS

                    _testAtLoc(5) = _testTypes(3)
                    _leadVals(5, 0) = 1
                    _leadVals(5, 1) = 2
                    DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Ind. F1 to F2")
                    DataGrid.ActiveSheet.Cells(5, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(5, 2).Text = MultiLang.Translate("mH")

                    _testAtLoc(6) = _testTypes(0)
                    _leadVals(6, 0) = 1
                    _leadVals(6, 1) = 1
                    DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Lead Res. F1")
                    DataGrid.ActiveSheet.Cells(6, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(6, 2).Text = ""

                    _testAtLoc(7) = _testTypes(0)
                    _leadVals(7, 0) = 2
                    _leadVals(7, 1) = 2
                    DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Lead Res. F2")
                    DataGrid.ActiveSheet.Cells(7, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(7, 2).Text = ""

                    _testAtLoc(8) = _testTypes(0)
                    _leadVals(8, 0) = 4
                    _leadVals(8, 1) = 4
                    DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                    DataGrid.ActiveSheet.Cells(8, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(8, 2).Text = ""

                    'set max progress bar value
                    ProgressBar2.Maximum = 10
                    ' As in the OLDAutoTest table, ten rows are kept, so rows 10 to 21 are removed
                    ' and the progress maximum is 10.
                    DataGrid.ActiveSheet.RemoveRows(10, 12)

                ElseIf _sectionType = MotorSectionType.DCArmature Then

                    ' Armature section: the layout and lead values are the same as the field
                    ' branch, with labels using the A prefix.
                    _testAtLoc(0) = _testTypes(0)
                    _leadVals(0, 0) = 1
                    _leadVals(0, 1) = 1
                    DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. A1")
                    DataGrid.ActiveSheet.Cells(0, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(0, 2).Text = ""

                    _testAtLoc(1) = _testTypes(0)
                    _leadVals(1, 0) = 2
                    _leadVals(1, 1) = 2
                    DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. A2")
                    DataGrid.ActiveSheet.Cells(1, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(1, 2).Text = ""

                    _testAtLoc(2) = _testTypes(0)
                    _leadVals(2, 0) = 4
                    _leadVals(2, 1) = 4
                    DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                    DataGrid.ActiveSheet.Cells(2, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(2, 2).Text = ""

                    _testAtLoc(9) = _testTypes(1)
                    _leadVals(9, 0) = 1
                    _leadVals(9, 1) = 4
                    DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Res. A1 to Gnd")
                    DataGrid.ActiveSheet.Cells(9, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(9, 2).Text = MultiLang.Translate("Mohm")
                    ' _resCorrLoc is 9 for every DC branch that runs, because resistance to ground
                    ' always takes the last of the ten rows.
                    _resCorrLoc = 9

                    _testAtLoc(3) = _testTypes(4)
                    _leadVals(3, 0) = 1
                    _leadVals(3, 1) = 4
                    DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Cap. A1 to Gnd")
                    DataGrid.ActiveSheet.Cells(3, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(3, 2).Text = MultiLang.Translate("pF")

                    _testAtLoc(4) = _testTypes(2)
                    _leadVals(4, 0) = 1
                    _leadVals(4, 1) = 2
                    DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Res. A1 to A2")
                    DataGrid.ActiveSheet.Cells(4, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(4, 2).Text = OHMS

                    _testAtLoc(5) = _testTypes(3)
                    _leadVals(5, 0) = 1
                    _leadVals(5, 1) = 2
                    DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Ind. A1 to A2")
                    DataGrid.ActiveSheet.Cells(5, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(5, 2).Text = MultiLang.Translate("mH")

                    _testAtLoc(6) = _testTypes(0)
                    _leadVals(6, 0) = 1
                    _leadVals(6, 1) = 1
                    DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Lead Res. A1")
                    DataGrid.ActiveSheet.Cells(6, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(6, 2).Text = ""

                    _testAtLoc(7) = _testTypes(0)
                    _leadVals(7, 0) = 2
                    _leadVals(7, 1) = 2
                    DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Lead Res. A2")
                    DataGrid.ActiveSheet.Cells(7, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(7, 2).Text = ""

                    _testAtLoc(8) = _testTypes(0)
                    _leadVals(8, 0) = 4
                    _leadVals(8, 1) = 4
                    DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                    DataGrid.ActiveSheet.Cells(8, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(8, 2).Text = ""

                    'set max progress bar value
                    ProgressBar2.Maximum = 10
                    ' As in the other DC branches, rows 10 to 21 are removed and the progress
                    ' maximum is 10.
                    DataGrid.ActiveSheet.RemoveRows(10, 12)

                ElseIf _sectionType = MotorSectionType.DCSeries Then

                    ' Series section: the layout is the same again, with labels using the S
                    ' prefix.
                    _testAtLoc(0) = _testTypes(0)
                    _leadVals(0, 0) = 1
                    _leadVals(0, 1) = 1
                    DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. S1")
                    DataGrid.ActiveSheet.Cells(0, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(0, 2).Text = ""

                    _testAtLoc(1) = _testTypes(0)
                    _leadVals(1, 0) = 2
                    _leadVals(1, 1) = 2
                    DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. S2")
                    DataGrid.ActiveSheet.Cells(1, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(1, 2).Text = ""

                    _testAtLoc(2) = _testTypes(0)
                    _leadVals(2, 0) = 4
                    _leadVals(2, 1) = 4
                    DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                    DataGrid.ActiveSheet.Cells(2, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(2, 2).Text = ""

                    _testAtLoc(9) = _testTypes(1)
                    _leadVals(9, 0) = 1
                    _leadVals(9, 1) = 4
                    DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Res. S1 to Gnd")
                    DataGrid.ActiveSheet.Cells(9, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(9, 2).Text = MultiLang.Translate("Mohm")
                    ' _resCorrLoc is again the last row, index 9, for the series section.
                    _resCorrLoc = 9

                    _testAtLoc(3) = _testTypes(4)
                    _leadVals(3, 0) = 1
                    _leadVals(3, 1) = 4
                    DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Cap. S1 to Gnd")
                    DataGrid.ActiveSheet.Cells(3, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(3, 2).Text = MultiLang.Translate("pF")

                    _testAtLoc(4) = _testTypes(2)
                    _leadVals(4, 0) = 1
                    _leadVals(4, 1) = 2
                    DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Res. S1 to S2")
                    DataGrid.ActiveSheet.Cells(4, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(4, 2).Text = OHMS

                    _testAtLoc(5) = _testTypes(3)
                    _leadVals(5, 0) = 1
                    _leadVals(5, 1) = 2
                    DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Ind. S1 to S2")
                    DataGrid.ActiveSheet.Cells(5, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(5, 2).Text = MultiLang.Translate("mH")

                    _testAtLoc(6) = _testTypes(0)
                    _leadVals(6, 0) = 1
                    _leadVals(6, 1) = 1
                    DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Lead Res. S1")
                    DataGrid.ActiveSheet.Cells(6, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(6, 2).Text = ""

                    _testAtLoc(7) = _testTypes(0)
                    _leadVals(7, 0) = 2
                    _leadVals(7, 1) = 2
                    DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Lead Res. S2")
                    DataGrid.ActiveSheet.Cells(7, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(7, 2).Text = ""

                    _testAtLoc(8) = _testTypes(0)
                    _leadVals(8, 0) = 4
                    _leadVals(8, 1) = 4
                    DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                    DataGrid.ActiveSheet.Cells(8, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(8, 2).Text = ""

                    'set max progress bar value
                    ProgressBar2.Maximum = 10
                    ' The series branch keeps ten rows as well, removing rows 10 to 21.
                    DataGrid.ActiveSheet.RemoveRows(10, 12)

                ElseIf _sectionType = MotorSectionType.DCInterpoles Then

                    _testAtLoc(0) = _testTypes(0)
                    _leadVals(0, 0) = 1
                    _leadVals(0, 1) = 1
                    DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. I1")
                    DataGrid.ActiveSheet.Cells(0, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(0, 2).Text = ""

                    _testAtLoc(1) = _testTypes(0)
                    _leadVals(1, 0) = 2
                    _leadVals(1, 1) = 2
                    DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. I2")
                    DataGrid.ActiveSheet.Cells(1, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(1, 2).Text = ""

                    _testAtLoc(2) = _testTypes(0)
                    _leadVals(2, 0) = 4
                    _leadVals(2, 1) = 4
                    DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                    DataGrid.ActiveSheet.Cells(2, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(2, 2).Text = ""

                    _testAtLoc(9) = _testTypes(1)
                    _leadVals(9, 0) = 1
                    _leadVals(9, 1) = 4
                    DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Res. I1 to Gnd")
                    DataGrid.ActiveSheet.Cells(9, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(9, 2).Text = MultiLang.Translate("Mohm")
                    ' _resCorrLoc is again the last row, index 9, for the interpoles section.
                    _resCorrLoc = 9

                    _testAtLoc(3) = _testTypes(4)
                    _leadVals(3, 0) = 1
                    _leadVals(3, 1) = 4
                    DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Cap. I1 to Gnd")
                    DataGrid.ActiveSheet.Cells(3, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(3, 2).Text = MultiLang.Translate("pF")

                    _testAtLoc(4) = _testTypes(2)
                    _leadVals(4, 0) = 1
                    _leadVals(4, 1) = 2
                    DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Res. I1 to I2")
                    DataGrid.ActiveSheet.Cells(4, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(4, 2).Text = OHMS

                    _testAtLoc(5) = _testTypes(3)
                    _leadVals(5, 0) = 1
                    _leadVals(5, 1) = 2
                    DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Ind. I1 to I2")
                    DataGrid.ActiveSheet.Cells(5, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(5, 2).Text = MultiLang.Translate("mH")

                    _testAtLoc(6) = _testTypes(0)
                    _leadVals(6, 0) = 1
                    _leadVals(6, 1) = 1
                    DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Lead Res. I1")
                    DataGrid.ActiveSheet.Cells(6, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(6, 2).Text = ""

                    _testAtLoc(7) = _testTypes(0)
                    _leadVals(7, 0) = 2
                    _leadVals(7, 1) = 2
                    DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Lead Res. I2")
                    DataGrid.ActiveSheet.Cells(7, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(7, 2).Text = ""

                    _testAtLoc(8) = _testTypes(0)
                    _leadVals(8, 0) = 4
                    _leadVals(8, 1) = 4
                    DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                    DataGrid.ActiveSheet.Cells(8, 1).Text = NONETAKEN
                    DataGrid.ActiveSheet.Cells(8, 2).Text = ""

                    'set max progress bar value
                    ProgressBar2.Maximum = 10
                    ' The interpoles branch keeps ten rows as well, removing rows 10 to 21.
                    DataGrid.ActiveSheet.RemoveRows(10, 12)

                End If

            Case (TestTypeEnum.RBStandard)

                ' The resistor bank table has fourteen entries, 0 to 13. It follows the AC layout
                ' but has no inductance rows, so the closing lead checks move up to rows 9 to 12.
                ReDim _testAtLoc(13)
                ReDim _leadVals(13, 1)

                ' As with the other cases, this title is replaced if _doAutoTest is set and gets
                ' the asset and date suffix at the end.
                Text = MultiLang.Translate("Resistor Bank Test")

                _testAtLoc(0) = _testTypes(0)
                _leadVals(0, 0) = 1
                _leadVals(0, 1) = 1
                DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
                DataGrid.ActiveSheet.Cells(0, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(0, 2).Text = ""

                _testAtLoc(1) = _testTypes(0)
                _leadVals(1, 0) = 2
                _leadVals(1, 1) = 2
                DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
                DataGrid.ActiveSheet.Cells(1, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(1, 2).Text = ""

                _testAtLoc(2) = _testTypes(0)
                _leadVals(2, 0) = 3
                _leadVals(2, 1) = 3
                DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Ph 3")
                DataGrid.ActiveSheet.Cells(2, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(2, 2).Text = ""

                _testAtLoc(3) = _testTypes(0)
                _leadVals(3, 0) = 4
                _leadVals(3, 1) = 4
                DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                DataGrid.ActiveSheet.Cells(3, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(3, 2).Text = ""


                ' Resistance to ground again takes the last index, 13, and _resCorrLoc is set to
                ' match.
                _testAtLoc(13) = _testTypes(1)
                _leadVals(13, 0) = 1
                _leadVals(13, 1) = 4
                DataGrid.ActiveSheet.Cells(13, 0).Text = MultiLang.Translate("Res. Ph 1 to Gnd")
                DataGrid.ActiveSheet.Cells(13, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(13, 2).Text = MultiLang.Translate("Mohm")
                _resCorrLoc = 13

                ' The capacitance row keeps the same lead pair, 1 and 4, and the same pF unit as
                ' in the AC table.
                _testAtLoc(4) = _testTypes(4)
                _leadVals(4, 0) = 1
                _leadVals(4, 1) = 4
                DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Cap. Ph 1 to Gnd")
                DataGrid.ActiveSheet.Cells(4, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(4, 2).Text = MultiLang.Translate("pF")


                ' The same cyclic phase pairs (1,2), (2,3), (3,1) as the AC table, giving three
                ' resistance readings.
                _testAtLoc(5) = _testTypes(2)
                _leadVals(5, 0) = 1
                _leadVals(5, 1) = 2
                DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Res. Ph 1 to 2")
                DataGrid.ActiveSheet.Cells(5, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(5, 2).Text = OHMS

                _testAtLoc(6) = _testTypes(2)
                _leadVals(6, 0) = 2
                _leadVals(6, 1) = 3
                DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Res. Ph 2 to 3")
                DataGrid.ActiveSheet.Cells(6, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(6, 2).Text = OHMS

                _testAtLoc(7) = _testTypes(2)
                _leadVals(7, 0) = 3
                _leadVals(7, 1) = 1
                DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Res. Ph 3 to 1")
                DataGrid.ActiveSheet.Cells(7, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(7, 2).Text = OHMS

                ' This imbalance row has no test type and no lead values. Because there are no
                ' inductance rows, _indImbLoc is not touched in this case.
                _testAtLoc(8) = ""
                _resImbLoc = 8
                DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Res. Imbalance")
                DataGrid.ActiveSheet.Cells(8, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(8, 2).Text = MultiLang.Translate("%")


                ' Rows 9 to 12 repeat the opening lead checks from rows 0 to 3, with leads 1, 2, 3
                ' and then ground 4.
                _testAtLoc(9) = _testTypes(0)
                _leadVals(9, 0) = 1
                _leadVals(9, 1) = 1
                DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
                DataGrid.ActiveSheet.Cells(9, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(9, 2).Text = ""


                _testAtLoc(10) = _testTypes(0)
                _leadVals(10, 0) = 2
                _leadVals(10, 1) = 2
                DataGrid.ActiveSheet.Cells(10, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
                DataGrid.ActiveSheet.Cells(10, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(10, 2).Text = ""


                _testAtLoc(11) = _testTypes(0)
                _leadVals(11, 0) = 3
                _leadVals(11, 1) = 3
                DataGrid.ActiveSheet.Cells(11, 0).Text = MultiLang.Translate("Lead Res. Ph 3")
                DataGrid.ActiveSheet.Cells(11, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(11, 2).Text = ""


                _testAtLoc(12) = _testTypes(0)
                _leadVals(12, 0) = 4
                _leadVals(12, 1) = 4
                DataGrid.ActiveSheet.Cells(12, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                DataGrid.ActiveSheet.Cells(12, 1).Text = NONETAKEN
                DataGrid.ActiveSheet.Cells(12, 2).Text = ""

                'set max progress bar value
                ProgressBar2.Maximum = 14
                ' Fourteen rows are kept (0 to 13), so RemoveRows(14, 8) removes rows 14 to 21,
                ' matching the progress maximum of 14.
                DataGrid.ActiveSheet.RemoveRows(14, 8)

        End Select


        ' This runs after the table is built, whichever case was taken. In auto-test mode it
        ' overwrites the test-specific title, so the suffix below is added to "MCE Auto Test"
        ' instead.
        If _doAutoTest Then
            Text = MultiLang.Translate("MCE Auto Test")
            ' Auto-test mode adds a fixed 60 steps on top of the row count. For example, the AC
            ' table gives 18 + 60 = 78, and a DC table gives 10 + 60 = 70.
            ProgressBar2.Maximum = ProgressBar2.Maximum + 60.0
        Else
            ' Otherwise the extra steps come from the charge time divided by 10, truncated by Int.
            ' For example, with _chargeTime of 125, 125 / 10 = 12.5 becomes 12, so the AC table
            ' reaches 18 + 12 = 30. A charge time under 10 adds nothing.
            ProgressBar2.Maximum = ProgressBar2.Maximum + Int(_chargeTime / 10)
        End If

        ' The suffix is appended to whichever title is current. The final title reads as the test
        ' or auto-test name, then the asset name and display date-time in parentheses, separated
        ' by " - ".
        Text &= " (" & _assetName & " - " & _displayDateTime & ")"
    End Sub


#End Region
End Class
End Namespace
