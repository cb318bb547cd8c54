' Controls which rows and columns of the Test History spreadsheet are visible, and reloads its
' test data. The hide and show routines act on the first sheet of _memberSpreadSender while that
' control is hidden. The column routines then refresh the test type counts through
' setCurrentTestTypeCount. Hiding works from the spread's current selections: whole-column
' selections hide columns, and whole-row selections hide rows whose RowTag allows it. Location
' filtering matches _testLocName, which the location combo box handler stores, against the third
' row of each column.
Imports AssetManager.importData
Imports AssetManager.BelmemexTypes
Imports belmemex
Imports belmemex.util
Imports belteDor
Imports belmemexEnumerations

Namespace belmemex.assetmanager
    Partial Public Class FormEACTestHistory
        Inherits BelmemexForm

        '''<summary>
        ''' Hide the Selected Column In the Spreadsheet
        ''' </summary>
        Private Sub hideColumn()
            ' The guard tests _memberSpreadEvent, but the work below goes through
            ' _memberSpreadSender, so that field is checked separately before use.
            If _memberSpreadEvent Is Nothing Then
                MessageBox.Show(MultiLang.Translate("Please select a Test History Column"),
                MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else

                If _memberSpreadSender Is Nothing Then Return
                Dim spreadRange As FarPoint.Win.Spread.Model.CellRange
                Dim selectedRanges() As FarPoint.Win.Spread.Model.CellRange = _memberSpreadSender.activeSheet.GetSelections()

                Cursor.Current = Cursors.WaitCursor

                ' The control stays hidden while column visibility changes and is shown again
                ' once, after all selected ranges are handled.
                _memberSpreadSender.Visible = False

                For Each spreadRange In selectedRanges

                    ' A range with Row and RowCount both -1 covers entire columns. For example,
                    ' Column 3 with ColumnCount 2 hides columns 3 and 4. Ranges that cover only
                    ' some cells are ignored.
                    If spreadRange.Row = -1 And spreadRange.RowCount = -1 Then ' first row is selected
                        For c = spreadRange.Column To spreadRange.Column + spreadRange.ColumnCount - 1
                            _memberSpreadSender.Sheets(0).Columns(c).Visible = False
                        Next
                    End If
                Next

                ' The selection is cleared so the hidden columns do not stay selected.
                _memberSpreadSender.Sheets(0).ClearSelection()

                _memberSpreadSender.Visible = True

                'set Test Count Types
                setCurrentTestTypeCount(Nothing, 0)

                ' The cursor is set to AppStarting, not Default, after the work ends.
                Cursor.Current = Cursors.AppStarting

            End If
        End Sub

        ''' <summary>
        ''' Show all Columns tested
        ''' </summary>
        Private Sub showAllColumns()
            If _memberSpreadEvent Is Nothing Then
                MessageBox.Show(MultiLang.Translate("Please select a Test History Column"),
                MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else

                Cursor.Current = Cursors.WaitCursor

                _memberSpreadSender.Visible = False
                ' Every column is made visible, including columns hidden earlier by hideColumn or
                ' showSelectedTestLocations.
                For c = 0 To _memberSpreadSender.Sheets(0).Columns.Count - 1
                    _memberSpreadSender.Sheets(0).Columns(c).Visible = True
                Next
                _memberSpreadSender.Visible = True

                'set Test Count Types
                setCurrentTestTypeCount(Nothing, 0)

                Cursor.Current = Cursors.AppStarting

            End If
        End Sub

        Private Sub showAllRows()
            If _memberSpreadEvent Is Nothing Then
                MessageBox.Show(MultiLang.Translate("Please select a Test History Row"),
                MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else

                Cursor.Current = Cursors.WaitCursor

                _memberSpreadSender.Visible = False
                ' Every row is made visible, whatever its RowTag says.
                For c = 0 To _memberSpreadSender.Sheets(0).Rows.Count - 1
                    _memberSpreadSender.Sheets(0).Rows(c).Visible = True
                Next
                _memberSpreadSender.Visible = True

                Cursor.Current = Cursors.AppStarting

            End If
        End Sub

        Private Sub hideRows()
            If _memberSpreadEvent Is Nothing Then
                MessageBox.Show(MultiLang.Translate("Please select a Test History Row"),
                               MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                If _memberSpreadSender Is Nothing Then Return
                Dim spreadRange As FarPoint.Win.Spread.Model.CellRange
                Dim selectedRanges() As FarPoint.Win.Spread.Model.CellRange = _memberSpreadSender.activeSheet.GetSelections()

                Cursor.Current = Cursors.WaitCursor

                _memberSpreadSender.Visible = False
                Dim r As RowTag
                For Each spreadRange In selectedRanges

                    ' A range with Column and ColumnCount both -1 covers entire rows. Only those
                    ' selections are processed.
                    If spreadRange.Column = -1 And spreadRange.ColumnCount = -1 Then
                        For rng = spreadRange.Row To spreadRange.Row + spreadRange.RowCount - 1
                            r = _memberSpreadSender.Sheets(0).Rows(rng).tag

                            ' A row is hidden only if its tag is a RowTag with AllowHide set.
                            ' Tagged rows without AllowHide are skipped silently. Each untagged
                            ' row raises its own error box, so selecting three untagged rows shows
                            ' three messages.
                            If r IsNot Nothing Then
                                If r.AllowHide Then
                                    _memberSpreadSender.Sheets(0).Rows(rng).Visible = False
                                End If
                            Else
                                MessageBox.Show(MultiLang.Translate("That row cannot be hidden!"),
                                               MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If

                        Next
                    End If
                Next
                _memberSpreadSender.Sheets(0).ClearSelection()
                _memberSpreadSender.Visible = True

                Cursor.Current = Cursors.AppStarting

            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the right tab's workbook for the current asset and reports the baseline choice
        ''' through _doNotIncludeAdditionalBaseline: 1 when set, 0 otherwise.
        ''' </summary>
        Private Sub showAllTests(ByVal do_not_include_additional_baseline_test As Boolean)
            Dim rightTabAttrib As belmemexTechSummaryAttribs = _rightTabAttribs

            If rightTabAttrib Is Nothing Then Return

            Cursor.Current = Cursors.WaitCursor

            ' The flag is set before addDataToWorkBook so the chosen value is in place when the
            ' workbook is rebuilt.
            If do_not_include_additional_baseline_test Then
                _doNotIncludeAdditionalBaseline = 1
            Else
                _doNotIncludeAdditionalBaseline = 0
            End If

            addDataToWorkBook(rightTabAttrib.spreadRef, _assetOrgSiteVal, _assetUUIDVal, rightTabAttrib, True)

            'set Test Count Types
            setCurrentTestTypeCount(rightTabAttrib, 0)

            ' Marks the right tab page as loaded after its data and counts are set.
            rightTabAttrib.rightTabPageLoaded = True
            Cursor.Current = Cursors.AppStarting

        End Sub
        ''' <summary>
        ''' Reloads the asset row and syncs the Asset and Global check buttons with its
        ''' lc_aa_local_as value. It then rebuilds the tests, including the additional baseline, and
        ''' updates the name plate and counts. Any failure, such as an empty asset table, is caught
        ''' and reported with one error message.
        ''' </summary>
        Public Sub refreshAssetAndGlobalCheckMenu()
            Dim ds As DataSet

            Try
                ds = _pdo.getAssetsList(_assetOrgSiteLocalCopy, _assetUUIDVal)

                _lcAALocalAs = ds.Tables("asset").Rows(0).Item("lc_aa_local_as")

                ' A value of "1" checks Asset and "0" checks Global. Any other value leaves both
                ' buttons as they were.
                Select Case _lcAALocalAs.ToLower
                    Case "1"
                        _checkedPlainButtonAsset.Checked = True
                        _checkedPlainButtonGlobal.Checked = False
                    Case "0"
                        _checkedPlainButtonAsset.Checked = False
                        _checkedPlainButtonGlobal.Checked = True
                End Select

                showAllTests(False)

                UpdateAssetNamePlate(_assetUUIDVal, _assetOrgSiteLocalCopy)

                'set Test Count Types
                setCurrentTestTypeCount(_rightTabAttribs, 0)

            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("There was an error in updating Test History template check menu."),
                                MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
        ''' <summary>
        ''' Sets both flags before calling start(), so the reload runs with a fresh baseline
        ''' calculation and first-run test counting.
        ''' </summary>
        Private Sub TechTypeComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
            _isBaselineCalculated = True
            _firstNumTestsRunOnce = True
            start()
        End Sub
        Private Sub ComboBoxTestLocation_SelectionChangeCommitted(sender As Object, e As EventArgs)
            Dim cmbBox As ComboBox = CType(sender, ComboBox)
            Dim SelectedTestLocation As String
            Dim tabIndex As Integer
            Dim testKey As Integer

            ' The chosen location name is kept in _testLocName for showSelectedTestLocations.
            SelectedTestLocation = cmbBox.SelectedItem
            _testLocName = cmbBox.SelectedItem
            _testLocName = SelectedTestLocation

            tabIndex = _leftTabControl.SelectedIndex
            ' _viewedTests maps the selected left tab index to the index of the control whose Tag
            ' receives the location.
            testKey = _viewedTests(tabIndex)
            _rightTabAttribs.testLocSelectedIndex = cmbBox.SelectedIndex
            ' The selected index is stored both on the right tab attributes and on that control's
            ' Tag, so both keep the same location.
            _leftTabControl.Controls(tabIndex).Controls(0).Controls(testKey).Tag.testLocSelectedIndex = cmbBox.SelectedIndex

            'set Test Count Types
            setCurrentTestTypeCount(_rightTabAttribs, 0)
        End Sub

        Private Sub showAllTestLocations()
            Dim fpSpread As FarPoint.Win.Spread.FpSpread
            fpSpread = CType(_memberSpreadSender, FarPoint.Win.Spread.FpSpread)
            For c = 0 To fpSpread.Sheets(0).Columns.Count - 1
                fpSpread.Sheets(0).Columns(c).Visible = True
            Next
        End Sub

        ''' <summary>
        ''' Shows only the columns whose third-row text (row index 2) equals _testLocName after
        ''' trimming both sides. For example, " Inboard" matches "Inboard ". Columns whose text
        ''' differs or is empty are hidden.
        ''' </summary>
        Private Sub showSelectedTestLocations()
            Dim fpSpread As FarPoint.Win.Spread.FpSpread
            fpSpread = CType(_memberSpreadSender, FarPoint.Win.Spread.FpSpread)
            For c = 0 To fpSpread.Sheets(0).Columns.Count - 1
                If fpSpread.Sheets(0).GetText(2, c).Trim() = _testLocName.Trim() Then
                    fpSpread.Sheets(0).Columns(c).Visible = True
                Else
                    fpSpread.Sheets(0).Columns(c).Visible = False
                End If
            Next
        End Sub

        Private Sub loadTechTypeComboBox(ByRef ds As DataSet)
            Dim QTestTech As New QueryTestTech
            Dim testTechs As ArrayList
            ' Tech groups are read from ds through QueryTestTech. The panel is then loaded for the
            ' Vibration tech class.
            testTechs = QTestTech.get_belmemex_tech_Groups(ds)
            LoadTechClassTypePanel(ZenroLin.BelmemexTechClass.Vibration)
        End Sub

        Private Sub CopyEventForReports(sender As Object, e As EventArgs)
            ' The event is forwarded to SetDragDropSpread; sender and e are not passed on.
            Dim arg1 As String = ""
            SetDragDropSpread(arg1)
        End Sub

    End Class
End Namespace
