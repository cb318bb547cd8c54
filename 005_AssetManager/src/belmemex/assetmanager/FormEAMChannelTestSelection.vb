' Lets a user choose a tech class, asset section and test for one channel, then view and edit that
' test's setup values and save them. FormInitialize loads the tech summary and test setup DataSets
' and reads asset values for the segment. It then builds the class tabs, the section tabs and the
' test list in that order. Picking a test runs processEvent, which fills labels and combo boxes
' from the test setup rows. The combo handlers write the chosen values back into those rows, and
' SaveTestSetup stores the DataSet locally and queues a sync task. The _isFormLoading and
' _isTestPanelLoading flags stop handlers from writing back while the form fills itself, and
' segment_UUID should be set before FormInitialize because the asset lookup reads it.
Imports eacDefinitions

Namespace belmemex.assetmanager
Partial Public Class FormEAMChannelTestSelection
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Holds whatever object the caller passes to setOpenFormData.
    ''' </summary>
    Private _openFormData As Object
    Private _rightTabAttribs As belmemexTechSummaryAttribs
    Private _dsTechSummary As DataSet
    Private _dsTestSetup As DataSet
    Private _dsAssetSections As DataSet
    ''' <summary>
    ''' Rights flags filled by checkRights. They decide which buttons FormInitialize disables and
    ''' whether Cancel offers to save.
    ''' </summary>
    Private _testSetupRight As Boolean = False
    Private _performTestRight As Boolean = False
    ''' <summary>
    ''' Set to True only while LoadTestLocations makes its own selection in cboTestLocation.
    ''' </summary>
    Private _inTestLocInitialize As Boolean
    ''' <summary>
    ''' Stays True until FormInitialize has built all the tabs. The tab and resize handlers exit
    ''' while it is set, and the carrier-frequency and capture-type handlers skip their DataSet
    ''' update. SetupTechClassTab sets it back to True before it selects the first test.
    ''' </summary>
    Private _isFormLoading As Boolean = True
    ''' <summary>
    ''' Set to True while processEvent refills the setup panel. This makes ChangeDSTestSetupCombo,
    ''' the test location handler and most combo handlers skip writing values programmatically
    ''' selected during the refill.
    ''' </summary>
    Private _isTestPanelLoading As Boolean = True
    ''' <summary>
    ''' SaveTestSetup persists only when this is True. processEvent clears it, and any handler that
    ''' edits a value sets it.
    ''' </summary>
    Private _dataChanged As Boolean = True
    ''' <summary>
    ''' These three ids form part of nearly every DataRow filter the form uses. They are set by the
    ''' tab handlers, SetupSectionTab and processEvent.
    ''' </summary>
    Private _selectedTechClass As Integer
    Private _selectedSectionID As Integer
    Private _selectedTestTypeID As Integer
    ''' <summary>
    ''' Asset numeric values read in setAssetOnSegmentGLobalVariables. The value with an_type_code 6
    ''' is stored here, 115 in _FLA_Val and 4 in _NpFreq. The trigger-level text uses either
    ''' _FLA_Val or this value.
    ''' </summary>
    Private _fieldCurrentValue As Single = 0
    Private _FLA_Val As Single = 0
    Private _NpFreq As Integer = 0
    Private _segmentSiteVal As String
    Private _segmentUUIDVal As String
    Private _belmemexAsTypeID As String
    ''' <summary>
    ''' Both values feed the test location filters. _driveOnAsset = 1 also lets sections marked
    ''' driveEnabled appear as tabs.
    ''' </summary>
    Private _exciteType As Integer = 0
    Private _driveOnAsset As Integer = 0

    ''' <summary>
    ''' These fields mirror the list value of each setup combo box. SetLabelAndCombo fills them when
    ''' it matches a stored value, and ChangeDSTestSetupCombo fills them on a user change.
    ''' update_TriggerTypeSet reads _triggerTypeVal.
    ''' </summary>
    Private _captureTypeVal As Single
    Private _triggerTypeVal As Single
    Private _triggerChannelVal As Single
    Private _captureLengthVal As Single
    Private _preTriggerLengthVal As Single
    Private _triggerFactorVal As Single

    Private _carrierFreqVal As Single
    ''' <summary>
    ''' After LoadTestLocations this holds the combo index. After a user change in cboTestLocation
    ''' it holds the chosen location item id instead.
    ''' </summary>
    Private _testLocIndex As Integer
    ''' <summary>
    ''' Tells SaveTestSetup to copy the chosen location into the channel location rows. It is set
    ''' only by the test location handler.
    ''' </summary>
    Private _testLocChanged As Boolean
    Private _channelUUID As String
    Private _eamUUID As String
    Private _eamSerial As String
    Private _eacUUID As String
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Exposed through TEST_SETUP_VALID and starts as True. Nothing in this class changes it.
    ''' </summary>
    Private _hasValidTestSetup As Boolean = True


    ''' <summary>
    ''' Entry type for ListTestType. The list shows Text because DisplayMember is "Text", and
    ''' processEvent reads Tag to learn which test was picked.
    ''' </summary>
    Private Class ListItem
        Public Sub New(Tag As belmemexTechSummaryAttribs, Text As String)
            m_Tag = Tag
            m_Text = Text
        End Sub
        Private m_Tag As belmemexTechSummaryAttribs

        Private m_Text As String
        Public ReadOnly Property Text() As String
            Get
                Return m_Text
            End Get
        End Property

        Public ReadOnly Property Tag() As belmemexTechSummaryAttribs
            Get
                Return m_Tag
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The handler for ButtonTest is attached after InitializeComponent, because that call creates
    ''' the button.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)
        _refs = references

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        AddHandler ButtonTest.Click, AddressOf ButtonTest_Click
    End Sub

    Public Property TEST_SETUP_VALID() As Boolean
        Get
            Return _hasValidTestSetup
        End Get
        Set(ByVal Value As Boolean)
            _hasValidTestSetup = Value
        End Set
    End Property
    ''' <summary>
    ''' Lets the caller override the enabled state that FormInitialize chose for ButtonTest.
    ''' </summary>
    Public WriteOnly Property ENABLE_TEST_BUTTON() As Boolean
        Set(value As Boolean)
            ButtonTest.Enabled = value
        End Set
    End Property

    '---------------------------------------------------------------------------------------
    ' Procedure : setOpenFormData
    ' Date      : 12/23/2008
    ' Purpose   : sets a global variable to data to be pass back thru event variable in 
    '---------------------------------------------------------------------------------------
    ' Inputs    : ByVal openFormData As Object
    '---------------------------------------------------------------------------------------
    Public Sub setOpenFormData(ByRef openFormData As Object)
        _openFormData = openFormData
    End Sub

    ''' <summary>
    ''' The setter ignores the value, so assigning MaximumSize through this form leaves the base
    ''' value as it was.
    ''' </summary>
    Public Overrides Property MaximumSize As System.Drawing.Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(ByVal Value As System.Drawing.Size)
        End Set
    End Property
    ''' <summary>
    ''' Replaces the UI object that the form reads activeSelection, agent rights and component
    ''' references from.
    ''' </summary>
    Public Sub setUiRef(ByRef UI As Object)
        MyBase.UI = UI
    End Sub
    Public WriteOnly Property segment_UUID() As String
        Set(ByVal Value As String)
            _segmentUUIDVal = Value
        End Set
    End Property
    Public WriteOnly Property segment_site() As String
        Set(ByVal Value As String)
            _segmentSiteVal = Value
        End Set
    End Property
    '---------------------------------------------------------------------------------------
    ' Procedure : setActiveSelection
    ' Date      : 12/15/2008
    ' Purpose   : sets the active selection object for the rest of the applicaiton
    '---------------------------------------------------------------------------------------
    ' Inputs    : right_tab_attribs - the test setup oject to be exported
    '---------------------------------------------------------------------------------------
    '
    Private Sub setActiveSelection(ByVal right_tab_attribs As belmemexTechSummaryAttribs)
        ' Copies the chosen test's section, class, name, type id and selection method into the
        ' shared activeSelection.test. The location handler and the rest of the application read
        ' the current test from there.
        MyBase.UI.activeSelection.test.belmemex_as_sect_id = right_tab_attribs.belmemex_as_sect_id
        MyBase.UI.activeSelection.test.belmemex_as_sect_name = right_tab_attribs.belmemex_as_sect_name
        MyBase.UI.activeSelection.test.belmemex_class_name = right_tab_attribs.belmemex_class_name
        MyBase.UI.activeSelection.test.test_name = right_tab_attribs.test_name
        MyBase.UI.activeSelection.test.test_type_id = right_tab_attribs.test_type_id
        MyBase.UI.activeSelection.test.testSelectionMethodCall = right_tab_attribs.testSelectionMethodCall

    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : FormInitialize
    ' Date      : 2/15/2008
    ' Purpose   : Intialized the form to be usable
    '---------------------------------------------------------------------------------------
    'initializes the form. If not initialized, the form should fail.
    'If there is an error, the reason should be placed as a return string.

    Public Sub FormInitialize(ByVal ds_tech_summary As DataSet, ByVal ds_test_setup As DataSet, Optional ByVal initial_tech_class_to_load As Integer = 1)
        ' Any failure inside this Try disables Test, Reset and Save and shows a message. The tab
        ' setup after the Try still runs, using whatever data had been loaded by then.
        Try
            checkTestupData(ds_test_setup)
            ' Only row 0 of q_belmemex_eam_on_site is read. An empty table throws and ends up in
            ' the catch below.
            Me.lblSegmentName.Text = "PdMAEYE linked - " & ds_test_setup.Tables("q_belmemex_eam_on_site").Rows(0).Item("user_tag_ident")
            ' The asset type id decides which asset sections are loaded, which carrier-frequency
            ' branch is taken and whether six-channel capture lengths can appear.
            Me._belmemexAsTypeID = ds_test_setup.Tables("q_belmemex_ts_channel_num_data_by_channel").Rows(0).Item("belmemex_as_type_id")
            Me._channelUUID = ds_test_setup.Tables("q_belmemex_ts_channel_num_data_by_channel").Rows(0).Item("channel_uuid").ToString()

            ' Update data sets
            _dsTechSummary = ds_tech_summary
            _dsTestSetup = ds_test_setup

            ' AcceptChanges makes the loaded rows the baseline. After this, GetChanges(Modified)
            ' in Cancel and Reset reports only edits made on this form.
            _dsTestSetup.AcceptChanges()

            'update the main copy
            MyBase.UI.activeSelection.test.test_setup = ds_test_setup.Copy

            ' Asset sections for the asset type. SetupSectionTab combines them with the tech
            ' summary to build the section tabs.
            _dsAssetSections = MyBase.PdO.getBelmeMexSectionsByAsTypeList(Me._belmemexAsTypeID)

            'make sure we get an asset uuid back and if we dont have that asset selected we cant save the test setup data
            If ds_test_setup.Tables("q_belmemex_eam_on_site").Rows(0).Item("asset_uuid").ToString = "" Then
                ' ButtonTest is enabled only when the linked asset has a non-empty asset_uuid.
                ButtonTest.Enabled = False
            Else
                ButtonTest.Enabled = True
            End If

            Me._eacUUID = _dsTestSetup.Tables("q_belmemex_eam_on_site").Rows(0).Item("eac_UUID").ToString
            Me._eamUUID = _dsTestSetup.Tables("q_belmemex_eam_on_site").Rows(0).Item("UUID").ToString()
            ' Must run before SetupTechClassTab. The drive flag and excite type it sets decide
            ' which section tabs and test locations appear.
            setAssetOnSegmentGLobalVariables()
            ButtonReset.Enabled = True
            BottonSave.Enabled = True
            ' Fills the two rights flags that the checks just below read.
            checkRights()
            _testLocChanged = False
            resetAssetTSBtn.Visible = False


            ' The mode matters here. Without the setup right, Save is disabled only in service
            ' agent or super user mode. Without the test right, Test is disabled only in service
            ' agent or user mode. For example, user mode without the setup right keeps Save
            ' enabled.
            If (_testSetupRight = False) Then
                'We don't have permission to Save Test Setup Settings
                If (MyBase.UI.activeSelection.appMode = Global.belmemex.util.AppMode.SERVICE_AGENT_MODE Or MyBase.UI.activeSelection.appMode = Global.belmemex.util.AppMode.SUPER_USER_MODE) Then
                    BottonSave.Enabled = False
                End If
            End If
            If _performTestRight = False Then
                'We don't have permission to 'Run Tests'  
                If (MyBase.UI.activeSelection.appMode = Global.belmemex.util.AppMode.SERVICE_AGENT_MODE Or MyBase.UI.activeSelection.appMode = Global.belmemex.util.AppMode.USER_MODE) Then
                    ButtonTest.Enabled = False
                End If
            End If

            ' Super user mode also makes the Test button visible.
            If MyBase.UI.activeSelection.appMode = Global.belmemex.util.AppMode.SUPER_USER_MODE Then
                ButtonTest.Visible = True
            End If

        Catch ex As Exception
            'exception trouble loading information so disable save test and reset test setup
            ButtonTest.Enabled = False
            ' After a load failure the reset button for the asset's test setup is hidden as well.
            ButtonReset.Enabled = False
            BottonSave.Enabled = False
            resetAssetTSBtn.Visible = False

            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("There was an error initalizing the form."),
                           Global.belmemex.util.MultiLang.Translate("Test Selection"), MessageBoxButtons.OK,
                           MessageBoxIcon.Error)
        End Try


        ' Runs outside the Try, so an exception during tab setup reaches the caller.
        ' ButtonReset_Click catches it there. _isFormLoading is cleared only after setup, so tab
        ' changes made while building are ignored by the tab handlers.
        Cursor.Current = Cursors.WaitCursor
        SetupTechClassTab(ds_tech_summary, _dsAssetSections, initial_tech_class_to_load)
        _isFormLoading = False
        Cursor.Current = Cursors.AppStarting

    End Sub

    Private Sub setAssetOnSegmentGLobalVariables()
        ' Reads the first asset on the segment. Any exception is swallowed, and the values read
        ' before it keep what they had. The rest stay at their defaults of 0.
        Try
            Dim AssetSegmentDS As New DataSet
            AssetSegmentDS = MyBase.PdO.getAssetsOnSegmentList("", _segmentUUIDVal)

            If AssetSegmentDS.Tables.Count > 0 Then

                ' A non-blank drive_asset_UUID sets _driveOnAsset to 1. This method never lowers
                ' it back to 0.
                If AssetSegmentDS.Tables(0).Rows(0).Item("drive_asset_UUID").ToString.Trim.Length > 0 Then
                    _driveOnAsset = 1
                End If

                Dim tmpDS As New DataSet

                ' Characteristic code "14" supplies the excite type. Its text is converted
                ' implicitly to Integer, and a non-numeric value throws into the empty catch.
                tmpDS = MyBase.PdO.getAssetChrData("", AssetSegmentDS.Tables(0).Rows(0).Item("asset_UUID").ToString, "14")
                If tmpDS.Tables(0).Rows.Count > 0 Then
                    _exciteType = tmpDS.Tables(0).Rows(0).Item("data_value").ToString
                End If

                tmpDS = New DataSet

                ' One query fetches the three numeric codes. Each code is then picked out with its
                ' own Select on an_type_code, and a code with no row leaves its field unchanged.
                tmpDS = MyBase.PdO.getAssetNumData("", AssetSegmentDS.Tables(0).Rows(0).Item("asset_UUID").ToString, "115,6,4")
                If tmpDS.Tables(0).Rows.Count > 0 Then

                    If tmpDS.Tables(0).Rows.Count > 0 Then
                        Dim rows() As DataRow = tmpDS.Tables(0).Select("an_type_code=115")
                        If rows.Length > 0 Then
                            _FLA_Val = CSng(rows(0).Item("data_value").ToString)
                        End If

                        rows = tmpDS.Tables(0).Select("an_type_code=6")
                        If rows.Length > 0 Then
                            _fieldCurrentValue = CSng(rows(0).Item("data_value").ToString)
                        End If

                        rows = tmpDS.Tables(0).Select("an_type_code=4")
                        If rows.Length > 0 Then
                            _NpFreq = CInt(rows(0).Item("data_value").ToString)
                        End If

                    End If
                End If
            End If

        Catch e As Exception

        End Try


    End Sub


    Private Sub Load_PanelPowerSourceLineFrequency(Optional ByVal is_show As Boolean = True)
        Dim CarrierFreq As String = ""

        Dim AStypeID As String = _belmemexAsTypeID


        ' Chooses a carrier value from the asset type and the selected test. For example, asset
        ' type 2 with test 19 gives 24, and asset type 4 with test 21 gives 19. An asset type
        ' outside these cases shows a message.
        Select Case AStypeID
            Case 1, 2, 3, 5, 6, 7
                CarrierFreq = 19
                If (CDbl(_belmemexAsTypeID) = 2 Or CDbl(_belmemexAsTypeID) = 6) And (_selectedTestTypeID = 19 Or _selectedTestTypeID = 22) Then
                    CarrierFreq = 24
                End If
            Case 4, 8
                Select Case _selectedTestTypeID
                    Case 21, 24
                        CarrierFreq = 19
                    Case Else
                        CarrierFreq = 24
                End Select
            Case Else
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("No test id set"))
        End Select
        ' Fills the carrier-frequency combo from the setup rows with ts_nc_id 24 and stores the
        ' matched list value in _carrierFreqVal.
        If Not SetLabelAndCombo(cbo:=Me.cboCarrierFreq,
                       lbl:=Me.lblCarrierFreq,
                       ts_nc_id:=24,
                       Temp_Val:=Me._carrierFreqVal,
                       isShow:=is_show) Then
            is_show = False
        End If
    End Sub


    Private Sub setUpTestSetupPanels(ByVal ds_test_setup As DataSet, ByVal test_type_id As Integer)

        ' make_visible chains the combos together. Once one SetLabelAndCombo returns False, every
        ' later combo in this method is only cleared. For example, if no capture-type row exists,
        ' the trigger factor, length and trigger type combos all end up empty.
        Dim make_visible As Boolean = True
        If Not SetLabelAndCombo(cbo:=Me.cboCaptureType,
                                lbl:=Me.lblCaptureType,
                                ts_nc_id:=26,
                                Temp_Val:=Me._captureTypeVal,
                                isShow:=make_visible) Then
            make_visible = False
        End If

        If Not SetLabelAndCombo(cbo:=Me.cboTriggerFactor,
                                lbl:=Me.lblTriggerFactor,
                                ts_nc_id:=3,
                                Temp_Val:=Me._triggerFactorVal,
                                isShow:=make_visible) Then
            make_visible = False
        End If

        ' Only tests 12, 24 (ts_nc_id 4) and 22 (ts_nc_id 23) touch the trigger channel combo.
        ' Other tests leave its previous items in place.
        Select Case test_type_id
            Case 12, 24
                If Not SetLabelAndCombo(cbo:=Me.cboTriggerChannel,
                                        lbl:=Me.lblChannel,
                                        ts_nc_id:=4,
                                        Temp_Val:=Me._triggerChannelVal, 'triger_channel_val
                                        isShow:=make_visible) Then
                    make_visible = False
                End If
            Case 22
                If Not SetLabelAndCombo(cbo:=Me.cboTriggerChannel,
                                        lbl:=Me.lblChannel,
                                        ts_nc_id:=23,
                                        Temp_Val:=Me._triggerChannelVal, 'triger_channel_val
                                        isShow:=make_visible) Then
                    make_visible = False
                End If
        End Select

        If Not SetLabelAndCombo(cbo:=Me.cboCaptureLength,
                        lbl:=Me.lblCaptureLength,
                        ts_nc_id:=5,
                        Temp_Val:=Me._captureLengthVal,
                        isShow:=make_visible) Then
            make_visible = False
        End If
        If Not SetLabelAndCombo(cbo:=Me.cboPreTriggerLength,
                        lbl:=Me.lblTriggerLength,
                        ts_nc_id:=6,
                        Temp_Val:=Me._preTriggerLengthVal,
                        isShow:=make_visible) Then
            make_visible = False
        End If
        If Not SetLabelAndCombo(cbo:=Me.cboTriggerType,
                        lbl:=Me.lblTriggerType,
                        ts_nc_id:=2,
                        Temp_Val:=Me._triggerTypeVal,
                        isShow:=make_visible) Then
            make_visible = False
        End If
    End Sub

    Private Function SetLabelAndCombo(ByRef cbo As ComboBox, ByRef lbl As Label, ts_nc_id As String, ByRef Temp_Val As Single, Optional ByVal isShow As Boolean = False) As Boolean

        ' The label and combo are cleared before the isShow check, so a combo that is not shown
        ' ends up empty.
        lbl.Text = ""
        cbo.Items.Clear()
        cbo.Text = ""
        cbo.DisplayMember = "Text"
        If Not isShow Then
            Return False
        End If

        Dim TestDS_Rows() As DataRow
        Dim TestData As DataRow
        Dim TestConsts_Rows() As DataRow
        Dim cbo_number_of_rows As Short
        Dim cbo_selected_index As Short
        Dim cbo_list_id As String
        Dim cbo_item As ComboBox
        Dim testList As ArrayList

        ' Filters by point id, the selected section and the selected test type. Only the first
        ' matching row drives the label, the list and the stored value.
        TestDS_Rows = _dsTestSetup.Tables("q_belmemex_ts_channel_num_data_by_channel"). _
                 Select("ts_nc_id='" & ts_nc_id & "'" &
                 " AND belmemex_as_sect_id='" & _selectedSectionID & "' and test_type_id='" & _selectedTestTypeID & "'")

        If (TestDS_Rows.Length = 0) Then
            Return False
        End If
        TestData = TestDS_Rows(0)
        lbl.Text = CStr(TestData("ts_point_name"))
        cbo_list_id = CStr(TestData("ts_list_id"))

        ' A null list_style gives a fixed drop-down list. Otherwise the stored number is cast
        ' directly to a ComboBoxStyle.
        If (IsDBNull(TestData("list_style"))) Then
            cbo.DropDownStyle = ComboBoxStyle.DropDownList
        Else
            cbo.DropDownStyle = CInt(CStr(TestData("list_style")))
        End If

        ' Finds the allowed values for this point through ts_list_id. With no values the combo
        ' stays empty and the method returns False.
        TestConsts_Rows = _dsTestSetup.Tables("q_belmemex_ts_list_values").Select("ts_list_id='" + cbo_list_id + "'")

        If (TestConsts_Rows.Length = 0) Then
            Return False
        End If

        ' GetUpperBound gives the last index, so the loop covers every row. For 3 rows it runs
        ' over indexes 0 to 2.
        cbo_number_of_rows = TestConsts_Rows.GetUpperBound(0)
        For cbo_item_index As Short = 0 To cbo_number_of_rows
            ' Each entry is a ComboBox used only to carry data. Its Text is the caption, and its
            ' Tag is an ArrayList holding the setup row at index 0 and the list row at index 1.
            ' ChangeDSTestSetupCombo and the trigger factor handler read the Tag in that layout.
            cbo_item = New ComboBox
            cbo_item.Text = CStr(TestConsts_Rows(cbo_item_index)("ts_caption"))
            testList = New ArrayList
            testList.Add(TestData)
            testList.Add(TestConsts_Rows(cbo_item_index))
            cbo_item.Tag = testList
            cbo.Items.Add(cbo_item)
            ' The stored value is matched by text against each list value. For list values "1" and
            ' "2" with a stored data_value of "2", index 1 is selected and Temp_Val becomes 2.
            ' With no match, index 0 is selected and Temp_Val keeps its old value.
            If CStr(TestConsts_Rows(cbo_item_index)("ts_list_value")) = CStr(TestData("data_value")) Then
                cbo_selected_index = cbo_item_index
                Temp_Val = CSng(CStr(TestConsts_Rows(cbo_item_index)("ts_list_value")))
            End If
        Next
        ' Setting SelectedIndex raises the combo's SelectedIndexChanged handler. Callers hold
        ' _isTestPanelLoading so that handler does not write back.
        cbo.SelectedIndex = cbo_selected_index
        Return True
    End Function

    Private Function SaveTestSetup() As Boolean
        Dim result As Boolean = True

        Cursor.Current = Cursors.WaitCursor
        Try
            ' Nothing is stored unless a handler has set _dataChanged since the last save or test
            ' switch. In that case the method returns True without doing anything.
            If Me._dataChanged Then

                If Me._testLocChanged Then
                    ' Any selected entry, index 0 included, is copied into the channel location rows
                    ' here. The selection handler has already written the choice into q_belmemex_channel_test_location.
                    If Me.cboTestLocation.SelectedIndex >= 0 Then
                        ' Every channel location row for the selected section and tech class gets
                        ' the selected entry's Tag, which holds the location item id as text.
                        Dim test_setup_rows() As DataRow = _dsTestSetup.Tables("q_belmemex_ts_channel_test_location_by_channel_id").Select("belmemex_as_sect_id=" & _selectedSectionID & " and belmemex_tech_class_id=" & _selectedTechClass)
                        For Each row As DataRow In test_setup_rows
                            row("test_loc_item_id") = Me.cboTestLocation.SelectedItem.tag
                        Next
                    End If
                End If

                'Local PSN only, Change is put into local DB only
                Me.PdO.editChannelTestSetupDataset(_dsTestSetup, MyBase.UI.activeSelection.site.site_code)
                ' update the main copy
                _dsTestSetup.AcceptChanges()
                ' Refreshes the copy kept in activeSelection, so a later Reset restores the saved
                ' state rather than the state loaded when the form opened.
                MyBase.UI.activeSelection.test.test_setup = _dsTestSetup.Copy
                ' The queue result is not checked. A failure there is passed on by
                ' addToEACTaskQueue to the catch below, and the save returns False.
                addToEACTaskQueue()

                ' Cleared only after the store and the queue call both succeed. After an exception
                ' the flag stays True, so the next save tries again.
                Me._dataChanged = False
            End If
        Catch ex As Exception
            result = False
            Debug.DisplayError(ex, "ERROR SAVING EAM TEST SETUP")
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("There was an error in saving test setup."),
                            Global.belmemex.util.MultiLang.Translate("Test Setup"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Cursor.Current = Cursors.AppStarting
        Return result
    End Function

    Private Function addToEACTaskQueue() As String
        'Check for new payload for all unregistered devices
        Dim syncmessageID As String = ""
        Dim SENDTASKDS As New DataSet
        Dim results As New DataSet
        Dim gmtDateTime As String = ""


        Try

            Dim currentDateTime As Date = DateTime.Now.ToUniversalTime
            ' The request time is taken in UTC and formatted by the shared date helper. The same
            ' value is used for the request time and the last-updated time.
            gmtDateTime = Global.belmemex.util.General.convertTestDateTimeStandardFormat(currentDateTime.ToString, 0)

            ' The queue table is fetched for its columns. Its rows are then cleared and accepted,
            ' so the only row passed to createEACTaskQueue is the new one.
            SENDTASKDS = MyBase.PdO.getEACTaskQueue(, , , , , , , , , True, )
            SENDTASKDS.Tables(0).Rows.Clear()
            SENDTASKDS.AcceptChanges()
            Dim row As DataRow = SENDTASKDS.Tables(0).NewRow
            row("eac_uuid") = _eacUUID
            row("gmt_request_time") = gmtDateTime
            row("org_agent_site") = _refs.UI.activeSelection.Agent.agent_org_site
            row("agent_uuid") = _refs.UI.activeSelection.Agent.agent_uuid
            row("priority") = "1"
            row("completed") = "0"
            row("gmt_last_updated") = gmtDateTime
            row("last_upd_db_site") = _refs.UI.activeSelection.segment.segment_site
            row("last_upd_db_id") = "1"
            row("rstat_type_code") = "1"
            row("lc_isPending") = "1"
            row("eam_action_type") = "1"

            ' The task body is JSON built by joining strings, with the EAM uuid placed inside
            ' quotes.
            Dim task_str As String = "{  ""processDownSyncNewEAMConfigurations"": {""dataArea"": {""process"": { },""downSyncNewEAMConfigurations"": { ""eam_uuid"": """ & _eamUUID & """ } } } }"
            row("data_value") = task_str

            SENDTASKDS.Tables(0).Rows.Add(row)
            MyBase.PdO.createEACTaskQueue(SENDTASKDS, results)

            ' The new task id is taken from the first cell of the first result row. With no result
            ' rows the method returns an empty string.
            If results.Tables(0).Rows.Count > 0 Then
                syncmessageID = results.Tables(0).Rows(0).Item(0).ToString
            End If
            'now messages to DB have been submitted now TRIGGER the message on the bus
            Dim dbSide As New bodInterface("syncTaskOnly", "9.0", "1.0", _refs.UI.activeSelection.Agent.agent_uuid, "", _eacUUID, "", "", "", """message"" : ""sync status""", False)
            MyBase.AzureBus.SendMessage(dbSide.getJsonString)

        Catch e As Exception
            ' Any failure, in the insert or in the bus send, is passed on to the caller; the two
            ' cannot be told apart.
            syncmessageID = ""
            Throw
        End Try

        Return syncmessageID

    End Function

    Private Sub updateTestSetupDSWithNewValue(ByVal test_type_id As String, ByVal belmemex_as_sect_id As String, ByVal ts_nc_id As String, ByVal new_value As String)
        ' Writes new_value into every setup row matching the test, section and point id. This
        ' covers rows that the combo's own Tag row does not reach. Exceptions are swallowed. For
        ' test 12 and section 5, the filter reads test_type_id='12' and belmemex_as_sect_id='5'
        ' and ts_nc_id='24' for the carrier frequency.
        Try

            Dim tmpDS_Rows() As DataRow
            tmpDS_Rows = _dsTestSetup.Tables("q_belmemex_ts_channel_num_data_by_channel").Select("test_type_id='" &
                                                          test_type_id & "' and belmemex_as_sect_id='" & belmemex_as_sect_id & "' and ts_nc_id='" & ts_nc_id & "'")
            For Each tmpRow As DataRow In tmpDS_Rows
                tmpRow("data_value") = new_value
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Check rights of logged in agent for maningt eac devices config
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub checkRights()
        ' Service manager mode gets both rights without a check. Every other mode asks agentrights
        ' for each right separately.
        If MyBase.UI.activeSelection.appMode <> Global.belmemex.util.AppMode.SERVICE_MANAGER_MODE Then
            'Check if the agent has access to service config
            _testSetupRight = MyBase.UI.activeselection.agentrights.checkRights(agentRightsEnum.EAC_TS_CHANNEL)
            'Check if the agent has access to run tests
            _performTestRight = MyBase.UI.activeselection.agentrights.checkRights(agentRightsEnum.EAC_TS_CHANNEL_RUN_TESTS)
        Else
            'Since the service mgr has all rights dont waste time running the checkRights code
            _testSetupRight = True
            _performTestRight = True
        End If
    End Sub

    Private Sub checkTestupData(ByRef dsTestSetup As DataSet)
        ' Compares the data_value of each row with ts_nc_id 8 to 0. A missing table throws, and
        ' FormInitialize's catch handles that.
        Dim tmpRows() As DataRow = dsTestSetup.Tables("q_belmemex_ts_channel_num_data_by_channel").Select("ts_nc_id = 8")
        Dim res As Boolean = True
        For Each tmpRow As DataRow In tmpRows

            If tmpRow("data_value") = 0 Then
                res = False
            End If
        Next
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : SetupTechClassTab
    ' Date      : 2/15/2008
    ' Purpose   : create everything that needs to be done after FormTestSelection.setDB has called
    '             to allow for calls at various stages when a new databse is selectec
    '             verify everything is done between the database change and screen load
    '---------------------------------------------------------------------------------------
    '
    Private Sub SetupTechClassTab(ByRef tech_summary_dataset As DataSet, ByRef asset_section_dataset As DataSet, Optional ByVal initial_tech_class_id As Integer = 1)
        Dim tech_summary As belmemexTechSummaryAttribs
        Dim tech_classes As ArrayList
        Dim tabPageTech As TabPage

        ' Tech classes from the summary. The first one becomes the default selection, and an empty
        ' list throws right here.
        tech_classes = Me.loadTechTypeArray(tech_summary_dataset)
        Cursor.Current = Cursors.WaitCursor
        Me._selectedTechClass = tech_classes(0).belmemex_tech_class_id()

        TabTechClass.TabPages.Clear()

        For tech_class_index As Integer = 0 To tech_classes.Count - 1
            tech_summary = tech_classes(tech_class_index)
            ''Only add tech classes if used on the asset, determine via class name         
            Dim test_class_list As Object = MyBase.UI.getComponentRef(tech_summary.belmemex_tech_class_id)
            If Not test_class_list Is Nothing Then
                tabPageTech = New TabPage()
                tabPageTech.Text = "PdMAEYE"
                tabPageTech.Tag = tech_summary.belmemex_tech_class_id
                TabTechClass.TabPages.Add(tabPageTech)
                ' Selects the tab of the requested class and makes that class current. If the
                ' class has no tab, the first class from the list stays selected.
                If tech_summary.belmemex_tech_class_id = initial_tech_class_id Then
                    TabTechClass.SelectedIndex = TabTechClass.TabPages.Count - 1
                    _selectedTechClass = initial_tech_class_id
                End If
            End If
        Next
        Dim asset_has_drive As Boolean = False

        If _driveOnAsset = 1 Then asset_has_drive = True

        ' The section tabs must be built first, because SetupTestList filters by the
        ' _selectedSectionID that SetupSectionTab sets.
        SetupSectionTab(tech_summary_dataset, asset_section_dataset, asset_has_drive, _selectedTechClass)
        SetupTestList(tech_summary_dataset)

        ' Selecting index 0 runs processEvent through the list handler. The flag keeps the carrier
        ' and capture type handlers from writing loaded values back. An empty test list makes this
        ' assignment throw.
        _isFormLoading = True
        ListTestType.SelectedIndex = 0
        Cursor.Current = Cursors.AppStarting
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : SetupTestList
    ' Date      : 2/12/2008
    ' Purpose   : setup the test list for the selected tech class and Asset Section
    '---------------------------------------------------------------------------------------
    ' Inputs    : The dateset containing the all the Tech_Summary entries
    '---------------------------------------------------------------------------------------
    ' Outputs   : No output
    '---------------------------------------------------------------------------------------
    '
    Private Sub SetupTestList(ByRef dsTechSummary As DataSet)
        Dim getDataFromDB As New QueryTestTech
        Dim tmpContainerArray As ArrayList
        Dim singleTest As belmemexTechSummaryAttribs

        ' Builds the candidate tests for the current section and class. The first candidate's type
        ' id becomes current even if it is filtered out below.
        tmpContainerArray = getDataFromDB.get_test_name_List(dsTechSummary, Me._selectedSectionID, Me._selectedTechClass, MyBase.UI)
        _selectedTestTypeID = tmpContainerArray(0).Test_Type_id
        Me.ListTestType.Items.Clear()
        Me.ListTestType.DisplayMember = "Text"
        ' Only row 0 of the segment connection info is read. Its multi_mode value decides which
        ' tests are listed.
        Dim ds_connection_info As Object = MyBase.PdO.getSegmentConnectionInfo(MyBase.UI.activeSelection.segment.segment_uuid)
        Dim is_multimode As Integer = System.Convert.ToInt32(ds_connection_info.Tables("q_belmemex_segment_connection_info").Rows(0)("multi_mode"))
        For cnt As Integer = 0 To tmpContainerArray.Count - 1
            singleTest = tmpContainerArray(cnt)
            Select Case singleTest.testSelectionButtonSelected.ToLower
                Case "true"
                    If ShouldTestBeAddedToList(singleTest) Then
                        ' In multi_mode 3 only the first test of type "13" is added and the loop
                        ' stops there. In other modes every test that passes the checks is added.
                        ' In all modes a test must have testSelectionButtonSelected equal to
                        ' "true", in any letter case.
                        If is_multimode = 3 Then
                            If singleTest.test_type_id = "13" Then
                                Me.ListTestType.Items.Add(New ListItem(singleTest, " " & singleTest.test_name))
                                Exit For
                            End If
                        Else
                            Me.ListTestType.Items.Add(New ListItem(singleTest, " " & singleTest.test_name))
                        End If
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' The purpose of this method is to determine which tests should be added to the list of tests that
    ''' can next be run before testing.
    '''  
    ''' A EAM channel test setup with dismantled connections would not be able to perform tests 
    ''' without reconnection. To prevent the user from running tests while the EAM is dismantled an additional
    ''' access right must be granted. This access right is called TEST_STATION_TESTER. If the user
    ''' does not have the necessary TEST_STATION_TESTER access right, the dismantle test will not be
    ''' able to added to the list of tests that can be run.
    ''' </summary>
    ''' <param name="testSummary">Summary of test whicn may or may not be added to list</param>
    ''' <returns></returns>
    Private Function ShouldTestBeAddedToList(testSummary As belmemexTechSummaryAttribs) As Boolean

        ' Only test type 23 is restricted. It needs component access 6 and the station tester
        ' flag, and both are evaluated because the check uses And.
        If testSummary.test_type_id = 23 Then
            If MyBase.UI.checkcomponentaccess(6) And MyBase.UI.isStationTester Then
                'Atleast make the actions flagged as being valid visible.
                'The combo boxes can not be initalized until all data has been read in so only 
                'add the actions that user has the necessary access to perform
                Return True
            Else
                'Do not add action that requires advanced access rights to the EAM combo box
                'if the user does not have these rights
                Return False
            End If
        Else
            Return True
        End If

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : SetupSectionTab
    ' Date      : 2/12/2008
    ' Purpose   : setup the section tab for the selected tech class
    '---------------------------------------------------------------------------------------
    ' Inputs    : tech_class_id 
    '---------------------------------------------------------------------------------------
    ' Outputs   : No output
    '---------------------------------------------------------------------------------------

    Private Sub SetupSectionTab(ByRef tech_summary_dataset As DataSet, ByRef asset_sections_dataset As DataSet, ByVal asset_has_drive As Boolean, ByRef tech_class_id As Integer)
        Dim getDataFromDB As New QueryTestTech
        Dim tmp As ArrayList
        Dim single_Test_Setup As belmemexTechSummaryAttribs
        Dim tabPage1 As TabPage

        ' Section groups for the class, combining the tech summary with the asset's sections.
        tmp = getDataFromDB.get_belmemex_as_sect_name_Groups(tech_summary_dataset,
                                                         asset_sections_dataset,
                                                         CStr(tech_class_id))

        Cursor.Current = Cursors.WaitCursor
        'pre select the first section - must be done to avoid exceptions when adjusting tabs
        _selectedSectionID = tmp(0).belmemex_as_sect_id

        TabSection.TabPages.Clear()
        For tab_section_cnt As Integer = 0 To tmp.Count - 1
            single_Test_Setup = tmp(tab_section_cnt)
            ' Sections marked driveEnabled get a tab only when the asset has a drive. All other
            ' sections always get one.
            If Not single_Test_Setup.driveEnabled OrElse asset_has_drive Then
                tabPage1 = New TabPage()
                tabPage1.Text = single_Test_Setup.belmemex_as_sect_name
                tabPage1.Tag = single_Test_Setup.belmemex_as_sect_id
                TabSection.TabPages.Add(tabPage1)
            End If

        Next
        ' The selection moves to the first tab that is actually shown. For example, with groups
        ' [drive section, plain section] and no drive, the plain section's id becomes current. If
        ' no tab is shown, the first group's id stays current.
        If TabSection.TabPages.Count > 0 Then
            _selectedSectionID = TabSection.TabPages(0).Tag
        End If
        Cursor.Current = Cursors.AppStarting

    End Sub


    '---------------------------------------------------------------------------------------
    ' Procedure : loadTechTypeArray
    ' Date      : 1/17/2008
    ' Purpose   : get all the techs for an asset type
    '---------------------------------------------------------------------------------------
    '
    Private Function loadTechTypeArray(ByRef tech_type_dataset As DataSet) As ArrayList
        ' Lets QueryTestTech group the summary rows by tech class. The result is returned without
        ' further filtering.
        Dim getTechTestGroups As New QueryTestTech
        Dim tmp As ArrayList

        tmp = getTechTestGroups.get_belmemex_tech_Groups(tech_type_dataset)

        Return tmp

    End Function


    '---------------------------------------------------------------------------------------
    ' Procedure : setTestPanel
    ' Date      : 2/18/2008
    ' Purpose   : setup lables and comboboxes for the slected test
    '---------------------------------------------------------------------------------------
    ' Inputs    : test_type_id
    '---------------------------------------------------------------------------------------
    '
    Private Sub setTestPanel(ByVal test_type_id As Integer, ByVal belmemex_as_sect_id As Integer)
        ' All panels are hidden first. Only tests 12, 22 and 24 show any of them, so every other
        ' listed test leaves them hidden.
        hideTestSetUpPanels()
        Select Case test_type_id
            Case 10
            Case 14
            Case 15
            Case 20
            Case 11
            Case 12, 22, 24 'Transient Pattern 12
                'Update inrush capture lengths
                UpdateInrushCaptureLengthsForTestAndAssetTypes()

                ' Determine if Capture Type combo box is visible
                Dim disableCaptureTypeSelection As New Generic.List(Of Integer)({4, 5, 20, 21, 3, 19}) 'RPM, THIKNESS AND VARIBLE PHASE READ - Section Ids
                ' The capture type controls are hidden for the listed section ids. For example,
                ' section 4 hides them and section 33 shows them.
                showPanelContent(PanelCaptureType2, Not disableCaptureTypeSelection.Contains(belmemex_as_sect_id))
                showPanelContent(PanelInRushTop2, True)
                showPanelContent(PanelInrushPreTrigger2, True)
            Case 13, 21
            Case 16 'Impedance - 16
            Case 18 'Current - 18
            Case 19
        End Select
    End Sub


    '---------------------------------------------------------------------------------------
    ' Procedure : hideTestSetUpPanels
    ' Date      : 3/9/2008
    ' Purpose   : sets all panels to invisible to be will be dispayed later for every possible needed panel
    '---------------------------------------------------------------------------------------
    '
    Private Sub hideTestSetUpPanels()
        showPanelContent(PanelCaptureType2, False)

        showPanelContent(PanelInRushTop2, False)

        showPanelContent(PanelInrushPreTrigger2, False)

    End Sub

    Private Sub showPanelContent(ByRef panel_to_edit As Panel, ByVal show_content As Boolean)
        ' Toggles each child control rather than the panel itself. Any error is swallowed.
        Try
            For Each ctrl As Control In panel_to_edit.Controls
                ctrl.Visible = show_content
            Next
        Catch e As Exception

        End Try

    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : processEvent 
    ' Date      : 2/13/2008
    ' Purpose   : handles the event procesfor each type of test thet be be perfored
    '---------------------------------------------------------------------------------------
    ' Inputs    : System.Object)
    '---------------------------------------------------------------------------------------
    '
    Private Sub processEvent(ByVal sender As Object)
        ' The change flags start False for each newly selected test. The handlers set them again
        ' when the user edits something.
        Me._dataChanged = False
        Me._testLocChanged = False

        ' While this is True, the combo events raised by refilling the panel do not write to the
        ' DataSet. It is cleared at the end of this method.
        _isTestPanelLoading = True

        ' sender is ListTestType, and the Tag of its selected ListItem carries the chosen test's
        ' attributes.
        Me._rightTabAttribs = CType(sender.SelectedItem.Tag, belmemexTechSummaryAttribs)
        Me._selectedTechClass = CInt(Me._rightTabAttribs.belmemex_tech_class_id)
        Me._selectedTestTypeID = CInt(Me._rightTabAttribs.test_type_id)


        ' Publishes the choice before the panels load. The test location handler later reads the
        ' test type and section from activeSelection.
        setActiveSelection(Me._rightTabAttribs)

        ' The order matters. Combos are filled first, then setTestPanel prunes capture lengths and
        ' sets panel visibility, then locations and notes are loaded.
        Load_PanelPowerSourceLineFrequency()
        setUpTestSetupPanels(_dsTestSetup, _selectedTestTypeID)

        setTestPanel(_selectedTestTypeID, _selectedSectionID)

        LoadTestLocations()
        loadPreTestNotes(_selectedTestTypeID)

        ' Only test 12 refreshes the trigger controls' visibility from the loaded trigger type.
        If (_selectedTestTypeID = "12") Then
            update_TriggerTypeSet()
        End If
        _isTestPanelLoading = False

    End Sub

    Private Sub appendNamePlateTableToTestSetup(ByRef incoming_dataset As DataSet)
        ' Replaces any nameplate table with a new Item/Value table. NpFreq is always added, and
        ' FLA and TriggerDuration are added only for tests 12, 22 and 24.
        Dim namePlateName As String = "NamePlate"
        If (incoming_dataset.Tables.Contains(namePlateName)) Then
            incoming_dataset.Tables.Remove(namePlateName)
        End If
        Dim namePlate As New DataTable("Nameplate")
        namePlate.Columns.Add("Item", GetType(String))
        namePlate.Columns.Add("Value", GetType(String))

        namePlate.Rows.Add("NpFreq", Me._NpFreq.ToString)

        If _selectedTestTypeID = 12 Or _selectedTestTypeID = 22 Or _selectedTestTypeID = 24 Then
            namePlate.Rows.Add("FLA", Me._FLA_Val.ToString)
            Dim tmpstrT As String = "5"
            ' TriggerDuration comes from the first row with channel_ts_id 17 and falls back to
            ' "5". For test 22 with no such row, the table holds NpFreq, FLA and "5".
            Dim tmpRows() As DataRow = incoming_dataset.Tables("q_belmemex_ts_channel_num_data_by_channel").Select("channel_ts_id=17")
            If tmpRows.Length > 0 Then
                tmpstrT = tmpRows(0)("data_value").ToString
            End If
            namePlate.Rows.Add("TriggerDuration", tmpstrT)
        End If
        incoming_dataset.Tables.Add(namePlate)
        ' AcceptChanges marks the new rows as unchanged, so the modified-rows checks in Cancel and
        ' Reset ignore them.
        incoming_dataset.AcceptChanges()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click

        ' The save prompt appears only when modified rows exist and the agent has the setup right.
        ' The form closes in every case, including when the user answers No.
        If Not _dsTestSetup.GetChanges(DataRowState.Modified) Is Nothing Then
            If _testSetupRight = True Then
                If MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Do you want to save test setup settings?"),
                                   Global.belmemex.util.MultiLang.Translate("Test Selection"), MessageBoxButtons.YesNo,
                                   MessageBoxIcon.Question) = DialogResult.Yes Then
                    If SaveTestSetup() Then
                        MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Test Setup saved!"),
                                         Global.belmemex.util.MultiLang.Translate("Setup Saved"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

        End If
        MyBase.Close()
    End Sub

    Private Sub BtnTestLoc_Click(sender As Object, e As EventArgs) Handles BtnTestLoc.Click
        ' Opens the location dialog on the shared setup DataSet and then reloads the locations to
        ' show what it changed. Before any test is picked, _rightTabAttribs is Nothing and the
        ' catch shows the message.
        Try
            Using new_form_test_loc_selection As New FormTestLocSelection()
                Dim selectedTechClassID As Integer = CInt(Me._rightTabAttribs.belmemex_tech_class_id)
                new_form_test_loc_selection.formInitialize(_dsTestSetup, _selectedTestTypeID, _selectedSectionID, selectedTechClassID, _driveOnAsset, _exciteType, False, -1, True)
                new_form_test_loc_selection.ShowDialog()
            End Using
            LoadTestLocations()
        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Error showing test location picture"),
                    Global.belmemex.util.MultiLang.Translate("Test Location Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub BottonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottonSave.Click
        If SaveTestSetup() Then
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Test Setup saved!"),
                            Global.belmemex.util.MultiLang.Translate("Setup Saved"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    Private Sub ButtonReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReset.Click
        'If test setup has been changed, reset the test setup changes
        Dim tmpDS As DataSet = Me._dsTestSetup.GetChanges(DataRowState.Modified)
        If tmpDS Is Nothing Then Exit Sub

        Try
            ' Restores the copy stored in activeSelection by the last load or save. It then runs
            ' FormInitialize again with the default tech class 1, which rebuilds every tab and
            ' list.
            Me._dsTestSetup = MyBase.UI.activeSelection.test.test_setup.copy
            Me._dsTestSetup.AcceptChanges()
            Call FormInitialize(Me._dsTechSummary, Me._dsTestSetup)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Global.belmemex.util.MultiLang.Translate("Test Selection - Reset"),
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LoadTestLocations()

        Dim TestDS_ORows() As DataRow
        Dim cboIndex As Integer
        Dim cboCnt As Integer
        Dim cbo_loc_seq As Integer
        Dim cbo_loc_name As String
        Dim cbo_loc_id As String
        Dim cbo_item As ComboBox
        Dim SavedTestLoc As Integer
        Dim tmplocid As String = ""
        Dim TechClassId As Integer

        ' Finding the locations takes three lookups: the saved location of the current test and
        ' section, then the location set for section, drive, class and excite type, then the
        ' displayable items of that set.
        TechClassId = CInt(Me._rightTabAttribs.belmemex_tech_class_id)

        TestDS_ORows = _dsTestSetup.Tables("q_belmemex_ts_channel_test_location_by_channel_id").Select("test_type_id = '" & Me._selectedTestTypeID & "' and belmemex_as_sect_id = '" & Me._selectedSectionID & "'")


        ' With no saved location row, the location combo, its button and the pre-test notes are
        ' hidden.
        If (TestDS_ORows.Length = 0) Then
            cboTestLocation.Visible = False
            BtnTestLoc.Visible = False
            rtbPreTestNotes.Visible = False

            Exit Sub
        End If

        cboTestLocation.Visible = True
        BtnTestLoc.Visible = True
        rtbPreTestNotes.Visible = True
        ' The first matching row supplies the location item id to select.
        SavedTestLoc = TestDS_ORows(0)("test_loc_item_id")

        'TAKE LOAD CONDITION OUT OF LOAD PIC SEQ At the beginning
        TestDS_ORows = _dsTestSetup.Tables("q_belmemex_test_locations_by_channel_id").Select("belmemex_as_sect_id = '" & Me._selectedSectionID & "' and has_drive='" & Me._driveOnAsset & "' and belmemex_tech_class_id=" & TechClassId & " and excite_type='" & Me._exciteType & "'")
        If TestDS_ORows.Length > 0 Then
            tmplocid = " and test_loc_id='" & TestDS_ORows(0)("test_loc_id").ToString & "' "
        End If

        ' Only items with display=1 are listed, sorted by ordering_seq ascending.
        TestDS_ORows = _dsTestSetup.Tables("q_belmemex_channel_test_location").Select("belmemex_as_sect_id = '" & Me._selectedSectionID & "' and has_drive='" & Me._driveOnAsset & "' and display=1 and belmemex_tech_class_id=" & TechClassId & " and excite_type='" & Me._exciteType & "' and test_type_id = '" & Me._selectedTestTypeID & "'" & tmplocid, "ordering_seq asc")

        cboTestLocation.Items.Clear()
        cboTestLocation.DisplayMember = "Text"
        cboIndex = 0
        For cboCnt = 0 To TestDS_ORows.Length - 1
            cbo_item = New ComboBox
            cbo_loc_seq = TestDS_ORows(cboCnt)("ordering_seq")
            cbo_loc_name = TestDS_ORows(cboCnt)("name")
            cbo_loc_id = TestDS_ORows(cboCnt)("test_loc_item_id")

            ' The entry whose id equals the saved location is selected. With no match, the first
            ' entry is selected.
            If (cbo_loc_id = SavedTestLoc) Then
                cboIndex = cboCnt
            End If

            ' A negative sequence adds no prefix. Sequences under 10 get an extra space to line up
            ' with two-digit ones: 3 gives "3  - name" and 12 gives "12 - name".
            If (cbo_loc_seq < 0) Then
            ElseIf cbo_loc_seq < 10 Then
                cbo_loc_name = CStr(cbo_loc_seq) & "  - " & cbo_loc_name
            Else
                cbo_loc_name = CStr(cbo_loc_seq) & " - " & cbo_loc_name
            End If

            cbo_item.Text = cbo_loc_name
            cbo_item.Tag = CStr(cbo_loc_id)
            cboTestLocation.Items.Add(cbo_item)
        Next
        ' processEvent keeps _isTestPanelLoading True while this runs, so the location handler
        ' ignores the selection. When called after the location dialog, the handler runs and marks
        ' the data changed.
        _inTestLocInitialize = True
        cboTestLocation.SelectedIndex = cboIndex
        _inTestLocInitialize = False
        _testLocIndex = cboIndex
    End Sub

    Private Sub cboTestLocation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTestLocation.SelectedIndexChanged
        Dim selectedTestType As Integer
        Dim selectedAssetSection As Integer
        Dim asTypeTestRows() As DataRow
        Dim selIndex As Integer
        Dim selLocId As Integer
        ' Changes made while the panel refills are ignored.
        If Me._isTestPanelLoading Then
            Exit Sub
        End If

        ' SUPER IMPORTANT
        Me._testLocChanged = True
        ' SUPER IMPORTANT

        selectedTestType = MyBase.UI.ActiveSelection.test.test_type_id
        selectedAssetSection = MyBase.UI.ActiveSelection.test.belmemex_as_sect_id


        ' Only the first row matching test, section, excite type and drive flag receives the new
        ' location id, converted from the entry's text Tag.
        asTypeTestRows = _dsTestSetup.Tables("q_belmemex_channel_test_location").Select("test_type_id = '" & selectedTestType & "' and belmemex_as_sect_id = '" & selectedAssetSection & "' " & " and excite_type='" & Me._exciteType & "'" & " and has_drive='" & Me._driveOnAsset & "'")

        selIndex = cboTestLocation.SelectedIndex
        selLocId = cboTestLocation.Items(selIndex).tag

        asTypeTestRows(0).Item("test_loc_item_id") = selLocId
        Me._testLocIndex = selLocId
        Me._testLocChanged = True


        ' Marks the data changed, so SaveTestSetup runs and copies the location into the channel
        ' location rows.
        Me._dataChanged = True

    End Sub

    Private Sub TabTechClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabTechClass.SelectedIndexChanged
        ' The section tabs are rebuilt under _isFormLoading, so TabSection's handler ignores the
        ' tab changes. Afterwards the test list is rebuilt and index 0 is selected, which runs
        ' processEvent.
        If Me._isFormLoading Then
            Exit Sub
        End If

        Me._selectedTechClass = CInt(TabTechClass.SelectedTab.Tag)
        Me._isFormLoading = True
        Dim asset_has_drive As Boolean = False
        If _driveOnAsset = 1 Then asset_has_drive = True
        SetupSectionTab(Me._dsTechSummary, Me._dsAssetSections, asset_has_drive, Me._selectedTechClass)
        Me._isFormLoading = False
        SetupTestList(Me._dsTechSummary)
        Me.ListTestType.SelectedIndex = 0

    End Sub

    Private Sub TabSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabSection.SelectedIndexChanged
        ' Rebuilds the test list for the newly selected section. Selecting index 0 then loads that
        ' test's panel.
        If Me._isFormLoading Then
            Exit Sub
        End If
        Me._selectedSectionID = CInt(TabSection.SelectedTab.Tag)
        SetupTestList(_dsTechSummary)
        Me.ListTestType.SelectedIndex = 0
    End Sub

    Private Sub ListTestType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListTestType.SelectedIndexChanged
        ' Any error while loading the selected test is reported in a message box and not thrown.
        Try
            processEvent(sender)
        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("There was an error setting up for selected test."),
                           Global.belmemex.util.MultiLang.Translate("Test Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : FormTestSelection_OnResize 
    ' Date      : 3/12/2008
    ' Purpose   : used to resize the tab controls
    '---------------------------------------------------------------------------------------
    ' Inputs    : None
    '---------------------------------------------------------------------------------------
    ' Outputs   : None
    '---------------------------------------------------------------------------------------
    '
    Private Sub FormTestSelection_OnResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Resizing is skipped during loading.
        If Me._isFormLoading Then
            Exit Sub
        End If

        resizeTabs()
    End Sub


    Private Sub resizeTabs()
        ' The class tabs and the test list stretch to the right edge of pnlSelection. The section
        ' tabs and the test list stretch to its bottom.
        TabTechClass.Width = pnlSelection.Width - TabTechClass.Left
        TabSection.Height = pnlSelection.Height - TabSection.Top
        ListTestType.Width = TabTechClass.Width
        ListTestType.Height = TabSection.Height
    End Sub

    Private Sub loadPreTestNotes(Optional ByVal test_type_id As String = "17")
        ' Shows the first message row for the test type. The row is stored in Tag so LostFocus and
        ' KeyPress can reach it. With no row, Tag keeps its earlier value.
        rtbPreTestNotes.Text = ""
        Dim tmp_rows() As DataRow = _dsTestSetup.Tables("q_belmemex_channel_messages").Select("test_type_id='" & test_type_id & "'")
        If tmp_rows.Length > 0 Then
            rtbPreTestNotes.Text = tmp_rows(0).Item("data_value")
            rtbPreTestNotes.Tag = tmp_rows(0)
        Else
            Debug.WriteLine($"Looking to create a pretest message for testTypeId: {test_type_id} but it found no rows in createPreTestMsg. Exiting the method...")
        End If

    End Sub

    Private Sub rtbPreTestNotes_LostFocus(sender As Object, e As EventArgs) Handles rtbPreTestNotes.LostFocus
        Try
            ' The row is changed only when the text really differs. lc_ispending becomes 2 in user
            ' mode and 0 in every other mode, and _dataChanged is set so the next save stores it.
            If sender.tag Is Nothing Then Exit Sub
            Dim tmp_row As DataRow = sender.tag
            Dim newVal As String = sender.text
            If newVal <> tmp_row("data_value") Then
                tmp_row("data_value") = newVal
                If MyBase.UI.activeSelection.appMode = Global.belmemex.util.AppMode.USER_MODE Then
                    tmp_row("lc_ispending") = 2
                Else
                    tmp_row("lc_ispending") = 0
                End If
                Me._dataChanged = True
            End If
        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Error setting new Pre Test Message"),
                            Global.belmemex.util.MultiLang.Translate("Pre Test Message"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub rtbPreTestNotes_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rtbPreTestNotes.KeyPress
        Dim tmp_row As DataRow
        Dim maxLength As Integer = 200

        ' Typing is blocked when no message row is attached. Otherwise the note is capped at 200
        ' characters, and Backspace is still allowed at the cap.
        If sender.tag Is Nothing Then
            e.Handled = True
            Exit Sub
        End If
        tmp_row = sender.tag
        If sender.Text.Length >= maxLength And Not e.KeyChar = ChrW(Keys.Back) Then
            e.Handled = True
            Exit Sub
        End If

    End Sub

    Private Sub resetAssetTSBtn_Click(sender As Object, e As EventArgs) Handles resetAssetTSBtn.Click

        ' No is the default button. On Yes all action buttons are disabled while the reset runs,
        ' and the form closes afterwards whether the reset succeeded or not.
        If MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("This will reset the Channel Test Setup and SCM.{0}Do you wish to continue?", Environment.NewLine),
                       Global.belmemex.util.MultiLang.Translate("Reset Test Setup"), MessageBoxButtons.YesNo,
                       MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

            ButtonTest.Enabled = False
            BottonSave.Enabled = False
            ButtonReset.Enabled = False
            ButtonCancel.Enabled = False

            Cursor.Current = Cursors.WaitCursor
            resetChannelTSAndSCM()
            Cursor.Current = Cursors.Default

            MyBase.Close()
        End If
    End Sub
    Private Sub resetChannelTSAndSCM()

        Dim tmpDBDS As New DataSet
        Dim channeluuid As New DataSet
        Dim eamUUID As String = ""
        Dim segment_has_drive As Boolean = False
        Try
            ' The EAM uuid and the drive flag come from row 0 of the segment's connection info.
            ' Drive counts as present only when the flag is the text "1".
            channeluuid = MyBase.PdO.getSegmentConnectionInfo(_segmentUUIDVal)
            eamUUID = channeluuid.Tables(0).Rows(0).Item("eam_UUID").ToString

            If channeluuid.Tables(0).Rows(0).Item("segment_has_drive").ToString = "1" Then
                segment_has_drive = True
            End If
            Dim currentRow As DataRow = _dsTestSetup.Tables("q_belmemex_channel").Rows(0)
            'Get Channel TS and SCM UDL
            Dim scmObj As New Global.belmemex.util.SCMInterfaces(MyBase.PdO, MyBase.UI)
            ' A new test setup and SCM set is built from the channel's asset type and multi_mode
            ' before anything is removed, so a failure while building leaves the stored data
            ' untouched.
            tmpDBDS = scmObj.buildChannelEAMTSAndSCM(currentRow("belmemex_as_type_id"), currentRow("multi_mode"), eamUUID, channeluuid.Tables(0).Rows(0).Item("channel_on_seg_asset_assignment").ToString, "", "", segment_has_drive)
            currentRow = Nothing

            ' A copy of the current setup, renamed "delete_channel", tells removeEAMOnSegment what
            ' to delete. The new set is created only if that removal succeeds.
            Dim ts_list_to_remove As DataSet = _dsTestSetup.Copy
            ts_list_to_remove.DataSetName = "delete_channel"
            MyBase.PdO.removeMsgByChannel(eamUUID) 'remove channel test setup info form IPSN DB
            Dim result As Boolean = MyBase.PdO.removeEAMOnSegment(ts_list_to_remove)
            If result Then
                result = MyBase.PdO.createChannelEAMTSAndSCM(tmpDBDS, , _segmentSiteVal)
                MyBase.PdO.CreateChannelMsg(tmpDBDS, , _segmentSiteVal)
            End If
            If result Then
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Test setup has been reset successfully"),
                                Global.belmemex.util.MultiLang.Translate("Reset Test Setup"), MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            Else
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("An error occurred while resetting the Channel test Setup"),
                                Global.belmemex.util.MultiLang.Translate("Reset Test Setup Error"), MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("An error occurred while resetting the Channel test Setup"),
                            Global.belmemex.util.MultiLang.Translate("Reset Test Setup Error"), MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub setTestLocationNotAssigned(ByRef channel_ts_and_scm_template_ds As DataSet, ByVal channel_uuid As String, Optional ByVal has_drive As Integer = 0)
        Dim tmpDS_Rows() As DataRow
        Dim tmpRow As DataRow
        Dim test_loc_items_ds As New DataSet
        Try
            ' For each tech summary row, looks for a displayable location item of type 0 with
            ' ordering_seq -1 that matches excite type, drive, section and class. The first match
            ' becomes a new channel location row with a fresh Guid. Errors are swallowed, and any
            ' rows already added stay.
            test_loc_items_ds = MyBase.PdO.getTestLocationItemsList
            For Each dr As DataRow In channel_ts_and_scm_template_ds.Tables("q_belmemex_channel_tech_summary_by_asset_type").Rows

                tmpDS_Rows = test_loc_items_ds.Tables(0).Select("display=1 and test_loc_type_id=0 and excite_type='" & _exciteType & "' and ordering_seq=-1" & " and has_drive=" & has_drive & " and belmemex_as_sect_id=" & dr.Item("belmemex_as_sect_id") & " and belmemex_tech_class_id=" & dr.Item("belmemex_tech_class_id"))

                If tmpDS_Rows.Length > 0 Then
                    tmpRow = channel_ts_and_scm_template_ds.Tables("q_belmemex_channel_test_location_by_channel_id").NewRow
                    tmpRow("UUID") = System.Guid.NewGuid
                    tmpRow("channel_uuid") = channel_uuid
                    tmpRow("test_type_id") = dr.Item("test_type_id")
                    tmpRow("belmemex_as_sect_id") = dr.Item("belmemex_as_sect_id")
                    tmpRow("belmemex_tech_class_id") = dr.Item("belmemex_tech_class_id")
                    tmpRow("test_loc_item_id") = tmpDS_Rows(0).Item("test_loc_item_id")
                    channel_ts_and_scm_template_ds.Tables("q_belmemex_channel_test_location_by_channel_id").Rows.Add(tmpRow)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cboCarrierFreq_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCarrierFreq.SelectedIndexChanged
        ' Each setup combo follows the same pattern. ChangeDSTestSetupCombo writes the row held in
        ' the entry's Tag, and the update call then sets every matching row. This handler skips
        ' that update while the form is loading.
        ChangeDSTestSetupCombo(sender, _carrierFreqVal)

        If Not _isFormLoading Then
            updateTestSetupDSWithNewValue(_selectedTestTypeID, _selectedSectionID, 24, _carrierFreqVal)
            _dataChanged = True
        End If
    End Sub
    Private Sub cboxCaptureType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCaptureType.SelectedIndexChanged
        ' Capture lengths are recomputed first, because which lengths remain depends on the
        ' capture type index.
        UpdateInrushCaptureLengthsForTestAndAssetTypes()
        ChangeDSTestSetupCombo(sender, _captureTypeVal)

        If Not _isFormLoading Then
            updateTestSetupDSWithNewValue(_selectedTestTypeID, _selectedSectionID, 26, _captureTypeVal)
            _dataChanged = True
        End If
    End Sub

    Private Sub cboTriggerType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTriggerType.SelectedIndexChanged
        ' Changing the trigger type also refreshes the trigger controls' visibility and the
        ' allowed capture lengths. The DataSet rows are updated under ts_nc_id 25.
        ChangeDSTestSetupCombo(sender, _triggerTypeVal)
        update_TriggerTypeSet()
        UpdateInrushCaptureLengthsForTestAndAssetTypes()
        If Not _isTestPanelLoading Then
            updateTestSetupDSWithNewValue(_selectedTestTypeID, _selectedSectionID, 25, _triggerTypeVal)
            _dataChanged = True
        End If
    End Sub

    Private Sub cboTriggerChannel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTriggerChannel.SelectedIndexChanged
        ChangeDSTestSetupCombo(sender, _triggerChannelVal)
        If Not _isTestPanelLoading Then
            updateTestSetupDSWithNewValue(_selectedTestTypeID, _selectedSectionID, 4, _triggerChannelVal)
            _dataChanged = True
        End If
    End Sub

    Private Sub cboCaptureLength_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCaptureLength.SelectedIndexChanged
        ChangeDSTestSetupCombo(sender, _captureLengthVal)
        If Not _isTestPanelLoading Then
            updateTestSetupDSWithNewValue(_selectedTestTypeID, _selectedSectionID, 5, _captureLengthVal)
            _dataChanged = True
        End If
    End Sub

    Private Sub cboPreTriggerLength_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPreTriggerLength.SelectedIndexChanged
        ChangeDSTestSetupCombo(sender, _preTriggerLengthVal)
        If Not _isTestPanelLoading Then
            updateTestSetupDSWithNewValue(_selectedTestTypeID, _selectedSectionID, 6, _preTriggerLengthVal)
            _dataChanged = True
        End If
    End Sub


    Private Sub cboTriggerFactor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTriggerFactor.SelectedIndexChanged
        ' Trigger level is the factor times a current. FLA is the default current, and the five
        ' listed test and section pairs use the value stored in _fieldCurrentValue instead,
        ' labelled BFC. For example, factor 1.5 with FLA 40 shows 60.00.
        Dim f As Font = rtfTriggerLevel.SelectionFont
        Dim style As FontStyle = FontStyle.Bold
        'Trigger Level = trigger factor times the selected current
        Dim triggerFactor As Single = (CSng(sender.SelectedItem.tag(1)("ts_list_value")))
        Dim ampsVal As Single = _FLA_Val
        Dim ampType As String = "FLA"
        If (_selectedTestTypeID = 24 And _selectedSectionID = 33) Or (_selectedTestTypeID = 22 And _selectedSectionID = 34) Or (_selectedTestTypeID = 24 And _selectedSectionID = 34) Or
            (_selectedTestTypeID = 22 And _selectedSectionID = 5) Or (_selectedTestTypeID = 22 And _selectedSectionID = 3) Then
            ampsVal = Me._fieldCurrentValue
            ampType = "BFC"
        End If

        Dim triggerLevel As Double = triggerFactor * ampsVal

        Dim start_point As Int16 = rtfTriggerLevel.Text.Length

        rtfTriggerLevel.Text = Global.belmemex.util.MultiLang.TranslateFormat(" X  {0} {2}  =  {1} Trigger Level (Amps)", ampsVal, triggerLevel.ToString("F2"), ampType)
        rtfTriggerLevel.Select(start_point, triggerLevel.ToString.Length)
        ' Applies a bold font to a selected span of the new text.
        rtfTriggerLevel.SelectionFont = New Font(f.FontFamily, f.Size, style)

        ChangeDSTestSetupCombo(sender, _triggerFactorVal)
        If Not _isTestPanelLoading Then
            updateTestSetupDSWithNewValue(_selectedTestTypeID, _selectedSectionID, 3, _triggerFactorVal)
            _dataChanged = True
        End If
    End Sub

    Private Sub ChangeDSTestSetupCombo(ByVal c As ComboBox, ByRef Temp_Val As Single)
        Try
            ' Writes only when the entry has a Tag and the panel is not refilling. Tag(0) is the
            ' setup row, which receives the list value in invariant culture form. Tag(1) is the
            ' list row, whose value also goes into Temp_Val. Errors are shown and then thrown
            ' again to the handler.
            If Not c.SelectedItem.Tag Is Nothing And Not _isTestPanelLoading Then
                'grab the selected combo then load is with the Common/Unique values
                'similar to setup at key values
                ' responsible for resetting the newly selected index and the string column of the container. 
                c.SelectedItem.Tag(0).item("data_value") = Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(c.SelectedItem.Tag(1)("ts_list_value"))
                Temp_Val = c.SelectedItem.Tag(1)("ts_list_value")
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try

    End Sub

    Private Sub update_TriggerTypeSet()
        ' The trigger factor, trigger level and pre-trigger controls are shown only when the
        ' trigger type value is 2. For example, a value of 1 hides them.
        Dim boolVal As Boolean = True
        If Not _triggerTypeVal = 2 Then
            boolVal = False
        End If

        rtfTriggerLevel.Visible = boolVal
        cboTriggerFactor.Visible = boolVal
        lblTriggerFactor.Visible = boolVal
        lblTriggerLength.Visible = boolVal
        cboPreTriggerLength.Visible = boolVal
    End Sub

    Private Sub UpdateInrushCaptureLengthsForTestAndAssetTypes()
        ' The capture-length combo is refilled with isShow forced to True, so it fills even if an
        ' earlier combo failed. The refilled list is then pruned.
        Try
            ' force one sec and five sec length to show up initially
            SetLabelAndCombo(cbo:=Me.cboCaptureLength, lbl:=Me.lblCaptureLength, ts_nc_id:=5, Temp_Val:=Me._captureLengthVal, isShow:=True)
            ' selectively remove one and five sec capture length depending on number of channels, type of sensor and trigger type
            InRushCaptureLengthModifier_UpdateInrushCaptureLengthsForTestAndAssetTypes()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Sub InRushCaptureLengthModifier_UpdateInrushCaptureLengthsForTestAndAssetTypes()
        Try
            'Select whether to show one or five second capture by triggerType
            Dim boolShouldShowOneSecond As Boolean = ShouldDisplayOneSecondCaptureLength()
            Dim boolShouldShowFiveSecond As Boolean = ShouldDisplayFiveSecondCaptureLength()

            Dim listToRemove As New List(Of Object)()
            Dim cboNumberOfRows As ComboBox
            For cboIndex = 0 To cboCaptureLength.Items.Count - 1
                cboNumberOfRows = cboCaptureLength.Items(cboIndex)
                If (boolShouldShowFiveSecond = False) Then
                    If cboNumberOfRows.Text = 5 Then
                        listToRemove.Add(cboNumberOfRows)
                    End If
                End If
                If (boolShouldShowOneSecond = False) Then
                    If cboNumberOfRows.Text = 1 Then
                        listToRemove.Add(cboNumberOfRows)
                    End If
                End If
            Next
            For Each dd_list_item In listToRemove
                cboCaptureLength.Items.Remove(dd_list_item)
            Next
            If cboCaptureLength.SelectedIndex < 0 Then
                cboCaptureLength.SelectedIndex = 0
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub



    Private Function ShouldDisplayOneSecondCaptureLength() As Boolean
        ' One second needs a non-manual trigger, a six-channel capture type and a suitable asset
        ' type. For example, trigger index 0 removes it whatever the capture type.
        If IsManualTriggerType() Then Return False
        If CaptureTypeIsSixChannel() Then
            Return SectionTypeIsValidForSixChannel()
        Else
            Return False
        End If
    End Function

    Private Function ShouldDisplayFiveSecondCaptureLength() As Boolean
        ' Five seconds ignores the trigger type and needs only the capture type and the asset
        ' type.
        If CaptureTypeIsSixChannel() Then
            Return SectionTypeIsValidForSixChannel()
        Else
            Return False
        End If
    End Function

    Private Function IsManualTriggerType() As Boolean
        ' Trigger type index 0 counts as manual.
        If cboTriggerType.SelectedIndex = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function CaptureTypeIsSixChannel() As Boolean
        ' Any capture type index from 1 up counts as six-channel. Index 0, or no selection (-1),
        ' does not.
        If cboCaptureType.SelectedIndex < 1 Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function SectionTypeIsValidForSixChannel() As Boolean
        Dim belmemexAsTypeIDForSixChannelList() As String = New String() {"1", "5"}
        ' Matches _belmemexAsTypeID exactly as text against "1" and "5". Example: "5" with capture
        ' type index 1 and trigger index 0 keeps the five-second length and removes the one-second
        ' length.
        If Array.IndexOf(belmemexAsTypeIDForSixChannelList, _belmemexAsTypeID) > -1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shows or hides the config SCM button based on checkbox state
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub configSCMCB_CheckedChanged(sender As Object, e As EventArgs) Handles configSCMCB.CheckedChanged
        ' The SCM configuration button is visible only while the checkbox is ticked.
        configSCMBtn.Visible = configSCMCB.Checked
    End Sub

    ''' <summary>
    ''' Opens the EAC config SCM form for selected device
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub configSCMBtn_Click(sender As Object, e As EventArgs) Handles configSCMBtn.Click

        ' The asset and segment site come from row 0 of q_belmemex_eam_on_site. The channel uuid
        ' comes from the first channel location row.
        Dim assetUUID As String = _dsTestSetup.Tables("q_belmemex_eam_on_site").Rows(0).Item("asset_uuid").ToString
        Dim segment_site As String = _dsTestSetup.Tables("q_belmemex_eam_on_site").Rows(0).Item("segment_site").ToString
        Dim has_drive As Boolean = If(_driveOnAsset = 0, False, True)

        'Try to write via PSN
        If Control.ModifierKeys = Keys.Control Then
            Dim scmConfigDs As DataSet = Me.PdO.getChannelSCMAndCorrectionsConfigDatasetByChannel(_dsTestSetup.Tables("q_belmemex_ts_channel_test_location_by_channel_id").Rows(0).Item("channel_UUID").ToString)
            Dim eacSCMConfig As New FormEAC_SCMConfigurationAdvanced(_refs, _dsTestSetup.Tables("q_belmemex_ts_channel_test_location_by_channel_id").Rows(0).Item("channel_UUID").ToString, scmConfigDs, _dsTestSetup.Tables("q_belmemex_eam_on_site").Rows(0).Item("eac_UUID").ToString, False, assetUUID, segment_site, has_drive, Nothing)
            eacSCMConfig.setAssemblyLocationRef = MyBase.References.Location
            eacSCMConfig.init(True)
            eacSCMConfig.Show(False)
        Else
            Dim eacSCMConfig As New FormEAC_SCMConfiguration(_refs, _dsTestSetup.Tables("q_belmemex_ts_channel_test_location_by_channel_id").Rows(0).Item("channel_UUID").ToString, _dsTestSetup.Tables("q_belmemex_eam_on_site").Rows(0).Item("eac_UUID").ToString, False, assetUUID, segment_site, has_drive, Nothing)
            eacSCMConfig.setAssemblyLocationRef = MyBase.References.Location
            eacSCMConfig.init(True)
            eacSCMConfig.Show(False)
        End If


    End Sub

End Class
End Namespace
