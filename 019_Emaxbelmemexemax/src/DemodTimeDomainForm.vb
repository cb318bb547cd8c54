' Shows the demodulated time-domain chart for one set of active test data. The user can zoom and
' scroll its X axis, toggle patterns and markers, export the series or a bitmap, open corrections
' or a diagnostic message, and drag the chart elsewhere. After construction the caller sets
' setLocation and setReportRef, then calls FormInitialize. FormInitialize draws the chart, fills
' the zoom list, positions the slider and builds the dsChartXML dataset from chart, report and
' graph info. Then it raises isFormInitialize, which the scroll and zoom handlers wait on. State
' is shared through atd: the primary chart group index, ScaleIndex, the dataset, and the CloseAll
' flag read when the form closes.
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports ZenroLin
Imports belmemex.util

''' <summary> 
''' Demodulation time domain form
''' </summary>

Public Class DemodTimeDomainForm
	Inherits ClsFormControlUtil
    Implements ISaveTestData
    Implements ZenroLin.Simplified.IFormStackable

    ''' <summary>
    ''' Stays False until FormInitialize has finished, so the scroll and zoom handlers ignore events
    ''' raised while the controls are still being filled.
    ''' </summary>
    Public isFormInitialize As Boolean
    Private _refs As ReferenceObjects
    Private _demodGraphs As DemodGraphs
    ''' <summary>
    ''' Declared without a type, so it is an Object and is set only through setpdoRef.
    ''' </summary>
    Private Pdo
    ''' <summary>
    ''' Late-bound report component; getReportLabelDef must return a DataSet holding the
    ''' DataAnalysis_Header and DataAnalysis_Report tables used below.
    ''' </summary>
    Private Report As Object
    ''' <summary>
    ''' Charting component fetched by name in the constructor; every call on it is late-bound, so a
    ''' wrong method name or argument only fails at run time.
    ''' </summary>
    Private _chartingRef As Object
    ''' <summary>
    ''' Passed to ReportTitle.Generate and to the corrections dialog, so it must be set before
    ''' FormInitialize or a correction.
    ''' </summary>
    Friend assemblyLocation As String

    Public SaveTestDataMenu As System.Windows.Forms.ToolStripMenuItem
    Public SaveChangedDataMenu As System.Windows.Forms.ToolStripMenuItem
    Private ShowPatternsMenu As System.Windows.Forms.ToolStripMenuItem
    Private ShowMarkersMenu As System.Windows.Forms.ToolStripMenuItem
    Private menuBar As System.Windows.Forms.MenuStrip = New System.Windows.Forms.MenuStrip

    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Declared WithEvents, so the ContextMenu created in AddContextMenus is hooked to
    ''' showGraphMenu_Popup when it is assigned.
    ''' </summary>
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' This item and ctxtMenuShowAll work as a radio pair: MenuShowAll and MenuShowGraphOnly always
    ''' check one and clear the other.
    ''' </summary>
    Public WithEvents ctxtMenuShowGraphOnly As System.Windows.Forms.MenuItem = New MenuItem
    Public WithEvents ctxtMenuShowAll As System.Windows.Forms.MenuItem = New MenuItem

    '**********************************************************************
    ' Route references down to the level they are needed
    '**********************************************************************
    Private ReadOnly Property UI() As Object
        Get
            ' The UI object is late-bound, so every member used through this property is resolved
            ' at run time.
            Return _refs.UI
        End Get
    End Property

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="refs">References to other commonly used objects and components</param>
    Public Sub New(ByRef testData As ZenroLin.belmemex.emax.ActiveTestData, ByRef refs As ReferenceObjects)
        ' The base form utility receives the same references before any field here is set.
        MyBase.New(refs)

        ' Initialize the FORM level variables
        _refs = refs

        ' atd is the test data that every handler reads; it can later be replaced through
        ' ActiveTestData.
        atd = testData

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.

        _demodGraphs = New DemodGraphs(_refs)
        ' Looked up once here and reused by every chart operation in the form.
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub


    ''' <summary>
    ''' Write-only; the value is read by AddReportInfo for the report titles and handed to the
    ''' corrections dialog.
    ''' </summary>
    WriteOnly Property setLocation As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdoObject As Object)
        Pdo = pdoObject
    End Sub

    ''' <summary>
    ''' Must be set before FormInitialize, since AddReportInfo and AddGraphInfo call
    ''' getReportLabelDef on it.
    ''' </summary>
    Public WriteOnly Property setReportRef As Object
        Set(value As Object)
            Report = value
        End Set
    End Property


    Public Property ActiveTestData As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = Value
        End Set
    End Property

    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        ' The selected form is this one, by its hash code (the colour change marks the active form).
        UI.openFormData.selectedForm = GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveTestData()
    End Sub

    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    ''' <summary>
    ''' Copies the series of the primary chart group into an off-screen spreadsheet and saves that
    ''' as an Excel file at the chosen path. The file name defaults to "data_" followed by the
    ''' current time as yyyyMMddHHmmss.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(sender As Object, e As EventArgs)
        Try
            Dim spdChartData As New FpSpread 'to display chart data to export to excel
            Dim sfd As New SaveFileDialog
            sfd.DefaultExt = "xml"
            sfd.CheckFileExists = False
            sfd.InitialDirectory = UI.GetFileSaveLocation
            sfd.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            sfd.Title = MultiLang.Translate("Save Data")
            sfd.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"

            If sfd.ShowDialog() = DialogResult.OK Then
                ' The chosen path is remembered before export, so the next dialog opens in the
                ' same folder even if the save fails.
                UI.UpdateDefaultSaveLocation(sfd.FileName)
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, spdChartData, chart.ChartGroups(atd.demod.TD.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)

                ' A failed save is reported to the user but is not raised as an exception.
                If spdChartData.SaveExcel(sfd.FileName) = False Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
            End If
        Catch ex As Exception

            Throw ex
        End Try
    End Sub

    Private Sub Close_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub


    Private Sub Save_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub


    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(True)
    End Sub

    Private Sub print(ByVal IsPreview As Boolean)

    End Sub


    Private Sub Results_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub


    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim strTitle As String = Me.Text
            ' A title of the form "Demod | Time Domain" splits into two parts, so "Time Domain"
            ' becomes the bitmap title. A title with no bar, or with more than one, is used whole.
            Dim arrTitle As String() = strTitle.Split("|"c)
            If arrTitle.Length = 2 Then
                strTitle = arrTitle(1).Trim()
            End If
            _chartingRef.saveChartToFileDialog(chart, strTitle)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub


    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The flag makes Form_Closed release the child forms of this test data after this form
        ' closes.
        atd.com.CloseAll = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sends the asset and test identifiers of the current test to the Messaging component's
    ''' composeDiagnosticMsg. Every value is converted to text, and the message type is fixed at
    ''' "1".
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim m
        Dim msgData As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg

        Try
            m = UI.getComponentRef("Messaging")

            msgData.AssetOrgSite = atd.com.m_AssetOrgSite
            msgData.MsgTypeId = CStr(1)
            msgData.BelmemexAssetSectionId = CStr(atd.com.m_BelmemexAssetSectionId)
            ' Passing through CInt first makes the test type id go out as whole-number text.
            msgData.TestTypeID = CStr(CInt(atd.com.m_TestTypeId))
            msgData.AssetName = atd.com.m_AssetName
            msgData.AssetUUID = atd.com.m_AssetUUID

            m.methodInterface("composeDiagnosticMsg", msgData)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        ' For tech type id 9 the dialog is not offered and only an information box is shown.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The dialog receives this form as ISaveTestData so it can save through it. It is
            ' shown modally and disposed once it returns.
            Dim formCorrect As FormCorrectionsDialog = New FormCorrectionsDialog(_refs, DirectCast(Me, ISaveTestData))
            formCorrect.SetActiveTestData = atd
            formCorrect.SetParentForm = Me
            formCorrect.setUiRef(UI)
            formCorrect.SetAssemblyLocation = assemblyLocation
            formCorrect.FormInitialize()
            formCorrect.StartPosition = FormStartPosition.CenterParent
            formCorrect.ShowDialog(Me)
            formCorrect.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Public so other code can mark the test data as unsaved after a correction changes what is
    ''' displayed.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        Call setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' Flips the Checked state, the same as setting Checked to Not Checked.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As System.Windows.Forms.ToolStripMenuItem)
        With menuitem
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub
    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)
        ' The chart and its legend get the same setting so their series styles stay matched.
        _chartingRef.SetPatternUse(chart, atd.demod.TD.chGroup_Prm, 0, 1, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(Me.ChartLegend, atd.demod.TD.chGroup_Prm, 0, 1, ShowPatternsMenu.Checked)
        chart.Refresh()
        Me.ChartLegend.Refresh()
    End Sub

    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.demod.TD.chGroup_Prm, 0, 1, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(Me.ChartLegend, atd.demod.TD.chGroup_Prm, 0, 1, ShowMarkersMenu.Checked)
        chart.Refresh()
        Me.ChartLegend.Refresh()
    End Sub

    ''' <summary>
    ''' on windows menu click set this form to focus
    ''' </summary>
    ''' <param name="sender">object</param>
    ''' <param name="e">EventArgs</param>
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The clicked window menu item's text identifies which form of this test data to bring
        ' forward.
        SendFormToFront(atd, sender.text)

    End Sub

    ''' <summary>
    ''' click cascade, close all or show all
    ''' </summary>
    ''' <param name="sender">object</param>
    ''' <param name="e">EventArgs</param>
    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

    Private Sub Form_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Children are released only when the close came from closeAllMenu; an ordinary close
        ' leaves them open.
        If atd.com.CloseAll Then
            Call FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub


    ''' <summary>
    ''' Show the forms to the screen
    ''' </summary>
    Public Sub showForm()
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' Populate the form information 
    ''' </summary>
    Public Function FormInitialize() As Boolean

        Try

            ' The chart is drawn first because the slider, zoom and dataset steps below all use
            ' its primary chart group.
            _demodGraphs.TimeDomain(chart, ChartLegend, atd)

            ' Populate combo box with zoom factors
            Me.cboScale.Items.Add(MultiLang.Translate("Full"))
            ' Index 0 is "Full" and index n reads "x 2^n". For example, index 3 shows "x 8", and
            ' the last index, 7, shows "x 128". The selected index is what SetSlider and ChartZoom
            ' receive.
            For iCnt As Integer = 1 To 7
                Me.cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, iCnt)))
            Next
            ' This raises SelectedIndexChanged, but the handler returns because isFormInitialize
            ' is still False.
            Me.cboScale.SelectedIndex = 0

            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CType(atd.demod.ProbeSetting, Short), Nothing)

            ' Initialize dataset to save chart
            atd.demod.TD.dsChartXML = New DataSet("DemodTD")
            _chartingRef.CreateChartDataSet(atd.demod.TD.dsChartXML)

            ' Add chart, report info to dataset
            AddChartInfo()
            AddReportInfo()
            AddGraphInfo()

            isFormInitialize = True

            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            ' The form id depends on the test type of the loaded test.
            FormId = atd.demod.TD.FormID(CInt(atd.com.m_TestTypeId))

            ' The context items start unchecked or with Show All checked, so this call switches
            ' the form to graph-only view.
            MenuShowGraphOnly()


            Return True

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Adds one row per header field. Each row holds a key, a display name taken from the
    ''' same-named column of the first DataAnalysis_Header row, and a value. Any exception is
    ''' swallowed, so rows added before a failure stay and later ones are skipped.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim dtReportInfo As DataTable = atd.demod.TD.dsChartXML.Tables("ReportInfo")
            Dim drReportInfo As DataRow

            Dim DsReportLabelDef As DataSet = CType(Report.getReportLabelDef, DataSet)

            ' Title
            drReportInfo = dtReportInfo.NewRow
            drReportInfo.Item("Name") = "Title"
            drReportInfo.Item("Display_Name") = DsReportLabelDef.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            Dim sTitle As String = ReportTitle.Generate(assemblyLocation, CInt(atd.demod.TD.FormID(CInt(atd.com.m_TestTypeId))), "ShortTitle")
            ' The value reads as the short title followed by "(asset name - display test time)".
            drReportInfo.Item("Value") = sTitle & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            dtReportInfo.Rows.Add(drReportInfo)

            'TestName
            drReportInfo = dtReportInfo.NewRow
            drReportInfo.Item("Name") = "TestName"
            drReportInfo.Item("Display_Name") = DsReportLabelDef.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            drReportInfo.Item("Value") = ReportTitle.Generate(assemblyLocation, CInt(atd.demod.TD.FormID(CInt(atd.com.m_TestTypeId))), "FullTitle")
            dtReportInfo.Rows.Add(drReportInfo)
            'Reporter
            drReportInfo = dtReportInfo.NewRow
            drReportInfo.Item("Name") = "Reporter"
            drReportInfo.Item("Display_Name") = DsReportLabelDef.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            drReportInfo.Item("Value") = atd.com.m_AgentName
            dtReportInfo.Rows.Add(drReportInfo)

            'Created Date
            drReportInfo = dtReportInfo.NewRow
            drReportInfo.Item("Name") = "CreatedDate"
            drReportInfo.Item("Display_Name") = DsReportLabelDef.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' The created date is today's date in MM/dd/yyyy, while TestDate below stores the GMT
            ' test time as held.
            drReportInfo.Item("Value") = Format(Now, "MM/dd/yyyy")
            dtReportInfo.Rows.Add(drReportInfo)

            'TestDate
            drReportInfo = dtReportInfo.NewRow
            drReportInfo.Item("Name") = "TestDate"
            drReportInfo.Item("Display_Name") = DsReportLabelDef.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            drReportInfo.Item("Value") = atd.com.m_GMTTestDateTime
            dtReportInfo.Rows.Add(drReportInfo)
            'AssetName
            drReportInfo = dtReportInfo.NewRow
            drReportInfo.Item("Name") = "AssetName"
            drReportInfo.Item("Display_Name") = DsReportLabelDef.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            drReportInfo.Item("Value") = atd.com.m_AssetName
            dtReportInfo.Rows.Add(drReportInfo)
            ' AssetLocation
            drReportInfo = dtReportInfo.NewRow
            drReportInfo.Item("Name") = "AssetLocation"
            drReportInfo.Item("Display_Name") = DsReportLabelDef.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            drReportInfo.Item("Value") = atd.com.m_AssetLocation
            dtReportInfo.Rows.Add(drReportInfo)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the report and graph steps, an error here is shown to the user instead of being
    ''' swallowed.
    ''' </summary>
    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.demod.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Add Graph Info into the dataset
    ''' </summary>
    Private Sub AddGraphInfo()
        ' Adds a single GraphInfo row with fixed name and type text, an empty scale, and the scale
        ' label from the first DataAnalysis_Report row. Exceptions are swallowed.
        Try
            Dim dtGraphInfo As DataTable = atd.demod.TD.dsChartXML.Tables("GraphInfo")
            Dim drGraphInfo As DataRow

            Dim DsReportLabelDef As DataSet = CType(Report.getReportLabelDef, DataSet)

            drGraphInfo = dtGraphInfo.NewRow
            drGraphInfo.Item("ShowGraph") = "True"
            drGraphInfo.Item("Name") = "VC Harmonics"
            drGraphInfo.Item("Type") = "Demod Time Domain"
            drGraphInfo.Item("Displayed_Data") = ""
            drGraphInfo.Item("Scale_Display_Name") = DsReportLabelDef.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            drGraphInfo.Item("Scale") = ""
            dtGraphInfo.Rows.Add(drGraphInfo)

        Catch ex As Exception
        End Try
    End Sub


    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ScrollHChart.ValueChanged
        If Me.isFormInitialize = False Then Return
        _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.TD.chGroup_Prm), Me.ScrollHChart)
    End Sub


    Private Sub CboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScale.SelectedIndexChanged
        If Me.isFormInitialize = False Then Return
        ' The zoom exponent selected in the combo sets the axis range and slider. It is then kept
        ' in ScaleIndex, so the test data remembers the zoom.
        _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.TD.chGroup_Prm), Me.cboScale.SelectedIndex, Me.ScrollHChart)
        atd.demod.TD.ScaleIndex = sender.SelectedIndex
    End Sub

    ''' <summary>
    ''' Builds the right-click menu with Show All checked. Selecting either item then switches the
    ''' view through the overrides below.
    ''' </summary>
    Public Sub AddContextMenus()
        Try
            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False

            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True

            showGraphMenu = New System.Windows.Forms.ContextMenu
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu

        Catch ex As Exception
            Throw ex
        End Try


    End Sub
    Public Overrides Sub MenuShowAll()
        ' Nothing changes if this view is already active.
        If ctxtMenuShowAll.Checked Then Exit Sub
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Me.Width = Me.Width
        Me.Height = Me.Height
    End Sub
    Public Overrides Sub MenuShowGraphOnly()
        ' Nothing changes if graph-only view is already active.
        If ctxtMenuShowGraphOnly.Checked Then Exit Sub
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Me.Width = Me.Width
        Me.Height = Me.Height
    End Sub
    Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxtMenuShowAll.Click
        Me.MenuShowAll()
    End Sub


    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxtMenuShowGraphOnly.Click
        Me.MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    Private Sub chart_MouseMove(sender As Object, e As MouseEventArgs) Handles chart.MouseMove
        If e.Button = MouseButtons.Left Then
            ' A drag starts only while the left button is held and either Ctrl alone is pressed or
            ' the pointer is over chart region value 1. The form id is passed for both the source
            ' and target form arguments.
            If (ModifierKeys = Keys.Control) Or (Me.chart.ChartRegionFromCoord(e.X, e.Y) = CType(1, ChartRegionEnum)) Then
                Call FormControlSharedMethods.PerformChartDoDragDrop(atd, Me.chart, atd.demod.TD.FormID(CInt(atd.com.m_TestTypeId)), atd.demod.TD.FormID(CInt(atd.com.m_TestTypeId)), Me.cboScale.SelectedIndex, Me)
            End If
        End If

    End Sub

    Public Overloads Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        ' The save is handed to SaveTest with a SaveDemodData wrapper, and True is returned
        ' whatever the outcome.
        SaveTest(New SaveDemodData(atd))
        Return True
    End Function

    Public Sub CloseFormStackable() Implements Simplified.IFormStackable.CloseFormStackable
        Close()
    End Sub

    ''' <summary>
    ''' Shadows the base Show so the stacking interface can call it; it only shows the form.
    ''' </summary>
    Public Overloads Sub Show() Implements Simplified.IFormStackable.Show
        MyBase.Show()
    End Sub
End Class
