' Builds and wires the report-selection window: a lazily created shared instance, status and
' progress setters, references handed in by the host, and formInitialize, which loads the report
' list from XML, sets the date pickers, chooses a panel, attaches event handlers and reconciles
' the template definition file. formInitialize reads assemblyLocation, _pdo and _ui, so
' setLocation, setpdoRef and setUiRef must run before it; OnGotFocus and OnClosing also need
' setOpenFormData. The default-reports and designer panels are swapped by toggling Enabled and
' Visible, and reportLB's selected index picks the row of formContentDS's first table that drives
' each panel. Closing and printing coordinate through _printInProgress and _printIsCancelled.
Imports System.Windows.Forms
Imports C1.Win.C1Chart
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports belmemex.Config
Imports belmemex.util
Imports System.IO

Namespace belmemex.report

Partial Public Class ReportSelection
    Inherits Form


    ''' <summary>
    ''' Creates the form on the first call and returns that same object on later calls for as long
    ''' as myInstance stays set.
    ''' </summary>
    Friend Shared Shadows Function GetInstance() As ReportSelection
        If myInstance Is Nothing Then myInstance = New ReportSelection()

        Return myInstance
    End Function

#Region "StatusProgressBar methods and variables"

    Public WriteOnly Property ShowStatus() As Boolean
        Set(ByVal value As Boolean)
            ' When False, the label text is also cleared and the bar is reset to an empty 0..0
            ' range, so the next run starts from nothing.
            If value = True Then
                Me.lblStatus.Visible = value
                Me.ProgressBar.Visible = value
            Else
                Me.lblStatus.Visible = value
                Me.ProgressBar.Visible = value
                lblStatus.Text = ""
                Me.ProgressBar.Minimum = 0
                Me.ProgressBar.Maximum = 0
                Me.ProgressBar.Value = 0
            End If
        End Set
    End Property

    Public WriteOnly Property SetStatusText() As String
        Set(ByVal value As String)
            Me.lblStatus.Text = value
            ' Refresh repaints the label at once, so new text shows even while the UI thread is
            ' busy with long work.
            Me.lblStatus.Refresh()

        End Set
    End Property

    Public WriteOnly Property SetProgressBarValue() As Integer
        Set(ByVal value As Integer)
            ' ProgressBar throws ArgumentOutOfRangeException for a value outside Minimum..Maximum,
            ' so SetProgressBarMaxValue must be set first; after ShowStatus False the range is
            ' 0..0 and any value above 0 fails.
            Me.ProgressBar.Value = value
        End Set
    End Property

    Public WriteOnly Property SetProgressBarMaxValue() As Integer
        Set(ByVal value As Integer)
            Me.ProgressBar.Maximum = value
        End Set
    End Property

    Public Property PrintInProgress() As Boolean
        'is the report printing until it has finished
        Get
            ' OnClosing reads this flag to decide whether it must wait for a print run to end.
            Return _printInProgress
        End Get
        Set(ByVal Value As Boolean)
            _printInProgress = Value
        End Set
    End Property
    Public Property PrintIsCancelled() As Boolean
        'if the report printing is cancelled by the user
        Get
            ' OnClosing sets this to True when the window is closed during printing.
            Return _printIsCancelled
        End Get
        Set(ByVal Value As Boolean)
            _printIsCancelled = Value
        End Set
    End Property
#End Region

#Region " Set Class properties "
    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            ' Base folder under which formInitialize looks for Req\reportselection.xml and the
            ' Templates folder.
            assemblyLocation = Value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo_ref As Object)
        ' formInitialize calls getBelmeMexAssetTypesList on this object to fill the asset type
        ' list.
        _pdo = pdo_ref
    End Sub
    Public Sub setRefObject(ByRef ref_objects As ReferenceObjects)
        _refObjects = ref_objects
    End Sub

    Public Sub setUiRef(ByRef ui_ref As Object)
        ' Source of the date format, the active selection used by initNameCB, and the active form
        ' group set in OnGotFocus.
        _ui = ui_ref
    End Sub
    Public Sub setOpenFormData(ByRef open_form_data As OpenFormData)
        ' Registry of open forms; OnGotFocus and OnClosing address this form in it by its hash
        ' code.
        _openFormData = open_form_data
    End Sub
#End Region

    ''' <summary>
    ''' Sets the class UI variable to indicate currently the active windows form.
    ''' In belmeMex, the active windows form is the last windows form selected by tab or mouse
    ''' </summary>
    ''' <param name="e">not used</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        ' The hash code is the key for this form; OnClosing removes the same key.
        _openFormData.selectedForm = Me.GetHashCode
        _ui.activeFormSelectionGroup = Report.name

    End Sub

    ''' <summary>
    ''' Executed when the instance is being closed.
    ''' </summary>
    ''' <param name="e">not used</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        'remove when designer radiobutton is included
        If _printInProgress = True Then
            ' Application.DoEvents keeps window messages flowing while waiting; the loop ends only
            ' once _printInProgress becomes False.
            Me._printIsCancelled = True
            Do Until _printInProgress = False
                Application.DoEvents()
            Loop
        End If

        ' Clears the report form's reference to this window and removes it from the registry under
        ' the key set in OnGotFocus.
        reportFormRef.reportSelection = Nothing
        _openFormData.removeForm(Me.GetHashCode)

    End Sub

    ''' <summary>
    ''' Called once from formInitialize; a second call would attach every handler again and each
    ''' event would then run its handler twice. If one AddHandler throws, the empty catch skips all
    ''' the lines after it.
    ''' </summary>
    Private Sub setupHandlers()
        Try
            ' All five template buttons share ButtonTemplate_Click; they are cast to Control to
            ' reach the Click event.
            AddHandler CType(ButtonTemplate21, Control).Click, AddressOf ButtonTemplate_Click
            AddHandler CType(ButtonTemplate12, Control).Click, AddressOf ButtonTemplate_Click
            AddHandler CType(ButtonTemplate22, Control).Click, AddressOf ButtonTemplate_Click
            AddHandler CType(ButtonTemplate11, Control).Click, AddressOf ButtonTemplate_Click
            AddHandler CType(ButtonTemplate10, Control).Click, AddressOf ButtonTemplate_Click
            ' The three type radio buttons share one handler, which acts only for the button that
            ' became checked.
            AddHandler RadioButtonTypeBatch.CheckedChanged, AddressOf RadioButtonType_CheckedChanged
            AddHandler RadioButtonTypeMultiple.CheckedChanged, AddressOf RadioButtonType_CheckedChanged
            AddHandler RadioButtonTypeSingle.CheckedChanged, AddressOf RadioButtonType_CheckedChanged
            AddHandler RadioButtonBatchList.CheckedChanged, AddressOf Button_CheckedChanged
            AddHandler RadioButtonCreateNew.CheckedChanged, AddressOf Button_CheckedChanged
            AddHandler RadioButtonDefault.CheckedChanged, AddressOf Button_CheckedChanged
            AddHandler RadioButtonReportsList.CheckedChanged, AddressOf Button_CheckedChanged
            AddHandler RadioButtonTemplatesList.CheckedChanged, AddressOf Button_CheckedChanged
            ' Click enforces that only one of the two checkboxes is checked, while CheckedChanged
            ' reloads the template grid for every change.
            AddHandler CheckBoxShowSelectedAsset.Click, AddressOf CheckBox_RelatedReportsAssetSelection_Click
            AddHandler CheckBoxShowSelectedAssetType.Click, AddressOf CheckBox_RelatedReportsAssetSelection_Click
            AddHandler CheckBoxShowSelectedAsset.CheckedChanged, AddressOf CheckBox_RelatedReportsAssetSelection_CheckedChanged
            AddHandler CheckBoxShowSelectedAssetType.CheckedChanged, AddressOf CheckBox_RelatedReportsAssetSelection_CheckedChanged
            AddHandler ButtonPreview.Click, AddressOf ButtonPreview_Click
            AddHandler ButtonPrintOnly.Click, AddressOf ButtonPrintOnly_Click
            AddHandler ButtonClose.Click, AddressOf ButtonClose_Click
            AddHandler ButtonCancel.Click, AddressOf ButtonCancel_Click
            AddHandler ButtonRefresh.Click, AddressOf ButtonRefresh_Click
            AddHandler fromDTP.ValueChanged, AddressOf FromDTP_ValueChanged
            AddHandler reportLB.DoubleClick, AddressOf reportLB_DoubleClick
            AddHandler reportLB.SelectedIndexChanged, AddressOf reportLB_SelectedIndexChanged
            AddHandler fps2TemplateSelection.SelectionChanged, AddressOf fps2TemplateSelection_SelectionChange
            AddHandler fpsTemplateSelection.CellClick, AddressOf fpsTemplateSelection_CellClick
            AddHandler ConMnuSetAsDefault.Click, AddressOf SetAsDefault_Click
            ' The context menu Edit entry and ButtonEdit both open the designer through
            ' Design_Click.
            AddHandler ConMnuEdit.Click, AddressOf Design_Click
            AddHandler ConMnuDelete.Click, AddressOf Delete_Click
            AddHandler ButtonEdit.Click, AddressOf Design_Click
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: the dataset is loaded before reportLB is bound and the panels read its
    ''' rows, and setupHandlers runs after the pickers get their first values, so setting
    ''' fromDTP.Value here does not raise FromDTP_ValueChanged. Any exception ends the remaining
    ''' steps and shows a message.
    ''' </summary>
    Public Sub formInitialize()
        Try
            formContentDS = New DataSet()
            formContentDS.ReadXml(Path.Combine(assemblyLocation, "Req", "reportselection.xml"))
            MultiLang.TranslateDataset(formContentDS)
            Dim datePattern, templatesFolder, templateDefFile, templateDefDefault As String
            Dim currentTime, trackDate As Date
            With reportLB
                ' List position i shows the name from row i of Tables(0); the panel loaders rely
                ' on this to read the matching row.
                .DataSource = CType(General.columnToArray(formContentDS.Tables(0), "name"), Object())
            End With
            _dsAssetTypeList = _pdo.getBelmeMexAssetTypesList()
            ' An invalid list is replaced by Nothing; Build_comboboxAssetType then fails inside
            ' its Try and leaves the combo empty.
            If Not General.isValidDatatable(_dsAssetTypeList, "asset_type_list") Then _dsAssetTypeList = Nothing
            datePattern = _ui.datetimeformat.datepattern(0)
            currentTime = Now
            toDTP.Value = Today
            toDTP.Format = DateTimePickerFormat.Custom
            toDTP.CustomFormat = datePattern
            ' _trackDate keeps the time of day, unlike fromDTP: at 14:00 it is 30 days earlier at
            ' 14:00, while fromDTP shows that day at 00:00.
            trackDate = currentTime.AddDays(-30)
            _trackDate = trackDate
            fromDTP.Value = Today.AddDays(-30)
            fromDTP.Format = DateTimePickerFormat.Custom
            fromDTP.CustomFormat = datePattern
            Load_panelSelectionCollection()
            selectButtonTemplate(ButtonTemplate12)
            determinePanelToBeLoaded()
            setupHandlers()
            initNameCB()
            templatesFolder = Path.Combine(assemblyLocation, "Templates")
            templateDefFile = Path.Combine(templatesFolder, "TemplateDef.xml")
            templateDefDefault = Path.Combine(templatesFolder, "TemplateDef.def")
            ' TemplateDef.def is copied when TemplateDef.xml is missing. An existing TemplateDef.xml
            ' keeps its saved templates and takes the system templates of TemplateDef.def (an older
            ' installation's list names layouts no longer shipped). A failed copy is ignored.
            If File.Exists(templateDefFile) AndAlso File.Exists(templateDefDefault) Then
                ' Runs only when both files exist. If the shipped file has no SystemTemplates
                ' table, Merge receives Nothing and throws, and the catch leaves TemplateDef.xml
                ' on disk untouched.
                Try
                    Dim shipped As New DataSet, kept As New DataSet
                    shipped.ReadXml(templateDefDefault)
                    kept.ReadXml(templateDefFile)
                    ' Clearing first keeps Merge from keeping stale rows alongside the shipped
                    ' ones; tables other than SystemTemplates are not touched.
                    If kept.Tables.Contains("SystemTemplates") Then kept.Tables("SystemTemplates").Clear()
                    kept.Merge(shipped.Tables("SystemTemplates"))
                    ' WriteSchema stores the schema inline, so later reads get the same tables and
                    ' column types.
                    kept.WriteXml(templateDefFile, XmlWriteMode.WriteSchema)
                Catch ex As Exception
                End Try
            End If
            ' A missing TemplateDef.xml skips the merge above and is filled here from the default
            ' file.
            If Not File.Exists(templateDefFile) Then
                If File.Exists(templateDefDefault) Then
                    Try
                        File.Copy(templateDefDefault, templateDefFile)
                        Dim fileInfo As New FileInfo(templateDefFile)
                        ' File.Copy keeps the source's attributes, so a read-only .def would
                        ' produce a read-only TemplateDef.xml; clearing the flag lets later saves
                        ' write to it.
                        fileInfo.Attributes = fileInfo.Attributes And Not FileAttributes.ReadOnly
                    Catch ex As Exception
                    End Try
                End If
            End If
            RadioButtonDefault.Visible = False
        Catch ex As Exception
            InformUser.Info(MultiLang.Translate("Error loading form: ") & ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' The items are ComboBox objects used only to hold Text and Tag, where Tag is the column name.
    ''' "Asset Name" is always added first, so SelectedIndex 0 exists unless an exception occurs
    ''' before that line.
    ''' </summary>
    Private Sub initNameCB()
        Try
            nameCB.Items.Clear()
            Dim item As New ComboBox()
            item.Text = MultiLang.Translate("Asset Name")
            item.Tag = "name"
            nameCB.Items.Add(item)
            If CBool(_ui.activeselection.isSingleSelectMode) Then
                If _ui.activeselection.asset.circuit <> "" Then
                    item = New ComboBox()
                    item.Text = MultiLang.Translate("Circuit")
                    item.Tag = "circuit"
                    nameCB.Items.Add(item)
                End If
                If _ui.activeselection.asset.lc_user_as_tag <> "" Then
                    item = New ComboBox()
                    item.Text = MultiLang.Translate("User Asset ID")
                    item.Tag = "lc_user_as_tag"
                    nameCB.Items.Add(item)
                End If
            ElseIf CBool(_ui.activeselection.isMultiSelectMode) Then
                ' Select with circuit='' does not match DBNull rows, so only truly empty strings
                ' count. With 3 rows and 2 empty circuits, 2 differs from 3 and Circuit is
                ' offered; with no rows, 0 equals 0 and nothing is added.
                Dim emptyCircuitRows As DataRow() = _ui.activeselection.uimultiselectiondataset.tables("item").select("circuit=''")
                If emptyCircuitRows.Length <> _ui.activeselection.uimultiselectiondataset.tables("item").rows.count Then
                    item = New ComboBox()
                    item.Text = MultiLang.Translate("Circuit")
                    item.Tag = "circuit"
                    nameCB.Items.Add(item)
                End If
                Dim emptyUserTagRows As DataRow() = _ui.activeselection.uimultiselectiondataset.tables("item").select("lc_user_as_tag=''")
                If emptyUserTagRows.Length <> _ui.activeselection.uimultiselectiondataset.tables("item").rows.count Then
                    item = New ComboBox()
                    item.Text = MultiLang.Translate("User Asset ID")
                    item.Tag = "lc_user_as_tag"
                    nameCB.Items.Add(item)
                End If
            End If
            nameCB.SelectedIndex = 0
        Catch ex As Exception
            ' Items added before the failure stay in the list, but the control is disabled.
            nameCB.Enabled = False
        End Try
    End Sub

    Private Sub Load_panelSelectionCollection()
        Try
            ' Panel(1) gives two slots, indices 0 and 1; each panel's Tag names its kind.
            _panelSelectionCollection = New Panel(1) {}
            _panelSelectionCollection(0) = PanelDefaultReports
            PanelDefaultReports.Tag = "default"
            _panelSelectionCollection(1) = PanelDesignerDetailedReports
            PanelDesignerDetailedReports.Tag = "detaildesigner"
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadFormIntoPanel(ByVal incoming_form As Form, ByRef panel_container As Panel)
        With incoming_form
            ' A Form must stop being top-level before it can be added to a panel's Controls, or
            ' the Add throws. Its size is matched to the panel only once, here.
            .TopLevel = False
            .ShowInTaskbar = False
            .Size = panel_container.Size
            panel_container.Controls.Add(incoming_form)
            .Show()
        End With
    End Sub

    Private Sub LoadPanelDefaultReportItems()
        Try
            PanelDesignerDetailedReports.Enabled = False
            PanelDesignerDetailedReports.Visible = False
            RadioButtonCreateNew.Checked = False
            RadioButtonReportsList.Checked = False
            PanelDefaultReports.Enabled = True
            PanelDefaultReports.Visible = True
            ' A SelectedIndex of -1 throws here, and the empty catch leaves the panels already
            ' switched but the options unchanged.
            With formContentDS.Tables(0).Rows(reportLB.SelectedIndex)
                descTA.Text = CStr(.Item("desc"))
                ' When an option is not selectable, the "all" choice is forced on, so a hidden
                ' earlier choice no longer applies.
                If .Item("date_is_selectable") = "true" Then
                    seldatesRB.Enabled = True
                    fromDTP.Enabled = True
                    toDTP.Enabled = True
                Else
                    seldatesRB.Enabled = False
                    fromDTP.Enabled = False
                    toDTP.Enabled = False
                    _alldatesRB.Checked = True
                End If
                If .Item("motor_type_is_selectable") = "true" Then
                    _selmotorsRB.Enabled = True
                Else
                    _selmotorsRB.Enabled = False
                    _allmotorsRB.Checked = True
                End If
                If .Item("note_is_includable") = "true" Then
                    _noteCB.Enabled = True
                Else
                    _noteCB.Enabled = False
                    _noteCB.Checked = False
                End If
                ' Only the report at list index 4, the fifth entry, allows diagnoteCB.
                If reportLB.SelectedIndex = 4 Then
                    diagnoteCB.Enabled = True
                Else
                    diagnoteCB.Enabled = False
                    diagnoteCB.Checked = False
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadPanelDesignerDetailedReportItems()
        Try
            ' RadioButtonCreateNew is checked and the grid is loaded with an empty filter; the
            ' menu is built only while it has no items, so switching back does not add entries
            ' twice.
            PanelDesignerDetailedReports.Height = 525
            PanelDesignerDetailedReports.Enabled = True
            PanelDesignerDetailedReports.Visible = True
            PanelDefaultReports.Enabled = False
            PanelDefaultReports.Visible = False
            RadioButtonCreateNew.Checked = True
            loadfpsTemplateSelection("", False)
            CommandButtons_ChangeStatus(True)
            If _menuBar.Items.Count = 0 Then initMenu()
            With formContentDS.Tables(0).Rows(reportLB.SelectedIndex)
                descTA.Text = CStr(.Item("desc"))
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' CheckedChanged fires for both the radio button that lost its check and the one that
            ' gained it, so only the checked one, or any CheckBox, triggers the reload and the
            ' grids are not loaded twice.
            If sender.checked = True Or sender.GetType().ToString() = "System.Windows.Forms.CheckBox" Then
                sender.BringToFront()
                CommandButtons_ChangeStatus(True)
                loadfps2TemplateSelection(Nothing)
                loadfpsTemplateSelection("", False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CheckBox_RelatedReportsAssetSelection_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        CommandButtons_ChangeStatus(True)
        loadfpsTemplateSelection("", False)
    End Sub

    Private Sub CheckBox_RelatedReportsAssetSelection_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Applies only while CheckBoxShowSelectedAsset is visible; unchecking the other box
            ' raises its CheckedChanged, so one click can reload the grid twice.
            If CheckBoxShowSelectedAsset.Visible And sender.checked = True Then
                Select Case sender.name.ToString()
                    Case CheckBoxShowSelectedAsset.Name
                        CheckBoxShowSelectedAssetType.Checked = False
                    Case CheckBoxShowSelectedAssetType.Name
                        CheckBoxShowSelectedAsset.Checked = False
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RadioButtonType_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If sender.checked = True Then
                ' The Tag is compared in lower case, so "Batch" or "BATCH" also enables the asset
                ' type list.
                If sender.tag.ToString().ToLower() = "batch" Then
                    ComboBoxAssetType.Enabled = True
                Else
                    ComboBoxAssetType.Enabled = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Build_comboboxAssetType()
        ' Generic comes first with a Nothing tag; each later item carries its DataRow as Tag.
        Dim item As New ComboBox()
        Dim selectedItem As ComboBox = Nothing
        Try
            With ComboBoxAssetType
                .Items.Clear()
                .DisplayMember = "Text"
                ' If _dsAssetTypeList is Nothing this line throws after Clear, so the combo ends
                ' empty and its Enabled state is not updated.
                Dim assetTypeRows As DataRow() = _dsAssetTypeList.Tables("asset_type_list").Select("", "as_type_code ASC")
                item.Text = MultiLang.Translate("Generic")
                item.Tag = Nothing
                .Items.Add(item)
                selectedItem = Nothing
                For Each assetTypeRow As DataRow In assetTypeRows
                    item = New ComboBox()
                    item.Text = CStr(assetTypeRow("name"))
                    item.Tag = assetTypeRow
                    .Items.Add(item)
                    ' A type matching _selectedAssetTypeCode is selected again; otherwise Generic
                    ' at index 0 is used.
                    If _selectedAssetTypeCode = assetTypeRow("as_type_code") Then selectedItem = item
                Next
                If selectedItem Is Nothing Then
                    .SelectedIndex = 0
                Else
                    .SelectedItem = selectedItem
                End If
            End With
            ' The enabled state follows the batch radio button, as in
            ' RadioButtonType_CheckedChanged.
            If RadioButtonTypeBatch.Checked Then
                ComboBoxAssetType.Enabled = True
            Else
                ComboBoxAssetType.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class

End Namespace
