' Provides the shared behaviour of the test report windows: the report title, probe names, the
' "Related Windows" menu, tiling, saving on close and marking a test as baseline. Sibling windows
' are found through the ActiveTestData held in atd, whose com.FormList is a two-dimensional array.
' Column 0 holds the interface name, column 1 the open window (Nothing once closed), and column 3
' the label used in the menus. Closing runs onclosing, then ClosingForms, then RunTestSave, which
' may call SaveTestData and then SaveTest or SaveChangedData; the window is then released by
' ReleaseChildren or detached by RemoveFormFromAll. UI-dependent members need refs, which is set
' either by the constructor that takes references or by setUiRef.
Imports ZenroLin.belmemex.emax
Imports System.ComponentModel
Imports ZenroLin
Imports belmemex.util

Partial Public Class ClsFormControlUtil

    ''' <summary>
    ''' The window's test data, set through SetActiveTestData. Closing, tiling, saving and the speed
    ''' update all read this field, so it must be set before any of them runs.
    ''' </summary>
    Protected atd As ActiveTestData
    ''' <summary>
    ''' Read only by UpdateSpeedForAllAtd, and only for an auto test of type FieldOverallTest; in
    ''' every other case it may stay Nothing.
    ''' </summary>
    Public formManager As formAutoTestManager

    Private _atd As ActiveTestData
    Dim _formId As String
    ''' <summary>
    ''' True by default. When it is False, ClosingForms skips RunTestSave completely, so the window
    ''' closes without asking to save.
    ''' </summary>
    Friend _promptToSaveData As Boolean = True

    ''' <summary>
    ''' Holds the "Related Windows" dropdown. Its first three items are always Tile, Tile Vertical
    ''' and a separator, and items for sibling windows follow from index 3.
    ''' </summary>
    Private WithEvents _windowsMenu As ToolStripMenuItem
    ''' <summary>
    ''' The only source of the UI property. It is filled either by the constructor that takes
    ''' references or later by setUiRef.
    ''' </summary>
    Private refs As ReferenceObjects

    ''' <summary>
    ''' refs stays Nothing here until setUiRef hands the main window.
    ''' </summary>
    Public Sub New()
        Debug.Warning("DONT USE THE NEW WITHOUT PASSING A REFERENCE ARG")
    End Sub
    ''' <summary>
    ''' Use this constructor when the caller already has the references. The UI property works as
    ''' soon as the object is built.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        refs = references
    End Sub


    ''' <summary>
    ''' Late-bound main window, read through refs. It throws if refs was never set, so every method
    ''' that touches UI needs setUiRef or the reference constructor to have run first.
    ''' </summary>
    Protected ReadOnly Property UI As Object 'frmEmaxManager
        Get
            Return refs.UI
        End Get
    End Property
    ''' <summary>
    ''' The menu is built lazily on the first read if nothing has built it yet. A window that never
    ''' went through setUiRef therefore still gets the Tile, Tile Vertical and separator items.
    ''' </summary>
    Public Property WindowsMenu() As ToolStripMenuItem
        Get
            If (_windowsMenu Is Nothing) Then
                CreateRelatedWindowsMenuToolstrip()
            End If
            Return _windowsMenu
        End Get
        Set(ByVal Value As ToolStripMenuItem)
            _windowsMenu = Value
        End Set
    End Property
    Protected Property FormId() As String
        Get
            Return _formId
        End Get
        Set(ByVal Value As String)
            _formId = Value
        End Set
    End Property
    ''' <summary>
    ''' Write-only setter; the value is read back through GetActiveTestData. Both use the protected
    ''' atd field, not _atd.
    ''' </summary>
    Public WriteOnly Property SetActiveTestData() As ActiveTestData
        Set(value As ActiveTestData)
            atd = value
        End Set
    End Property

    Public Function GetActiveTestData() As ActiveTestData
        Return atd
    End Function
    Public Sub setUiRef(ByRef ui_ref As Object)
        ' One made without references (component "2", which the main program makes and hands its window) takes them here.
        If refs Is Nothing Then refs = ReferenceObjects.CreateReferenceObject(ui_ref)
        ' runninginsimplified is read late-bound from ui_ref. In simplified mode no menu is built
        ' here, although the WindowsMenu getter still builds one on first access. Outside
        ' simplified mode this call replaces any menu that already exists.
        If ui_ref.runninginsimplified = False Then
            CreateRelatedWindowsMenuToolstrip()
        End If
    End Sub
    Property PromptToSaveData() As Boolean
        Get
            Return _promptToSaveData
        End Get
        Set(ByVal Value As Boolean)
            _promptToSaveData = Value
        End Set
    End Property
    ''' <summary>
    ''' Fixed keys: F11 moves the cursor left and MoveCursortRightKey gives F12. No setting changes
    ''' them.
    ''' </summary>
    Public ReadOnly Property MoveCursorLeftKey() As Keys
        Get
            Return Keys.F11
        End Get
    End Property
    Public ReadOnly Property MoveCursortRightKey() As Keys
        Get
            Return Keys.F12
        End Get
    End Property
    ''' <summary>
    ''' Sets the window caption from the "ShortTitle" of the report named by the form ID for the
    ''' test type. For example, short title "Spectrum", asset "Pump 1" and date "2020-01-01 10:00"
    ''' in TestResults mode give "Test Results | Spectrum (Pump 1 - 2020-01-01 10:00)". Every other
    ''' mode gets the "Data History" prefix.
    ''' </summary>
    Protected Sub SetReportTitle(assembly_location As String, object_to_retrieve_title_from As Object, atd_object As ActiveTestData)
        Dim obj As String = ReportTitle.Generate(assembly_location, object_to_retrieve_title_from.FormID(atd_object.com.m_TestTypeId), "ShortTitle")
        If atd_object.com.m_Mode = Mode.TestResults Then
            Text = MultiLang.TranslateFormat("Test Results | {0} ({1} - {2})", obj, atd_object.com.m_AssetName, atd_object.com.m_GMTDisplayTestDateTime)
        Else
            Text = MultiLang.TranslateFormat("Data History | {0} ({1} - {2})", obj, atd_object.com.m_AssetName, atd_object.com.m_GMTDisplayTestDateTime)
        End If
    End Sub

    ''' <summary>
    ''' When a server probe dataset is given, the work goes to the shared helper. Otherwise the
    ''' probe name comes from the test probe dataset of ui_obj's active test data. A missing probe
    ''' or any exception on the way gives "" instead of an error.
    ''' </summary>
    Friend Function GetProbeIdDisplay(ui_obj As Object, probe_id As Int16, Optional ByRef server_probe_dataset As DataSet = Nothing) As String
        If server_probe_dataset IsNot Nothing Then Return FormControlSharedMethods.GetProbeIdDisplay(ui_obj, probe_id, server_probe_dataset)
        Try

            ' This local shadows the atd field. The lookup uses the test data of ui_obj, which may
            ' be a different window.
            Dim atd As ActiveTestData = ui_obj.getActiveTestData
            Dim dsProbe As DataSet = atd.GetPDORef.getTestProbeDataset(probe_id)
            ' The filter compares probe_id as text; probe_id 4 becomes "probe_id='4'". Only the
            ' first matching row's probe_name is used.
            Dim drProbe As DataRow() = dsProbe.Tables("q_belmemex_test_probe").Select("probe_id='" & probe_id & "'")
            If drProbe.Length = 0 Then
                Return ""
            End If
            Dim probe_name As String = drProbe(0).Item("probe_name")
            Return probe_name

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>The probe's display name for this window's test (from the server probes when given).</summary>
    Friend Function GetProbeIdDisplay(probe_id As Int16, Optional ByRef server_probe_dataset As DataSet = Nothing) As String
        Return FormControlSharedMethods.GetProbeIdDisplay(Me, probe_id, server_probe_dataset)
    End Function

    Public Overridable Sub MenuShowAll()
    End Sub

    Public Overridable Sub MenuShowGraphOnly()
    End Sub
    ''' <summary>
    ''' Lets the form close only when ClosingForms returns True. ClosingForms returns False only
    ''' when the user picks Cancel in the save prompt, and it rethrows its exceptions to here.
    ''' </summary>
    Protected Overrides Sub onclosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If ClosingForms(Me, atd) Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub

#Region "Window Management"
    ''' <summary>
    ''' Adds form_obj to the Related Windows menus of every open sibling. For example, with A and B
    ''' open, A's menu is [Tile, Tile Vertical, separator, A, B]. Opening C copies the A and B items
    ''' into C's menu, then adds a C item to the menus of A, B and C, checked only in C's own menu.
    ''' </summary>
    Public Function AddWindowItemToAll(ByVal form_obj As Object, ByVal atd_obj As ActiveTestData, ByVal form_id As String) As Boolean
        Try
            Dim i As Short
            Dim label As String = ""
            Dim track_index As Short
            Dim start_index As Short
            Dim track_startPos As Boolean
            Dim dsFormDef As DataSet = getFormControlDef(atd_obj.assemblyLocation)
            Dim drForm As DataRow() = dsFormDef.Tables("Test").Select("name = '" & atd_obj.com.CurrentTestName & "'", "Rank ASC")

            Dim tmp_childform_list As Object(,) = atd_obj.com.FormList
            Dim tmp_ref_form As ClsFormControlUtil
            ' Finds form_obj's row in track_index and the first other open window in start_index.
            ' Empty slots are skipped, so closed windows do not count.
            For i = 0 To tmp_childform_list.GetUpperBound(0)
                If tmp_childform_list(i, 1) Is Nothing Then Continue For
                If tmp_childform_list(i, 1) Is form_obj Then
                    track_index = i
                Else
                    If (Not track_startPos) Then
                        track_startPos = True
                        start_index = i
                    End If
                End If
            Next

            Dim tmp_menuitem As ToolStripMenuItem

            ' Runs only when another window is open. It copies that window's sibling entries into
            ' the new window's menu, and every copied item calls windowItem_Click on the new
            ' window.
            If (track_startPos) Then
                Dim add_start As Short
                tmp_ref_form = tmp_childform_list(track_index, 1)
                add_start = tmp_childform_list(start_index, 1).windowsmenu.DropDownItems.Count - 1
                ' The copy starts at index 3, which skips the Tile, Tile Vertical and separator
                ' items that CreateRelatedWindowsMenuToolstrip puts at indices 0 to 2.
                For i = 3 To add_start
                    label = tmp_childform_list(start_index, 1).windowsmenu.DropDownItems(i).text
                    tmp_menuitem = New ToolStripMenuItem(label, Nothing, New System.EventHandler(AddressOf tmp_ref_form.windowItem_Click))
                    tmp_menuitem.Checked = False
                    form_obj.WindowsMenu.DropDownItems.Add(tmp_menuitem)
                Next
                tmp_ref_form = Nothing
            End If

            ' The new item's label is the ButtonName of the Test row whose ReportTypeID matches
            ' form_id, ignoring case. The rows are ordered by Rank. If nothing matches, label
            ' keeps its earlier value.
            Dim totalRows As Short = drForm.Length - 1
            For i = 0 To totalRows
                If form_id.ToLower = drForm(i).Item("ReportTypeID").tolower() Then
                    label = drForm(i).Item("ButtonName")
                    Exit For
                End If
            Next
            ' Every open window, form_obj included, gets one item with the label. Each item's
            ' click handler is bound to the window that owns that menu.
            For i = 0 To tmp_childform_list.GetUpperBound(0)
                If tmp_childform_list(i, 1) IsNot Nothing Then
                    tmp_ref_form = tmp_childform_list(i, 1)
                    tmp_menuitem = New ToolStripMenuItem(label, Nothing, New System.EventHandler(AddressOf tmp_ref_form.windowItem_Click))
                    If tmp_childform_list(i, 1) Is form_obj Then
                        tmp_menuitem.Checked = True
                    End If
                    tmp_childform_list(i, 1).windowsmenu.DropDownItems.Add(tmp_menuitem)

                    tmp_ref_form = Nothing
                    tmp_menuitem = Nothing
                End If
            Next

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Stacks all open sibling windows 25 pixels apart around the window whose interface name
    ''' matches the Interface of form_id's Test row. The vertical mode steps only Top; the other
    ''' mode steps Top and Left together, making a diagonal cascade. The start window is brought to
    ''' the front last.
    ''' </summary>
    Private Shared Sub TileAllOpenForms(ByVal form_id As String, ByVal is_verticle As Boolean, ByVal atd_obj As ActiveTestData)
        Try
            Dim dsFormDef As DataSet = getFormControlDef(atd_obj.assemblyLocation)
            Dim drForm As DataRow() = dsFormDef.Tables("Test").Select("ReportTypeID = '" & form_id & "'")

            Dim obj_name As String = drForm(0).item("Interface")
            Dim tmp_childform_list As Object(,) = atd_obj.com.FormList
            Dim start_form As Object
            Dim start_pos_row As Integer
            Dim start_pos_column As Integer
            Dim start_index As Integer
            start_form = Nothing

            ' form_count starts at -1, so it ends as the number of open windows minus one, which
            ' is the number of windows to place. A lone window gives 0 and returns without moving
            ' anything.
            Dim form_count As Integer = -1
            Dim form_tile_offset As Integer = 25
            Dim i As Integer
            For i = 0 To tmp_childform_list.GetUpperBound(0)
                If (tmp_childform_list(i, 1) IsNot Nothing) Then
                    form_count += 1
                End If
            Next
            If form_count = 0 Then Return
            For i = 0 To tmp_childform_list.GetUpperBound(0)
                If tmp_childform_list(i, 1) Is Nothing Then Continue For
                If tmp_childform_list(i, 0).ToLower =
                    obj_name.ToLower() Then
                    start_form = tmp_childform_list(i, 1)
                    start_pos_row = start_form.Top
                    start_pos_column = start_form.Left
                    start_index = i
                    Exit For
                End If
            Next
            ' The other windows start form_count × 25 above the start window. With 3 windows
            ' (offset 50) and the start window at Top 200, the others land at 150 and 175. With
            ' the start window at Top 30, it is moved down to 50 and the others land at 0 and 25.
            If start_pos_row < form_count * form_tile_offset Then
                start_form.Top = form_count * form_tile_offset
                start_pos_row = 0
            Else
                start_pos_row -= form_count * form_tile_offset
            End If
            ' Vertical tiling keeps every window in the start window's Left column and moves down
            ' 25 pixels per window, in FormList order.
            If is_verticle Then
                For i = 0 To tmp_childform_list.GetUpperBound(0)
                    If (i = start_index) Or tmp_childform_list(i, 1) Is Nothing Then
                        Continue For
                    End If
                    tmp_childform_list(i, 1).Top = start_pos_row
                    tmp_childform_list(i, 1).Left = start_pos_column
                    tmp_childform_list(i, 1).Bringtofront()

                    start_pos_row += form_tile_offset
                Next i
            Else
                ' The same rule as for rows, applied to Left. A start window closer than
                ' form_count × 25 to the left edge is pushed right, and the cascade starts at
                ' column 0.
                If start_pos_column < form_count * form_tile_offset Then
                    start_form.Left = form_count * form_tile_offset
                    start_pos_column = 0
                Else
                    start_pos_column -= form_count * form_tile_offset
                End If
                For i = 0 To tmp_childform_list.GetUpperBound(0)
                    If (i = start_index) Or tmp_childform_list(i, 1) Is Nothing Then
                        Continue For
                    End If
                    tmp_childform_list(i, 1).Top = start_pos_row
                    tmp_childform_list(i, 1).Left = start_pos_column
                    tmp_childform_list(i, 1).Bringtofront()

                    start_pos_row += form_tile_offset
                    start_pos_column += form_tile_offset
                Next i

            End If
            ' The start window ends on top of the stack, so it is shown in front of the windows
            ' tiled around it.
            start_form.Bringtofront()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Detaches a closing window. Its column 3 label is removed from each other window's Related
    ''' Windows menu, and the matching View menu item is unchecked. Auto tests also get their tree
    ''' node mark updated. Finally the FormList slot is cleared.
    ''' </summary>
    Private Function RemoveFormFromAll(ByVal form_obj As Object, ByVal atd_obj As ActiveTestData) As Boolean
        Try
            Dim tmp_childform_list As Object(,) = atd_obj.com.FormList
            Dim i As Short
            Dim j As Short
            Dim remove_label As String = ""
            Dim tmp_ref_form As Object
            Dim track_index As Short
            ' After a match, Exit For leaves track_index on that row. When no row matches, the
            ' loop ends with track_index one past the upper bound.
            For track_index = 0 To tmp_childform_list.GetUpperBound(0)
                If tmp_childform_list(track_index, 1) Is form_obj Then
                    remove_label = tmp_childform_list(track_index, 3)
                    Exit For
                End If
            Next

            ' Only the first menu item whose text equals the label is removed from each window.
            ' Exit For also avoids walking a collection that has just shrunk.
            For i = 0 To tmp_childform_list.GetUpperBound(0)
                If tmp_childform_list(i, 1) IsNot Nothing And
                    tmp_childform_list(i, 1) IsNot form_obj Then
                    tmp_ref_form = tmp_childform_list(i, 1)
                    For j = 0 To tmp_ref_form.windowsmenu.DropDownItems.Count - 1
                        If tmp_ref_form.windowsmenu.DropDownItems(j).Text = remove_label Then
                            tmp_ref_form.windowsmenu.DropDownItems.RemoveAt(j)
                            Exit For
                        End If
                    Next
                End If
            Next


            ' The second pass uses the same label against each window's viewMenu. It only unchecks
            ' the item; nothing is removed.
            For i = 0 To tmp_childform_list.GetUpperBound(0)
                If tmp_childform_list(i, 1) IsNot Nothing And
                    tmp_childform_list(i, 1) IsNot form_obj Then

                    tmp_ref_form = tmp_childform_list(i, 1)
                    For j = 0 To tmp_ref_form.viewMenu.DropDownItems.Count - 1
                        If tmp_ref_form.viewMenu.DropDownItems(j).Text = remove_label Then
                            tmp_ref_form.viewMenu.DropDownItems(j).Checked = False
                            Exit For
                        End If

                    Next
                End If
            Next
            If atd_obj.com.isAutoTest And (atd_obj.com.TreeNodeList IsNot Nothing) Then
                AutoTestCheckMark(tmp_childform_list(track_index, 0), True, atd_obj.com.TreeNodeList)
            End If
            ' When no row matched, track_index is past the upper bound and this skips the clear. A
            ' match sets column 1 to Nothing, so later FormList loops treat the slot as closed.
            If tmp_childform_list.GetUpperBound(0) < track_index Then
            Else
                tmp_childform_list(track_index, 1) = Nothing
            End If

            ' Any exception is shown through Debug.DisplayError, and the function then ends
            ' without a Return. VB then gives the Boolean default, False.
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Function


    ''' <summary>
    ''' Brings forward the first open window whose column 3 label matches sender_name, ignoring
    ''' case. When nothing matches it does nothing and still returns True.
    ''' </summary>
    Public Shared Function SendFormToFront(ByVal atd_obj As ActiveTestData, ByVal sender_name As String) As Boolean
        Try
            Dim tmp_childform_list As Object(,) = atd_obj.com.FormList
            Dim i As Short

            For i = 0 To tmp_childform_list.GetUpperBound(0)
                If tmp_childform_list(i, 1) IsNot Nothing Then

                    If tmp_childform_list(i, 3).ToLower = sender_name.ToLower Then
                        tmp_childform_list(i, 1).BringToFront()
                        Exit For
                    End If
                End If
            Next

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' The order matters: the save prompt runs first, so Cancel leaves every window and menu as it
    ''' was. Without test data, the window closes with no prompt and no menu cleanup.
    ''' </summary>
    Private Function ClosingForms(ByVal form_obj As Object, ByVal atd_obj As ActiveTestData) As Boolean
        Try
            Debug.Info(form_obj.ToString)
            Dim result As DialogResult = DialogResult.OK
            If atd_obj IsNot Nothing Then
                If (_promptToSaveData) Then
                    result = RunTestSave(form_obj, atd_obj)
                End If
                ' Cancel changes nothing. CloseAll releases every child through ReleaseChildren.
                ' Any other answer removes only this window from its siblings' menus.
                If result = DialogResult.Cancel Then
                ElseIf atd_obj.com.CloseAll Then
                    ReleaseChildren(atd_obj)
                Else
                    RemoveFormFromAll(form_obj, atd_obj)
                End If
            End If

            If result = DialogResult.Cancel Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Debug.Info("In exception handler of clsFormControlUtil::ClosingForms()")
            Debug.DisplayError(ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Asks to save only when this is the last open window or CloseAll is set, and only when the
    ''' test or its changes are unsaved. It returns No when nothing was asked, and None after an
    ''' exception. Neither value is Cancel, so both let the window close.
    ''' </summary>
    Private Function RunTestSave(ByRef form_obj As ClsFormControlUtil, ByRef atd_obj As ActiveTestData) As DialogResult
        Try

            Dim i As Short
            Dim count As Short = 0
            ' With CloseAll set the count stays 0. Otherwise counting stops at 2, because the
            ' prompt only needs to know whether more than one window is open.
            If (Not atd_obj.com.CloseAll) Then
                Dim tmp_childform_list As Object(,) = atd_obj.com.FormList
                For i = 0 To tmp_childform_list.GetUpperBound(0)
                    If (tmp_childform_list(i, 1) IsNot Nothing) Then
                        count += 1
                        If count > 1 Then
                            Exit For
                        End If
                    End If
                Next
            End If
            Dim result As DialogResult = DialogResult.No

            ' With another window still open, no prompt appears and the test stays loaded for that
            ' window.
            If count < 2 Then
                ''atd_obj.com.m_TestDataDataSet is nothing when attemting to open in trend
                '' from phase angle.
                If (atd_obj.com.m_TestDataDataSet Is Nothing) Then
                    atd_obj.com.m_IsTestSaved = False
                Else
                    ' Saved state is read from lc_test_status of the first row of the event table.
                    ' When the event table has no rows, the exception is caught below and the
                    ' result is None.
                    atd_obj.com.m_IsTestSaved = Convert.ToBoolean(atd_obj.com.m_TestDataDataSet.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("lc_test_status"))
                End If
                ' "Save the changes?" takes precedence over "Save the test data?" whenever changes
                ' are unsaved.
                If Not atd_obj.com.m_IsTestSaved Or Not atd_obj.com.m_IsChangeSaved Then
                    form_obj.BringToFront()
                    If Not atd_obj.com.m_IsChangeSaved Then
                        result = MessageBox.Show(MultiLang.Translate("Do you want to save the changes?"), MultiLang.Translate("Data Changed"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Else
                        result = MessageBox.Show(MultiLang.Translate("Do you want to save the test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    End If
                    If result = DialogResult.Yes Then
                        ' Tests flagged eamTest, or with tech_type_id 9, are posted directly. They
                        ' are then marked active on the server and removed from the unsaved list;
                        ' every other test goes through SaveTestData.
                        If atd_obj.GetUIRef.activeselection.testhistory.eamTest Or (atd_obj.GetUIRef.activeselection.testHistory.tech_type_id = 9) Then
                            If Not atd_obj.com.m_IsChangeSaved Then
                                ' When the SCM configuration changed, four lookup tables are
                                ' removed from the setup dataset before it is stored.
                                ' AcceptChanges clears the pending state so GetXml writes the
                                ' remaining tables.
                                If atd_obj.GetUIRef.activeselection.testhistory.SCMConfigChanged Then
                                    Dim datasetTestSetup As DataSet = UI.activeselection.test.test_setup
                                    If datasetTestSetup.Tables.Contains("q_belmemex_scm_num_data_config_by_channel") Then
                                        datasetTestSetup.Tables.Remove("q_belmemex_scm_num_data_config_by_channel")
                                    End If
                                    If datasetTestSetup.Tables.Contains("q_belmemex_ts_list_values") Then
                                        datasetTestSetup.Tables.Remove("q_belmemex_ts_list_values")
                                    End If
                                    If datasetTestSetup.Tables.Contains("q_belmemex_scm_config_drop_list_by_channel") Then
                                        datasetTestSetup.Tables.Remove("q_belmemex_scm_config_drop_list_by_channel")
                                    End If
                                    If datasetTestSetup.Tables.Contains("q_belmemex_ref_scm_default_calc_factor") Then
                                        datasetTestSetup.Tables.Remove("q_belmemex_ref_scm_default_calc_factor")
                                    End If
                                    datasetTestSetup.AcceptChanges()
                                    ' The setup is stored as XML in data_value of the first
                                    ' channel setup row. postTestChanges then posts this edited
                                    ' dataset.
                                    atd_obj.com.m_TestDataDataSet.Tables("q_belmemex_test_event_channel_test_setup").Rows(0).Item("data_value") = datasetTestSetup.GetXml.ToString
                                End If
                                atd_obj.GetPDORef.postTestChanges(atd_obj.com.m_TestDataDataSet, , , UI.activeSelection.site.site_code)
                            End If
                            ' Runs even when only the test, not the changes, was unsaved. Clicking
                            ' btnUnsavedTests refreshes the site navigator's list of unsaved
                            ' tests.
                            atd_obj.GetPDORef.editBelmeMexTestEventAsActive(UI.activeselection.testhistory.test_event_uuid)
                            atd_obj.GetUIRef.activeselection.testhistory.eamtest = False
                            If atd_obj.GetUIRef.activeselection.site.formSiteNav IsNot Nothing Then
                                atd_obj.GetUIRef.activeselection.site.formsitenav.btnUnsavedTests.PerformClick()
                            End If
                            Me.RefreshTestHistory(atd_obj.com.m_AssetUUID)
                            MessageBox.Show(MultiLang.Translate("Saved!"), MultiLang.Translate("PdMAEYE Test"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            SaveTestData(form_obj)
                        End If
                    ElseIf result = DialogResult.No Then
                        ' No on an eamTest either keeps a saved test while discarding the
                        ' pending-change flag, or removes an unsaved test from the server and the
                        ' history. For other tests, No changes nothing.
                        If atd_obj.GetUIRef.activeselection.testhistory.eamTest Then
                            If atd_obj.com.m_IsTestSaved Then
                                If Not atd_obj.com.m_IsChangeSaved Then
                                    atd_obj.com.m_IsChangeSaved = True
                                End If
                            Else
                                atd_obj.GetPDORef.removetest(atd_obj.com.m_TestTypeId, atd_obj.com.m_AssetOrgSite, atd_obj.com.m_AssetUUID, atd_obj.com.m_BelmemexAssetSectionId, atd_obj.com.m_GMTTestDateTime)
                                atd_obj.GetUIRef.activeselection.testhistory.eamtest = False   ''remove from test history.
                                If atd_obj.GetUIRef.activeselection.site.formSiteNav IsNot Nothing Then
                                    atd_obj.GetUIRef.activeselection.site.formsitenav.btnUnsavedTests.PerformClick()
                                End If

                            End If
                        End If

                    End If
                    ' Reached after any answer, Cancel included. ClosingForms reads CloseAll after
                    ' this returns, so once a prompt was shown it takes the RemoveFormFromAll
                    ' branch instead of ReleaseChildren.
                    atd_obj.com.CloseAll = False
                End If
            End If

            Return result
        Catch ex As Exception
            Debug.Info("clsFormControlUtil::RunTestSave()")
            Debug.DisplayError(ex)
            Return DialogResult.None
        End Try
    End Function
    ''' <summary>
    ''' The wait cursor is shown while formManager updates and saves the speed. This happens only
    ''' for auto tests of type FieldOverallTest; for all others only the cursor changes.
    ''' </summary>
    Public Sub UpdateSpeedForAllAtd(speed_val As Single)

        Me.Cursor = Cursors.AppStarting
        If atd.com.isAutoTest And atd.com.m_TestTypeId = BelmemexTestTypes.FieldOverallTest Then
            formManager.UpdateAndSaveSpeedForAllAtd(speed_val)
        End If
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' For a saved FieldOverallTest, the form's own late-bound SaveTestData is called; other saved
    ''' tests post their changed data. An unsaved test uses the form's SaveTestData when the form
    ''' implements ISaveTestData. Otherwise SaveTest receives the form itself as its save object.
    ''' </summary>
    Private Sub SaveTestData(ByRef form_obj As Object)
        If (atd.com.m_IsTestSaved) Then
            ''if the report which is not auto, we call drived form's SaveTestData() if exists.
            ''to save individual form. Otherwise call SaveTest(), which include all reports.
            If atd.com.m_TestTypeId = BelmemexTestTypes.FieldOverallTest Then
                form_obj.SaveTestData()
            Else
                SaveChangedData(form_obj, atd)
            End If
        Else
            If TypeOf form_obj Is ISaveTestData Then
                form_obj.SaveTestData()
            Else
                SaveTest(form_obj)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Writes a pending operating speed to the asset when not in DataHistory mode, and adds regime
    ''' peaks to the time data. It then posts either only the changes or the whole test through
    ''' SaveDemodData. Any exception is logged and gives False.
    ''' </summary>
    Protected Function SaveDemod(ByRef atd_obj As ActiveTestData, ByVal is_changed_data As Boolean, Optional perform_save_setup As Boolean = False, Optional ByVal clear_val As Integer = 0) As Boolean
        Try
            If UI Is Nothing Then
                Debug.Info("UI is nothing")
            End If
            If UI.activeselection Is Nothing Then
                Debug.Info("UI.activeselection is nothing")
            End If
            Debug.Info("UI: " + UI.ToString)
            Debug.Info("UI.activeselection: " + UI.activeselection.ToString)
            ' The speed is written through the "pdl" component only when
            ' NPOperatingSpeed_pendingSave is set, and never in DataHistory mode.
            If UI.activeSelection.appMode <> AppMode.DataHistory Then
                If atd_obj.demod.NPOperatingSpeed_pendingSave Then  ''ask user to save this entry
                    UI.getcomponentref("pdl").editAssetOperatingSpeed(atd_obj.com.m_AssetOrgSite, atd_obj.com.m_AssetUUID, atd_obj.demod.NPOperatingSpeed, UI.activeSelection.site.site_code)
                End If
            End If

            ' Called before either save path, so both the changed-data post and the full save
            ' include the regime information.
            addMissingRegPeakToDataTable(atd_obj)    '' add regime info. into time data.
            If is_changed_data Then '' Data Changed
                SaveChangedData(Me, atd_obj, False)
            Else    ''whole set
                SaveTest(New SaveDemodData(atd_obj))
            End If
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Asks the "AssetManager" component, through its late-bound methodinterface, to refresh the
    ''' asset with this uuid. A missing UI and any error are only logged, so a failed refresh never
    ''' stops a save.
    ''' </summary>
    Protected Sub RefreshTestHistory(ByVal asset_uuid As String)
        Try
            If (Not UI Is Nothing) Then
                Dim obj As Object
                obj = UI.getComponentRef("AssetManager")
                obj.methodinterface("RefreshAndUpdateInfo", asset_uuid)
            Else
                Debug.Danger("UI is nothing clsFormControlUtil::RefreshTestHistory")
            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try


    End Sub
    ''' <summary>
    ''' Offers to compose a diagnostic message after a save. Only the Disabled preference suppresses
    ''' the prompt. Prompt, any other value, missing preferences and errors while reading them all
    ''' fall through to the question.
    ''' </summary>
    Private Sub createTestMessage(ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal belmemex_as_sect_id As Integer, ByVal test_type_id As Integer, ByVal asset_name As String)
        Try
            If (UI.SystemPreferences() IsNot Nothing) Then
                Dim dsSystemPref As SystemPreferencesDS = UI.SystemPreferences()
                ' Only the first SystemPrefs row is consulted.
                Select Case dsSystemPref.SystemPrefs(0).CreateMessageAfterSaveTest
                    Case SystemPrefsBoolean.Prompt
                    Case SystemPrefsBoolean.Disabled
                        Return
                End Select
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

        ' No is the default button. On Yes the IDs are converted to strings and sent to the
        ' "Messaging" component as a composeDiagnosticMsg. Errors there are logged only.
        Dim result As DialogResult = MessageBox.Show(MultiLang.Translate("Do you want to compose a message for this test?"), MultiLang.Translate("Compose Message"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If result = DialogResult.Yes Then
            Dim composeDiagnosticMsg As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
            Dim obj As Object
            Try
                obj = UI.getComponentRef("Messaging")
                composeDiagnosticMsg.AssetOrgSite = asset_org_site
                composeDiagnosticMsg.MsgTypeId() = CStr(Global.belmemex.util.BELMEMEXMessage.DataUploadMessage)
                composeDiagnosticMsg.BelmemexAssetSectionId = CStr(belmemex_as_sect_id)
                composeDiagnosticMsg.TestTypeID = CStr(test_type_id)
                composeDiagnosticMsg.AssetName = asset_name
                composeDiagnosticMsg.AssetUUID = asset_uuid

                obj.methodInterface("composeDiagnosticMsg", composeDiagnosticMsg)
            Catch ex As Exception
                Debug.DisplayError(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs the ISaveData object's Save with False. Success triggers the confirmation, the history
    ''' refresh, setDataSaved on atd and the message offer, always for the window's own atd rather
    ''' than the save object's data. Failure or an exception produces an error message instead.
    ''' </summary>
    Protected Sub SaveTest(ByVal i_save_data_obj As ISaveData)
        Try
            Try
                If (UI Is Nothing) Then
                    Debug.Danger("UI is nothing")
                Else
                    UI.SetCursorToWait()
                End If
                ' A False return and an exception give different messages. Only the exception is
                ' logged.
                Dim sv As Boolean = i_save_data_obj.Save(False)
                If sv Then
                    InformUser.Info(MultiLang.Translate("Save Complete!"), MultiLang.Translate("Data Saved"))
                    Me.RefreshTestHistory(atd.com.m_AssetUUID)
                    setDataSaved(atd, True)
                    createTestMessage(atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, atd.com.m_BelmemexAssetSectionId, atd.com.m_TestTypeId, atd.com.m_AssetName)
                Else
                    InformUser.ProgramError(MultiLang.Translate("Saving Data Failed"), MultiLang.Translate("Error"))
                End If

            Catch ex As Exception
                Debug.Info("clsFormControlUtil::SaveTest() Error occurred:")
                Debug.DisplayError(ex)
                If (UI Is Nothing) Then
                    Debug.Danger("UI is nothing")
                Else
                    UI.SetToDefaultCursor()
                End If
                InformUser.ProgramError(MultiLang.Translate("An error occurred while attempting to save the test data."), MultiLang.Translate("Error"))
            End Try
        Finally
            ' Runs on every path, so the default cursor is restored even after a successful save.
            ' The inner handler has already restored it on failure.
            If (UI Is Nothing) Then
                Debug.Danger("UI is nothing")
            Else
                UI.SetToDefaultCursor()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' obj is not used. The save always posts atd_obj's whole test dataset through UpdateTestData.
    ''' </summary>
    Friend Sub SaveChangedData(ByVal obj As Object, ByVal atd_obj As ActiveTestData, Optional ByVal bypass_save_messages As Boolean = False)
        UpdateTestData(atd_obj, bypass_save_messages)
    End Sub
    ''' <summary>
    ''' With bypass_save_messages set, the result is ignored. That also skips the history refresh
    ''' and setDataSaved, not only the messages.
    ''' </summary>
    Private Sub UpdateTestData(ByRef atd_obj As ActiveTestData, Optional ByVal bypass_save_messages As Boolean = False)
        ''''' all test
        '' in form
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim result As Boolean = UpdateForAllTest(atd_obj)
        ' A failed post is reported through InformUser.Info, not as a program error, and the test
        ' is not marked saved.
        If (Not bypass_save_messages) Then
            If result Then
                InformUser.Info(MultiLang.Translate("Save Complete!"), MultiLang.Translate("Data Saved"))
                Me.RefreshTestHistory(atd_obj.com.m_AssetUUID)
                setDataSaved(atd_obj, True)
            Else
                InformUser.Info(MultiLang.Translate("Saving Data Failed"), MultiLang.Translate("Test Data Updated"))
            End If
        End If
        System.Windows.Forms.Cursor.Current = Cursors.AppStarting

    End Sub
    ''' <summary>
    ''' Posts the test dataset, then reloads it from the server for the single test time (the same
    ''' start and end). Later checks, such as lc_test_status in RunTestSave, then read the stored
    ''' state. Any exception gives False without logging.
    ''' </summary>
    Private Function UpdateForAllTest(ByRef atd_obj As ActiveTestData) As Boolean
        Try
            Dim pdo_ref As Object = atd_obj.GetPDORef
            pdo_ref.postTestChanges(atd_obj.com.m_TestDataDataSet, , , UI.activeSelection.site.site_code)
            atd_obj.com.m_TestDataDataSet = pdo_ref.getBelmeMexTestDataDataSet(atd_obj.com.m_AssetOrgSite, atd_obj.com.m_AssetUUID, atd_obj.com.m_BelmemexAssetSectionId, atd_obj.com.m_TestTypeId,
                      atd_obj.com.m_GMTTestDateTime, atd_obj.com.m_GMTTestDateTime, False)

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Passes the asset condition to the UI only when is_intenal_change is True, which is the
    ''' default. It returns True whether or not anything was sent.
    ''' </summary>
    Public Function UpdatehealthLevel(ByVal atd_obj As ActiveTestData, Optional ByVal is_intenal_change As Boolean = True, Optional ByVal health_level_name As String = "", Optional ByVal health_level_rgb_color As String = "") As Boolean

        Try
            If is_intenal_change Then
                atd_obj.GetUIRef.UpdateAssetCondition(atd_obj.com.m_AssetUUID, atd_obj.com.m_AssetOrgSite, atd_obj.com.m_as_db_site, atd_obj.com.m_as_db_id, atd_obj.com.m_as_type_code, health_level_name, health_level_rgb_color, atd_obj.com.m_HealthLevelID)
            End If
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return False
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Adds "Set As Baseline" to form_obj's BaselineMenu, with its click bound to this instance.
    ''' The menu is disabled in DataHistory mode. An error reading the mode shows a message but the
    ''' item stays added.
    ''' </summary>
    Friend Sub CreateSetBaseLineMenu(ByVal form_obj As Object, ByVal atd_obj As ActiveTestData)
        ''create a menu
        Dim menu_item As New ToolStripMenuItem(MultiLang.Translate("Set As Baseline"), Nothing, New System.EventHandler(AddressOf formControlSetAsBaseline_Click))
        form_obj.BaselineMenu.DropDownItems.Add(menu_item)

        Try
            If atd_obj.GetUIRef.activeselection.appmode = AppMode.DataHistory Then
                form_obj.BaselineMenu.Enabled = False
            Else
                form_obj.BaselineMenu.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("BaseLine Menu Error"), MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Public Overridable Sub formControlSetAsBaseline_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim atd_obj As ActiveTestData
            atd_obj = getActiveTestData()  ''get it locally
            ' A saved test is marked baseline on the server and queued for sync at once. An
            ' unsaved test only gets m_isBaseline set to 1, which is stored with its later save.
            If atd_obj.com.m_IsTestSaved Then
                Dim pdo_ref = atd_obj.GetPDORef
                pdo_ref.editTestBaseline(atd_obj.com.m_TestTypeId, atd_obj.com.m_AssetOrgSite, atd_obj.com.m_AssetUUID, atd_obj.com.m_BelmemexAssetSectionId, atd_obj.com.m_GMTTestDateTime, True)
                addToBaselineEACTaskQueue(pdo_ref, atd_obj.com.m_AssetUUID)
            Else
                atd_obj.com.m_isBaseline = 1
            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Queues a baseline download task for the asset. It uses the EAM of the current segment and
    ''' the first EAC of that EAM, and builds the task row from the schema of the existing task
    ''' queue dataset.
    ''' </summary>
    Private Sub addToBaselineEACTaskQueue(ByRef pdo_ref As Object, ByVal asset_uuid As String)
        Dim eam_uuid As String = ""
        Dim eac_uuid As String = ""
        Dim assoc_asset_uuid As String = ""
        Dim current_eacTaskQueue_ds As New DataSet
        Dim current_eac_ds As New DataSet
        Dim all_Agentdata_ds As New DataSet
        Dim all_assetdata_ds As New DataSet
        Dim gmt_request_time As String = ""
        Dim this_data_value As String = ""
        Dim assoc_deviceName As String = ""
        Dim gmt_now As DateTime
        Dim task_uuid As Guid = Guid.NewGuid()

        Try
            gmt_now = DateTime.Now.ToUniversalTime
            ' The request time is the current UTC time in the standard test date format. The same
            ' value is written to gmt_last_updated.
            gmt_request_time = General.convertTestDateTimeStandardFormat(gmt_now.ToString(), General.DateFormats.Std)
            '' get current asset eam_uuid. 
            current_eac_ds = pdo_ref.getEAMOnSegment(UI.activeSelection.Segment.segment_uuid)

            ' No task is queued when the segment has no EAM. Every failure in this method,
            ' including an empty EAC list, is logged and reported to the user.
            If current_eac_ds.Tables(0).Rows.Count > 0 Then
                eam_uuid = current_eac_ds.Tables(0).Rows(0).Item("eam_uuid").ToString()

                '' get current asset eac_uuid. 
                current_eac_ds = New DataSet()
                current_eac_ds = pdo_ref.getEAMOnEACList(eam_uuid)

                ' Only the first EAC row is used. An empty list throws here and is handled by the
                ' catch below.
                eac_uuid = current_eac_ds.Tables(0).Rows(0).Item("eac_UUID").ToString()


                ' The payload names only the asset. For asset "abc", the inner object becomes
                ' {"asset_uuid": "abc"} under downsyncAssetBaselines.dataArea.AssetBaselines.
                this_data_value = "{  ""downsyncAssetBaselines"": {""dataArea"": {""downsync"": { },""AssetBaselines"": { ""asset_uuid"": """ & asset_uuid & """ } } } }"

                '' get current_eaction queue DS
                current_eacTaskQueue_ds = pdo_ref.getEACTaskQueue(, , , , , , , , , True, )
                '' make new eacTaskQueue DS by copying existing columns.
                current_eacTaskQueue_ds.Tables(0).Rows.Clear()      ''clear all values
                ' Clearing the rows and then calling AcceptChanges leaves the fetched dataset as
                ' an empty table with the queue's columns. transferEACTaskQueue then receives only
                ' the new row, which is in the Added state.
                current_eacTaskQueue_ds.AcceptChanges()
                '' add new row
                Dim newTaskRow As System.Data.DataRow = current_eacTaskQueue_ds.Tables(0).NewRow
                newTaskRow.Item("task_uuid") = task_uuid.ToString()
                newTaskRow.Item("eac_uuid") = eac_uuid
                newTaskRow.Item("eam_uuid") = eam_uuid
                ''gmt_request_time
                newTaskRow.Item("gmt_request_time") = gmt_request_time
                '' org_agent_site
                newTaskRow.Item("org_agent_site") = UI.activeSelection.Agent.agent_org_site
                '' agent_uuid
                newTaskRow.Item("agent_uuid") = UI.activeSelection.Agent.agent_uuid
                '' priority
                newTaskRow.Item("priority") = "1"
                ''completed
                newTaskRow.Item("completed") = "0"

                '' gmt_last_updated 
                newTaskRow.Item("gmt_last_updated") = gmt_request_time
                '' last_upd_db_site 
                newTaskRow.Item("last_upd_db_site") = UI.activeSelection.Segment.segment_site
                '' last_upd_db_id 
                newTaskRow.Item("last_upd_db_id") = "1" 'fkBelmeMex'
                '' rstat_type_code 
                newTaskRow.Item("rstat_type_code") = "1" ' active
                '' lc_isPending 
                newTaskRow.Item("lc_isPending") = "1"
                '' eam_action_type 
                newTaskRow.Item("eam_action_type") = "1"
                '' data_value 
                newTaskRow.Item("data_value") = this_data_value
                current_eacTaskQueue_ds.Tables(0).Rows.Add(newTaskRow)

                '' add action to the TaskQueue table
                pdo_ref.transferEACTaskQueue(current_eacTaskQueue_ds)

                sendBusSyncTaskMessage()

            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
            InformUser.ProgramError(MultiLang.Translate("An error occurred while attempting to queue the baseline for sync."), MultiLang.Translate("Error"))
        End Try

    End Sub

    Private Sub sendBusSyncTaskMessage()

    End Sub
    ''' <summary>
    ''' _windowsMenu is assigned directly before WindowsMenu is read. With the field already set,
    ''' the getter returns it instead of calling this method again.
    ''' </summary>
    Private Sub CreateRelatedWindowsMenuToolstrip()
        Me._windowsMenu = New ToolStripMenuItem(MultiLang.Translate("Related Windows"))
        Dim tileMenu As New ToolStripMenuItem(MultiLang.Translate("Tile"), Nothing, New EventHandler(AddressOf windowItemTile_Click))
        Dim VerticleTile As New ToolStripMenuItem(MultiLang.Translate("Tile Vertical"), Nothing, New EventHandler(AddressOf windowItemTileVerticle_Click))
        ' These three items fill indices 0 to 2. AddWindowItemToAll starts copying sibling entries
        ' at index 3 because of them.
        With Me.WindowsMenu.DropDownItems
            .Add(tileMenu)
            .Add(VerticleTile)
            .Add(New ToolStripSeparator)
        End With
    End Sub
    ''' <summary>
    ''' Passes False, so the windows cascade diagonally. Tiling uses this window's FormId and atd.
    ''' </summary>
    Private Sub windowItemTile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TileAllOpenForms(Me._formId, False, atd)
    End Sub
    Private Sub windowItemTileVerticle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TileAllOpenForms(Me._formId, True, atd)
    End Sub
    ''' <summary>
    ''' Every sibling item in the Related Windows menu calls this handler, which does nothing here.
    ''' A derived window must override it to react to those clicks.
    ''' </summary>
    Public Overridable Sub windowItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Saves nothing. It only reports an exception through Debug.DisplayError and returns the
    ''' Boolean default, False.
    ''' </summary>
    Public Function SaveTestDataInternal() As Boolean
        Debug.DisplayError(New Exception("Was about to be caught in a save loop"))
        Dim result As Boolean
        Return result

    End Function

End Class
