' Builds the readings grid for this form, together with the per-row test plan that goes with it.
' The test layout comes from _testTypeId, and for DC tests also from _motorSectionType. For each
' used row, three things are written at the same index: the generic test type into _testAtLoc, a
' pair of lead numbers into _leadVals, and the description, placeholder reading and unit into the
' grid's three columns. The method also records which rows hold the resistance-imbalance,
' inductance-imbalance and resistance-correction results, removes the unused trailing rows, and
' sizes ProgressBar2. Finally it composes the window title from the layout, the auto-test flag,
' the asset name and the display date.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports C1.Win.C1Chart
Imports System.Object
Imports System.Math
Imports belmemex.Permissions
Imports belmemex.util
Imports Mce.DateUtils

Namespace belmemex.mce
Partial Public Class StandardTest

	Inherits Global.belmemex.util.BelmemexForm


    ''' <summary>
    ''' Reads _testTypeId, _motorSectionType, _doAutoTest, _chargeTime, _assetName and
    ''' _displayDateTime, so these must be set before it runs. Each layout keeps its rows and
    ''' removes the rest: 18+4, 10+12 and 14+8 all come to 22. The RemoveRows counts therefore
    ''' assume the sheet holds 22 rows on entry.
    ''' </summary>
    Private Sub FillOutDataGrid()
        'This routine fills out the datagrid based on the type of test.
        'The _testTypes array holds the "Type" of test to be run at each location, using the generic testtype names.
        'The _leadVals array holds the Ph-Ph & Ph-Gnd lead #'s to be tested.
        'The _resImbLoc is the desired location of the "Resistance Imbalance" test
        'The _ResCorrLoc is the desired location of the Resistance Correction Test which is a Ph-Gnd test
        'The _indImbLoc is the desired location of the "Inductance Imbalance" test

        'The DataGridCells have 3 columns: 1-Test Description, 2-Readings, 3-Units.
        'The _testAtLoc array holds the test performed at each location.
        'The DataGrid locations, or "Row" numbers, are the same as the array locations.

        ReDim _testTypes(4)
        ' Every case below copies one of these five strings into _testAtLoc by index. Index 0 is
        ' the lead check, 1 resistance to ground, 2 phase-to-phase resistance, 3 phase-to-phase
        ' inductance and 4 capacitance to ground. Changing a string here changes it for every row
        ' that uses that index.
        _testTypes(0) = "LeadCheck"
        _testTypes(1) = "ResToGnd"
        _testTypes(2) = "ResPhToPh"
        _testTypes(3) = "IndPhToPh"
        _testTypes(4) = "CapToGnd"

        ' Only ids 5 to 8 have a layout. Any other id matches no case, so _testAtLoc and _leadVals
        ' keep their previous contents and no rows are removed. The progress and title steps after
        ' the Select still run.
        Select Case _testTypeId
        Case 5   'AC Standard Test
            ' ReDim without Preserve discards earlier contents. An upper bound of 17 gives indices
            ' 0 to 17, the same 18 rows this layout keeps. The second dimension of _leadVals holds
            ' two slots: the first and second lead of the tested pair.
            ReDim _testAtLoc(17)
            ReDim _leadVals(17, 1)

            ' Text is the form caption. Labels and most units pass through MultiLang.Translate,
            ' while _NONETAKEN and _OHMS are written as they are.
            Text = MultiLang.Translate("AC Standard Test")
            ' A lead check stores the same lead number in both slots, here (1,1), because it tests
            ' a single lead rather than a pair. Lead 4 is ground in every layout below.
            _testAtLoc(0) = _testTypes(0)
            _leadVals(0, 0) = 1
            _leadVals(0, 1) = 1
            DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
            ' Each reading cell starts at _NONETAKEN, so a row shows the placeholder until a
            ' reading replaces it. Lead-check rows have an empty unit column.
            DataGrid.ActiveSheet.Cells(0, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(0, 2).Text = ""
            _testAtLoc(1) = _testTypes(0)
            _leadVals(1, 0) = 2
            _leadVals(1, 1) = 2
            DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
            DataGrid.ActiveSheet.Cells(1, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(1, 2).Text = ""
            _testAtLoc(2) = _testTypes(0)
            _leadVals(2, 0) = 3
            _leadVals(2, 1) = 3
            DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Ph 3")
            DataGrid.ActiveSheet.Cells(2, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(2, 2).Text = ""
            _testAtLoc(3) = _testTypes(0)
            _leadVals(3, 0) = 4
            _leadVals(3, 1) = 4
            DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Lead Res. Gnd")
            DataGrid.ActiveSheet.Cells(3, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(3, 2).Text = ""
            ' Resistance to ground is written early in this block but placed in the last row, 17,
            ' so it comes last in row order. Its leads (1,4) pair phase 1 with ground. Because
            ' every write names its own index, the order of these blocks does not affect the
            ' result.
            _testAtLoc(17) = _testTypes(1)
            _leadVals(17, 0) = 1
            _leadVals(17, 1) = 4
            DataGrid.ActiveSheet.Cells(17, 0).Text = MultiLang.Translate("Res. Ph 1 to Gnd")
            DataGrid.ActiveSheet.Cells(17, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(17, 2).Text = MultiLang.Translate("Mohm")
            ' Marks this row as the resistance-correction test. In every layout this is the last
            ' row: 17 here, 9 for synchronous and both DC branches, 13 for the resistor bank.
            _resCorrLoc = 17
            ' Capacitance uses the same leads (1,4) as the resistance-to-ground row, but a
            ' different test type and unit, pF instead of Mohm.
            _testAtLoc(4) = _testTypes(4)
            _leadVals(4, 0) = 1
            _leadVals(4, 1) = 4
            DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Cap. Ph 1 to Gnd")
            DataGrid.ActiveSheet.Cells(4, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(4, 2).Text = MultiLang.Translate("pF")
            ' The three phase-to-phase resistance rows go round the ring 1-2, 2-3, 3-1, so each
            ' phase appears in exactly two pairs.
            _testAtLoc(5) = _testTypes(2)
            _leadVals(5, 0) = 1
            _leadVals(5, 1) = 2
            DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Res. Ph 1 to 2")
            DataGrid.ActiveSheet.Cells(5, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(5, 2).Text = _OHMS
            _testAtLoc(6) = _testTypes(2)
            _leadVals(6, 0) = 2
            _leadVals(6, 1) = 3
            DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Res. Ph 2 to 3")
            DataGrid.ActiveSheet.Cells(6, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(6, 2).Text = _OHMS
            _testAtLoc(7) = _testTypes(2)
            _leadVals(7, 0) = 3
            _leadVals(7, 1) = 1
            DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Res. Ph 3 to 1")
            DataGrid.ActiveSheet.Cells(7, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(7, 2).Text = _OHMS
            ' An empty type marks a row with no measurement of its own. Its _leadVals entries are
            ' never assigned, so after the ReDim they keep the element type's default. _resImbLoc
            ' records that the % result belongs in row 8.
            _testAtLoc(8) = ""
            _resImbLoc = 8
            DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Res. Imbalance")
            DataGrid.ActiveSheet.Cells(8, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(8, 2).Text = MultiLang.Translate("%")
            ' The inductance rows reuse the same 1-2, 2-3, 3-1 ring as the resistance rows, with
            ' mH units.
            _testAtLoc(9) = _testTypes(3)
            _leadVals(9, 0) = 1
            _leadVals(9, 1) = 2
            DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Ind. Ph 1 to 2")
            DataGrid.ActiveSheet.Cells(9, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(9, 2).Text = MultiLang.Translate("mH")
            _testAtLoc(10) = _testTypes(3)
            _leadVals(10, 0) = 2
            _leadVals(10, 1) = 3
            DataGrid.ActiveSheet.Cells(10, 0).Text = MultiLang.Translate("Ind. Ph 2 to 3")
            DataGrid.ActiveSheet.Cells(10, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(10, 2).Text = MultiLang.Translate("mH")
            _testAtLoc(11) = _testTypes(3)
            _leadVals(11, 0) = 3
            _leadVals(11, 1) = 1
            DataGrid.ActiveSheet.Cells(11, 0).Text = MultiLang.Translate("Ind. Ph 3 to 1")
            DataGrid.ActiveSheet.Cells(11, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(11, 2).Text = MultiLang.Translate("mH")
            ' Same pattern as row 8: no test type, no leads assigned, and _indImbLoc records row
            ' 12 for the inductance % result.
            _testAtLoc(12) = ""
            _indImbLoc = 12
            DataGrid.ActiveSheet.Cells(12, 0).Text = MultiLang.Translate("Ind. Imbalance")
            DataGrid.ActiveSheet.Cells(12, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(12, 2).Text = MultiLang.Translate("%")
            ' Rows 13 to 16 repeat the lead checks of rows 0 to 3 with identical leads. The lead
            ' checks therefore come both before and after the measurements in row order.
            _testAtLoc(13) = _testTypes(0)
            _leadVals(13, 0) = 1
            _leadVals(13, 1) = 1
            DataGrid.ActiveSheet.Cells(13, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
            DataGrid.ActiveSheet.Cells(13, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(13, 2).Text = ""
            _testAtLoc(14) = _testTypes(0)
            _leadVals(14, 0) = 2
            _leadVals(14, 1) = 2
            DataGrid.ActiveSheet.Cells(14, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
            DataGrid.ActiveSheet.Cells(14, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(14, 2).Text = ""
            _testAtLoc(15) = _testTypes(0)
            _leadVals(15, 0) = 3
            _leadVals(15, 1) = 3
            DataGrid.ActiveSheet.Cells(15, 0).Text = MultiLang.Translate("Lead Res. Ph 3")
            DataGrid.ActiveSheet.Cells(15, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(15, 2).Text = ""
            _testAtLoc(16) = _testTypes(0)
            _leadVals(16, 0) = 4
            _leadVals(16, 1) = 4
            DataGrid.ActiveSheet.Cells(16, 0).Text = MultiLang.Translate("Lead Res. Gnd")
            DataGrid.ActiveSheet.Cells(16, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(16, 2).Text = ""

            ' The maximum of 18 equals the number of used rows. RemoveRows(18, 4) deletes the four
            ' rows starting at index 18, everything after the last used row.
            ProgressBar2.Maximum = 18 : DataGrid.ActiveSheet.RemoveRows(18, 4)

        Case 6	'Synchronous Test
            ' Ten rows, 0 to 9. Only phase 1, phase 2 and ground are used, so there is one
            ' resistance pair, one inductance pair and no imbalance rows. _resImbLoc and
            ' _indImbLoc are not assigned in this case and keep whatever values they held before.
            ReDim _testAtLoc(9)
            ReDim _leadVals(9, 1)

            Text = MultiLang.Translate("Synchronous Test")
            _testAtLoc(0) = _testTypes(0)
            _leadVals(0, 0) = 1
            _leadVals(0, 1) = 1
            DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
            DataGrid.ActiveSheet.Cells(0, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(0, 2).Text = ""
            _testAtLoc(1) = _testTypes(0)
            _leadVals(1, 0) = 2
            _leadVals(1, 1) = 2
            DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
            DataGrid.ActiveSheet.Cells(1, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(1, 2).Text = ""
            _testAtLoc(2) = _testTypes(0)
            ' Ground is still lead 4 even though lead 3 is unused in this layout. The lead
            ' numbering stays the same as in the three-phase layouts.
            _leadVals(2, 0) = 4
            _leadVals(2, 1) = 4
            DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Gnd")
            DataGrid.ActiveSheet.Cells(2, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(2, 2).Text = ""
            ' Resistance to ground again takes the last row, 9, with leads (1,4).
            _testAtLoc(9) = _testTypes(1)
            _leadVals(9, 0) = 1
            _leadVals(9, 1) = 4
            DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Res. Ph 1 to Gnd")
            DataGrid.ActiveSheet.Cells(9, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(9, 2).Text = MultiLang.Translate("Mohm")
            _resCorrLoc = 9
            _testAtLoc(3) = _testTypes(4)
            _leadVals(3, 0) = 1
            _leadVals(3, 1) = 4
            DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Cap. Ph 1 to Gnd")
            DataGrid.ActiveSheet.Cells(3, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(3, 2).Text = MultiLang.Translate("pF")
            ' With two phases there is a single 1-2 pair, so this layout has no ring of three.
            _testAtLoc(4) = _testTypes(2)
            _leadVals(4, 0) = 1
            _leadVals(4, 1) = 2
            DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Res. Ph 1 to 2")
            DataGrid.ActiveSheet.Cells(4, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(4, 2).Text = _OHMS
            _testAtLoc(5) = _testTypes(3)
            _leadVals(5, 0) = 1
            _leadVals(5, 1) = 2
            DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Ind. Ph 1 to 2")
            DataGrid.ActiveSheet.Cells(5, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(5, 2).Text = MultiLang.Translate("mH")
            ' Rows 6 to 8 repeat the opening lead checks of rows 0 to 2. In this case their unit
            ' column is set to _OHMS rather than the empty string used for lead checks in the AC
            ' layout.
            _testAtLoc(6) = _testTypes(0)
            _leadVals(6, 0) = 1
            _leadVals(6, 1) = 1
            DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
            DataGrid.ActiveSheet.Cells(6, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(6, 2).Text = _OHMS
            _testAtLoc(7) = _testTypes(0)
            _leadVals(7, 0) = 2
            _leadVals(7, 1) = 2
            DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
            DataGrid.ActiveSheet.Cells(7, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(7, 2).Text = _OHMS
            _testAtLoc(8) = _testTypes(0)
            _leadVals(8, 0) = 4
            _leadVals(8, 1) = 4
            DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Lead Res. Gnd")
            DataGrid.ActiveSheet.Cells(8, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(8, 2).Text = _OHMS

            ' Ten rows are kept and RemoveRows(10, 12) deletes the twelve rows from index 10
            ' onward.
            ProgressBar2.Maximum = 10 : DataGrid.ActiveSheet.RemoveRows(10, 12)

        Case 7	'Dc Standard Test
            ' Ten rows with the same shape as the synchronous layout: three lead checks,
            ' capacitance, one resistance pair, one inductance pair, three closing lead checks,
            ' then resistance to ground in row 9.
            ReDim _testAtLoc(9)
            ReDim _leadVals(9, 1)

            Text = MultiLang.Translate("DC Standard Test")

            ' Field sections get F1/F2 labels, and armature, interpole and series sections get
            ' A1/A2. Both branches use the same lead numbers (1, 2 and 4), so only the text
            ' differs. If _motorSectionType is none of these four, neither branch runs: the arrays
            ' keep their ReDim defaults, no rows are removed, and ProgressBar2.Maximum keeps its
            ' earlier value before the additions below.
            If _motorSectionType = MotorSectionType.DCField Then
                _testAtLoc(0) = _testTypes(0)
                _leadVals(0, 0) = 1
                _leadVals(0, 1) = 1
                DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. F1")
                DataGrid.ActiveSheet.Cells(0, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(0, 2).Text = ""
                _testAtLoc(1) = _testTypes(0)
                _leadVals(1, 0) = 2
                _leadVals(1, 1) = 2
                DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. F2")
                DataGrid.ActiveSheet.Cells(1, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(1, 2).Text = ""
                _testAtLoc(2) = _testTypes(0)
                _leadVals(2, 0) = 4
                _leadVals(2, 1) = 4
                DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                DataGrid.ActiveSheet.Cells(2, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(2, 2).Text = ""
                ' Leads (1,4) pair F1 with ground. As in the other layouts, this last row becomes
                ' _resCorrLoc.
                _testAtLoc(9) = _testTypes(1)
                _leadVals(9, 0) = 1
                _leadVals(9, 1) = 4
                DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Res. F1 to Gnd")
                DataGrid.ActiveSheet.Cells(9, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(9, 2).Text = MultiLang.Translate("Mohm")
                _resCorrLoc = 9
                _testAtLoc(3) = _testTypes(4)
                _leadVals(3, 0) = 1
                _leadVals(3, 1) = 4
                DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Cap. F1 to Gnd")
                DataGrid.ActiveSheet.Cells(3, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(3, 2).Text = MultiLang.Translate("pF")
                _testAtLoc(4) = _testTypes(2)
                _leadVals(4, 0) = 1
                _leadVals(4, 1) = 2
                DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Res. F1 to F2")
                DataGrid.ActiveSheet.Cells(4, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(4, 2).Text = _OHMS
                _testAtLoc(5) = _testTypes(3)
                _leadVals(5, 0) = 1
                _leadVals(5, 1) = 2
                DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Ind. F1 to F2")
                DataGrid.ActiveSheet.Cells(5, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(5, 2).Text = MultiLang.Translate("mH")
                _testAtLoc(6) = _testTypes(0)
                _leadVals(6, 0) = 1
                _leadVals(6, 1) = 1
                DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Lead Res. F1")
                DataGrid.ActiveSheet.Cells(6, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(6, 2).Text = ""
                _testAtLoc(7) = _testTypes(0)
                _leadVals(7, 0) = 2
                _leadVals(7, 1) = 2
                DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Lead Res. F2")
                DataGrid.ActiveSheet.Cells(7, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(7, 2).Text = ""
                _testAtLoc(8) = _testTypes(0)
                _leadVals(8, 0) = 4
                _leadVals(8, 1) = 4
                DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                DataGrid.ActiveSheet.Cells(8, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(8, 2).Text = ""

                ' Each DC branch prunes the sheet itself, so this step sits inside the If rather
                ' than after it.
                ProgressBar2.Maximum = 10 : DataGrid.ActiveSheet.RemoveRows(10, 12)

            ElseIf (_motorSectionType = MotorSectionType.DCArmature Or _
                    _motorSectionType = MotorSectionType.DCInterpoles Or _
                    _motorSectionType = MotorSectionType.DCSeries) Then

                ' Mirrors the field branch row for row. Rows 0 to 2 are lead checks on leads 1, 2
                ' and 4, shown as A1, A2 and Gnd.
                _testAtLoc(0) = _testTypes(0)
                _leadVals(0, 0) = 1
                _leadVals(0, 1) = 1
                DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. A1")
                DataGrid.ActiveSheet.Cells(0, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(0, 2).Text = ""
                _testAtLoc(1) = _testTypes(0)
                _leadVals(1, 0) = 2
                _leadVals(1, 1) = 2
                DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. A2")
                DataGrid.ActiveSheet.Cells(1, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(1, 2).Text = ""
                _testAtLoc(2) = _testTypes(0)
                _leadVals(2, 0) = 4
                _leadVals(2, 1) = 4
                DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                DataGrid.ActiveSheet.Cells(2, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(2, 2).Text = ""
                ' Leads (1,4) pair A1 with ground, placed in the final row 9.
                _testAtLoc(9) = _testTypes(1)
                _leadVals(9, 0) = 1
                _leadVals(9, 1) = 4
                DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Res. A1 to Gnd")
                DataGrid.ActiveSheet.Cells(9, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(9, 2).Text = MultiLang.Translate("Mohm")
                _resCorrLoc = 9
                _testAtLoc(3) = _testTypes(4)
                _leadVals(3, 0) = 1
                _leadVals(3, 1) = 4
                DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Cap. A1 to Gnd")
                DataGrid.ActiveSheet.Cells(3, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(3, 2).Text = MultiLang.Translate("pF")
                _testAtLoc(4) = _testTypes(2)
                _leadVals(4, 0) = 1
                _leadVals(4, 1) = 2
                DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Res. A1 to A2")
                DataGrid.ActiveSheet.Cells(4, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(4, 2).Text = _OHMS
                _testAtLoc(5) = _testTypes(3)
                _leadVals(5, 0) = 1
                _leadVals(5, 1) = 2
                DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Ind. A1 to A2")
                DataGrid.ActiveSheet.Cells(5, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(5, 2).Text = MultiLang.Translate("mH")
                _testAtLoc(6) = _testTypes(0)
                _leadVals(6, 0) = 1
                _leadVals(6, 1) = 1
                DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Lead Res. A1")
                DataGrid.ActiveSheet.Cells(6, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(6, 2).Text = ""
                _testAtLoc(7) = _testTypes(0)
                _leadVals(7, 0) = 2
                _leadVals(7, 1) = 2
                DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Lead Res. A2")
                DataGrid.ActiveSheet.Cells(7, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(7, 2).Text = ""
                _testAtLoc(8) = _testTypes(0)
                _leadVals(8, 0) = 4
                _leadVals(8, 1) = 4
                DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Lead Res. Gnd")
                DataGrid.ActiveSheet.Cells(8, 1).Text = _NONETAKEN
                DataGrid.ActiveSheet.Cells(8, 2).Text = ""

                ' Same sizing as the field branch: ten rows kept, twelve removed.
                ProgressBar2.Maximum = 10 : DataGrid.ActiveSheet.RemoveRows(10, 12)

            End If

        Case 8	'Dc Resistor Test
            ' Fourteen rows, 0 to 13. The layout has the three-phase resistance ring and its
            ' imbalance row but no inductance rows, so _indImbLoc is not assigned here.
            ReDim _testAtLoc(13)
            ReDim _leadVals(13, 1)

            Text = MultiLang.Translate("Resistor Bank Test")
            _testAtLoc(0) = _testTypes(0)
            _leadVals(0, 0) = 1
            _leadVals(0, 1) = 1
            DataGrid.ActiveSheet.Cells(0, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
            DataGrid.ActiveSheet.Cells(0, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(0, 2).Text = ""
            _testAtLoc(1) = _testTypes(0)
            _leadVals(1, 0) = 2
            _leadVals(1, 1) = 2
            DataGrid.ActiveSheet.Cells(1, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
            DataGrid.ActiveSheet.Cells(1, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(1, 2).Text = ""
            _testAtLoc(2) = _testTypes(0)
            _leadVals(2, 0) = 3
            _leadVals(2, 1) = 3
            DataGrid.ActiveSheet.Cells(2, 0).Text = MultiLang.Translate("Lead Res. Ph 3")
            DataGrid.ActiveSheet.Cells(2, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(2, 2).Text = ""
            _testAtLoc(3) = _testTypes(0)
            _leadVals(3, 0) = 4
            _leadVals(3, 1) = 4
            DataGrid.ActiveSheet.Cells(3, 0).Text = MultiLang.Translate("Lead Res. Gnd")
            DataGrid.ActiveSheet.Cells(3, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(3, 2).Text = ""
            ' Resistance to ground sits in the last row, 13, and becomes _resCorrLoc.
            _testAtLoc(13) = _testTypes(1)
            _leadVals(13, 0) = 1
            _leadVals(13, 1) = 4
            DataGrid.ActiveSheet.Cells(13, 0).Text = MultiLang.Translate("Res. Ph 1 to Gnd")
            DataGrid.ActiveSheet.Cells(13, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(13, 2).Text = MultiLang.Translate("Mohm")
            _resCorrLoc = 13
            _testAtLoc(4) = _testTypes(4)
            _leadVals(4, 0) = 1
            _leadVals(4, 1) = 4
            DataGrid.ActiveSheet.Cells(4, 0).Text = MultiLang.Translate("Cap. Ph 1 to Gnd")
            DataGrid.ActiveSheet.Cells(4, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(4, 2).Text = MultiLang.Translate("pF")
            ' Same 1-2, 2-3, 3-1 resistance ring as the AC layout, followed by the imbalance row
            ' at 8.
            _testAtLoc(5) = _testTypes(2)
            _leadVals(5, 0) = 1
            _leadVals(5, 1) = 2
            DataGrid.ActiveSheet.Cells(5, 0).Text = MultiLang.Translate("Res. Ph 1 to 2")
            DataGrid.ActiveSheet.Cells(5, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(5, 2).Text = _OHMS
            _testAtLoc(6) = _testTypes(2)
            _leadVals(6, 0) = 2
            _leadVals(6, 1) = 3
            DataGrid.ActiveSheet.Cells(6, 0).Text = MultiLang.Translate("Res. Ph 2 to 3")
            DataGrid.ActiveSheet.Cells(6, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(6, 2).Text = _OHMS
            _testAtLoc(7) = _testTypes(2)
            _leadVals(7, 0) = 3
            _leadVals(7, 1) = 1
            DataGrid.ActiveSheet.Cells(7, 0).Text = MultiLang.Translate("Res. Ph 3 to 1")
            DataGrid.ActiveSheet.Cells(7, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(7, 2).Text = _OHMS
            ' Row 8 has no test type and no leads assigned, matching the AC layout, so _resImbLoc
            ' is 8 in both.
            _testAtLoc(8) = ""
            _resImbLoc = 8
            DataGrid.ActiveSheet.Cells(8, 0).Text = MultiLang.Translate("Res. Imbalance")
            DataGrid.ActiveSheet.Cells(8, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(8, 2).Text = MultiLang.Translate("%")
            ' Rows 9 to 12 repeat the opening lead checks of rows 0 to 3 with the same leads.
            _testAtLoc(9) = _testTypes(0)
            _leadVals(9, 0) = 1
            _leadVals(9, 1) = 1
            DataGrid.ActiveSheet.Cells(9, 0).Text = MultiLang.Translate("Lead Res. Ph 1")
            DataGrid.ActiveSheet.Cells(9, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(9, 2).Text = ""
            _testAtLoc(10) = _testTypes(0)
            _leadVals(10, 0) = 2
            _leadVals(10, 1) = 2
            DataGrid.ActiveSheet.Cells(10, 0).Text = MultiLang.Translate("Lead Res. Ph 2")
            DataGrid.ActiveSheet.Cells(10, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(10, 2).Text = ""
            _testAtLoc(11) = _testTypes(0)
            _leadVals(11, 0) = 3
            _leadVals(11, 1) = 3
            DataGrid.ActiveSheet.Cells(11, 0).Text = MultiLang.Translate("Lead Res. Ph 3")
            DataGrid.ActiveSheet.Cells(11, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(11, 2).Text = ""
            _testAtLoc(12) = _testTypes(0)
            _leadVals(12, 0) = 4
            _leadVals(12, 1) = 4
            DataGrid.ActiveSheet.Cells(12, 0).Text = MultiLang.Translate("Lead Res. Gnd")
            DataGrid.ActiveSheet.Cells(12, 1).Text = _NONETAKEN
            DataGrid.ActiveSheet.Cells(12, 2).Text = ""
            ' Fourteen rows are kept, and RemoveRows(14, 8) deletes the eight rows from index 14.
            ProgressBar2.Maximum = 14 : DataGrid.ActiveSheet.RemoveRows(14, 8)
        End Select

        'AutoTest
        If _doAutoTest Then
            ' Auto test replaces the layout title set above and adds a fixed 60 to the maximum.
            ' For the AC layout that gives 18 + 60 = 78.
            Text = MultiLang.Translate("MCE Auto Test")
            ProgressBar2.Maximum += 60
        Else
            ' Otherwise the charge time adds one step per 10 units, with the fraction dropped by
            ' Int. For example, _chargeTime 65 gives Int(6.5) = 6, so an AC layout ends with 18 +
            ' 6 = 24. Option Strict Off allows Int's result to be assigned here without an
            ' explicit conversion.
            ProgressBar2.Maximum = ProgressBar2.Maximum + Int(_chargeTime / 10)
        End If
        ' Runs after the auto-test branch, so the asset and date suffix is appended to whichever
        ' title is current. The result has the form "DC Standard Test (asset - date)" or "MCE Auto
        ' Test (asset - date)".
        Text = Text & " (" & _assetName & " - " & _displayDateTime & ")"
    End Sub


End Class
End Namespace
