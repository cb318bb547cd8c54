' Handles user actions on a demodulated spectrum chart: switching amplitude between linear and dB,
' zooming, choosing a range, moving and toggling cursors, highlighting alarm bands, and menu
' commands for notes, data corrections, Excel and image export, printing, closing and saving. The
' handlers share the active test data in atd, the chart and its spectrum series, the cursor grid
' cells and the selected alarm column. Saving starts in SaveTestData, which picks the new-test or
' already-saved path from atd.com.m_IsTestSaved. Each save path checks noChangesToDB(atd) before
' calling SaveDemod; otherwise it either checks that the asset still exists or only tells the user
' the changes could not be saved.
Option Strict Off
Option Explicit On

Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.emax.charts
Imports ZenroLin.Simplified
Imports ZenroLin.emax
Imports FarPoint.Win.Spread.CellType
Imports ZenroLin.belmemex.emax
Imports belmemex.util

Partial Public Class DemodSpectrumForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData
    Implements IFormStackable


#Region "Demod Chart Menu Clicks"

    Private Sub optLinear_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLinear.CheckedChanged
        ' CheckedChanged fires on both radio buttons when the choice moves, so only the newly
        ' checked one continues, and only if the stored plot mode is not already linear.
        If atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot Or Not optLinear.Checked Then Exit Sub 'we are already in linear mode


        ' ptCount is the last index. Point 0 is forced to 0 and left out of the conversion, and
        ' points 1 to ptCount are converted in place from dB to linear with factor 20 and the test
        ' mode; with Length 5, indices 1 to 4 are converted.
        Dim ptCount As Long = _chartLineChart_Spectrum.Length - 1
        _chartLineChart_Spectrum.Y(0) = 0
        For i As Long = 1 To ptCount
            _chartLineChart_Spectrum.Y(i) = ConvertToLinearVC(_chartLineChart_Spectrum.Y(i), 20, atd.com.m_Mode)
        Next
        ' The cursor readouts hold values in the old unit, so they are blanked before the grids
        ' are rebuilt below.
        GridCursor.ActiveSheet.Cells(_grHCursorAmp, 1).Text = ""
        GridCursor.ActiveSheet.Cells(_grVCursorHZ, 1).Text = ""
        GridCursor.ActiveSheet.Cells(_grVCursorRPM, 1).Text = ""

        ' The plot mode is stored on atd before ChangeScalingToFitDataIntoBestFitView and the grid
        ' refreshes, which are all given atd or read the form state.
        atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot
        ' Linear mode puts the X axis at the South edge, while the dB handler puts it at North.
        chart.ChartArea.AxisX.Compass = C1.Win.C1Chart.CompassEnum.South
        _demodCharts.ChangeScalingToFitDataIntoBestFitView(atd, chart)
        UpdateCursorGrid()
        UpdateGridAlarms()
        SetAlarmGrid()
        ' Setting index 0 ("Full") raises CboScale_SelectedIndexChanged when the index actually
        ' changes, which re-zooms the chart. The cursor grid is therefore refreshed a second time
        ' afterwards.
        CboScale.SelectedIndex = 0
        UpdateCursorGrid()
        ' The vertical move step list is recalculated from the rescaled Y axis, and its first step
        ' is then selected.
        CalcVerticalMoveIncreSize(cboYmove, chart.ChartArea.AxisY)
        cboYmove.SelectedIndex = 0
        ' _ampSelected records the unit now shown, matching the AmplitudeType.DB value set by the
        ' dB handler.
        _ampSelected = AmplitudeType.Line

    End Sub
    Private Sub optDB_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDB.CheckedChanged

        ' As in the linear handler, only the newly checked button proceeds, and only when the plot
        ' mode is not already dB.
        If atd.demod.Spec.PlotMode = atd.demod.Spec.dBPlot Or Not optDB.Checked Then Exit Sub 'we are already in dB mode

        Dim ptCount As Long = _chartLineChart_Spectrum.Length - 1
        _chartLineChart_Spectrum.Y(0) = 0
        ' The dB conversion takes only the value and factor 20, with no mode argument. Unlike the
        ' linear path, this handler leaves the scale selection unchanged.
        For i As Long = 1 To ptCount
            _chartLineChart_Spectrum.Y(i) = ConvertToDecibelVC(_chartLineChart_Spectrum.Y(i), 20)
        Next
        GridCursor.ActiveSheet.Cells(_grHCursorAmp, 1).Text = ""
        GridCursor.ActiveSheet.Cells(_grVCursorHZ, 1).Text = ""
        GridCursor.ActiveSheet.Cells(_grVCursorRPM, 1).Text = ""

        atd.demod.Spec.PlotMode = atd.demod.Spec.dBPlot
        chart.ChartArea.AxisX.Compass = C1.Win.C1Chart.CompassEnum.North
        _demodCharts.ChangeScalingToFitDataIntoBestFitView(atd, chart)
        UpdateCursorGrid()
        UpdateGridAlarms()
        SetAlarmGrid()
        CalcVerticalMoveIncreSize(cboYmove, chart.ChartArea.AxisY)
        cboYmove.SelectedIndex = 0
        _ampSelected = AmplitudeType.DB
    End Sub
    Private Sub GridAlarms_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles GridAlarms.CellClick
        Try
            ' And binds tighter than Or, so the test reads (right click on a column above 0) or (a
            ' column different from the stored one). A left click on the already selected column
            ' does nothing, while a right click on it reapplies the highlight.
            If e.Button = System.Windows.Forms.MouseButtons.Right And e.Column > 0 Or Not _gridAlarmsSelectedCol = e.Column Then
                _gridAlarmsSelectedCol = e.Column
                changeBandAlarmBGColor(_gridAlarmsSelectedCol)
                HighLightAlarm()
            End If
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub cmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        ' -1 clears every band colour and also marks that no column is selected, so the next click
        ' on any column counts as a change.
        changeBandAlarmBGColor(-1)
        _gridAlarmsSelectedCol = -1
    End Sub

    ''' <summary>
    ''' Not wired through Handles, so it must be attached elsewhere. It calls methodInterface
    ''' late-bound (Option Strict Off) on the "Messaging" component, passing a composeDiagnosticMsg
    ''' request filled from atd.com, and reports failures through Debug.DisplayError.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim engineNotesObj As Object
        Dim nType = New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Try
            engineNotesObj = UI.getComponentRef("Messaging")
            nType.AssetOrgSite = atd.com.m_AssetOrgSite
            nType.MsgTypeId = "1"
            nType.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            nType.TestTypeID = atd.com.m_TestTypeId
            nType.AssetName = atd.com.m_AssetName
            nType.AssetUUID = atd.com.m_AssetUUID
            engineNotesObj.methodInterface("composeDiagnosticMsg", nType)
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'When we find a problem with the data, this form will allow the user to look at the
        'measurement data and determine corrections needed

        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            ' The corrections dialog is refused for one technology type of the active selection's
            ' test history, and the user only gets an information box.
            System.Windows.Forms.MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The dialog receives the test data, parent form, UI reference and assembly location
        ' before FormInitialize runs. ShowDialog blocks until it closes, and it is disposed
        ' explicitly because forms shown with ShowDialog are not disposed on close.
        Dim correctionsDialogObj As New FormCorrectionsDialog(_refs, Me)
        correctionsDialogObj.SetActiveTestData = atd
        correctionsDialogObj.SetParentForm = Me
        correctionsDialogObj.setUiRef(UI)
        correctionsDialogObj.SetAssemblyLocation = assemblyLocation
        correctionsDialogObj.FormInitialize()
        correctionsDialogObj.StartPosition = FormStartPosition.CenterParent
        correctionsDialogObj.ShowDialog(Me)
        correctionsDialogObj.Dispose()
    End Sub
    Private Sub cboRange_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            'This must be done before changeRangeData() in case we need to use the original values
            atd.demod.RangeRefID = sender.selecteditem.tag
            ' The chart is refreshed from the new range data only after changeRangeData has run.
            changeRangeData()

            UpdateChartForRangeSwap(chart)
            UpdateChartForRangeSwap(chart)


            ' Range reference 0 restores the alarm grid and enables GroupBox3. Any other range
            ' removes alarm zones and labels and disables that group.
            If atd.demod.RangeRefID = 0 Then
                SetAlarmGrid()
                GroupBox3.Enabled = True
            Else
                chart.ChartArea.PlotArea.AlarmZones.Clear()
                chart.ChartLabels.LabelsCollection.Clear()
                GroupBox3.Enabled = False
            End If

            _demodCharts.ChangeScalingToFitDataIntoBestFitView(atd, chart)

            'Format Scale Box
            CboScale.Items.Clear()
            CboScale.Items.Add(MultiLang.Translate("Full"))

            ' Assigning the Double result to Integer rounds it. With Range 1000 and CarrierFreq
            ' 500, iCount is 5, so the list becomes "Full", "x 2", "x 4", "x 8", "x 16", "x 32".
            Dim iCount As Integer = 3 + (atd.demod.Range / atd.demod.CarrierFreq)
            For xx As Integer = 1 To iCount
                CboScale.Items.Add(MultiLang.TranslateFormat("x {0}", (2 ^ xx)))
            Next
            ' "Full" is selected without running the zoom handler while the list is being rebuilt.
            ChangeSelectedIndexWithoutTriggeringHandler(CboScale, 0, AddressOf CboScale_SelectedIndexChanged)
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub CboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboScale.SelectedIndexChanged
        'Zoom chart to number selected
        Try
            ' Index changes made while isFormInitialize is False are ignored, so no zoom runs
            ' during setup.
            If isFormInitialize Then
                ' Row 0 of m_xPointData is copied element by element into a new one-row array that
                ' is passed to ZoomInOnCursor.
                Dim mm(0, atd.demod.m_xPointData.Length - 1) As Double

                For xx As Integer = 0 To atd.demod.m_xPointData.Length - 1
                    mm(0, xx) = atd.demod.m_xPointData(0, xx)
                Next

                _chartZoom.ZoomInOnCursor(chart, CboScale.SelectedIndex, atd.demod.Spec.chGroup_Prm, mm, _chartLineChart_VLine, atd.com.m_Mode, ScrollHChart)
                ' The chosen scale index is stored on atd after the zoom succeeds. Unlike the
                ' other handlers, errors here are shown in a message box.
                atd.demod.Spec.ScaleIndex = sender.SelectedIndex
            End If

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    Private Sub chkVertical_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVertical.CheckedChanged
        ' Toggling a cursor changes what the cursor and alarm grids report, so both are refreshed
        ' after it.
        SetVerticalCursor()
        UpdateCursorGrid()
        UpdateGridAlarms()
    End Sub
    Private Sub chkHorizontal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHorizontal.CheckedChanged
        SetHorizontalCursor()
        UpdateCursorGrid()
        UpdateGridAlarms()
    End Sub

    Private Sub cmdUp_Click(sender As Object, e As EventArgs) Handles cmdUp.Click
        ' MoveCursor receives the direction as one of the strings "up", "down", "left" or "right".
        MoveCursor("up")
    End Sub
    Private Sub cmdDown_Click(sender As Object, e As EventArgs) Handles cmdDown.Click
        MoveCursor("down")
    End Sub
    Private Sub cmdLeft_Click(sender As Object, e As EventArgs) Handles cmdLeft.Click
        MoveCursor("left")
    End Sub


    Private Sub cmdRight_Click(sender As Object, e As EventArgs) Handles cmdRight.Click
        MoveCursor("right")
    End Sub

    Private Sub closeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub
    Private Sub closeAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' CloseAll is set on the shared test data before closing, so code that reads atd.com after
        ' this form closes can see it.
        atd.com.CloseAll = True
        Close()
    End Sub

    ''' <summary>
    ''' If noChangesToDB holds, SaveTestData is called, and because m_IsTestSaved is False at that
    ''' point it takes the new-test path.
    ''' </summary>
    Private Sub SaveTestDataMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'Same as if the User clicks the save button
        If atd.com.m_IsTestSaved Then
            InformUser.Info(MultiLang.Translate("This test data has already been saved"), MultiLang.Translate("Test Saved"))
            Exit Sub
        End If

        If noChangesToDB(atd) Then
            Try
                SaveTestData()
            Catch ex As System.Exception
                Debug.DisplayError(ex, "")
            End Try
        Else
            ' The database has changed, so the asset is looked up late-bound through the PDO and
            ' UI references. If it still exists, the test is saved with the same SaveDemod
            ' arguments as the already-saved path. Any exception from the lookup or the save shows
            ' the server connection warning.
            Dim pdo As Object = atd.GetPDORef
            Dim cUI As Object = atd.GetUIRef
            Dim org_site As String = _refs.ActiveAsset.asset_org_site
            Dim asset_uuid As String = cUI.activeSelection.asset.asset_UUID
            'Check to see if asset exists first

            Try
                Dim numberOfAssets As Integer = pdo.getAssetCount(org_site, asset_uuid)

                If numberOfAssets > 0 Then
                    MessageBox.Show(MultiLang.TranslateFormat("Some changes were made to the Network Database.{0}The test will be saved without any of the alarms changed.", Environment.NewLine), MultiLang.Translate("Save Status"))
                    SaveDemod(atd, True, False, 0)
                    MessageBox.Show(MultiLang.TranslateFormat("The test was saved.{0}Please close and reopen the window to view the changes to the data.", Environment.NewLine), MultiLang.Translate("Save Status"))
                Else
                    MessageBox.Show(MultiLang.TranslateFormat("The Asset No longer exists on the Database.{0}Please close and reopen the window.", Environment.NewLine), MultiLang.Translate("Database Changes"))
                End If

            Catch ex As System.Exception
                InformUser.Warning(MultiLang.Translate("Could not gather information on the Test."), MultiLang.Translate("Server connection"))

            End Try
        End If
    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' If the database has changed, nothing is saved; setDataSaved(atd, True) is still called
        ' and the user is told to reopen the window.
        If noChangesToDB(atd) Then
            Try
                SaveDemod(atd, True, False, 0)
            Catch ex As System.Exception
                Debug.DisplayError(ex, "")
            End Try
        Else
            ' when we exit with no save then we need mark the lte update incomplete.
            Call setDataSaved(atd, True)
            MessageBox.Show(MultiLang.TranslateFormat("Some changes were made to the network database.{0}Your changes could not be saved.{0}Please close and reopen the window to view the changes to the data.", Environment.NewLine), MultiLang.Translate("Save Status"))
        End If
    End Sub
    Private Sub saveChartDataAsMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim tempFpSpread As New FarPoint.Win.Spread.FpSpread
        Dim tmpSaveFileDialog As New SaveFileDialog
        Dim user_file_name As String
        Dim DialogResultMsg As DialogResult

        ' The suggested name is "data_" followed by a 14-digit timestamp and ".xls", in the
        ' application start-up folder.
        tmpSaveFileDialog.DefaultExt = "xml"
        tmpSaveFileDialog.CheckFileExists = False
        tmpSaveFileDialog.InitialDirectory = Application.StartupPath
        tmpSaveFileDialog.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
        tmpSaveFileDialog.Title = MultiLang.Translate("Save Data")
        tmpSaveFileDialog.FileName = "data_" + Format(Now(), "yyyyMMddHHmmss") + ".xls"

        'Save Data?
        DialogResultMsg = tmpSaveFileDialog.ShowDialog()

        'Cancel was pressed.
        If DialogResultMsg <> System.Windows.Forms.DialogResult.OK Then
            ' On cancel, both the dialog and the unused spreadsheet are disposed before returning.
            tmpSaveFileDialog.Dispose()
            tempFpSpread.Dispose()
            Exit Sub
        End If

        'Ok or Yes button was pressed.
        'Overload routine to save y data of both raw and demod sections.
        user_file_name = tmpSaveFileDialog.FileName
        ' A temporary FpSpread is filled from the primary chart group's series, and SaveExcel then
        ' writes it to the chosen file. A False result is reported to the user.
        SaveChartDataToExcel(atd, Me.Text, tempFpSpread, chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList, 0, 1, Nothing, -1, 0)

        If tempFpSpread.SaveExcel(user_file_name) = False Then
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
        End If
        tmpSaveFileDialog.Dispose()
        tempFpSpread.Dispose()

    End Sub
    Private Sub saveBitmapMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim strSplit() As String
        Dim strLabel As String

        strLabel = Me.Text
        ' A title of the form "A | B" gives "B" as the label. A title with no "|" or with more
        ' than one keeps the whole title.
        strSplit = strLabel.Split(CChar("|"))
        If strSplit.Length = 2 Then
            strLabel = strSplit(1).Trim()
        End If

        ' The header is shown only while the image is saved and is hidden again afterwards, so the
        ' on-screen chart stays without a header.
        chart.Header.Text = strLabel
        chart.Header.Visible = True
        _chartingObj.saveChartToFileDialog(chart, strLabel)
        chart.Header.Visible = False

    End Sub
    Private Sub printMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Print(False) prints directly, while printPreviewMenu uses Print(True) for a preview.
        Print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Print(True)
    End Sub
    Private Sub SaveNewDemodData()
        'If Data is locked/checked out, then PUN save
        'If new table is a child (PCB), do we need a new table too?
        'How do decide if a PUN is required or not?  PUN should explain this
        'If I check out a table, there may be children that are not child-dependent that are also checked out, do they need a new table?
        If noChangesToDB(atd) Then
            Try
                ' A new test with no database changes is saved with SaveDemod(atd, False, True,
                ' 1).
                SaveDemod(atd, False, True, 1)
            Catch ex As System.Exception
                Debug.DisplayError(ex, "")
            End Try
        Else
            Try
                Dim pdo As Object = atd.GetPDORef
                Dim cUI As Object = atd.GetUIRef
                Dim org_site As String = _refs.ActiveAsset.asset_org_site
                Dim asset_uuid As String = cUI.activeSelection.asset.asset_UUID
                'Check to see if asset exists first
                Dim numberOfAssets As Integer = pdo.getAssetCount(org_site, asset_uuid)
                Dim message As String
                Dim caption As String = MultiLang.Translate("Database Changes")

                ' The asset still exists, so the save goes ahead with last argument 0 instead of
                ' 1, and the user is told that changed peaks are not included.
                If numberOfAssets > 0 Then
                    message = MultiLang.Translate("Some changes were made to the Network Database.") & Environment.NewLine & MultiLang.Translate("The test will be saved without any of the Peaks Changed.")
                    MessageBox.Show(message, caption)
                    SaveDemod(atd, False, True, 0)
                    message = MultiLang.Translate("Please close and reopen the window to view the changed data.")
                    MessageBox.Show(message, caption)
                Else
                    message = MultiLang.Translate("The Asset No longer exists on the Database.") & Environment.NewLine & MultiLang.Translate("Please close and reopen the window.")
                    MessageBox.Show(message, caption)
                End If

            Catch ex As System.Exception
                Debug.DisplayError(ex, "")
                InformUser.Warning(MultiLang.Translate("Could not gather information on the Test."), MultiLang.Translate("Server connection"))
            End Try

        End If
    End Sub
    Private Sub SavePreviouslySavedDemodData()

        'Data table is already in the db, all we need to do is update the alarm values
        'If data or children are updated and saved since we checked out this table, then 
        'We need to determine what exactly to do.  The foreign key for the children will not be correct
        'data may be different, so we may need to make changes to the children - possibly incomplete
        If noChangesToDB(atd) Then
            Try
                ' After saving, the demod speed is pushed to all test data through
                ' UpdateSpeedForAllAtd. This step is skipped if SaveDemod throws.
                SaveDemod(atd, True, False, 0)
                UpdateSpeedForAllAtd(atd.demod.Speed)
            Catch ex As System.Exception
                Debug.DisplayError(ex, "")
            End Try
        Else
            ' when we exit with no save then we need mark the lte update incomplete.
            Call setDataSaved(atd, True)
            InformUser.ProgramError(MultiLang.TranslateFormat("Some changes were made to the Network database, therefore your changes could not be saved.{0}Please close and reopen the window to view the changed data.", Environment.NewLine), MultiLang.Translate("Changes could not be saved"))
        End If
    End Sub
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData

        ' m_IsTestSaved chooses between updating a stored test and saving a new one. The function
        ' returns True in every case, and failures are reported only through messages.
        If atd.com.m_IsTestSaved Then
            SavePreviouslySavedDemodData()

        Else
            SaveNewDemodData()
        End If
        Return True
    End Function
    Public Sub CloseFormStackable() Implements IFormStackable.CloseFormStackable
        Me.Close()
    End Sub


    ''' <summary>
    ''' Overloads hides the base Show so that it can implement IFormStackable.Show, and it only
    ''' delegates to the base form.
    ''' </summary>
    Public Overloads Sub Show() Implements IFormStackable.Show
        MyBase.Show()
    End Sub

    Private Sub DemodSpectrumForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The speed check runs only the first time this test data is shown, because the flag lives
        ' on atd. DoEvents lets the form finish painting before UserVerifySpeed opens its prompt
        ' over it, and the GUI is then updated with the returned speed.
        If atd.demod.Spec.LoadedOnceBefore = False Then
            Application.DoEvents()
            atd.demod.Speed = _demodCalculations.UserVerifySpeed(Me)
            UpdateSpeedOnGui()
            atd.demod.Spec.LoadedOnceBefore = True
        End If

    End Sub
End Class
