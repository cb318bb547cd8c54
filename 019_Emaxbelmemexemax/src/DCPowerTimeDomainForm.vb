Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports C1.Win.C1Chart
Imports belmemex.util

''' <summary>
''' Time-domain chart window for a DC power test. The primary chart group holds two current series
''' and the secondary group one voltage series, with a separate legend chart mirroring them. The
''' window stacks with other test forms through IFormStackable.
''' </summary>
Public Class DCPowerTimeDomainForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData, ZenroLin.Simplified.IFormStackable
    ' for initalization of components
    Public isFormInitialize As Boolean
    ' for reference object
    Private _refs As ReferenceObjects
    Private _dcGraphs As DCGraphs
    ''' <summary>
    ''' Held as Object and called late-bound, like UI.
    ''' </summary>
    Private _chartingRef As Object
    Friend assemblyLocation As String

#Region " Private Vars "
    Private cLine_I1 As ChartDataSeries
        Private cLine_I2 As ChartDataSeries
        Private cLine_V1 As ChartDataSeries

        Private cLineLegend_I1 As ChartDataSeries
        Private cLineLegend_I2 As ChartDataSeries
        Private cLineLegend_V1 As ChartDataSeries

        Dim ChangingPanelRightSize As Boolean = False
    Dim PanelRightVScrollOn As Byte = 2
    ''' <summary>
    ''' Set while this form changes the bottom panel's own height, so the Resize that change raises
    ''' is ignored.
    ''' </summary>
    Dim ChangingPanelBottomSize As Boolean = False
    ''' <summary>
    ''' Starts at 2, which CheckpanelbottomSize matches in neither branch; FormInitialize sets 0 to
    ''' enable the check.
    ''' </summary>
    Dim PanelBottomVScrollOn As Byte = 2
#End Region

    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Typed as Object, so every call on UI binds late under Option Strict Off, and a misspelled
    ''' member fails only at run time.
    ''' </summary>
    Public ReadOnly Property UI() As Object
        Get
            Return _refs.UI
        End Get
    End Property

    Public Sub New(ByRef testData As ZenroLin.belmemex.emax.ActiveTestData, ByRef refs As ReferenceObjects)
        MyBase.New(refs)

        'This call is required by the Windows Form Designer.
        _refs = refs
        atd = testData
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        _dcGraphs = New DCGraphs(_refs)
        _chartingRef = _refs.getComponentRef("Charting")
    End Sub

#Region " Menu items "
    Private Sub showInClipBoardMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub closeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub closeAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Set before closing so that Form_Closed also releases the other child forms.
        atd.com.CloseAll = True
        Me.Close()
    End Sub
    Private Sub SaveTestDataMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveTestData()
    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub
    Private Sub saveChartDataAsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            saveRawDataAsXLS()
        Catch eT As Exception
            Throw eT
        End Try
    End Sub
    Private Sub saveRawDataAsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

        Catch eT As Exception
            Throw eT
        End Try
    End Sub
    ''' <summary>
    ''' Builds a spreadsheet from the primary and secondary chart groups' series and writes it to
    ''' the file the user picks. Nothing is written if the dialog is cancelled.
    ''' </summary>
    Private Sub saveRawDataAsXLS()
        Try
            Dim fpSpread As New FarPoint.Win.Spread.FpSpread()
            Dim fileDialog As New SaveFileDialog()

            fileDialog.DefaultExt = "xml"
            fileDialog.CheckFileExists = False
            fileDialog.InitialDirectory = UI.GetFileSaveLocation()
            fileDialog.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            fileDialog.Title = MultiLang.Translate("Save Data")
            fileDialog.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"

            If (fileDialog.ShowDialog() = DialogResult.OK) Then

                UI.UpdateDefaultSaveLocation(fileDialog.FileName)
                UI.activeSelection.testHistory.asset_org_site = atd.com.m_AssetOrgSite
                UI.activeSelection.testHistory.asset_UUID = atd.com.m_AssetUUID
                ExportToExcel.SaveChartDataToExcel(atd, Text, fpSpread,
                                                    Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Prm).ChartData.SeriesList, 0, 2,
                                                    Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Sec).ChartData.SeriesList, 0, 1)

                ' Only a False result from SaveExcel shows a message; an exception anywhere in the
                ' export reaches the Catch below and is dropped without one.
                If Not fpSpread.SaveExcel(fileDialog.FileName) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel?"))
                End If
            End If
        Catch ex As Exception
            Return
        End Try
    End Sub
    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim setFileName As String = Text

            ' A title such as "A | B" gives "B" as the suggested file name; any other number of
            ' bars keeps the full title.
            Dim parts As String() = setFileName.Split(New Char() {"|"})
            If (parts.Length = 2) Then
                setFileName = parts(1).Trim()
            End If

            _chartingRef.saveChartToFileDialog(Me.chart, setFileName)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Print(True)
    End Sub
    Private Sub saveAsExcelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Close_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim objMessaging As Object, msg As New methodInterfaceObjects.composeDiagnosticMsg
        Try
            objMessaging = UI.getComponentRef("Messaging")
            msg.AssetOrgSite = atd.com.m_AssetOrgSite
            msg.MsgTypeId = 1
            msg.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            msg.TestTypeID = CInt(atd.com.m_TestTypeId)
            msg.AssetName = atd.com.m_AssetName
            msg.AssetUUID = atd.com.m_AssetUUID

            objMessaging.methodInterface("composeDiagnosticMsg", msg)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' show corrections form and pass reference
            Dim CorrectionsDialog As New FormCorrectionsDialog(_refs, Me)
            CorrectionsDialog.SetActiveTestData = atd
            CorrectionsDialog.SetParentForm = Me
            CorrectionsDialog.setUiRef(UI)
            CorrectionsDialog.SetAssemblyLocation = assemblyLocation
            CorrectionsDialog.FormInitialize()
            CorrectionsDialog.StartPosition = FormStartPosition.CenterParent
            CorrectionsDialog.ShowDialog(Me)
            CorrectionsDialog.Dispose()
        End If
    End Sub
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdatePower(atd, 2)

        ' After the display is updated from corrected data, the test data is flagged as not saved.
        FormControlSharedMethods.setDataSaved(atd, False)

    End Sub

    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If menuitem.Checked = True Then
                menuitem.Checked = False
            Else
                menuitem.Checked = True
            End If
        End With
    End Sub

#End Region

#Region " Interface implementation as ITestForms "
    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            Me.assemblyLocation = Value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
    End Sub

    Public WriteOnly Property setReportRef()
        Set(ByVal Value)
        End Set
    End Property
    '  DO NOT TRY TO CHANGE THE  SET - GET to AUTO 
    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return Me.atd
        End Get
        Set(value As ZenroLin.belmemex.emax.ActiveTestData)
            Me.atd = value
        End Set
    End Property

    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' used by color change to identify which form is active and needs thick border color
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' when a user selects a window they wish to have on top, send it to the right procedure
        SendFormToFront(atd, sender.text)
    End Sub
    ''' <summary>
    ''' The menu item's Text is the key in both paths: it finds the open form to close, or looks up
    ''' the short name used to create one.
    ''' </summary>
    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '  handle adding form name to menu so you can unload, hide, show forms
        '  when a user selects a form control button that is checked
        '  checked means windows form is visible
        '  unchecked means windows form is not visible

        If sender.checked Then
            ' valid when checked
            ' next line has been tested, careful when changing UI.____
            Dim t = FormControlSharedMethods.GetFormObjectFromFormList(sender.Text, atd)
            If Not t Is Nothing Then
                t.Close()
            End If
        Else
            Dim shortName As String = FormControlSharedMethods.GetNameFromXML(sender.text, atd)
            Dim form = FormInitializer.InitForm(atd, shortName)
            If Not form Is Nothing Then
                form.show()
                UI.refresh()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs on every close path, but children are released only when closeAllMenu has set CloseAll
    ''' first.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' This handles the Red X on the form.
        If atd.com.CloseAll = True Then FormControlSharedMethods.ReleaseChildren(atd)
    End Sub
#End Region
    ''' <summary>
    ''' Any exception here is swallowed and not reported.
    ''' </summary>
    Public Sub UpdateAssetHealth(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal HealthName As String, ByVal HealthRGBColor As String, ByVal HealthLevelID As String)
        Try
            ' An unchanged health level returns before the asset check, so a repeated notice
            ' redraws nothing.
            If atd.com.m_HealthLevelID = HealthLevelID Then Return
            ' Only a notice for this form's own asset, matched on both UUID and org site, is
            ' applied.
            If atd.com.m_AssetUUID = asset_UUID And atd.com.m_AssetOrgSite = asset_org_site Then
                atd.com.m_HealthLevelID = HealthLevelID
                atd.com.m_HealthName = HealthName
                atd.com.m_HealthColor = General.convertRGBStringToInteger(HealthRGBColor)
                UpdatehealthLevel(atd, False, HealthName, HealthRGBColor)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub showForm()
        MyBase.Show()
    End Sub

    ' initialize the form with the data saved in the form object
    Public Function FormInitialize() As Boolean
        Try
            Spreads.defaultGridSetup(gridRMSData, FarPoint.Win.Spread.OperationMode.ReadOnly)

            ' Builds the series in both the chart and the legend. The SeriesList indexes below
            ' depend on the order it adds them: 0 and 1 in the primary group, 0 in the secondary
            ' group.
            _dcGraphs.PowerTimeDomain(chart, ChartLegend, atd)

            ' set the references to the chart's chartdata series for easier access when toggling the display properties
            ' chart
            ' current plot
            cLine_I1 = Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Prm).ChartData.SeriesList(0)
            cLine_I2 = Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Prm).ChartData.SeriesList(1)

            ' voltage plot
            cLine_V1 = Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Sec).ChartData.SeriesList(0)

            ' legend
            ' current plot
            cLineLegend_I1 = Me.ChartLegend.ChartGroups.Item(atd.power.TD.chGroup_Prm).ChartData.SeriesList(0)
            cLineLegend_I2 = Me.ChartLegend.ChartGroups.Item(atd.power.TD.chGroup_Prm).ChartData.SeriesList(1)

            ' voltage plot
            cLineLegend_V1 = Me.ChartLegend.ChartGroups.Item(atd.power.TD.chGroup_Sec).ChartData.SeriesList(0)

            ' setup the chkbox
            chkI1.Checked = True
            ' These assignments fire CheckedChanged, because the boxes start unchecked from the
            ' designer. ChgSeriesStatus then writes to the series and legend references, so those
            ' references must be assigned above before any box is set.
            chkI2.Checked = True
            chkV1.Checked = True

            ' Populate the scale box
            cboScale.Items.Add(MultiLang.Translate("Full"))
            ' Index 0 is the full view and index i shows a factor of 2^i, so indexes 1 to 7 cover
            ' 2 to 128; for example, index 3 is X 8. The handlers and ScaleIndex use the index,
            ' not the text.
            For i As Integer = 1 To 7
                ' fill the cbo box 1...2,4,8,16,32,...
                cboScale.Items.Add(MultiLang.Translate("X ") & Str(2 ^ i))
            Next i
            ' isFormInitialize is still False here, so this SelectedIndexChanged skips ChartZoom.
            ' The slider is set up by the explicit SetSlider call that follows.
            cboScale.SelectedIndex = 0

            ' Set scroll bars for data
            _chartingRef.SetSlider(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            ' set values for rms and avg
            InitgridRMSData()

            ' Initialize resize to vertical scroll bar
            PanelRightVScrollOn = 0
            PanelBottomVScrollOn = 0
            ' add the probe id to the display
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.power.ProbeSetting), Nothing)

            ' Make dataset and fill it with info and data
            atd.power.TD.dsChartXML = New DataSet("powerSpectrum")
            ' A new dataset replaces any earlier one each time the form is initialized;
            ' DisplayChanged only edits it afterwards.
            _chartingRef.CreateChartDataSet(atd.power.TD.dsChartXML)
            ' Runs after the probe label is set, because the label text goes into the chart info.
            AddChartInfo()

            ' initialization done ok
            isFormInitialize = True
            MultiLang.TranslateSpreadSheet(gridRMSData)

            FormId = atd.power.TD.FormID(CInt(atd.com.m_TestTypeId))

            ' Unless graph-only is already checked, this hides the bottom panel and shrinks the
            ' form by its height, so the form opens showing the graph only.
            MenuShowGraphOnly()
            Return True
        Catch eT As Exception
            Throw eT
        End Try
    End Function


    ' refresh/redraw display
    Public Sub DisplayChanged()
        ' use in conjuction with Display Form
        Try
            ' graph the results
            _dcGraphs.PowerTimeDomain(Me.chart, Me.ChartLegend, atd)

            ' set the references to the chart's chartdata for easier access
            ' chart
            ' current plot
            cLine_I1 = Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Prm).ChartData.SeriesList(0)
            cLine_I2 = Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Prm).ChartData.SeriesList(1)

            ' voltage plot
            cLine_V1 = Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Sec).ChartData.SeriesList(0)

            ' legend
            ' current plot
            cLineLegend_I1 = Me.ChartLegend.ChartGroups.Item(atd.power.TD.chGroup_Prm).ChartData.SeriesList(0)
            cLineLegend_I2 = Me.ChartLegend.ChartGroups.Item(atd.power.TD.chGroup_Prm).ChartData.SeriesList(1)

            ' voltage plot
            cLineLegend_V1 = Me.ChartLegend.ChartGroups.Item(atd.power.TD.chGroup_Sec).ChartData.SeriesList(0)

            ' The chart was rebuilt above while the boxes kept their state, and an unchanged box
            ' raises no CheckedChanged. The current check state is pushed onto the new series and
            ' legend entries here instead.
            setLinesToShow()

            ' Set scroll bars for data
            cboScale.SelectedIndex = 0
            ' With isFormInitialize True, resetting the index to 0 above zooms out through the
            ' handler only when the index actually changed. SetSlider is called either way.
            _chartingRef.SetSlider(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            ' show values for rms and avg
            InitgridRMSData()

            ' add the probe id to the display
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.power.ProbeSetting), Nothing)

            ' Make dataset and fill it with info and data
            _chartingRef.EditChartInfo(atd.power.TD.dsChartXML, "", lblValProbeSetting.Text, "", True)
        Catch
        End Try
    End Sub

#Region " Chart buttons, PhaseSelection, and chkbox display control "
    ''' <summary>
    ''' Applies each box's current state to its series and toggle buttons without changing the box.
    ''' ChgSeriesStatus reads Checked rather than flipping it, so calling it again gives the same
    ''' result.
    ''' </summary>
    Private Sub setLinesToShow()
        ' which check boxes are enabled/disabled depend on the status of other checkboxes.
        ' example 1: if I1 is checked on, then the user can uncheck I1 but not both
        Dim boxes As CheckBox() = {chkI1, chkI2, chkV1}
        Dim i As Short
        For i = 0 To boxes.GetUpperBound(0)
            ChgSeriesStatus(boxes(i))
            ChgSeriesStatus(boxes(i))
        Next
    End Sub

    ' Draw a trace based on the scale selected by user.
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        ' Events raised while the form is being filled, such as the first SelectedIndex
        ' assignment, are ignored until FormInitialize sets this flag.
        If isFormInitialize Then
            _chartingRef.ChartZoom(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Prm), cboScale.SelectedIndex, Me.ScrollHChart)
            atd.power.TD.ScaleIndex = CShort(sender.SelectedIndex)
        End If
    End Sub
    Private Sub ScrollHChart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If isFormInitialize Then
            _chartingRef.SliderScroll(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Prm), Me.ScrollHChart)
        End If
    End Sub
    ' toggle buttons to turn I
    Private Sub cmdToggleIOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleIOff.Click
        PhaseSelection(sender)
    End Sub
    Private Sub cmdToggleIOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleIOn.Click
        PhaseSelection(sender)
    End Sub
    Private Sub cmdToggleVOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleVOff.Click
        PhaseSelection(sender)
    End Sub
    Private Sub cmdToggleVOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleVOn.Click
        PhaseSelection(sender)
    End Sub
    ' voltage 2 voltage difference
    Private Sub cmdToggleVVOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    ' voltage 2 voltage difference
    Private Sub cmdToggleVVOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    ' phase toggling
    Private Sub cmdTogglePhase1Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase1Off.Click
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase1On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase1On.Click
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase2Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase2Off.Click
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase2On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase2On.Click
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase3Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase3On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub

    ' check box status controls series
    Private Sub chkI3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' graph current 3
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI1.CheckedChanged
        ' graph current 1
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI2.CheckedChanged
        ' graph Current 2
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkV1.CheckedChanged
        ' graph voltage 1
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkV2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' graph voltage 2
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkV3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' graph voltage 3
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkV12_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' toggle voltage difference plot
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkV23_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' toggle voltage difference plot
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkV13_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' toggle voltage difference plot
        ChgSeriesStatus(sender)
    End Sub

    ' check box status toggle both current and voltage
    Private Sub PhaseSelection(ByVal c As Control)
        Dim onOrOff As Boolean = True
        Dim ctlName As String
        ' Any control whose name contains "off", in any case, turns its boxes off; every other
        ' name turns them on. Setting a box to the value it already has raises no CheckedChanged,
        ' so no series or button changes then.
        If c.Name.ToLower.Contains("off") Then onOrOff = False
        ctlName = c.Name
        Select Case ctlName
            Case "cmdToggleIOff", "cmdToggleIOn"
                chkI1.Checked = onOrOff
                chkI2.Checked = onOrOff
            Case "cmdToggleVOff", "cmdToggleVOn"
                chkV1.Checked = onOrOff
            Case "cmdToggleVVOff", "cmdToggleVVOn"

            Case "cmdTogglePhase1Off", "cmdTogglePhase1On"
                chkI1.Checked = onOrOff
                chkV1.Checked = onOrOff
            Case "cmdTogglePhase2Off", "cmdTogglePhase2On"
                chkI2.Checked = onOrOff
            Case "cmdTogglePhase3Off", "cmdTogglePhase3On"

        End Select

    End Sub

    ' Change the display of the series and then the check box
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        Dim id As Integer = -1
        Dim checked As Boolean = c.Checked
        Dim showDisplay As SeriesDisplayEnum = SeriesDisplayEnum.Hidden
        If checked Then showDisplay = SeriesDisplayEnum.Show

        ' chart series
        ' legend series
        Select Case c.Name
            ' The chart series is hidden rather than removed, and the legend series only drops its
            ' legend entry, so both keep their place in their SeriesList.
            Case "chkI1"
                Me.cLine_I1.Display = showDisplay
                Me.cLineLegend_I1.LegendEntry = checked
            Case "chkI2"
                Me.cLine_I2.Display = showDisplay
                Me.cLineLegend_I2.LegendEntry = checked
            Case "chkV1"
                Me.cLine_V1.Display = showDisplay
                Me.cLineLegend_V1.LegendEntry = checked
            ' Names with no series here return before the toggle buttons are updated.
            Case Else
                Return
        End Select
        cmdButtonDisplay(c.Name)
    End Sub
    ' which toggle buttons are enabled/disabled depends on the status of the chkbox for that phase
    Private Sub cmdButtonDisplay(ByVal name As String)
        ' Each Off and On button pair follows its boxes: all checked enables only Off, none
        ' checked enables only On, and a mix enables both.
        Dim phaseTally As Integer
        Dim obj As String = "On"

        Select Case name
            Case "chkI1", "chkI2"
                ' phase1 is enabled if both on and  disable when all off
                phaseTally = Val(chkI1.Checked) + Val(chkI2.Checked)
                ' The tally relies on a checked box counting as -1 and an unchecked one as 0, so
                ' -2 means both current boxes are checked, 0 means neither, and -1 means exactly
                ' one is.
                If phaseTally = -2 Then
                    ' both checkboxes are checked
                    Me.cmdToggleIOff.Enabled = True
                    Me.cmdToggleIOn.Enabled = False
                ElseIf phaseTally = 0 Then
                    ' both checkboxes are unchecked
                    Me.cmdToggleIOff.Enabled = False
                    Me.cmdToggleIOn.Enabled = True
                Else
                    ' n.b only works when check = -1, if you do not enable
                    ' both buttons when chk=-1 then after chk=-1 if you then 
                    ' click on the checkbox which sets chk =0 which then triggers
                    ' this event and "both buttons" don't get enabled
                    Me.cmdToggleIOff.Enabled = True
                    Me.cmdToggleIOn.Enabled = True
                End If
            Case "chkV1"
                phaseTally = Val(chkV1.Checked)
                If phaseTally = -1 Then
                    ' both checkboxes are checked
                    Me.cmdToggleVOff.Enabled = True
                    Me.cmdToggleVOn.Enabled = False
                ElseIf phaseTally = 0 Then
                    ' both checkboxes are unchecked
                    Me.cmdToggleVOff.Enabled = False
                    Me.cmdToggleVOn.Enabled = True
                Else
                    ' n.b only works when check = -1, if you do not enable
                    ' both buttons when chk=-1 then after chk=-1 if you then 
                    ' click on the checkbox which sets chk =0 which then triggers
                    ' this event and "both buttons" don't get enabled
                    Me.cmdToggleVOff.Enabled = True
                    Me.cmdToggleVOn.Enabled = True
                End If
        End Select

        obj = "On"
        Select Case name
            Case "chkI1", "chkV1"
                ' phase1 is enabled if both on and  disable when all off
                phaseTally = Val(chkI1.Checked) + Val(chkV1.Checked)
                If phaseTally = -2 Then
                    ' both checkboxes are checked
                    Me.cmdTogglePhase1Off.Enabled = True
                    Me.cmdTogglePhase1On.Enabled = False
                ElseIf phaseTally = 0 Then
                    ' both checkboxes are unchecked
                    Me.cmdTogglePhase1Off.Enabled = False
                    Me.cmdTogglePhase1On.Enabled = True
                Else
                    ' n.b only works when check = -1, if you do not enable
                    ' both buttons when chk=-1 then after chk=-1 if you then 
                    ' click on the checkbox which sets chk =0 which then triggers
                    ' this event and "both buttons" don't get enabled
                    Me.cmdTogglePhase1Off.Enabled = True
                    Me.cmdTogglePhase1On.Enabled = True
                End If
            Case "chkI2"
                ' phase1 is enabled if both on and  disable when all off
                phaseTally = Val(chkI2.Checked)
                If phaseTally = -1 Then
                    ' both checkboxes are checked
                    Me.cmdTogglePhase2Off.Enabled = True
                    Me.cmdTogglePhase2On.Enabled = False
                ElseIf phaseTally = 0 Then
                    ' both checkboxes are unchecked
                    Me.cmdTogglePhase2Off.Enabled = False
                    Me.cmdTogglePhase2On.Enabled = True
                Else
                    ' n.b only works when check = -1, if you do not enable
                    ' both buttons when chk=-1 then after chk=-1 if you then 
                    ' click on the checkbox which sets chk =0 which then triggers
                    ' this event and "both buttons" don't get enabled
                    Me.cmdTogglePhase2Off.Enabled = True
                    Me.cmdTogglePhase2On.Enabled = True
                End If
        End Select

        Select Case name
            Case "chkI2", "chkV2", "chkV23", "chkI3", "chkV3", "chkV13"
                Dim yMinMax As C1.Win.C1Chart.ChartData = Me.chart.ChartGroups.Item(atd.power.TD.chGroup_Sec).ChartData
                Dim min, max As Single

                GetMinMaxY(yMinMax, max, min)
                ' Both bounds left at zero are read as no secondary series being shown, and the
                ' axis is left as it is.
                If min = 0 And max = 0 Then
                    ' no series displayed, do nothing
                Else
                    _chartingRef.CenterAxisOnZero(Me.chart.ChartArea.AxisY2, max, min)
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Only series with Display set to Show take part; with none shown, both bounds stay 0.
    ''' </summary>
    Private Sub GetMinMaxY(ByRef cd As ChartData, ByRef max As Single, ByRef min As Single)
        min = 0.0 : max = 0.0
        Dim I As Short
        For I = 0 To cd.SeriesList.Count - 1
            If cd.SeriesList(I).Display = SeriesDisplayEnum.Show Then
                If max = 0.0 Then
                    max = CType(cd.SeriesList(I).MaxY, Single)
                ElseIf max < cd.SeriesList(I).MaxY Then
                    max = cd.SeriesList(I).MaxY
                End If
                If min = 0.0 Then
                    min = CType(cd.SeriesList(I).MinY, Single)
                ElseIf min > cd.SeriesList(I).MinY Then
                    min = cd.SeriesList(I).MinY
                End If
            End If
        Next I
    End Sub
#End Region

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Row 0 holds the RMS and Avg. headings and column 0 the signal names, both from the designer.
    ''' Rows 1 to 4 are Current 1, Current 2, Voltage 1 and Differential Current; column 1 is RMS
    ''' and column 2 is average.
    ''' </summary>
    Private Sub InitgridRMSData()
        Dim RMSsheet As FarPoint.Win.Spread.SheetView = gridRMSData.ActiveSheet

        ' Fill in RMS values with formatting
        RMSsheet.Cells(1, 1).Text = Format(atd.power.TD.m_CurrentTotRMS1(atd.com.vType), "#.00")
        ' "#.00" keeps two decimals with no forced leading digit; for example, 12.3 gives "12.30"
        ' and 0.456 gives ".46".
        RMSsheet.Cells(2, 1).Text = Format(atd.power.TD.m_CurrentTotRMS2(atd.com.vType), "#.00")
        RMSsheet.Cells(3, 1).Text = Format(atd.power.TD.m_VoltLtNTotRMS1(atd.com.vType), "#.00")

        RMSsheet.Cells(3, 0).Text = ""
        RMSsheet.Cells(3, 1).Text = ""
        RMSsheet.Cells(3, 2).Text = ""
        RMSsheet.Cells(4, 1).Text = Format(atd.power.DifferentialCurrent, "#.00")
        ' Fill in average values with formatting
        RMSsheet.Cells(1, 2).Text = Format(atd.power.ChannelAverages(1), "#.00")
        RMSsheet.Cells(2, 2).Text = Format(atd.power.ChannelAverages(3), "#.00")
        RMSsheet.Cells(4, 2).Text = "--"
    End Sub

    ' Rightpanel resize bug work around
    ' ensures all the controls are showing, and controls in the scroll bar aread when the panel window is too small
    Private Sub PanelRight_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ChangingPanelRightSize = True Then Exit Sub
    End Sub
    ' Bottom Resize work around 
    Private Sub PanelBottom_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelBottom.Resize
        If ChangingPanelBottomSize = True Then Exit Sub
        CheckpanelbottomSize()
    End Sub

    ''' <summary>
    ''' Turns AutoScroll on the bottom panel on when its controls' combined width does not fit, and
    ''' off again once it does. The panel grows by 18 pixels when scrolling turns on and shrinks by
    ''' 18 when it turns off, so the two steps cancel out.
    ''' </summary>
    Private Sub CheckpanelbottomSize()
        Dim PanelBottomSize As Integer
        Dim CurrWidth As Integer
        Dim TotControlWidth As Integer
        Dim I As Integer
        Dim NumCtl As Integer
        Try

            ' Resize bottom and right panels if necesssary
            CurrWidth = 0 : TotControlWidth = 0
            NumCtl = PanelBottom.Controls.Count
            For I = 0 To NumCtl - 1
                TotControlWidth = TotControlWidth + PanelBottom.Controls(I).Width
            Next I
            CurrWidth = PanelBottom.Width - PanelBottom.DockPadding.Left - PanelBottom.DockPadding.Right - 1
            ' No branch matches until FormInitialize moves the state from 2 to 0; after that, 1
            ' means scrolling is on. For example, with controls totalling 600, a width of 600
            ' turns scrolling on and 601 turns it off.
            If CurrWidth - 1 < TotControlWidth And PanelBottomVScrollOn = 0 Then
                PanelBottomVScrollOn = 1
                PanelBottomSize = PanelBottom.Height + 18
                PanelBottom.AutoScroll = True
                ' Raised before the Height change below, since that change fires Resize again and
                ' the handler must exit instead of re-running this check.
                ChangingPanelBottomSize = True
            ElseIf CurrWidth > TotControlWidth And PanelBottomVScrollOn = 1 Then
                PanelBottomVScrollOn = 0
                PanelBottomSize = PanelBottom.Height - 18
                PanelBottom.AutoScroll = False
                ChangingPanelBottomSize = True
            End If

            If ChangingPanelBottomSize = True Then
                PanelBottom.Height = PanelBottomSize
                ChangingPanelBottomSize = False
            End If

        Catch eT As Exception
            Throw eT
        End Try
    End Sub

    ' Chart data set functions
    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.power.TD.dsChartXML, "", lblValProbeSetting.Text, "", True)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Index 0 (Full) stores an empty scale; any other index stores the selected item. A missing
    ''' dataset or table is caught and ignored.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Try
            Dim dt As DataTable = atd.power.TD.dsChartXML.Tables("GraphInfo")
            ' updating these values
            If cboScale.SelectedIndex = 0 Then
                dt.Rows(0).Item("Scale") = ""
            Else
                dt.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If
        Catch
            ' In the event the dataset was not initialized or any other problem
        End Try
    End Sub

#Region "  interface implementation for IFormStackable "
    Public Sub AddContextMenus()
        Try
            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True

            ' Assigning to the WithEvents field hooks showGraphMenu_Popup to this new menu.
            showGraphMenu = New ContextMenu()
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)

            Me.ContextMenu = showGraphMenu

        Catch eT As Exception
            Throw eT
        End Try
    End Sub

    Public Overrides Sub MenuShowAll()
        ' Returning when already set keeps a repeated call from adding the panel height a second
        ' time.
        If ctxtMenuShowAll.Checked Then Return
        PanelBottom.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Width = Width
        ' Growing the form by the panel's height leaves the chart area the size it had before.
        Me.Height = Me.Height + PanelBottom.Height
    End Sub
    Public Overrides Sub MenuShowGraphOnly()
        ' Returning when already set keeps a repeated call from taking the panel height off twice.
        If ctxtMenuShowGraphOnly.Checked Then Return
        PanelBottom.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Width = Width
        Me.Height = Me.Height - PanelBottom.Height
    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub
    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
        BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
        BringToFront()
    End Sub

    Private Sub chart_MouseMove(sender As Object, e As MouseEventArgs) Handles chart.MouseMove
        'Drag drop
        If e.Button = MouseButtons.Left Then
            ' Dragging starts while the left button is held, either with Ctrl down anywhere on the
            ' chart or with the pointer in the chart area region. VB's Or evaluates both sides, so
            ' the region lookup runs on every left-button move.
            If Control.ModifierKeys = Keys.Control Or chart.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.ChartArea Then
                'move the selected control, raise event.
                FormControlSharedMethods.PerformChartDoDragDrop(atd, chart, atd.power.TD.FormID(CInt(atd.com.m_TestTypeId)), atd.power.TD.FormID(CInt(atd.com.m_TestTypeId)), cboScale.SelectedIndex, Me)
            End If
        End If

    End Sub
#End Region
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        Return True

    End Function

    Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
        Close()
    End Sub

    Public Overloads Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
        MyBase.Show()
    End Sub
End Class
