' Shows power test results in read-only spreadsheet grids and a nameplate panel, and builds its
' own menu bar whose handlers print, save, recalculate, compose messages and open corrections.
' FormInitialize is the central path: it sets up the grids, builds menus on the first run only,
' fetches the charting and alert components, runs the power calculation, saves unsaved data in sdt
' mode, fills the results and nameplate, and creates the chart dataset. Printing depends on that
' dataset and on gridNamePlate, so FormInitialize must succeed first. Nearly every handler reads
' the shared atd test data, which DisplayChanged swaps before rerunning FormInitialize without
' rebuilding the menus.
Imports C1.C1Report
Imports C1.Win.C1Chart
Imports Emax.belmemex.emax.AxialFlux
Imports Emax.belmemex.emax.OfflineData
Imports Microsoft.VisualBasic.CompilerServices
Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex.emax.DB
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.SqlClient
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports System.Runtime.InteropServices

Partial Public Class FormPowerResults
    Inherits ClsFormControlUtil
    Implements ISaveTestData
    ''' <summary>
    ''' Set True only at the end of a successful FormInitialize; it stays unchanged when the power
    ''' calculation fails.
    ''' </summary>
    Public isFormInitialize As Boolean
    ''' <summary>
    ''' Late-bound data object; RecalculateMenu_click calls getBelmeMexAssetSummaryList on it, so
    ''' setpdoRef must run before that menu is used.
    ''' </summary>
    Private _Pdo As Object
    Private _charting As Object
    ''' <summary>
    ''' Late-bound report object; print calls showPowerResultsReport on it, so setReportRef must run
    ''' before printing.
    ''' </summary>
    Private _Report As Object
    Private _refs As ReferenceObjects
    Private _AA As Object
    Private _defFont As Drawing.Font
    Private DialogInputResult As String
    Friend assemblyLocation As String
    ''' <summary>
    ''' Replaced on every InitializeNamePlateData call with the grid inside the newly created panel;
    ''' print reads it.
    ''' </summary>
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' Holds the panel currently shown in PanelNP, so that a rerun can remove and dispose it when a
    ''' different panel is created.
    ''' </summary>
    Private _namePlatePanel As Panel
    ''' <summary>
    ''' Both save items use the Ctrl+S shortcut.
    ''' </summary>
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Public WithEvents ViewMenu As ToolStripMenuItem
    Friend WithEvents gridSequence As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridEfficiency As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridPower As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridImpedence As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridCurrent As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridVoltage As FarPoint.Win.Spread.FpSpread
    Friend WithEvents ConditionCodeControl1 As healthLevelControl
    Public WithEvents BaselineMenu As ToolStripMenuItem
    Friend WithEvents PanelNP As System.Windows.Forms.Panel
    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label

    ''' <summary>
    ''' The stored location is passed to SetReportTitle and to the corrections dialog.
    ''' </summary>
    Public WriteOnly Property setLocation As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property
    ''' <summary>
    ''' Only the reference is stored; the ByRef parameter is never reassigned here.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo As Object)
        _Pdo = pdo
    End Sub
    Public WriteOnly Property setReportRef As Object
        Set(ByVal value As Object)
            _Report = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the atd field that nearly every method of this form reads.
    ''' </summary>
    Public Property ActiveTestData As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = value
        End Set
    End Property

    ''' <summary>
    ''' Always False for this form.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Records this form's hash code as the selected form and Emax as the active selection group,
    ''' so shared UI code knows which form has focus.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name

    End Sub

#Region "Menu"
    ''' <summary>
    ''' Builds the File, Edit, View, Options and Windows menus in that order. It runs only on the
    ''' first FormInitialize, because every call adds new top-level items to _menuBar.
    ''' </summary>
    Private Sub initMenu()
        Dim menu As ToolStripMenuItem
        Dim submenuitem1, submenuitem2, submenuitem3, submenuitem4, submenuitem5, submenuitem6, submenuitem7 As ToolStripMenuItem


#Region "File Menu"


        menu = _menuBar.Items.Add("&" & Global.belmemex.util.MultiLang.Translate("File"))


        submenuitem1 = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Show In Clipboard"), Nothing, AddressOf showInClipBoardMenu_Click)



        SaveTestDataMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, Keys.S Or Keys.Control)
        SaveChangedDataMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click, Keys.S Or Keys.Control)

        submenuitem2 = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
        submenuitem3 = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
        submenuitem4 = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
        submenuitem5 = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Save Graph Data as Excel..."), Nothing, AddressOf saveAsExcelMenu_Click)

        submenuitem6 = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click, Keys.X Or Keys.Control)
        submenuitem7 = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Close All"), Nothing, AddressOf closeAllMenu_Click, Keys.X Or Keys.Control Or Keys.Shift)

        With menu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)

            .Add(New ToolStripSeparator)
            .Add(submenuitem3)
            .Add(submenuitem4)
            .Add(New ToolStripSeparator)
            .Add(submenuitem6)
            .Add(submenuitem7)
        End With
        ' Runs after both save items exist, passing this form and atd.
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)
#End Region

#Region "Edit Menu"
        menu = _menuBar.Items.Add(Global.belmemex.util.MultiLang.Translate("Edit"))
        submenuitem3 = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.M Or Keys.Control)

        ' Copy is bound to Ctrl+N, not Ctrl+C.
        submenuitem2 = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Copy"), Nothing, AddressOf CopyMenu_Click, Keys.N Or Keys.Control)

        With menu.DropDownItems
            .Add(submenuitem2)
            .Add(submenuitem3)
        End With

#End Region

#Region "View Menu"
        ViewMenu = _menuBar.Items.Add(Global.belmemex.util.MultiLang.Translate("View"))
        ' View items come from the control definition test name and the form ID for the current
        ' test type.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.power.Results.FormID(atd.com.m_TestTypeId))
#End Region

#Region "Options Menu"
        menu = _menuBar.Items.Add(Global.belmemex.util.MultiLang.Translate("Options"))

        submenuitem1 = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Recalculate Power Results"), Nothing, AddressOf RecalculateMenu_click, Keys.R Or Keys.Control)
        menu.DropDownItems.Add(submenuitem1)

        menu.DropDownItems.Add(New ToolStripSeparator())
        ' The Base Line item is kept in BaselineMenu so CreateSetBaseLineMenu can fill it.
        BaselineMenu = menu.DropDownItems.Add(Global.belmemex.util.MultiLang.Translate("Base Line"))
        CreateSetBaseLineMenu(Me, atd)
#End Region

        '/////////////////////////////////////////////////////////////////////////////
        'main menu keep this last on menu
        _menuBar.Items.Add(WindowsMenu)
        ' Registers this form under its form ID in the window lists.
        AddWindowItemToAll(Me, atd, atd.power.Results.FormID(atd.com.m_TestTypeId))

        ' When no view buttons were generated, both the View and Windows menus are hidden.
        If ViewMenu.DropDownItems.Count = 0 Then
            ViewMenu.Visible = False
            WindowsMenu.Visible = False
        End If

        Controls.Add(_menuBar)
        MainMenuStrip = _menuBar

        MainMenuStrip = New MenuStrip

    End Sub
    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' The CloseAll flag is set before closing so that Form_Closed releases the child forms.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        atd.com.CloseAll = True
        Me.Close()
    End Sub
    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveTestData()
    End Sub

    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(True)
    End Sub

    ''' <summary>
    ''' Clears and refills the chart dataset, copies the grids with PrepareGrid and hands all of
    ''' them to the report object. For AirGapFlux tests only the nameplate, voltage, current and
    ''' power grids are sent, and the other three arguments are Nothing.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        ' dsChartXML is created in FormInitialize, so printing before a successful initialization
        ' fails on this line.
        atd.power.Results.dsChartXML.Clear()

        AddChartInfo()
        AddReportInfo()

        Dim gNamePlate, gVoltage, gCurrent, gImpedence, gPower, gEfficiency, gSequence As FarPoint.Win.Spread.FpSpread

        gNamePlate = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        gVoltage = PrintingPreparation.PrepareGrid(gridVoltage, False, False)
        gCurrent = PrintingPreparation.PrepareGrid(gridCurrent, False, False)
        gImpedence = Nothing
        gPower = PrintingPreparation.PrepareGrid(gridPower, False, False)
        gEfficiency = Nothing
        gSequence = Nothing
        ' The empty Then branch leaves impedance, efficiency and sequence as Nothing for
        ' AirGapFlux tests.
        If atd.com.m_TestTypeId = BelmemexTestTypes.AirGapFlux Then
        Else
            gImpedence = PrintingPreparation.PrepareGrid(gridImpedence, False, False)
            gEfficiency = PrintingPreparation.PrepareGrid(gridEfficiency, False, False)
            gSequence = PrintingPreparation.PrepareGrid(gridSequence, False, False)
        End If


        Call _Report.showPowerResultsReport(gNamePlate, gVoltage, gCurrent, gImpedence, gPower, gEfficiency, gSequence, atd.power.Results.dsChartXML, IsPreview)


    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
    ''' <summary>
    ''' Fills a diagnostic message request with the asset and test identity and MsgTypeId 1, then
    ''' invokes the Messaging component by method name. Any failure, including a missing component,
    ''' is displayed rather than thrown.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim messageService As Object


        Dim service As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Try
            messageService = UI.getComponentRef("Messaging")

            service.AssetOrgSite = atd.com.m_AssetOrgSite
            service.MsgTypeId = 1
            service.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            service.TestTypeID = atd.com.m_TestTypeId
            service.AssetName = atd.com.m_AssetName
            service.AssetUUID = atd.com.m_AssetUUID
            messageService.methodInterface("composeDiagnosticMsg", service)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub CopyMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Copy errors are shown rather than thrown.
        Try
            getCondensedResultPage()
        Catch ex As Exception
            Debug.DisplayError(ex, "")

        End Try
    End Sub

#End Region
    ''' <summary>
    ''' A tech type of 9 on the active test history gets a "Not Available" message. Any other type
    ''' opens the corrections dialog modally, with this form as parent and the same atd.
    ''' </summary>
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        With New FormCorrectionsDialog(_refs, Me)
            .SetActiveTestData = Me.atd
            .SetParentForm = Me
            .setUiRef(UI)
            .SetAssemblyLocation = assemblyLocation
            .FormInitialize()
            .StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            .ShowDialog(Me)
        End With

    End Sub
    ''' <summary>
    ''' Reloads the asset summary through _Pdo, recomputes the power display and marks the data
    ''' unsaved so that saving reflects the change.
    ''' </summary>
    Private Sub RecalculateMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        With atd.com
            .m_AssetSummary = _Pdo.getBelmeMexAssetSummaryList(atd.com.m_AssetOrgSite, atd.com.m_AssetUUID)
        End With

        DisplayUpdater.UpdatePower(atd, 1)
        FormControlSharedMethods.setDataSaved(atd, False)

    End Sub
    ''' <summary>
    ''' Same refresh as RecalculateMenu_click but without reloading the asset summary; it is public
    ''' so that other objects can trigger it.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdatePower(atd, 1)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' Flips the item's Checked state.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If menuitem.Checked = True Then
                menuitem.Checked = False
            Else
                menuitem.Checked = True
            End If
        End With
    End Sub



    ''' <summary>
    ''' The setter ignores its value, so assigning MaximumSize never changes the base value.
    ''' </summary>
    Public Overrides Property MaximumSize() As Drawing.Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(ByVal value As Drawing.Size)
        End Set
    End Property
    Public WriteOnly Property ReturnDialogInput() As String
        Set(ByVal value As String)
            DialogInputResult = value
        End Set
    End Property
    ''' <summary>
    ''' Late-bound read of the clicked item's text, which SendFormToFront receives with atd.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub
    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed

        ' Child forms are released only when closing came from Close All.
        If atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub
    Public Sub showForm()
        Me.Show()
    End Sub
    ''' <summary>
    ''' Returns True only after the full results path completes. If Calc_PowerResults fails, Exit
    ''' Function returns the default False with the grids unfilled. Exceptions are rethrown to the
    ''' caller.
    ''' </summary>
    Public Function FormInitialize(Optional ByVal is_rerun As Boolean = False) As Boolean
        Try
            Global.belmemex.util.Spreads.defaultGridSetup(gridCurrent, OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(gridEfficiency, OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(gridImpedence, OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(gridPower, OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(gridSequence, OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(gridVoltage, OperationMode.ReadOnly)
            _defFont = Control.DefaultFont

            ' Reruns skip menu building so that the existing menus are not duplicated.
            If is_rerun = False Then
                initMenu()
            End If
            _charting = UI.getComponentRef("Charting")
            _AA = UI.getComponentRef("Alert Alarm")
            ' The calculator gets reference objects built from UI plus the current atd.
            Dim pCalc As New calculations.Power(ReferenceObjects.CreateReferenceObject(UI), atd)
            If pCalc.Calc_PowerResults(1, Nothing) = False Then
                Exit Function
            Else

                ' In sdt mode, a test not yet saved is saved right after a successful calculation.
                If atd.com.m_Mode = Mode.sdt And atd.com.m_IsTestSaved = False Then
                    Dim svcDs As New SavePowerData(atd)
                    svcDs.Save(True, Nothing, True)
                End If
                getAATemplateDataSet()
                FillResultspage(is_rerun)
                lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, UI.activeSelection.dsServerProbes)


                InitializeNamePlateData()

                SetReportTitle(assemblyLocation, atd.power.Results, atd)

                ' A new chart dataset is created on each initialization and registered with the
                ' charting component; print clears and refills it.
                atd.power.Results.dsChartXML = New DataSet("powerSpectrum")
                _charting.CreateChartDataSet(atd.power.Results.dsChartXML)

                isFormInitialize = True


                Global.belmemex.util.MultiLang.TranslateSpreadSheet(gridCurrent)
                Global.belmemex.util.MultiLang.TranslateSpreadSheet(gridEfficiency)
                Global.belmemex.util.MultiLang.TranslateSpreadSheet(gridImpedence)
                Global.belmemex.util.MultiLang.TranslateSpreadSheet(gridNamePlate)
                Global.belmemex.util.MultiLang.TranslateSpreadSheet(gridPower)
                Global.belmemex.util.MultiLang.TranslateSpreadSheet(gridSequence)
                Global.belmemex.util.MultiLang.TranslateSpreadSheet(gridVoltage)
                ' FormId depends on the test type, matching the ID used for the View and Windows
                ' menus.
                FormId = atd.power.Results.FormID(atd.com.m_TestTypeId)
                ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)
                Return True

            End If

        Catch ex As Exception
            Throw ex

        End Try
    End Function


    ''' <summary>
    ''' Takes the ActiveTestData of the form stored at FormList(0, 1) and reruns FormInitialize as a
    ''' rerun. Errors are displayed, not thrown.
    ''' </summary>
    Public Sub DisplayChanged()
        Try

            Dim FormList(,) As Object = atd.com.FormList
            atd = FormList(0, 1).ActiveTestData

            Dim Update As Boolean = True
            ' Update is True, so the menus are not rebuilt; any exception during the refresh is
            ' shown rather than thrown.
            If Not FormInitialize(Update) Then Exit Sub
        Catch ex As Exception
            Debug.DisplayError(ex, "")

        End Try
    End Sub
    ''' <summary>
    ''' Builds a nameplate panel from the asset summary and treats its first child as the grid;
    ''' DirectCast throws if that child is not an FpSpread. On the first call _namePlatePanel is
    ''' Nothing and the panel is only added. On a rerun that returns a new panel, the old one is
    ''' removed from PanelNP and disposed before the new one is docked.
    ''' </summary>
    Private Sub InitializeNamePlateData()

        Try
            Dim grid As FarPoint.Win.Spread.FpSpread
            Dim panel As Panel
            panel = Global.belmemex.util.Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, Nothing, True, atd.com.m_AssetSummayPanel)
            grid = DirectCast(panel.Controls.Item(0), FarPoint.Win.Spread.FpSpread)
            gridNamePlate = grid
            ' Skipping disposal when the same instance comes back keeps the live panel from being
            ' destroyed.
            If _namePlatePanel IsNot Nothing AndAlso _namePlatePanel IsNot panel Then
                PanelNP.Controls.Remove(_namePlatePanel)
                _namePlatePanel.Dispose()
            End If
            _namePlatePanel = panel
            PanelNP.Controls.Add(panel)
            panel.Dock = DockStyle.Fill

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


End Class
