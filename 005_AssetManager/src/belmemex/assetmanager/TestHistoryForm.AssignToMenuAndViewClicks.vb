' Handles the Test History form's context-menu actions: setting up the Assign To submenu, changing
' a test's location, hiding and showing grid rows and columns, and clearing a baseline. The Assign
' To items are matched by name and then shown, enabled and checked from the asset's assignment
' summary row. The location and baseline handlers read the selected column through
' _memberSpreadSender and the test in _ui.activeSelection, and call _pdo to fetch or change data.
' The row, column and menu-refresh handlers only pass the click on to shared form methods.
Imports FarPoint.Win.Spread.Model

Imports ZenroLin

Imports ScottPlot

Imports AssetManager.UserInterface
Imports belmemex.al
Imports belmemex.baseline
Imports belmemex.dl
Imports belmemex.TREND
Imports belmemex.UserInterface
Imports belmemex.util
Namespace belmemex.assetmanager
Partial Public Class TestHistoryForm

    Inherits System.Windows.Forms.Form
    Implements ZenroLin.Simplified.IFormStackable


    ''' <summary>
    ''' Late-bound spreadsheet whose ActiveSheet selections the location and baseline handlers read;
    ''' when it is Nothing, the location handler treats it as no selection made.
    ''' </summary>
    Private _memberSpreadSender As Object

#Region " Windows Form Designer generated code "

#Region "UI Triggered Events"
    ''' <summary>
    ''' The submenu is late-bound and its three items are found by Name. If any of them is missing,
    ''' its variable stays Nothing, the next property set on it throws, and the outer handler shows
    ''' the alarm-setting error.
    ''' </summary>
    Friend Sub showRelevantAssignToMenu(ByRef menuItemRefArrayList As Object)
        Dim globalAA_Menu = Nothing
        Dim assetAA_Menu = Nothing
        Dim behaviorModelsMenu = Nothing
        ' Builds a one-row request dataset so the summary lookup covers only the asset open in
        ' this form.
        Dim assignMultiCriticality As DataSet = BelmemexDataset.GetMultiAssetDataset()
        Try
            For index As Integer = 0 To menuItemRefArrayList.DropDownItems.Count - 1
                If Not menuItemRefArrayList.DropDownItems(index) Is Nothing Then
                    If Not (menuItemRefArrayList.DropDownItems(index)).Name Is Nothing Then
                        If (menuItemRefArrayList.DropDownItems(index)).Name = "assignToAsset" Then
                            assetAA_Menu = menuItemRefArrayList.DropDownItems(index)
                        End If
                        If (menuItemRefArrayList.DropDownItems(index)).Name = "assignToGlobal" Then
                            globalAA_Menu = menuItemRefArrayList.DropDownItems(index)
                        End If
                        If (menuItemRefArrayList.DropDownItems(index)).Name = "assignToModel" Then
                            behaviorModelsMenu = menuItemRefArrayList.DropDownItems(index)
                        End If
                    End If
                End If
            Next
            Dim multiAssetRow As DataRow = assignMultiCriticality.Tables("MultiAssetDataset").NewRow
            multiAssetRow.Item("asset_org_site") = AssetOrgSite
            multiAssetRow.Item("asset_UUID") = AssetUUID
            assignMultiCriticality.Tables("MultiAssetDataset").Rows.Add(multiAssetRow)
            ' Only row 0 of table 0 is read below. An empty result throws there, and the outer
            ' catch handles it.
            Dim currentGlobalAssetAA As DataSet = _pdo.GetAssetAssignmentSummaryList(assignMultiCriticality)

            ' Internal or development users always get the behavior-model item. Everyone else
            ' needs component access 4. Or evaluates both operands.
            If _ui.IsInternal Or _ui.DevelopmentMode Then
                behaviorModelsMenu.enabled = True
            Else
                behaviorModelsMenu.enabled = _ui.checkComponentAccess(4)
            End If

            ' In TREND mode, lc_aa_tmp_id "1" hides both the global and model items. Otherwise the
            ' warning index picks one of them. For example, index "3" hides global and shows
            ' models, and index "1" shows global and hides models.
            If _ui.activeSelection.appMode = AppMode.TREND Then
                Try
                    If currentGlobalAssetAA.Tables(0).Rows(0).Item("lc_aa_tmp_id") = "1" Then
                        globalAA_Menu.visible = False
                        behaviorModelsMenu.visible = False
                    Else
                        Select Case currentGlobalAssetAA.Tables(0).Rows(0).Item("warning_assignment_index").ToString
                            Case "2", "3"
                                globalAA_Menu.visible = False
                                behaviorModelsMenu.visible = True
                            Case Else
                                globalAA_Menu.visible = True
                                behaviorModelsMenu.visible = False
                        End Select
                    End If

                Catch ex As Exception

                End Try
            Else
                ' Runs outside TREND mode only, so the TREND block above keeps its own global
                ' visibility. Global is hidden only for index "2".
                If currentGlobalAssetAA.Tables(0).Rows(0).Item("warning_assignment_index") = "2" Then
                    globalAA_Menu.Visible = False
                Else
                    globalAA_Menu.Visible = True
                End If
            End If

            ' local_aa "0" means the check mark follows the warning index. For example, "1" checks
            ' global and "2" checks models. Any other local_aa value checks only the asset item.
            If currentGlobalAssetAA.Tables(0).Rows(0).Item("local_aa") = "0" Then
                Select Case currentGlobalAssetAA.Tables(0).Rows(0).Item("warning_assignment_index").ToString
                    Case "1"
                        globalAA_Menu.Checked = True
                        behaviorModelsMenu.Checked = False
                        assetAA_Menu.Checked = False
                    Case "2", "3"
                        behaviorModelsMenu.Checked = True
                        globalAA_Menu.Checked = False
                        assetAA_Menu.Checked = False
                    Case Else
                        globalAA_Menu.Checked = False
                        behaviorModelsMenu.Checked = False
                        assetAA_Menu.Checked = False
                End Select
            Else
                assetAA_Menu.Checked = True
                globalAA_Menu.Checked = False
                behaviorModelsMenu.Checked = False
            End If

            ' The asset item is made visible only when nothing above threw.
            assetAA_Menu.Visible = True
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Error in checking default alarm setting"), MultiLang.Translate("Alarm Template"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the location change for exactly one selected test column. An empty selection and a
    ''' multi-column selection each get their own warning.
    ''' </summary>
    Private Sub TestLocationMenuItem_Click(sender As Object, e As EventArgs)
        Try
            If _memberSpreadSender Is Nothing Then
                MessageBox.Show(MultiLang.Translate("A selection of data must be made to change the test location"), MultiLang.Translate("Data Not Selected"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Dim selectedCells As CellRange() = _memberSpreadSender.ActiveSheet.GetSelections
                If _memberSpreadSender.ActiveSheet.GetSelections.length = 0 Then
                    MessageBox.Show(MultiLang.Translate("A selection of data must be made to change the test location"), MultiLang.Translate("Data Not Selected"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ElseIf selectedCells(0).ColumnCount = 1 Then
                    ' The tag on the row-0 cell of that column is taken as the test's identifier.
                    ' The same tag fills both of the last two arguments of the data fetch.
                    Dim sCell = _memberSpreadSender.ActiveSheet.Cells(0, selectedCells(0).Column)
                    Dim testTypeIdTag As String = sCell.Tag
                    Dim testData As DataSet = _pdo.getBelmeMexTestDataDataSet(_ui.activeselection.testHistory.asset_org_site,
                                                                          _ui.activeselection.testHistory.asset_UUID,
                                                                          _ui.activeselection.testHistory.belmemex_as_sect_id,
                                                                          _ui.activeselection.testHistory.test_type_id,
                                                                          testTypeIdTag,
                                                                          testTypeIdTag)

                    ' The fetched dataset and tag go to ChangeTestLocation, which opens its own
                    ' form to make the change.
                    Dim changeTestLoc As New ChangeTestLocation(_ui, testData, testTypeIdTag)
                    changeTestLoc.OpenChangeForm()
                Else
                    MessageBox.Show(MultiLang.Translate("You can only select one test at a time to change the test location."), MultiLang.Translate("Too many tests selected"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            End If
        Catch ex As Exception
            ' The error is logged through Debug.DisplayError before the user is shown a generic
            ' message.
            Debug.DisplayError(ex, "Test Locations Change")
            MessageBox.Show(MultiLang.Translate("An error occurred while changing the test location."), MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
#End Region
#Region "combined versions of shared methods"
    ''' <summary>
    ''' These grid handlers ignore sender and event args and simply call the form's shared row and
    ''' column methods.
    ''' </summary>
    Private Sub HideRows_Click(sender As Object, e As EventArgs)
        hideRows()
    End Sub

    Private Sub HideColumns_Click(sender As Object, e As EventArgs)
        hideColumn()
    End Sub

    Private Sub ShowAllRows_Click(sender As Object, e As EventArgs)
        showAllRows()
    End Sub
    Private Sub ShowAllColumns_Click(sender As Object, e As EventArgs)
        showAllColumns()
    End Sub

    ''' <summary>
    ''' Refreshes the asset and global check marks each time the menu item is selected, so they
    ''' match the current data.
    ''' </summary>
    Private Sub MenuItem_Select(sender As Object, e As EventArgs)
        refreshAssetAndGlobalCheckMenu()
    End Sub

    Private Sub SetAsBaseLineOff_Click(sender As Object, e As EventArgs)
        Try
            ' showSelectedColumnGraph must succeed before any database edit. On False, the user is
            ' told to pick a valid test and nothing is changed.
            If Not showSelectedColumnGraph(_memberSpreadSender) Then
                MessageBox.Show(MultiLang.Translate("Please select a valid test."), MultiLang.Translate("Set Baseline"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            ' The baseline edit uses the test type, section and GMT time from
            ' _ui.activeSelection.testHistory, plus this form's AssetOrgSite and AssetUUID, and
            ' passes 0 as its final value.
            _pdo.editTestBaseline(_ui.activeSelection.testHistory.test_type_id,
                                      AssetOrgSite, AssetUUID,
                                      CInt(_ui.activeSelection.testHistory.belmemex_as_sect_id),
                                      _ui.activeSelection.testHistory.gmt_date_time, 0)
            ' Reloads the test grid so it shows the changed baseline status.
            showAllTests(False)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in changing baseline status."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
    End Sub
#End Region

#End Region


End Class
End Namespace
