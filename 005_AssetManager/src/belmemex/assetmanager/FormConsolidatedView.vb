' Shows a dataset of asset summaries in a FarPoint Spread grid and passes the user's row
' selections to a ConsolidatedViewController. DisplayAssetSummaryList turns each source row into
' translated display columns and keeps the source DataRow itself in a hidden tag column. It can
' then color the rows by the model-created flag or by asset type. The paint methods and the update
' and remove handlers all read that hidden column, so they rely on a list having been displayed
' first. The controller is supplied at construction and receives the selected source rows for
' update, removal, add and refresh.
Imports AssetManager.belmemex.assetmanager
Imports belmemex.util
Imports belmemex.util.spreadsheet
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Namespace belmemex.assetmanager
Public Class FormConsolidatedView
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Index of the "tag" column, which is the sixth column added in CreateDisplayDataset; both
    ''' places must change together.
    ''' </summary>
    Private Const TAG_COLUMN As Integer = 5
    ''' <summary>
    ''' Painting mode kept from the last DisplayAssetSummaryList call: -1 leaves rows uncolored, 0
    ''' colors by model-created flag, 1 colors by asset type.
    ''' </summary>
    Private _currentPaintingCode As Integer = -1
    Private _controller As ConsolidatedViewController

    ''' <summary>The references of the main window the list works against (the controller hands on its own).</summary>
    Public Sub setReferences(ByRef reference_object As ReferenceObjects)
        References = reference_object
    End Sub

    Public Sub New(ByRef reference_object As ReferenceObjects, ByRef console_view_controller As belmemex.assetmanager.ConsolidatedViewController)
        MyBase.New(reference_object, True)

        InitializeComponent()

        _controller = console_view_controller
        ' The two color buttons are only switched visible here, and only in debug mode.
        If References.UI.DebugMode Then
            btnAssetColor.Visible = True
            btnModelColor.Visible = True
        End If
    End Sub

    Public Sub DisplayAssetSummaryList(ByVal asset_summary_list_dataset As DataSet, Optional paint_accordingly As Integer = -1)
        Try
            ' The code is stored before any work, so it is kept even if the display fails below.
            _currentPaintingCode = paint_accordingly

            Me.Cursor = Cursors.WaitCursor
            Dim sheet_view As FarPoint.Win.Spread.SheetView = fpList.ActiveSheet
            ' The grid is bound to the converted copy, while the sheet Tag keeps the untouched
            ' source dataset.
            Dim converted_dataset As DataSet = FillDatasetWithInfo(asset_summary_list_dataset)
            sheet_view.DataSource = converted_dataset
            sheet_view.Tag = asset_summary_list_dataset
            sheet_view.Columns(Me.TAG_COLUMN).Visible = False
            sheet_view.RowHeader.Visible = False
            sheet_view.Columns(0, sheet_view.Columns.Count - 1).AllowAutoSort = True
            sheet_view.Columns(0, sheet_view.Columns.Count - 1).ShowSortIndicator = True
            sheet_view.Columns(0).Width = 160
            sheet_view.Columns(1).Width = 170
            ' This width range also covers the hidden tag column at index 5.
            sheet_view.Columns(2, sheet_view.Columns.Count - 1).Width = 155
            sheet_view.Columns(1, sheet_view.Columns.Count - 1).HorizontalAlignment = CellHorizontalAlignment.Center

            'Do Color stuff if necessary
            Select Case _currentPaintingCode
                Case -1
                    'do nothing
                Case 0
                    ' Any code other than -1, 0 or 1 falls through with no coloring.
                    PaintModelCreatedRows()

                Case 1
                    PaintAssetTypeRows()

            End Select
        Catch ex As Exception
            ' The Finally block resets the cursor as well, so the cursor is always restored
            ' whether or not an error occurs.
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub PaintModelCreatedRows()
        Try
            Dim sheet_view As FarPoint.Win.Spread.SheetView = fpList.ActiveSheet
            For x = 0 To sheet_view.Rows.Count - 1
                ' The tag cell holds the source DataRow placed there by FillDatasetWithInfo.
                Dim dr As DataRow = sheet_view.Cells(x, Me.TAG_COLUMN).Value
                Dim color_to_paint As Color = Color.White
                ' A missing or DBNull lc_model_created makes CInt throw and ends the loop, so rows
                ' already visited keep their new color.
                Select Case CInt(dr("lc_model_created"))
                    Case 0
                        color_to_paint = Color.Wheat
                    Case 1
                        color_to_paint = Color.Bisque
                    Case Else
                        color_to_paint = Color.White
                End Select
                sheet_view.Rows(x).BackColor = color_to_paint
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to differentiate the model created assets."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Public Sub PaintAssetTypeRows()
        Try
            Dim sheet_view As FarPoint.Win.Spread.SheetView = fpList.ActiveSheet
            For x = 0 To sheet_view.Rows.Count - 1
                Dim dr As DataRow = sheet_view.Cells(x, Me.TAG_COLUMN).Value
                ' Needs as_type_code in the source row, a column the display columns do not show.
                Dim asset_type_code As Integer = CInt(dr("as_type_code"))
                Dim color_to_paint As Color = CreateColorFromTypeCode(asset_type_code)
                sheet_view.Rows(x).BackColor = color_to_paint
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to differentiate the asset types."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Function CreateColorFromTypeCode(asset_type_code As Integer) As Color
        ' Each channel is a power of the type code reduced modulo 255, then halved and lifted into
        ' 128 to 255 so the row stays light enough for black text, and a type code always maps to
        ' the same color. For example, code 2 gives 64, 128 and 256 Mod 255 = 1, so the color is
        ' (160, 192, 128).
        Dim r As Integer = CInt(Math.Pow(asset_type_code, 6) Mod 255)
        ' Math.Pow works in Double, so for larger codes (power 8 passes exact double range at a
        ' code of about 98) the remainder comes from a rounded value; it is still repeatable for
        ' the same code.
        Dim g As Integer = CInt(Math.Pow(asset_type_code, 7) Mod 255)
        Dim b As Integer = CInt(Math.Pow(asset_type_code, 8) Mod 255)
        ' Each remainder is at most 254, so each channel stays between 128 and 255. Codes 0 and 1
        ' both give (128, 128, 128).
        Return Color.FromArgb(128 + r \ 2, 128 + g \ 2, 128 + b \ 2)
    End Function
    Private Function CreateDisplayDataset() As DataSet
        Try
            Dim ds As DataSet = New DataSet
            Dim dt As DataTable = New DataTable


            ' Columns are named by their translated captions, so FillDatasetWithInfo must look
            ' them up with the same Translate calls.
            dt.Columns.Add(MultiLang.Translate("Asset Name"))
            dt.Columns.Add(MultiLang.Translate("Model/Template Name"))
            dt.Columns.Add(MultiLang.Translate("Warning Assignment"))
            dt.Columns.Add(MultiLang.Translate("Warning Status"))
            dt.Columns.Add(MultiLang.Translate("Asset Type"))
            ' Typed as Object so the cell can hold a whole DataRow; the other columns keep the
            ' default String type.
            dt.Columns.Add("tag", New Object().GetType)
            ds.Tables.Add(dt)
            Return ds
        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A Nothing result makes FillDatasetWithInfo fail at Tables(0), and
            ' DisplayAssetSummaryList reports that error.
            Return Nothing
        End Try
    End Function

    Private Function FillDatasetWithInfo(ByVal asset_summary_list_dataset As DataSet) As DataSet
        Dim local_template_dataset As DataSet = CreateDisplayDataset()

        ' Only the first table of the source dataset is read, and it must have the columns
        ' asset_name, user_display_name, warning_assignment_index, local_aa and asset_type.
        For Each dr As DataRow In asset_summary_list_dataset.Tables(0).Rows
            Dim new_row As DataRow = local_template_dataset.Tables(0).NewRow
            new_row.Item(MultiLang.Translate("Asset Name")) = dr.Item("asset_name")
            new_row.Item(MultiLang.Translate("Model/Template Name")) = dr.Item("user_display_name")
            ' DBNull warning values leave the display cell empty instead of passing on to the
            ' lookup.
            If dr.Item("warning_assignment_index") IsNot DBNull.Value Then
                new_row.Item(MultiLang.Translate("Warning Assignment")) = GetWarningAssignment(dr.Item("warning_assignment_index"))
            End If
            If dr.Item("local_aa") IsNot DBNull.Value Then
                new_row.Item(MultiLang.Translate("Warning Status")) = GetLocalOrGlobalAlarm(dr.Item("local_aa"))
            End If
            new_row.Item(MultiLang.Translate("Asset Type")) = dr.Item("asset_type")
            ' Keeps the source row so painting and selection handling can reach fields that are
            ' not displayed.
            new_row.Item("tag") = dr
            local_template_dataset.Tables(0).Rows.Add(new_row)
        Next

        Return local_template_dataset
    End Function

    Private Function GetWarningAssignment(value As String) As String
        ' The String argument is compared with Integer cases, so VB converts it to a number; for
        ' example "2" matches Case 2 and gives "Model Created".
        Select Case value
            Case 0
                Return MultiLang.Translate("Asset")
            Case 1
                Return MultiLang.Translate("Template")
            Case 2
                Return MultiLang.Translate("Model Created")
            Case 3
                Return MultiLang.Translate("Model Assigned")
            Case Else
                Return ""
        End Select
    End Function

    Private Function GetLocalOrGlobalAlarm(value As Integer) As String
        ' 0 gives "Global" and 1 gives "Local"; any other value leaves the Warning Status cell
        ' blank.
        Select Case value
            Case 0
                Return MultiLang.Translate("Global")
            Case 1
                Return MultiLang.Translate("Local")
            Case Else
                Return ""
        End Select
    End Function

    Private Function GetModelCreatedOrAssigned(value As Integer) As String
        ' 0 gives "Created" and 1 gives "Assigned"; other values give an empty string.
        Select Case value
            Case 0
                Return MultiLang.Translate("Created")
            Case 1
                Return MultiLang.Translate("Assigned")
            Case Else
                Return ""
        End Select
    End Function

    Private Sub UpdateSelectedItems()
        Try
            Dim selections() As Int16 = SpreadsheetUtil.getFpListSelectedItemsCurrentRows(fpList_Sheet1)
            Dim asset_to_update As List(Of DataRow) = New List(Of DataRow)
            ' An empty selection comes back as Nothing and ends the update before the controller
            ' is called.
            If selections Is Nothing Then
                MessageBox.Show(MultiLang.Translate("No assets were updated because no assets were selected!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            For Each x In selections
                Dim dr As DataRow = CType(fpList_Sheet1.Cells(x, Me.TAG_COLUMN).Value, DataRow)
                asset_to_update.Add(dr)
            Next

            ' The update runs before the refresh so the reloaded list shows the changed assets.
            _controller.UpdateMultiSelectList(asset_to_update)
            _controller.PerformListRefresh()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to update the currently selected assets!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub RemoveAssetsFromSelections()
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim selections() As Int16 = SpreadsheetUtil.getFpListSelectedItemsCurrentRows(fpList_Sheet1)
            ' Exit Sub inside Try still runs Finally, so the wait cursor is cleared.
            If selections Is Nothing Then
                MessageBox.Show(MultiLang.Translate("You must first make a selection to delete the asset(s) from the list"), MultiLang.Translate("Information Required"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim rowsToDelete As List(Of DataRow) = New List(Of DataRow)
            For Each selection As Short In selections
                Dim dr As DataRow = CType(fpList_Sheet1.Cells(selection, Me.TAG_COLUMN).Value, DataRow)
                rowsToDelete.Add(dr)
            Next
            ' No refresh is requested here, unlike UpdateSelectedItems.
            _controller.RemoveAssetFromSelection(rowsToDelete)

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to delete that asset from the list!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#Region " Properties "

    Public ReadOnly Property Controller As ConsolidatedViewController
        Get
            Return _controller
        End Get
    End Property

#End Region

#Region " Button Clicks "

    Private Sub btnUpdateSelection_Click(sender As Object, e As EventArgs) Handles btnUpdateSelection.Click
        Me.Cursor = Cursors.WaitCursor
        ' UpdateSelectedItems catches its own errors, so the cursor reset after it is reached.
        UpdateSelectedItems()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Me.Cursor = Cursors.WaitCursor
        _controller.PerformListRefresh()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnRemoveFromSelection_Click(sender As Object, e As EventArgs) Handles btnRemoveFromSelection.Click
        RemoveAssetsFromSelections()
    End Sub

    Private Sub btnAddSelection_Click(sender As Object, e As EventArgs) Handles btnAddSelection.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The form does not redisplay its own list here.
            _controller.AddSelectionToInternalSelection()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btnAssetColor.Click
        'Show colors based on asset type
        PaintAssetTypeRows()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnModelColor.Click
        'Show colors based on Enter manually or Model Attachement
        PaintModelCreatedRows()
    End Sub

#End Region

End Class
End Namespace
