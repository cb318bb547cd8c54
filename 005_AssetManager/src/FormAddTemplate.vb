' Lets a user create a new user-defined asset template for a chosen asset type, seeded from that
' type's global template. The caller sets the data object, parent form, agent details, app mode
' and optionally a preselected class and type, then calls init, which fills the asset type list,
' captures the creation time in UTC and shows a name hint. On Apply or OK, AddNewUserAA checks
' that a site is active, validates the name and warns about repeated names. It then builds a
' template row whose data_value holds a serialized DataSet of mloc rows copied through AddRows,
' writes it through _pdo, hands the new key to the Messaging component and asks the parent to
' reload its tree. OK closes the form only when creation succeeds.
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects
''' <summary>
''' Class to manage adding an Asset Asset Template
''' </summary>
Public Class FormAddTemplate
    '
    ''' <summary>
    ''' reference to the major UI FormMain
    ''' </summary>
    Public ui
    ''' <summary>
    ''' Data access object, late bound, so its calls resolve at runtime; it must be set through
    ''' setpdoRef before init, because init loads the type list from it.
    ''' </summary>
    Dim _pdo
    ''' <summary>
    ''' Parent form; it must expose loadTreeAssetTypes, which is called after a template is created.
    ''' </summary>
    Dim _parentObject
    ''' <summary>
    ''' Row behind the selected asset type; AddNewUserAA reads as_db_site, as_db_id, as_type_code
    ''' and belmemex_as_type_id from it for every query.
    ''' </summary>
    Dim _comboBoxSelectedRow As DataRow
    ''' <summary>
    ''' UTC time captured once in init, so date_created and gmt_last_updated both get the time the
    ''' form was opened, not the time Apply was pressed.
    ''' </summary>
    Dim _gmtDateTime As String
    Dim _agentID As String
    Dim _agentOrgSite As String
    ''' <summary>
    ''' Together with _belmemexAsTypeID and _isSelected, picks the initially selected combo box
    ''' entry.
    ''' </summary>
    Dim _belmemexAsClassID As String
    Dim _belmemexAsTypeID As String
    '
    Dim _isSelected As Boolean = False
    ''' <summary>
    ''' Compared with appMgrModeOptionsEnum.userQA to decide whether a new template starts pending.
    ''' </summary>
    Dim _appMode As Integer
    '
    Public Sub New()
        '
        ' This call is required by the designer.
        '

        InitializeComponent()

        '
        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' Used as an information hint beside the name box (info icon, no blinking), not as a
    ''' validation error.
    ''' </summary>
    Private WithEvents TxtBoxProvider As New ErrorProvider()


    ''' <summary>
    ''' setter to pass reference to the database
    ''' </summary>
    ''' <param name="pdo_ref"></param>
    Public Sub setpdoRef(ByRef pdo_ref)
        _pdo = pdo_ref
    End Sub
    Public Sub setParentObject(ByRef parent_object)
        _parentObject = parent_object
    End Sub


    ''' <summary>
    ''' setter to pass the org_id to use in database connection
    ''' </summary>
    ''' <param name="agent_org_site"></param>
    Public Sub setAgentOrgSite(ByRef agent_org_site As String)
        _agentOrgSite = agent_org_site
    End Sub

    ''' <summary>
    ''' setter to pass the agent id
    ''' </summary>
    ''' <param name="agent_id"></param>
    Public Sub setAgentID(ByRef agent_id As String)
        _agentID = agent_id
    End Sub

    ''' <summary>
    ''' Must be set before a template is created, since AddNewUserAA reads it for lc_ispending.
    ''' </summary>
    Public Sub setAppMode(ByVal app_mode As Integer)
        _appMode = app_mode
    End Sub

    ''' <summary>
    ''' setter method to set an active selected asset in the dialog
    ''' </summary>
    ''' <param name="class_id"></param>
    ''' <param name="type_id"></param>
    Public Sub setActive(class_id As String, type_id As String)
        '
        _isSelected = True
        '
        _belmemexAsClassID = class_id
        ' Must be called before init, because loadAssetTypesComboBox reads these values only while
        ' it fills the list.
        _belmemexAsTypeID = type_id
    End Sub

    ''' <summary>
    ''' method to initialize values in the form
    ''' </summary>
    Public Sub init()
        Try
            Cursor.Current = Cursors.WaitCursor
            '
            Call loadAssetTypesComboBox()
            '
            TextBoxCreatedBy.Text = ui.activeSelection.agent.agent_name
            '
            Cursor.Current = Cursors.AppStarting
            '
            _gmtDateTime = General.convertTestDateTime(Now.ToUniversalTime(), expectedReturnFormatEnum.DATETIMESECSString)
            ' The stored value stays UTC; only the text box shows the converted display form.
            TextBoxDateCreated.Text = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(_gmtDateTime)
            '
            TxtBoxProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink
            TxtBoxProvider.Icon = My.Resources.InfoCircle
            ' The hint lists characters to avoid; the actual check is
            ' stringSanitizer.IsValidString in AddNewUserAA.
            TxtBoxProvider.SetError(TextBoxTemplateName, MultiLang.Translate("Invalid characters: ' "" < > | "))
            '

        Catch ex As Exception
            ' Any failure during setup, including loading the type list, only shows a warning and
            ' leaves the form open.
            MessageBox.Show(MultiLang.Translate("Unable to initalize add template"), MultiLang.Translate("Add Template"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' method to load asset type list components to dialog
    ''' </summary>
    Private Sub loadAssetTypesComboBox()
        Dim combo_box_row As DataRow
        Dim newComboBox As ComboBox
        Dim currentIndex As Integer = 0
        Dim group_selectedIndex As Integer = 0
        '
        ComboBoxAssetType.Items.Clear()
        ' Makes the combo box display each item's Text property.
        ComboBoxAssetType.DisplayMember = "Text"
        '
        Dim ds As DataSet = _pdo.getBelmeMexAssetTypesList()
        For Each combo_box_row In ds.Tables("asset_type_list").Rows
            ' Each entry is a ComboBox used only as a holder: Text carries the display name and
            ' Tag carries the DataRow.
            newComboBox = New ComboBox
            newComboBox.Text = combo_box_row.Item("name")
            newComboBox.Tag = combo_box_row
            ComboBoxAssetType.Items.Add(newComboBox)
            '
            If (_isSelected) Then
                ' Both class and type id must match. If rows A, B and C are loaded and the
                ' preselection matches C, the index becomes 2; with no match it stays 0, and with
                ' several matches the last one wins.
                If combo_box_row.Item("belmemex_as_class_id") = _belmemexAsClassID And combo_box_row.Item("belmemex_as_type_id") = _belmemexAsTypeID Then
                    group_selectedIndex = currentIndex
                End If
            End If
            currentIndex = currentIndex + 1
        Next
        ' set default selection
        ComboBoxAssetType.SelectedIndex = group_selectedIndex
    End Sub

    Private Sub ComboBoxAssetType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxAssetType.SelectedIndexChanged
        ' The only place _comboBoxSelectedRow is set.
        _comboBoxSelectedRow = ComboBoxAssetType.SelectedItem.Tag
    End Sub

    ''' <summary>
    ''' method invoked to proess and apply any changes to the database
    ''' </summary>
    Private Sub ButtonApply_Click(sender As Object, e As EventArgs) Handles ButtonApply.Click
        ' The result is ignored, so the form stays open after Apply and another template can be
        ' added.
        AddNewUserAA()
    End Sub


    ''' <summary>
    ''' method that coordinates in dtabase calls to create new user aa template
    ''' </summary>
    Private Function AddNewUserAA() As Boolean
        Dim ds As DataSet
        Cursor.Current = Cursors.WaitCursor
        Try
            ' Stops before any database call when no site is active, since CreateUserAA needs
            ' site_code.
            If (ui.activeSelection.site.site_code Is Nothing) Then
                MessageBox.Show(MultiLang.Translate("Please go back to the Asset Manager and Select a Tree"),
                    MultiLang.Translate("Select Tree"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Cursor = Cursors.Default
                Return False
            End If
            '
            Dim keys_dataSet As New DataSet
            '
            ' get ALL belmemex Asset Templates for the global asset type
            ds = _pdo.getUserAAByAsTypeList(_comboBoxSelectedRow.Item("as_db_site"),
                                           _comboBoxSelectedRow.Item("as_db_id"),
                                           _comboBoxSelectedRow.Item("as_type_code"))
            '
            If (Not (ds.Tables("q_belmemex_aa_user_by_as_type_list") Is Nothing)) Then
                ' Names are compared trimmed and lower-cased, so " Pump A" matches "pump a".
                Dim tmp_name As String = TextBoxTemplateName.Text.Trim().ToLower() 'temp name being entered.
                Dim tp_name As String
                ' This validation sits inside the table check, so it runs only when the user
                ' template table is returned.
                If (stringSanitizer.IsValidString(tmp_name) = False) Then
                    MessageBox.Show(MultiLang.Translate("Name entry is invalid"),
                        MultiLang.Translate("Invalid entry"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
                '
                For Each ROW As DataRow In ds.Tables("q_belmemex_aa_user_by_as_type_list").Rows
                    tp_name = ROW("tmp_name") 'template name returned from the list of templates. 
                    tp_name = tp_name.Trim().ToLower()
                    If (tp_name = tmp_name) Then
                        If (MessageBox.Show(MultiLang.TranslateFormat("Template {0} already exists for this asset type. {1}Do you wish to continue?", TextBoxTemplateName.Text.Trim, ControlChars.Cr),
                            MultiLang.Translate("Template Name Repeat"), MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes) Then
                            ' Yes leaves the loop and creation continues with the repeated name;
                            ' No returns False without writing.
                            Exit For
                        Else
                            Cursor = Cursors.Default
                            Return False
                        End If
                    End If
                Next
            End If
            '    
            Dim global_dataSet As DataSet = _pdo.getAAPDMAGlobalByAsTypeList(_comboBoxSelectedRow.Item("as_db_site"),
                            _comboBoxSelectedRow.Item("as_db_id"), _comboBoxSelectedRow.Item("as_type_code"), "")
            '
            Dim current_aa_template As DataSet = _pdo.getGlobalAATemplate(_comboBoxSelectedRow.Item("belmemex_as_type_id"))
            '
            Dim new_records_DataSet As New DataSet
            '
            Dim user_aa_data_set As DataSet = New DataSet()
            ' Table 0 of this DataSet supplies the schema for new_rec and is what CreateUserAA
            ' receives.
            user_aa_data_set = _pdo.GetUserAATemplate() 'DataSet
            '
            Dim new_rec = user_aa_data_set.Tables(0).NewRow
            new_rec("tmp_name") = TextBoxTemplateName.Text
            ' belmemex_as_type_id comes from the first row of the global list, while tmp_id below
            ' comes from the selected combo row.
            new_rec("belmemex_as_type_id") = global_dataSet.Tables(0).Rows(0).Item("belmemex_as_type_id")
            new_rec("user_defined") = 1  'TRUE 
            new_rec("by_agent_site") = _agentOrgSite
            new_rec("by_agent_uuid") = _agentID
            new_rec("tmp_id") = _comboBoxSelectedRow.Item("belmemex_as_type_id")
            new_rec("date_created") = _gmtDateTime
            new_rec("gmt_last_updated") = _gmtDateTime
            new_rec("rstat_type_code") = global_dataSet.Tables(0).Rows(0).Item("rstat_type_code")
            ' Setting pending or Active
            If (_appMode = appMgrModeOptionsEnum.userQA) Then
                ' userQA mode creates the template as pending; every other mode creates it active.
                new_rec("lc_ispending") = 1
            Else
                new_rec("lc_ispending") = 0
            End If

            '
            'create the data set's information for the mlocs
            new_records_DataSet.Tables.Add("User_AA_Mlocs")
            ' These column names become part of the serialized data_value, so readers of that blob
            ' depend on them.
            new_records_DataSet.Tables(0).Columns.Add("belmemex_mloc_id")
            new_records_DataSet.Tables(0).Columns.Add("calc_type_id")
            new_records_DataSet.Tables(0).Columns.Add("severity_rank_id")
            new_records_DataSet.Tables(0).Columns.Add("belmemex_as_sect_id")
            new_records_DataSet.Tables(0).Columns.Add("value")
            new_records_DataSet.Tables(0).Columns.Add("rstat_type_code")
            '
            Dim global_filtered_rows() As Data.DataRow
            ' Only mloc rows that have a value seed the new template; the values themselves are
            ' not copied.
            global_filtered_rows = current_aa_template.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("(value Is Not Null)")
            '
            For Each tmp_rec As DataRow In global_filtered_rows
                ' An empty string is passed as new_val, so every seeded row starts with an empty
                ' value.
                AddRows(tmp_rec("belmemex_mloc_base_type_id"), tmp_rec("belmemex_as_sect_id"), tmp_rec("calc_type"), "", current_aa_template, new_records_DataSet)
            Next
            '
            new_rec("data_value") = General.DataSetToByteArray(new_records_DataSet)
            ' The row is added only after data_value is set, so it is written with its serialized
            ' mloc rows.
            user_aa_data_set.Tables(0).Rows.Add(new_rec)
            '
            ' update the target data
            Call _pdo.CreateUserAA(user_aa_data_set, keys_dataSet, ui.activeSelection.site.site_code)
            '
            ' get the new key. ufa_mstr_rec_id
            Dim user_aa_key As String = keys_dataSet.Tables("keys").Rows(0).Item("value")

            '
            ' see if we have any user_aa_mst_cm records and write them into the db
            Dim tmp_msgs_comp = ui.getComponentRef("Messaging")
            '
            Dim userAaMsgObj As New userAAMessageInterfaceObject
            userAaMsgObj.belmemex_as_type_id = _comboBoxSelectedRow("belmemex_as_type_id")
            userAaMsgObj.user_g_aa_id = user_aa_key

            ' The Messaging component is called by method name with the type id and new key.
            tmp_msgs_comp.methodInterface("insertNewUserAATmpMsgs", userAaMsgObj)

            ' tell the parent form the news
            _parentObject.loadTreeAssetTypes()

            Cursor = Cursors.Default
            Return True
            '
        Catch ex As Exception
            ' Errors from any step end here, including steps after CreateUserAA, so the template
            ' may already be stored when this message appears.
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Error in adding template."),
                    MultiLang.Translate("Add Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cursor = Cursors.Default
            Return False
        End Try

    End Function


    'This sub was added to add the rows to the User AA Structure.
    Private Sub AddRows(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_as_sect_id As String, ByVal calc_type As String, ByVal new_val As String, ByVal global_dataSet As DataSet, ByRef new_user_aa_dataSet As DataSet)
        '
        Dim current_aa_dataRows() As DataRow
        ' Finds every global row with the same base type, section and calc type; one base type can
        ' yield several mloc ids.
        current_aa_dataRows = global_dataSet.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id &
                                                                                    "' and belmemex_as_sect_id = '" & belmemex_as_sect_id &
                                                                                    "' and calc_type ='" & calc_type & "'")
        '
        Dim tmp_user_aa_dataRows() As DataRow
        ' A row whose mloc id, section and calc type already exist is skipped. For example, two
        ' filtered rows sharing base type, section and calc type produce the same match set, so
        ' the second call adds nothing.
        For Each old_row As DataRow In current_aa_dataRows
            '
            tmp_user_aa_dataRows = new_user_aa_dataSet.Tables(0).Select("belmemex_mloc_id = '" & old_row.Item("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id ='" & calc_type & "'")
            '
            If tmp_user_aa_dataRows.Length > 0 Then
                'an entry already exists for this. Do nothing!
            Else
                Dim new_rec As DataRow = new_user_aa_dataSet.Tables(0).NewRow
                new_rec.Item("belmemex_mloc_id") = old_row.Item("belmemex_mloc_id")
                new_rec.Item("calc_type_id") = old_row.Item("calc_type")
                new_rec.Item("severity_rank_id") = old_row.Item("severity_rank")
                new_rec.Item("belmemex_as_sect_id") = belmemex_as_sect_id
                new_rec.Item("value") = new_val
                new_rec.Item("rstat_type_code") = old_row.Item("rstat_type_code")
                new_user_aa_dataSet.Tables(0).Rows.Add(new_rec)
            End If
        Next
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        ' The form closes only when creation succeeds; on failure or a declined repeated name it
        ' stays open.
        If (AddNewUserAA()) Then
            Me.Close()
        End If
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        ' Closes without writing anything.
        Me.Close()
    End Sub

End Class
