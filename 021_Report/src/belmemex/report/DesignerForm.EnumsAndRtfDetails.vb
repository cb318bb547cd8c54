' Builds the read-only rich-text summary panels of the report designer and handles picture-source
' choice, form activation and nameplate insertion. Both summary loaders compose formatted text in
' a throwaway RichTextBox and copy its Rtf into the visible box. They branch on the batch and
' single-asset flags of _reportDetails and, for the selection panel, on _currentSelection.
' Activation handling keeps the options tab in step with the main UI selection and warns when a
' selection cannot apply. The nameplate link builds a reference to an asset's nameplate
' information and hands it to the current designer together with the selected picture and text.
Imports System.Drawing.Printing
Imports System.Security.Permissions
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel
Imports GrapeCity.ActiveReports.Viewer.Win
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects

Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits System.Windows.Forms.Form
    Public Delegate Sub setButtonsCallback()

    Public Enum PushStyle
        Pushed_True = 0
        Pushed_False = 1
        Opposite = 2
    End Enum

    Protected Enum ToolbarMode
        DesignerTime = 0
        SingleControl = 1
        TwoControls = 2
        MultiControls = 3
        BasicReportControls = 4
        NoControls = 5
    End Enum

    Public Enum actionToTake
        OpenDesigner = 0
        ShowPreview = 1
        SendToPrinter = 2
    End Enum

    Protected Enum editPanelTypes
        PanelEditHeaderText = 0
        PanelEditImageWithText = 1
        PanelEditImageNoText = 2
        PanelEditTextNoImage = 3
        PanelEditNothing = 4
        PanelEditPictureOnly = 5
        PanelEditTextBoxOnly = 6
        PanelEditNothingSelected = 7
        PanelEditFont = 8
        PanelEditRTFtextbox = 9
    End Enum

    Public Delegate Sub updateUIProgressBar(ByVal text As String, ByVal increment As Integer, ByVal maxCount As Integer)

    ''' <summary>
    ''' Set while OnGotActive is showing a message box. Closing a modal box reactivates the form and
    ''' raises Activated again, so this flag stops a second message from stacking on the first.
    ''' </summary>
    Private _showingSelectionMessage As Boolean = False

#Region "Load Update Sub Elements of Designer"
    ''' <summary>
    ''' Writes a bold heading, then label/value lines describing how the main application's asset
    ''' selection relates to this report. Batch and single-asset reports only get a note that the
    ''' selection has no effect. Otherwise exactly one selected asset is required, and its asset
    ''' type must equal the report's type unless the report's type ID is "-1". The text is built
    ''' off-screen and copied in one assignment, so any exception leaves the visible panel as it
    ''' was.
    ''' </summary>
    Private Sub LoadrtfCurrentSelection()
        Dim rtfHoldingArea As New System.Windows.Forms.RichTextBox
        Try
            Dim valuestr As String
            Dim lblstr As String

            rtfHoldingArea.ReadOnly = False
            rtfHoldingArea.SelectAll()
            rtfHoldingArea.SelectedRtf = ""

            lblstr = MultiLang.Translate("Current Selection")
            ' Labels are appended in bold with a final argument of False and values in regular
            ' weight with True, so each label and its value form one pair.
            General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 9, True, lblstr, True)

            If _reportDetails.isBatch Then
                valuestr = MultiLang.Translate(
            "The current asset selection will not change the information in a report while in design mode.")
                lblstr = ""
                ' The empty bold label keeps the same two-call pattern as every other entry.
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)

            ElseIf _reportDetails.isSingleMotor Then
                valuestr = MultiLang.Translate(
                "The current asset selection will not change the asset information in a single asset report.")

                lblstr = ""
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)
            Else
                If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                    ' A report type ID of "-1" accepts any asset type; otherwise the selected
                    ' asset's type ID must match. Because this uses Or, both comparisons are
                    ' always evaluated.
                    If _reportDetails.belmemex_as_type_id = "-1" Or _reportDetails.belmemex_as_type_id = _currentSelection.s_belmemexAsTypeID Then
                        valuestr = _currentSelection.s_assetName
                        lblstr = MultiLang.Translate("Asset Name - ")
                        General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                        General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)
                        ' The location line is resolved through _pdo from the selected asset's
                        ' UUID and organisation site.
                        valuestr = General.GetAssetParentDisplayPath(_pdo,
                                                                     _currentSelection.s_assetUUID,
                                                                     _currentSelection.s_assetOrgSite,
                                                                     "")
                        lblstr = MultiLang.Translate("Asset Location - ")
                        General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                        General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)
                    Else
                        valuestr = MultiLang.Translate("The asset you selected does the match the report type.")
                        lblstr = MultiLang.Translate("INVALID SELECTION - ")
                        General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                        General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)
                    End If
                Else
                    ' Reached for every selection type other than SingleSelect, including
                    ' multi-select.
                    valuestr = MultiLang.Translate("Please select one asset only")
                    lblstr = MultiLang.Translate("INVALID SELECTION - ")
                    General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                    General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)
                End If
            End If
            ' The target box must be writable while its Rtf is replaced. Finally sets it back to
            ' read-only whether or not the build succeeded.
            rtfCurrentSelection.ReadOnly = False
            rtfCurrentSelection.Rtf = rtfHoldingArea.Rtf
        Catch ex As Exception

        Finally
            ' The holding box is only a scratch buffer, so it is disposed on every path once its
            ' Rtf has been copied.
            rtfHoldingArea.Dispose()
            rtfCurrentSelection.ReadOnly = True
        End Try
    End Sub

    ''' <summary>
    ''' Fills the report-description panel. Batch reports and non-single-asset reports show the same
    ''' lines: "Multiple Asset" and the asset type. A single-asset report also shows the asset's
    ''' name and location, taken from _reportDetails rather than the live selection. It uses the
    ''' same off-screen build, copy and read-only restore as LoadrtfCurrentSelection.
    ''' </summary>
    Private Sub LoadrtfReportDetails()
        Dim rtfHoldingArea As New System.Windows.Forms.RichTextBox
        Try
            Dim valuestr As String
            Dim lblstr As String

            rtfHoldingArea.ReadOnly = False
            rtfHoldingArea.SelectAll()
            rtfHoldingArea.SelectedText = ""

            lblstr = MultiLang.Translate("Report Description")
            General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 9, True, lblstr, True)

            ' isBatch is tested first, so a report flagged as both batch and single asset is
            ' described as multiple asset.
            If _reportDetails.isBatch Then
                valuestr = MultiLang.Translate("Multiple Asset")
                lblstr = MultiLang.Translate("Report Type - ")
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)

                valuestr = _reportDetails.belmemex_as_type_name
                lblstr = MultiLang.Translate("Asset Type - ")
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)
            ElseIf _reportDetails.isSingleMotor = False Then
                valuestr = MultiLang.Translate("Multiple Asset")
                lblstr = MultiLang.Translate("Report Type - ")
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)

                valuestr = _reportDetails.belmemex_as_type_name
                lblstr = MultiLang.Translate("Asset Type - ")
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)
            Else
                valuestr = MultiLang.Translate("Single Asset")
                lblstr = MultiLang.Translate("Report Type - ")
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)

                valuestr = _reportDetails.asset_name
                lblstr = MultiLang.Translate("Asset Name - ")
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)
                ' The location comes from the asset stored with the report, so it does not follow
                ' the main window's selection.
                valuestr = General.GetAssetParentDisplayPath(_pdo,
                                                             _reportDetails.asset_UUID,
                                                             _reportDetails.asset_org_site,
                                                             "")
                lblstr = MultiLang.Translate("Asset Location - ")
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)

                valuestr = _reportDetails.belmemex_as_type_name
                lblstr = MultiLang.Translate("Asset Type - ")
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, True, lblstr, False)
                General.FormatWindowsRTF_AppendString(rtfHoldingArea, "Arial", 8, False, valuestr, True)
            End If
            rtfRepDetails.ReadOnly = False
            rtfRepDetails.Rtf = rtfHoldingArea.Rtf
        Catch ex As Exception
        Finally
            rtfHoldingArea.Dispose()
            rtfRepDetails.ReadOnly = True
        End Try
    End Sub

#End Region

#Region "Methods and Functions"
    ''' <summary>
    ''' Picks the picture-source radio button from the Tag of the selected picture control. No
    ''' picture, no Tag, or a raw byte-array Tag means a file image. A Tag whose keystring contains
    ''' "nameplate" means nameplate data, and any other Tag means report data. Setting Checked can
    ''' raise the button's CheckedChanged event.
    ''' </summary>
    Private Sub initRadioButtonPictureType()
        Try
            If _selectedARCPicture Is Nothing Then
                RadioButtonFromFile.Checked = True
            ElseIf _selectedARCPicture.Tag Is Nothing Then
                RadioButtonFromFile.Checked = True
            ElseIf _selectedARCPicture.Tag.ToString.ToLower = "system.byte[]" Then
                RadioButtonFromFile.Checked = True
            ElseIf _selectedARCPicture.Tag.keystring.contains("nameplate") Then
                RadioButtonFromNameplate.Checked = True
            Else
                RadioButtonFromData.Checked = True
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Shared handler for the picture-source radio buttons, which tells them apart by the sender's
    ''' Name. It acts only for the button becoming checked, because unchecking the previous button
    ''' raises the same event. The test, availability, type and date combos start disabled each
    ''' time. File and nameplate sources lock the section combo to its first item and enable only
    ''' their own insert link. The data source enables section choice and reloads the test list.
    ''' </summary>
    Private Sub RadioButtonPictureType_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If sender.checked = True Then
                Me.ComboBoxTest.Enabled = False
                Me.ComboBoxAvailable.Enabled = False
                Me.ComboBoxType.Enabled = False
                Me.ComboBoxDate.Enabled = False
                Select Case sender.name.ToString
                    Case RadioButtonFromFile.Name
                        Me.ComboBoxSection.SelectedIndex = 0
                        Me.ComboBoxSection.Enabled = False
                        Me.LinkLabelEditChartInsertPicture.Enabled = True
                        Me.LinkLabelInsertNameplate.Enabled = False
                    Case RadioButtonFromData.Name
                        Me.ComboBoxSection.Enabled = True
                        ' With only one section entry there is nothing to choose, so the test
                        ' combo is enabled at once.
                        If Me.ComboBoxSection.Items.Count = 1 Then
                            Me.ComboBoxTest.Enabled = True
                        End If
                        Me.ComboBoxSection.SelectedIndex = 0
                        LoadComboBoxTest()
                        Me.LinkLabelEditChartInsertPicture.Enabled = False
                        Me.LinkLabelInsertNameplate.Enabled = False
                    Case RadioButtonFromNameplate.Name
                        Me.ComboBoxSection.SelectedIndex = 0
                        Me.ComboBoxSection.Enabled = False
                        Me.LinkLabelEditChartInsertPicture.Enabled = False
                        Me.LinkLabelInsertNameplate.Enabled = True
                End Select
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs each time the form is activated. For a multiple-asset report with a single asset
    ''' selected and no print under way, it refreshes the right-hand options tab and stops.
    ''' Otherwise it warns when a single-asset report's asset differs from the main selection, or
    ''' when several assets are selected.
    ''' </summary>
    Protected Sub OnGotActive(ByVal Sender As Object, ByVal e As EventArgs) Handles Me.Activated

        ' Uses And rather than AndAlso, so all operands are read, including
        ' _formReportSelection.PrintInProgress, even when an earlier operand is False.
        If Not _reportDetails.isSingleMotor And _uiRef.activeselection.isSingleSelectMode And Not _formReportSelection.PrintInProgress Then
            InitTabControlOptionsRight()
            Return
        End If

        'special case, need to handle here
        If _showingSelectionMessage Then Return
        ' Set before any message box so the reactivation it causes returns early at the guard
        ' above. Finally clears the flag even if showing a message fails.
        _showingSelectionMessage = True
        Try
        ' For a single-asset report, the warning appears only when the main UI's asset UUID
        ' differs from the one held in _currentSelection.
        If _reportDetails.isSingleMotor And Not _uiRef.activeselection.asset.asset_UUID = _currentSelection.s_assetUUID Then

            MessageBox.Show(MultiLang.Translate("Can not change asset for single asset report."),
                            MultiLang.Translate("Asset Selection Unchanged"), MessageBoxButtons.OK)

        ElseIf _uiRef.activeselection.isMultiSelectMode Then
            MessageBox.Show(MultiLang.Translate("Please select a single asset only."), MultiLang.Translate("Asset Selection Unchanged"), MessageBoxButtons.OK)
        End If
        Finally
            _showingSelectionMessage = False
        End Try
    End Sub
#Region "double click link labels"

    ''' <summary>
    ''' Inserts nameplate information for one asset into the selected designer picture. If
    ''' validation succeeds but yields no site and UUID, the current selection is refreshed from the
    ''' main UI and used instead. The reference built here is passed to the designer's LoadData and
    ''' recorded as the last key object. The designer is then updated for the selected shape and
    ''' marked to save on close.
    ''' </summary>
    Private Sub LinkLabelInsertNameplate_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelInsertNameplate.LinkClicked

        Dim assetUUID As String = ""
        Dim siteID As String = ""

        If ValidateAndGetSingleAssetSelection(True, siteID, assetUUID) Then

            ' Blank site and UUID from validation mean no asset was fixed. Only then, and only for
            ' a multiple-asset report in single-select mode, is the live selection used.
            If siteID = "" And assetUUID = "" And _
                Not _reportDetails.isSingleMotor And _uiRef.activeselection.isSingleSelectMode Then
                _currentSelection.UpdateCurrentSelectionType(_uiRef, _pdo)
                siteID = _currentSelection.s_assetOrgSite
                assetUUID = _currentSelection.s_assetUUID
            End If

            Dim prtRef As New methodInterfaceObjects.BelmemexRefType
            prtRef.SiteID = siteID
            prtRef.AssetUUID = assetUUID
            prtRef.ObjectType = "nameplate information"
            ' The nameplate reference is described by its ObjectType, with ObjectID "-1" and an
            ' empty ComponentID.
            prtRef.ObjectID = "-1"
            prtRef.ComponentID = ""

            CurrentDesigner.LoadData(_selectedARCPicture, _selectedARCRtf, prtRef)
            _lastSelectedARCKeyObject = prtRef
            UpdateDesigner(_selectedARCShape)
            CurrentDesigner.SaveOnClose = True
        End If
    End Sub
#End Region

End Class
End Namespace
