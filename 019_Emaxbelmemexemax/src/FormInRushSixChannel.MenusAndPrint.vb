' Builds the menu bar for the six-channel inrush form and handles its commands: saving test data,
' exporting chart series to a spreadsheet file, saving the chart image, printing or previewing a
' report, composing a message and correcting displayed data. Most commands check chartRMS.Visible
' to decide whether they work on the RMS chart or the time-domain chart, so output follows the
' view on screen. Handlers pass exceptions to Debug.DisplayError instead of letting them escape.
' PrepForSaveInRushSixChannelStartup uses ExtractRawDataBetweenBounds to store a window of the raw
' six-channel data in atd.inrush's user-selected fields. CorrectDisplayUpdated recomputes the
' adjusted data, refreshes the displays and marks the data as unsaved.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports Emax.belmemex.util
Imports ZenroLin
Imports ZenroLin.belmemex
Imports ZenroLin.belmemex.emax

Imports C1.Win.C1Chart
Imports System.Math
Imports FarPoint.Win.Spread
Imports System.Drawing.Printing
Imports C1.C1Report
Imports System.IO
Imports belmemex.util
Imports ZenroLin.belmemex.emax.ActiveTestData
Imports ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp
Imports ZenroLin.belmemex.emax.ClassUtilities
Imports C1.Win.C1ChartBase

Partial Public Class FormInRushSixChannel
    Inherits ClsFormControlUtil
    Implements ISaveTestData



#Region "Menu and ToolBar code"
    'Menu Items


    Private Sub initMenu()

        Dim jmenu As Windows.Forms.ToolStripMenuItem
        Dim subMenu As Windows.Forms.ToolStripMenuItem

        ' The "&" prefix makes the first letter of File its Alt access key.
        jmenu = mainMenu.Items.Add("&" & MultiLang.Translate("File"))
        Dim saveMenu = New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, AddressOf saveChartDataAsMenu_Click, Keys.Control Or Keys.Shift Or Keys.S)
        ' These two items are kept in form fields rather than locals, so code outside this method
        ' can still reach them after the menu is built.
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click, Keys.Control Or Keys.Alt Or Keys.S)
        Dim saveImageAsMenu = New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
        Dim printPreviewMenu = New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
        Dim printMenu = New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
        Dim closeMenu = New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf Me.closeMenu_Click, Keys.Control Or Keys.X)
        Dim closeAllMenu = New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, AddressOf Me.closeAllMenu_Click, Keys.Control Or Keys.Shift Or Keys.X)
        With jmenu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveMenu)
            .Add(saveImageAsMenu)
            .Add(New System.Windows.Forms.ToolStripSeparator())
            .Add(printPreviewMenu)
            .Add(printMenu)
            .Add(New System.Windows.Forms.ToolStripSeparator())
            .Add(closeMenu)
            .Add(closeAllMenu)

        End With

        FormControlSharedMethods.isSaveDataEnabled(Me, atd)
        jmenu = mainMenu.Items.Add(MultiLang.Translate("Edit"))

        subMenu = New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.Control Or Keys.M)
        With jmenu.DropDownItems
            .Add(subMenu)
        End With


        ViewMenu = mainMenu.Items.Add(MultiLang.Translate("View"))
        ' The View menu is filled from the form ID for the current test type; its item count
        ' decides below whether View and Windows are shown at all.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.inrush.Spec.FormID(atd.com.m_TestTypeId))

        'option menu
        jmenu = mainMenu.Items.Add(MultiLang.Translate("Options"))

        Dim correctDisplayedDataMenu = New System.Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, AddressOf CorrectDisplayedDataMenu_click)
        With jmenu.DropDownItems
            .Add(correctDisplayedDataMenu)
            .Add(New Windows.Forms.ToolStripSeparator())
        End With

        ' Both items are kept in fields. BaselineMenu is assigned before CreateSetBaseLineMenu
        ' runs, so it exists when that call receives the form.
        ConditionCodeMenu = jmenu.DropDownItems.Add(MultiLang.Translate("Set Condition Code"))
        BaselineMenu = jmenu.DropDownItems.Add(MultiLang.Translate("Base Line"))

        CreateSetBaseLineMenu(Me, atd)

        Dim graphStyleMenu = DirectCast(jmenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style")), ToolStripMenuItem)
        ' Kept in fields so their click handlers and other members can reach the same items later.
        _showPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, AddressOf ShowPatternsMenu_Click)
        _showMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, AddressOf ShowMarkersMenu_Click)

        With graphStyleMenu.DropDownItems
            .Add(_showPatternsMenu)
            .Add(_showMarkersMenu)
        End With

        mainMenu.Items.Add(WindowsMenu)

        AddWindowItemToAll(Me, atd, atd.inrush.Spec.FormID(atd.com.m_TestTypeId)) 'add any forms open of the same type to this forms windows list
        ' An empty View menu hides both View and Windows, so the menu bar shows no empty
        ' dropdowns.
        If ViewMenu.DropDownItems.Count = 0 Then
            ViewMenu.Visible = False
            WindowsMenu.Visible = False
        End If

    End Sub
    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        atd.com.CloseAll = True  'setting this flag so the parent form will not re-open the child forms.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Save test data as defined in the 
    ''' trend file.
    ''' </summary>
    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Any exception from saving is shown to the user here and goes no further than this
            ' menu handler.
            SaveTestData()
        Catch ex As Exception
            Debug.DisplayError(ex, "")


        End Try
    End Sub
    Private Sub SaveChangedDataMenu_Click(sender As Object, e As EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub
    'pulls out the values in the raw data that are between two points
    Private Function ExtractRawDataBetweenBounds(rawData As Object(), xMin As Single, xMax As Single, sampFreq As Single, resolution As Integer) As Object()

        ' Converts the time bounds to sample indices by multiplying them by sampFreq, then copies
        ' every resolution-th sample. With sampFreq 1000, xMin 0.5, xMax 1.5 and resolution 2,
        ' start is 500, stop_ is 1500 and newArrSize is 500, so indices 500, 502 … 1498 are
        ' copied. An index past the end of a channel throws, and the function then returns
        ' Nothing.
        Try

            '"start" and "stop" are the beginning and end of the range specified by the adjustable window
            Dim start As Integer = CInt(sampFreq * xMin)
            Dim stop_ As Integer = CInt(sampFreq * xMax)
            ' The floating division is rounded by CInt: 1001/2 gives 500.5 and becomes 500. A
            ' resolution of zero makes the quotient infinite, and CInt then throws, which the
            ' Catch handles.
            Dim newArrSize As Integer = CInt((stop_ - start) / resolution)

            'initialize array that reflects the data between the indexes
            Dim newRawData(0 To rawData.Length - 1) As Object
            For i = 0 To newRawData.Length - 1
                newRawData(i) = New Single(0 To newArrSize - 1) {}

            Next

            'for each index between and including start and stop, insert the value between said indexes in the original rawdata array
            'into the newRawData array
            For channel As Integer = 0 To newRawData.Length - 1

                For index As Integer = 0 To newArrSize - 1
                    Dim indexValue As Integer = start + (index * resolution)
                    newRawData(channel)(index) = rawData(channel)(indexValue)
                Next

            Next

            Return newRawData

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return Nothing
        End Try

    End Function
    Public Function PrepForSaveInRushSixChannelStartup(xMin As Single, xMax As Single, resolution As Integer) As Boolean

        Try


            ' Only long-duration post-captured data is trimmed. Other capture types return True
            ' and leave the user-selected fields unchanged.
            If atd.inrush.CaptureType = eInRushCaptureType.PostCapturedLongDuration Then

                'Adjust displayed window for duration data.
                atd.inrush.UserSelectedData_DataPoints = ExtractRawDataBetweenBounds(atd.inrush.SixChannelRawData, xMin, xMax, atd.inrush.SampFreq, resolution)
                ' The offset and maximum keep the window bounds in the same units as xMin and
                ' xMax, not as sample indices.
                atd.inrush.UserSelectedData_Offset = xMin
                atd.inrush.UserSelectedData_MaxUnits = xMax


                ' A sample number above 999 is kept as it is. Otherwise it becomes the per-channel
                ' length of the extracted window, for example 500 in the trace above. If the
                ' extraction returned Nothing, indexing it throws and the function returns False.
                If Not atd.inrush.UserSelectedData_SampleNumber > 999 Then
                    atd.inrush.UserSelectedData_SampleNumber = atd.inrush.UserSelectedData_DataPoints(0).length
                End If


            End If

            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try

    End Function

    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)


        '*****************************************
        '* Saves the basic charting data in an   *
        '* excel ready format.                   *
        '*****************************************
        Try

            ' The spread is only an in-memory writer for the export, and it is disposed together
            ' with the dialog when both Using blocks end.
            Using xlWriter As New FpSpread
            Using saveFileDlg As New SaveFileDialog()
            saveFileDlg.DefaultExt = "xml"
            saveFileDlg.CheckFileExists = False
            saveFileDlg.InitialDirectory = UI.GetFileSaveLocation
            saveFileDlg.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            saveFileDlg.Title = MultiLang.Translate("Save Data")

            ' The default file name carries a timestamp down to the second, so saves made in
            ' different seconds get different names.
            saveFileDlg.FileName = "data_" + Format(Now, "yyyyMMddHHmmss") + ".xls"
            If saveFileDlg.ShowDialog() = DialogResult.OK Then
                ' Stores the chosen file's location so the next save dialog opens there.
                UI.UpdateDefaultSaveLocation(saveFileDlg.FileName)
                ' The series come from whichever chart is visible, and the same 0 and 3 arguments
                ' are passed for the primary and the secondary group.
                If chartRMS.Visible Then
                    SaveChartDataToExcel(atd, Me.Text, xlWriter, _rmsHelper.PrimaryGroupSeriesCollection, 0, 3, _rmsHelper.SecondaryGroupSeriesCollection, 0, 3)
                Else
                    SaveChartDataToExcel(atd, Me.Text, xlWriter, _timeDomainHelper.PrimaryGroupSeriesCollection, 0, 3, _timeDomainHelper.SecondaryGroupSeriesCollection, 0, 3)
                End If

                ' SaveExcel returning False is reported to the user; exceptions are shown and the
                ' handler then returns.
                If Not xlWriter.SaveExcel(saveFileDlg.FileName) Then

                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))

                End If

            End If
            End Using
            End Using
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            '***************************************************************************
            '* Description:                                                            *
            '* Saves to Bitmap file format an embossed copy of the displayed graph.    *
            '***************************************************************************
            Dim msg As String
            msg = Me.Text
            ' A title of the form "prefix | name" is cut down to the part after the bar and
            ' stripped of characters not allowed in paths. For example, "Form | Motor A" gives
            ' "Motor A", and then "Motor ARMS". Any other title is used whole.
            Dim m() As String = msg.Split("|")
            If (m.Length = 2) Then
                msg = m(1).Trim()
                msg = General.RemoveIllegalFilePaths(msg)
            End If

            If chartRMS.Visible Then
                msg &= "RMS"
                _charting.saveChartToFileDialog(chartRMS, msg)
            Else
                msg &= "Time Domain"
                _charting.saveChartToFileDialog(chart, msg)
            End If


        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

#End Region

#Region "Print and Preview"
    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(IsPreview:=False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(IsPreview:=True)
    End Sub
    Private Sub print(ByVal IsPreview As Boolean)

        ' Writes the selected scale into the GraphInfo table before the report reads dsChartXML.
        ' The time-domain branch calls it a second time.
        UpdateGraphInfo()


        Dim chartPrefixC1 As C1.Win.C1Chart.C1Chart = Nothing
        If chartRMS.Visible Then
            chartPrefixC1 = chartRMS
            Dim chartSectionC1 = PrintingPreparation.PrepareChart(chartRMS)
            ' The RMS report uses the nameplate, spectrum and duration grids. The time-domain
            ' report uses the nameplate grid and the time-domain spread, through the overload with
            ' one grid fewer.
            Dim gridSectionNamePlate = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
            Dim gridSectionPrimary = PrintingPreparation.PrepareGrid(gridSpectrum, True, False)
            Dim gridSectionDuration = PrintingPreparation.PrepareGrid(gridDuration, False, False)

            ' IsPreview is passed through, so the same preparation serves both Print and Print
            ' Preview.
            _report.showInRushStartUpReport(chartSectionC1, gridSectionNamePlate, gridSectionPrimary, gridSectionDuration, atd.inrush.Spec.dsChartXML, IsPreview)

        Else
            chartPrefixC1 = chart
            UpdateGraphInfo()
            Dim chartSectionC1 = PrintingPreparation.PrepareChart(chart)
            Dim gridSectionNamePlate = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
            Dim gridSectionTimeDomain = PrintingPreparation.PrepareGrid(spreadTimeDomain, True, False)

            _report.showInRushStartUpReport(chartSectionC1, gridSectionNamePlate, gridSectionTimeDomain, atd.inrush.Spec.dsChartXML, IsPreview)
        End If

    End Sub
    Private Sub UpdateGraphInfo()
        Try


            ' Only the first row of GraphInfo is written. If the table has no rows, Rows(0) throws
            ' and the error is shown.
            Dim dt = Me.atd.inrush.Spec.dsChartXML.Tables("GraphInfo")
            Dim cboScaleCurrent As ComboBox = Nothing
            If chartRMS.Visible Then
                cboScaleCurrent = cboScaleRMS
            Else

                cboScaleCurrent = cboScale
            End If
            ' Selecting index 0 writes an empty string as the scale, and any other selection
            ' writes the selected item. The combo box is taken from the chart that is currently
            ' visible.
            If cboScaleCurrent.SelectedIndex = 0 Then
                dt.Rows(0)("Scale") = ""
            Else
                dt.Rows(0)("Scale") = cboScaleCurrent.SelectedItem
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub


#End Region

#Region "Notes "
    Private Sub NotesMenu_Click(sender As Object, e As EventArgs)

        Dim uiMessaging As Object
        Dim diagMsgObj As New methodInterfaceObjects.composeDiagnosticMsg

        Try

            ' The messaging component is held as Object, so methodInterface is bound late at run
            ' time, and a failed lookup or call lands in the Catch.
            uiMessaging = UI.getComponentRef("Messaging")
            diagMsgObj.AssetOrgSite = atd.com.m_AssetOrgSite
            diagMsgObj.MsgTypeId = 1  ' 1 trend data
            diagMsgObj.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            diagMsgObj.TestTypeID = atd.com.m_TestTypeId
            diagMsgObj.AssetName = atd.com.m_AssetName
            diagMsgObj.AssetUUID = atd.com.m_AssetUUID

            uiMessaging.methodInterface("composeDiagnosticMsg", diagMsgObj)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

#End Region

#Region "Correct Display"

    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        ' When the active test history has tech_type_id 9, the command stops at an information
        ' message and no dialog is opened.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim correctionDialog As FormCorrectionsDialog
        Dim mimicSaver As ISaveTestData
        ' The form passes itself to the dialog as its ISaveTestData saver.
        mimicSaver = Me
        correctionDialog = New FormCorrectionsDialog(_refs, mimicSaver)
        correctionDialog.SetActiveTestData = atd
        correctionDialog.SetParentForm = Me
        correctionDialog.setUiRef(UI)
        correctionDialog.SetAssemblyLocation = assemblyLocation
        correctionDialog.FormInitialize()


        correctionDialog.StartPosition = FormStartPosition.CenterParent
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
        ' explicitly once the modal dialog returns.
        correctionDialog.ShowDialog(Me)
        correctionDialog.Dispose()
    End Sub

    Public Sub CorrectDisplayUpdated()

        Try

            ' RMS and raw data are adjusted first, and line-to-line values are then calculated
            ' from the adjusted raw data. Only after that are the charts, grids and probe label
            ' refreshed, so they show corrected values. The corrected-display update is saved
            ' last, and the data is flagged as unsaved.
            AdjustSixChannelRMSData(atd)
            AdjustSixChannelRawData(atd)
            InRushCalculations.CalculateLineToLine(Me.atd.inrush.AdjustedRawDataSixChannel)


            RefreshChartsAndDataDisplays()
            InitGridDuration()
            PopulateProbeInfo()
            Dim inRushSaveData As New SaveInRushData(atd)
            inRushSaveData.Update_InRush_CorrectedDisplay()
            setDataSaved(atd, False)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub PopulateProbeInfo()

        ' CShort throws if ProbeSetting does not fit in a Short, and nothing in this method
        ' catches it.
        lblValProbeSetting.Text = GetProbeIdDisplay(Me, CShort(Me.atd.inrush.ProbeSetting))

    End Sub
#End Region

End Class
