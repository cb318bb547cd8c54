' Menu handlers and results-page logic for a form that shows power test results in seven read-only
' spreadsheet grids. Every handler works on the shared ActiveTestData in atd. FormInitialize sets
' up the grids, runs the power calculation, saves the result in analysis mode if it is not yet
' saved, and refreshes the UI. It then fills the results page and translates the grids.
' Recalculate and correction paths redraw through DisplayUpdater.UpdatePower and mark the data
' unsaved. Close All sets a flag on atd.com that Form_Closed reads to release child forms.
Option Strict Off
Option Explicit On


Imports Emax.belmemex.util
Imports belmemex.util
Imports ZenroLin.belmemex
Imports ZenroLin.Simplified
Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex.emax.julie.util

Partial Public Class PowerResultsForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData, IFormStackable

    Public Sub setpdoRef(ByRef pdo)
    End Sub
    Public WriteOnly Property setReportRef()
        Set(value)
        End Set
    End Property
    ''' <summary>
    ''' The stored path is later passed to the corrections dialog and to ReportTitle.Generate when
    ''' the report titles are built.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property 'system location of the executable!
    Public Property ActiveTestData As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = value
        End Set
    End Property
    ''' <summary>
    ''' The value is the constant False, whatever the form's state.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' MyBase.OnGotFocus is not called here, so only these two UI selection values change when
    ''' focus arrives.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' The selected form is this one, by its hash code (the colour change marks the active form).
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub
    Private Sub showInClipBoardMenu_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub closeMenu_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' The flag must be set before Close, because Form_Closed checks it to decide whether
    ''' ReleaseChildren runs.
    ''' </summary>
    Private Sub closeAllMenu_Click(sender As Object, e As EventArgs)
        atd.com.CloseAll = True
        Me.Close()
    End Sub
    Private Sub SaveTestDataMenu_Click(sender As Object, e As EventArgs)
        SaveTestData()
    End Sub
    Private Sub SaveChangedDataMenu_Click(sender As Object, e As EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub
    Private Sub saveBitmapMenu_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub printMenu_Click(sender As Object, e As EventArgs)
        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(sender As Object, e As EventArgs)
        print(True)
    End Sub
    ''' <summary>
    ''' Each grid goes through PrepareGrid with both flags False, and only the returned grids reach
    ''' the report. The positional order here (nameplate, voltage, current, impedance, power,
    ''' efficiency, sequence) must match the parameter order of showPowerResultsReport. IsPreview is
    ''' True only from the preview menu.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        Dim grid1 As FarPoint.Win.Spread.FpSpread
        Dim grid2 As FarPoint.Win.Spread.FpSpread
        Dim grid3 As FarPoint.Win.Spread.FpSpread
        Dim grid4 As FarPoint.Win.Spread.FpSpread
        Dim grid5 As FarPoint.Win.Spread.FpSpread
        Dim grid6 As FarPoint.Win.Spread.FpSpread
        Dim grid7 As FarPoint.Win.Spread.FpSpread

        grid1 = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        grid2 = PrintingPreparation.PrepareGrid(gridVoltage, False, False)
        grid3 = PrintingPreparation.PrepareGrid(gridCurrent, False, False)
        grid4 = PrintingPreparation.PrepareGrid(gridImpedence, False, False)
        grid5 = PrintingPreparation.PrepareGrid(gridPower, False, False)
        grid6 = PrintingPreparation.PrepareGrid(gridEfficiency, False, False)
        grid7 = PrintingPreparation.PrepareGrid(gridSequence, False, False)

        ' The chart dataset goes to the report together with the grids, so any rows added to its
        ' ReportInfo table by AddReportInfo appear in the printout.
        Report.showPowerResultsReport(grid1, grid2, grid3, grid4, grid5, grid6, grid7, atd.power.Results.dsChartXML, IsPreview)


    End Sub

    Private Sub saveAsExcelMenu_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' The messaging component is fetched by name and called late-bound through an untyped
    ''' variable, which Option Strict Off allows. The request object carries the asset and test
    ''' identifiers from atd.com. Any failure is shown through Debug.DisplayError rather than
    ''' raised.
    ''' </summary>
    Private Sub NotesMenu_Click(sender As Object, e As EventArgs)
        Dim diagMsg
        Dim NotesDialog As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Try
            diagMsg = UI.getComponentRef("Messaging") 'diagnostic messaging component of UI

            NotesDialog.AssetOrgSite = atd.com.m_AssetOrgSite
            NotesDialog.MsgTypeId = 1 'Diagnostic Notes Type of Message
            NotesDialog.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            NotesDialog.TestTypeID = atd.com.m_TestTypeId
            NotesDialog.AssetName = atd.com.m_AssetName
            NotesDialog.AssetUUID = atd.com.m_AssetUUID
            diagMsg.methodInterface("composeDiagnosticMsg", NotesDialog)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub CopyMenu_Click(sender As Object, e As EventArgs)
        Try
            ' Any exception from building the condensed page is swallowed, so a failed copy gives
            ' no feedback.
            getCondensedResultPage()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub CorrectDisplayedDataMenu_click(sender As Object, e As EventArgs)
        ' For a tech_type_id of 9, the user sees an information box and the dialog is never built.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' The dialog receives atd, this form, the UI reference and the assembly location before
        ' its FormInitialize runs. It is shown modally and disposed only after ShowDialog returns.
        Dim DlgCorrectionsForm As New FormCorrectionsDialog(_refs, Me)
        DlgCorrectionsForm.SetActiveTestData = atd
        DlgCorrectionsForm.SetParentForm = Me
        DlgCorrectionsForm.setUiRef(UI)
        DlgCorrectionsForm.SetAssemblyLocation = assemblyLocation
        DlgCorrectionsForm.FormInitialize()
        DlgCorrectionsForm.StartPosition = FormStartPosition.CenterParent

        DlgCorrectionsForm.ShowDialog(Me)
        DlgCorrectionsForm.Dispose()
    End Sub
    Private Sub RecalculateMenu_click(sender As Object, e As EventArgs)
        With atd.com
            ' The asset summary is reloaded for the current org site and asset UUID before the
            ' display is recomputed, so the recalculation uses fresh summary data.
            .m_AssetSummary = PdO.getBelmeMexAssetSummaryList(.m_AssetOrgSite, .m_AssetUUID)
        End With
        DisplayUpdater.UpdatePower(atd, 1)
        setDataSaved(atd, False)
    End Sub
    ''' <summary>
    ''' This matches the tail of RecalculateMenu_click without reloading the asset summary. It
    ''' redraws with the same argument 1 and marks the data unsaved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdatePower(atd, 1)
        setDataSaved(atd, False)
    End Sub
    ''' <summary>
    ''' This flips the item's Checked state; it has the same effect as setting Checked to Not
    ''' Checked.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' The setter discards the value, so assigning MaximumSize leaves the base class limit in
    ''' place, and the getter reports that limit.
    ''' </summary>
    Public Overrides Property MaximumSize As Size
        Get
            Return MyBase.MaximumSize

        End Get
        Set(value As System.Drawing.Size)
            Return
        End Set
    End Property
    Public WriteOnly Property ReturnDialogInput() As String
        Set(ByVal value As String)
            DialogInputResult = value
        End Set
    End Property

    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' sender is read late-bound, so it must expose a Text property; that text names the form
        ' to bring to the front.
        SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

    Private Sub Form_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Child forms are released only when closing came from the Close All menu, because only
        ' that handler sets CloseAll.
        If atd.com.CloseAll Then ReleaseChildren(atd)

    End Sub
    Public Sub showForm()
        Me.Show()
    End Sub
    ''' <summary>
    ''' The function returns True only when Calc_PowerResults succeeds; otherwise control falls out
    ''' of the If and the function returns False. Exceptions are rethrown to the caller. defFont is
    ''' captured here before any cell styling uses it.
    ''' </summary>
    Public Overloads Function FormInitialize(Optional ByVal IsReRun As Boolean = False) As Boolean
        Try

            ' Set Spread Properties
            Global.belmemex.util.Spreads.defaultGridSetup(gridCurrent, FarPoint.Win.Spread.OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(gridEfficiency, FarPoint.Win.Spread.OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(gridImpedence, FarPoint.Win.Spread.OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(gridPower, FarPoint.Win.Spread.OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(gridSequence, FarPoint.Win.Spread.OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(gridVoltage, FarPoint.Win.Spread.OperationMode.ReadOnly)
            defFont = DefaultFont
            If Not IsReRun Then
            End If
            Dim PowerCalcs As New calculations.Power(_refs, atd)
            If PowerCalcs.Calc_PowerResults(1, Nothing) Then
                ' The result is saved only in ANALYSIS mode and only while m_IsTestSaved is False.
                If (atd.com.m_Mode = Mode.ANALYSIS) And (atd.com.m_IsTestSaved = False) Then
                    Dim sp As New SavePowerData(atd)
                    sp.Save(True, Nothing, True)
                End If
                ' The UI refresh and template load run after the optional save, so they read the
                ' committed data.
                _refs.UI.RefreshAndUpdateInfo(atd.com.m_AssetUUID)
                getAATemplateDataSet() 'after data is committed to database
                FillResultspage(IsReRun)

                ' AddChartInfo later reads this label's text, so the probe display set here is
                ' what the chart info receives.
                lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)

                InitializeNamePlateData()
                isFormInitialize = True
                MultiLang.TranslateSpreadSheet(gridCurrent)
                MultiLang.TranslateSpreadSheet(gridEfficiency)
                MultiLang.TranslateSpreadSheet(gridImpedence)
                MultiLang.TranslateSpreadSheet(gridPower)
                MultiLang.TranslateSpreadSheet(gridSequence)
                MultiLang.TranslateSpreadSheet(gridVoltage)
                ' FormId is chosen by the current test type, so it is recomputed on every run,
                ' including reruns from DisplayChanged.
                FormId = atd.power.Results.FormID(atd.com.m_TestTypeId)
                Return True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' atd.com.FormList is treated as a two-dimensional Object array. The element at (0, 1)
    ''' supplies a fresh ActiveTestData late-bound, and that value replaces atd before
    ''' FormInitialize reruns with IsReRun True. Any exception, including a bad cast or a missing
    ''' element, is silently ignored.
    ''' </summary>
    Public Sub DisplayChanged()
        Dim column As Integer = 1
        Dim row As Integer = 0
        Try
            Dim array = DirectCast(atd.com.FormList, Object(,))
            atd = array(row, column).ActiveTestData  'refresh this 'data copy'
            Dim L_Mode As Boolean = True
            If Not FormInitialize(L_Mode) Then Exit Sub
        Catch
        End Try
    End Sub

    Private Sub InitializeNamePlateData()
        Try

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' This appends seven rows (Title, TestName, Reporter, CreatedDate, TestDate, AssetName,
    ''' AssetLocation) to the ReportInfo table of the chart dataset. Each Display_Name comes from
    ''' the first row of the DataAnalysis_Header label table. Because exceptions are swallowed, a
    ''' failure partway leaves the rows added so far in the table.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim rData As DataTable = atd.power.Results.dsChartXML.Tables("ReportInfo")
            Dim DRow As DataRow
            Dim ds As DataSet = Report.getReportLabelDef()

            DRow = rData.NewRow()
            DRow("Name") = "Title"
            DRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            Dim titleData As String = ReportTitle.Generate(assemblyLocation, atd.power.Results.FormID(atd.com.m_TestTypeId), "ShortTitle")
            ' For a short title "Power" and an asset "M1", this gives "Power (M1 - " followed by
            ' the test date display string and ")".
            DRow("Value") = titleData & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            rData.Rows.Add(DRow)

            DRow = rData.NewRow()
            DRow("Name") = "TestName"
            DRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            DRow("Value") = ReportTitle.Generate(assemblyLocation, atd.power.Results.FormID(atd.com.m_TestTypeId), "FullTitle")
            rData.Rows.Add(DRow)

            DRow = rData.NewRow()
            DRow("Name") = "Reporter"
            DRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            DRow("Value") = atd.com.m_AgentName
            rData.Rows.Add(DRow)

            DRow = rData.NewRow()
            DRow("Name") = "CreatedDate"
            DRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' CreatedDate is the local time at report build, as MM/dd/yyyy, while TestDate below
            ' uses the GMT display string stored on the test.
            DRow("Value") = Format(Now(), "MM/dd/yyyy")
            rData.Rows.Add(DRow)

            DRow = rData.NewRow()
            DRow("Name") = "TestDate"
            DRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            DRow("Value") = atd.com.m_GMTDisplayTestDateTime
            rData.Rows.Add(DRow)

            DRow = rData.NewRow()
            DRow("Name") = "AssetName"
            DRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            DRow("Value") = atd.com.m_AssetName
            rData.Rows.Add(DRow)

            DRow = rData.NewRow()
            DRow("Name") = "AssetLocation"
            DRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            DRow("Value") = atd.com.m_AssetLocation
            rData.Rows.Add(DRow)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AddChartInfo()
        Try
            ' The probe label and value are passed as currently displayed, so they reflect
            ' whatever FormInitialize last set.
            Call Charting.AddChartInfo(atd.power.Results.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' The voltage grid is always filled first, and the current and power grids last. The other
    ''' three grids depend on the test type.
    ''' </summary>
    Private Sub FillResultspage(Optional ByVal IsReRun As Boolean = True)
        Try
            FillVoltageGrid()
            ' For MCE tests the efficiency, impedance and sequence grids are hidden. Six cells in
            ' rows 7 and 8 of the voltage sheet are then blanked and their borders reset.
            If atd.com.m_TestTypeId = BelmemexTestTypes.MCE Then
                gridEfficiency.Visible = False
                gridImpedence.Visible = False
                gridSequence.Visible = False
                With gridVoltage_Sheet1
                    .Cells(7, 3).Value = ""
                    .Cells(7, 3).ResetBorder()
                    .Cells(7, 4).Value = ""
                    .Cells(7, 4).ResetBorder()
                    .Cells(8, 0).Value = ""
                    .Cells(8, 0).ResetBorder()
                    .Cells(8, 1).Value = ""
                    .Cells(8, 1).ResetBorder()
                    .Cells(8, 2).Value = ""
                    .Cells(8, 2).ResetBorder()
                    .Cells(8, 4).Value = ""
                    .Cells(8, 4).ResetBorder()
                End With
            Else
                FillImpedenceGrid()
                FillEfficiencyGrid(IsReRun)
                FillSequenceGrid()
                ' The grids are made visible again explicitly, so a form that earlier showed an
                ' MCE test shows them again on rerun.
                gridEfficiency.Visible = True
                gridImpedence.Visible = True
                gridSequence.Visible = True
            End If
            FillCurrentGrid()
            FillPowerGrid()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Styles one result cell from the first AABatchData row whose belmemex_mloc_type_id
    ''' matches. Every cell ends centred with a background, text colour and font set, even when
    ''' nothing is found, so earlier styling is always overwritten.
    ''' </summary>
    Private Sub FillCellFromAABatchData(ByVal c As FarPoint.Win.Spread.Cell, ByVal belmemex_mloc_type_id As String, Optional defaultDecimal As Byte = 2)
        ' The background starts as the integer for "255,255,255" and stays that way when no row is
        ' found or the id is negative.
        Dim bgColor As Integer = Global.belmemex.util.General.convertRGBStringToInteger("255,255,255")
        Dim textColor = System.Drawing.Color.Black
        Dim IsWhiteBackground As Boolean
        ' Val returns 0 for non-numeric text, so such ids still reach the lookup; only negative
        ' numbers skip it.
        If Val(belmemex_mloc_type_id) >= 0 Then
            Dim dRow() As DataRow = dsAATemplateData.Tables("AABatchData").Select("belmemex_mloc_type_id='" & belmemex_mloc_type_id & "'")
            If dRow.Length > 0 AndAlso Not dRow(0).Item("data_status") Is DBNull.Value Then
                Dim d_status As String = dRow(0).Item("data_status")
                ' d_status is a string compared with integer cases, which Option Strict Off
                ' converts, so "0" selects the numeric branch.
                Select Case d_status ' data status
                    Case 0 'numeric
                        Dim numberType As New FarPoint.Win.Spread.CellType.NumberCellType
                        c.Text = dRow(0).Item("data_value") 'numeric value
                        ' The Precision column sets the decimal places, so defaultDecimal is not
                        ' used in this path.
                        numberType.DecimalPlaces = dRow(0).Item("Precision")
                        c.CellType = numberType
                    Case 1 'label
                        c.CellType = New FarPoint.Win.Spread.CellType.TextCellType()
                        c.Text = dRow(0).Item("display_label")  'label text
                    Case Else
                        c.Text = ""
                End Select
                bgColor = Global.belmemex.util.General.convertRGBStringToInteger(dRow(0).Item("display_color"))
                ' When the converted colour equals 255, which FromWin32 reads as pure red because
                ' its low byte is red, the text turns white. IsWhiteBackground is set with it and
                ' selects the bold font below.
                If bgColor = 255 Then
                    textColor = System.Drawing.Color.White
                    IsWhiteBackground = True
                End If
                ' The whole matching DataRow is kept on the cell for later use.
                c.Tag = dRow(0) 'data row 
            Else
                c.Text = ""
            End If
        End If


        'set font weight and color
        If IsWhiteBackground = False Then
            c.Font = New Font(defFont, FontStyle.Regular)
        Else
            c.Font = New Font(defFont, FontStyle.Bold)
        End If
        c.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        c.BackColor = System.Drawing.ColorTranslator.FromWin32(bgColor)
        c.ForeColor = textColor

    End Sub


End Class
