' Shared helpers that keep the test forms' save menus, save flags and alarm/peak tables in line
' with the active test's state. setDataSaved and isSaveDataEnabled read m_IsTestSaved and
' m_IsChangeSaved on active_test_data.com to choose which of SaveTestDataMenu and
' SaveChangedDataMenu each form shows. In one connected app mode they use the server's pending
' flag from assetIsPending instead. FormList is shared state: column 0 holds an interface name,
' column 1 the open form object (Nothing once closed) and column 3 a button name. dropRegPeak
' parks the peak and alarm-registration tables in dsBandAlarms as Original_ copies, and
' returnRegPeak needs those copies to restore them, so it must run after it; the chart helpers
' clone a chart and publish it on the UI's drag-drop selection before starting the drag.
Imports ZenroLin.belmemex.emax
Imports belmemex.util

Public Class FormControlSharedMethods

    ''' <summary>
    ''' Finds the first item in array_list whose Tag's interfacename equals interface_name, ignoring
    ''' case, and sets both its image index and selected image index: 0 when remove_checkmark is
    ''' True, 1 when it is False. Items are reached late-bound, so each must expose
    ''' Tag.interfacename, imageIndex and selectedimageIndex.
    ''' </summary>
    Friend Shared Function AutoTestCheckMark(ByVal interface_name As String,
                                     ByVal remove_checkmark As Boolean,
                                     ByVal array_list As ArrayList) As Boolean

        Try

            Dim i As Int16
            Dim new_color As Int16
            ' new_color starts at the Int16 default of 0, so only this branch changes it;
            ' remove_checkmark = False gives index 1, True leaves 0.
            If remove_checkmark = False Then new_color = 1

            For i = 0 To array_list.Count - 1
                If array_list.Item(i).Tag.interfacename.ToLower = interface_name.ToLower Then
                    array_list.Item(i).imageIndex = new_color
                    array_list.Item(i).selectedimageIndex = new_color
                    ' Only the first match is updated; a later item with the same interface name
                    ' keeps its image.
                    Exit For

                End If

            Next

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' incoming_object is late-bound and must expose SaveTestDataMenu and SaveChangedDataMenu.
    ''' Offline and ordinary connected mode share three states: test never saved gives only Save
    ''' Test, shown and enabled; test saved but changes not gives only Save Changes, shown and
    ''' enabled; both saved hides Save Test and shows Save Changes disabled.
    ''' </summary>
    Friend Shared Sub isSaveDataEnabled(ByVal incoming_object As Object, ByVal active_test_data As ActiveTestData)
        If active_test_data.com.m_Mode = Mode.offline Then
            Try
                If Not active_test_data.com.m_IsTestSaved Then
                    incoming_object.SaveTestDataMenu.Enabled = True
                    incoming_object.SaveTestDataMenu.Visible = True
                    incoming_object.SaveChangedDataMenu.Enabled = False
                    incoming_object.SaveChangedDataMenu.Visible = False

                ElseIf Not active_test_data.com.m_IsChangeSaved Then
                    incoming_object.SaveTestDataMenu.Enabled = False
                    incoming_object.SaveTestDataMenu.Visible = False
                    incoming_object.SaveChangedDataMenu.Enabled = True
                    incoming_object.SaveChangedDataMenu.Visible = True


                Else
                    incoming_object.SaveTestDataMenu.Enabled = False
                    incoming_object.SaveTestDataMenu.Visible = False
                    incoming_object.SaveChangedDataMenu.Visible = True
                    incoming_object.SaveChangedDataMenu.Enabled = False
                End If
            Catch ex As Exception
                Throw ex
            End Try




        Else
            ' In this report-via-XML connected mode the saved flags are not consulted; only a
            ' server pending value of "0" changes the menus, showing both items disabled. Any
            ' other value leaves the menus as they were. Because assetIsPending returns "0" on any
            ' failure, a failed lookup also ends in the disabled state.
            If active_test_data.GetUIRef.activeselection.appmode = AppMode.TestRoutine_Connected_via_SQL_ReportDef_Offline_Report_via_XML Then
                Dim is_pending As String = assetIsPending(active_test_data)

                Select Case is_pending
                    Case "0"
                        incoming_object.SaveTestDataMenu.Enabled = False
                        incoming_object.SaveTestDataMenu.Visible = True
                        incoming_object.SaveChangedDataMenu.Visible = True
                        incoming_object.SaveChangedDataMenu.Enabled = False

                End Select
            Else


                Try

                    ' A test flagged eamTest is forced to unsaved first, so it always lands in the
                    ' first branch and offers Save Test; updateSaveEAMUnsavedTestRoutine clears
                    ' eamTest after a successful save.
                    If active_test_data.GetUIRef.activeselection.testhistory.eamTest Then active_test_data.com.m_IsTestSaved = False


                    If Not active_test_data.com.m_IsTestSaved Then
                        incoming_object.SaveTestDataMenu.Enabled = True
                        incoming_object.SaveTestDataMenu.Visible = True
                        incoming_object.SaveChangedDataMenu.Enabled = False
                        incoming_object.SaveChangedDataMenu.Visible = False

                    ElseIf Not active_test_data.com.m_IsChangeSaved Then
                        incoming_object.SaveTestDataMenu.Enabled = False
                        incoming_object.SaveTestDataMenu.Visible = False
                        incoming_object.SaveChangedDataMenu.Enabled = True
                        incoming_object.SaveChangedDataMenu.Visible = True


                    Else
                        incoming_object.SaveTestDataMenu.Enabled = False
                        incoming_object.SaveTestDataMenu.Visible = False
                        incoming_object.SaveChangedDataMenu.Visible = True
                        incoming_object.SaveChangedDataMenu.Enabled = False
                    End If

                Catch ex As Exception
                    Debug.DisplayError(ex, "")
                    Throw ex

                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Queries test events for the current site, asset, section and test type, with both time
    ''' bounds set to the test's GMT time, and returns lc_IsPending from the first row of
    ''' q_belmemex_test_event_by_asset. The two skipped arguments take the called method's defaults.
    ''' Any failure, including an empty result where Rows(0) throws, yields "0", so callers compare
    ''' against the string "0".
    ''' </summary>
    Private Shared Function assetIsPending(ByRef active_test_data As ActiveTestData) As String
        Dim is_pending As String = ""
        Dim p_dat = active_test_data.GetPDORef

        Dim ds As New DataSet
        Try
            ds = p_dat.getTestEventsByAssetList(active_test_data.com.m_AssetOrgSite,
                                                active_test_data.com.m_AssetUUID,
                                                ,,
                                                active_test_data.com.m_BelmemexAssetSectionId,
                                                active_test_data.com.m_TestTypeId,
                                                active_test_data.com.m_GMTTestDateTime,
                                                active_test_data.com.m_GMTTestDateTime)
            is_pending = ds.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("lc_IsPending")
        Catch
            is_pending = "0"
        End Try

        Return is_pending

    End Function

    ''' <summary>
    ''' Updates the save flags, then pushes the result to every open form's save menus. With
    ''' set_to_currently_saved True both flags become True; with False only m_IsChangeSaved becomes
    ''' False and m_IsTestSaved is left as it is.
    ''' </summary>
    Friend Shared Sub setDataSaved(ByVal active_test_data As ActiveTestData, Optional set_to_currently_saved As Boolean = False)
        Try

            If active_test_data.com.m_Mode = Mode.offline Then
                'set_to_save is not used by Demod code.
                If set_to_currently_saved Then
                    active_test_data.com.m_IsChangeSaved = True
                    active_test_data.com.m_IsTestSaved = True
                Else
                    active_test_data.com.m_IsChangeSaved = False

                End If
            Else
                ' In this mode the argument is only overridden when the server reports "0". Any
                ' other pending value leaves both flags untouched, and the menu loop below follows
                ' the caller's argument.
                If active_test_data.GetUIRef.activeselection.appmode = AppMode.TestRoutine_Connected_via_SQL_ReportDef_Offline_Report_via_XML Then

                    Dim is_pending As String = assetIsPending(active_test_data)
                    Select Case is_pending
                        Case "0"
                            active_test_data.com.m_IsChangeSaved = True
                            active_test_data.com.m_IsTestSaved = True
                            ' Reassigning the ByVal parameter changes only the local copy; it
                            ' sends the form loop below into its saved branch.
                            set_to_currently_saved = True
                    End Select

                Else
                    If set_to_currently_saved Then
                        active_test_data.com.m_IsChangeSaved = True
                        active_test_data.com.m_IsTestSaved = True
                    Else
                        active_test_data.com.m_IsChangeSaved = False
                    End If

                End If


            End If

            Dim mySwitchboard As Object(,)
            mySwitchboard = active_test_data.com.FormList

            Dim myFormObject As Object
            Dim i As Integer

            ' Rows whose column 1 is Nothing are closed forms and are skipped. In the saved
            ' branch, Save Test is hidden and Save Changes shown but disabled, the same as
            ' isSaveDataEnabled's both-saved state.
            For i = 0 To mySwitchboard.GetUpperBound(0)
                'for each form open with stored name and that are not closed
                If Not mySwitchboard(i, 1) Is Nothing Then
                    myFormObject = mySwitchboard(i, 1)
                    If set_to_currently_saved Then
                        myFormObject.SaveTestDataMenu.Enabled = False
                        myFormObject.SaveTestDataMenu.Visible = False
                        myFormObject.SaveChangedDataMenu.Enabled = False
                        myFormObject.SaveChangedDataMenu.Visible = True
                    Else
                        ' In the unsaved branch Save Changes is enabled only once the test itself
                        ' has been saved; its visibility and the Save Test item are left
                        ' unchanged.
                        If active_test_data.com.m_IsTestSaved Then myFormObject.SaveChangedDataMenu.Enabled = True
                    End If
                End If


            Next

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' For each FormList row, clears the matching tree check mark when in auto-test mode with a
    ''' tree node list, then disposes the row's open form and sets column 1 to Nothing. setDataSaved
    ''' and GetFormObjectFromFormList then treat the row as closed. The check mark is cleared for
    ''' every row, including rows whose form was already closed.
    ''' </summary>
    Friend Shared Function ReleaseChildren(ByRef active_test_data As ActiveTestData) As Boolean
        Try
            Dim form_list(,) As Object = active_test_data.com.FormList
            Dim i As Int16
            For i = 0 To form_list.GetUpperBound(0)

                If active_test_data.com.isAutoTest And active_test_data.com.TreeNodeList IsNot Nothing Then
                    AutoTestCheckMark(form_list(i, 0), True, active_test_data.com.TreeNodeList)
                End If

                If form_list(i, 1) IsNot Nothing Then
                    form_list(i, 1).dispose()
                    form_list(i, 1) = Nothing
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds the path of file_name inside the Req folder under the assembly location, the folder
    ''' getFormControlDef reads FormControlDef.xml from.
    ''' </summary>
    Private Function FullPathLocation(ByVal active_test_data As ActiveTestData, file_name As String) As String
        Return System.IO.Path.Combine(active_test_data.assemblyLocation, "Req", file_name)

    End Function

    ''' <summary>
    ''' Strips rows with a null Ordering_Seq from the working data set, then posts the
    ''' alarm-registration and peak changes for the active site. On failure the user is told and the
    ''' result is False. setDataSaved runs only on success, while getDBReg runs either way to
    ''' refresh the dbReg snapshot that noChangesToDB compares with the server.
    ''' </summary>
    Friend Shared Function demodAlarmSave(active_test_data As ActiveTestData) As Boolean
        'We want to update the database with the following tables that contain data changes: q_belmemex_spa_alarm_reg and
        'q_belmemex_spa_peak
        Dim p_dat = active_test_data.GetPDORef
        Dim u_int = active_test_data.GetUIRef

        Dim ok As Boolean = True


        Try

            ' The template is used while the test has never been saved, otherwise the saved test
            ' data set. dropRegPeak, addMissingRegPeakToDataTable and returnRegPeak make the same
            ' choice, so all four work on one data set as long as m_IsTestSaved doesn't change
            ' between calls.
            Dim ds As DataSet
            If Not active_test_data.com.m_IsTestSaved Then
                ds = active_test_data.com.m_TestDataTemplate
            Else
                ds = active_test_data.com.m_TestDataDataSet
            End If

            'Remove entries where the ordering seq is null.

            removeNullOrderingSeqEntriesfromTables(ds)

            ' Both posts share one Try, so a failure posting alarm registrations skips the peak
            ' post. The site code here comes from the UI's active selection, not from
            ' com.m_AssetOrgSite.
            p_dat.postAlarmOrPeakChanges("q_belmemex_spa_alarm_reg", ds, u_int.activeSelection.site.site_code)
            p_dat.postAlarmOrPeakChanges("q_belmemex_spa_peak", ds, u_int.activeSelection.site.site_code)

        Catch ex As Exception
            Debug.DisplayError(ex, "demodAlarmSave - ERROR")
            InformUser.Exception(MultiLang.Translate("Updates Could Not Be Saved."), Nothing, MultiLang.Translate("Save Status"))
            ok = False

        End Try
        'Set the currently saved state to avoid unnecessary calls to the DB if this function is called again.
        If ok Then setDataSaved(active_test_data, True)
        getDBReg(active_test_data)
        Return ok
    End Function
    ''' <summary>
    ''' Takes alarm registrations from the spec's SpaAlarm data set when present, else fetches them
    ''' from the server by asset UUID with an empty site argument. It then stores a copy in
    ''' dsBandAlarms as dbReg. Returns False on any error.
    ''' </summary>
    Friend Shared Function getDBReg(active_test_data As ActiveTestData) As Boolean
        Dim p_dat = active_test_data.GetPDORef
        Dim u_int = active_test_data.GetUIRef

        Dim ok As Boolean = True
        Try
            'Assign db registration data.

            Dim ds As DataSet

            If active_test_data.demod.Spec.SpaAlarm Is Nothing Then
                ds = p_dat.getSpaAlarmReg("", u_int.activeSelection.asset.asset_UUID)
            Else
                ds = active_test_data.demod.Spec.SpaAlarm
            End If

            ' A DataTable can belong to only one DataSet, so a copy is added instead of the table
            ' already owned by ds.
            Dim dt As Data.DataTable = ds.Tables("q_belmemex_spa_alarm_reg").Copy
            dt.TableName = "dbReg"
            ' The old snapshot is removed first because adding a second table named dbReg would
            ' throw.
            If active_test_data.demod.dsBandAlarms.Tables.Contains("dbReg") Then
                active_test_data.demod.dsBandAlarms.Tables.Remove("dbReg")

            End If
            active_test_data.demod.dsBandAlarms.Tables.Add(dt)
        Catch ex As Exception
            ok = False
        End Try
        Return ok
    End Function

    ''' <summary>
    ''' Moves the peak and alarm-registration tables out of the working data set into dsBandAlarms
    ''' as Original_ copies, which returnRegPeak later puts back under their real names. The peak
    ''' table is handled first, so an error on the registration table leaves the peak table already
    ''' moved and returns False. Calling this twice without returnRegPeak fails because an Original_
    ''' table already exists.
    ''' </summary>
    Friend Shared Function dropRegPeak(active_test_data As ActiveTestData) As Boolean
        Dim ok As Boolean = True
        Dim sqlDS As New DataSet
        If Not active_test_data.com.m_IsTestSaved Then
            sqlDS = active_test_data.com.m_TestDataTemplate
        Else
            sqlDS = active_test_data.com.m_TestDataDataSet
        End If

        Try

            ' The copy is taken before removal because the table still belongs to sqlDS and cannot
            ' be added to a second DataSet.
            Dim dtpeak As Data.DataTable = sqlDS.Tables("q_belmemex_spa_peak").Copy
            dtpeak.TableName = "Original_q_belmemex_spa_peak"
            active_test_data.demod.dsBandAlarms.Tables.Add(dtpeak)
            sqlDS.Tables.Remove("q_belmemex_spa_peak")

            Dim dtreg As Data.DataTable = sqlDS.Tables("q_belmemex_spa_alarm_reg").Copy
            dtreg.TableName = "Original_q_belmemex_spa_alarm_reg"
            active_test_data.demod.dsBandAlarms.Tables.Add(dtreg)
            sqlDS.Tables.Remove("q_belmemex_spa_alarm_reg")

        Catch ex As Exception
            ok = False
        End Try
        Return ok
    End Function
    ''' <summary>
    ''' Deletes rows whose Ordering_Seq is null from the listed tables in the ByRef data set and
    ''' skips tables it lacks. Rows are removed outright rather than marked deleted, so they don't
    ''' show up as deletions in the table's pending changes. Returns False on any error, keeping
    ''' removals made so far.
    ''' </summary>
    Friend Shared Function removeNullOrderingSeqEntriesfromTables(ByRef incoming_dataset As DataSet,
                                                                  Optional ordering_seq_tables() As String = Nothing) As Boolean
        Dim ok As Boolean = True
        Try
            'Remove entries where the ordering seq is null. Never want this entry intentionally or
            'with updates as would would have two entries in the DB and the demod has only one.
            Dim tables() As String = {"q_belmemex_spa_alarm_reg", "q_belmemex_spa_peak"}

            'If a table list is passed in it replaces the default table list.
            ' If an empty table list is passed in no tables are checked.

            If ordering_seq_tables IsNot Nothing Then
                tables = ordering_seq_tables
            End If

            For Each table_name In tables

                If incoming_dataset.Tables.Contains(table_name) Then

                    Dim rs() As Data.DataRow

                    ' Select gathers the matches into an array first, so removing them in the loop
                    ' below doesn't disturb the enumeration the way removing from a loop over Rows
                    ' would.
                    rs = incoming_dataset.Tables(table_name).Select("Ordering_Seq is null")

                    If rs.Length > 0 Then
                        For Each r In rs
                            incoming_dataset.Tables(table_name).Rows.Remove(r)
                        Next
                    End If

                End If
            Next
        Catch ex As Exception
            ok = False
        End Try
        Return ok
    End Function

    ''' <summary>
    ''' Adds a peak row for each row of dsBandAlarms' actualTable that has no peak with the same
    ''' ordering_seq. At least one peak row must already exist to clone; with an empty peak table
    ''' Rows(0) throws and the result is False, with rows added so far kept.
    ''' </summary>
    Friend Shared Function addMissingRegPeakToDataTable(active_test_data As ActiveTestData) As Boolean
        Dim ok As Boolean = True
        Dim sqlDS As New DataSet
        If Not active_test_data.com.m_IsTestSaved Then
            sqlDS = active_test_data.com.m_TestDataTemplate
        Else
            sqlDS = active_test_data.com.m_TestDataDataSet
        End If
        Dim bandDS As DataSet = active_test_data.demod.dsBandAlarms
        Try
            Dim rrows As Data.DataRow
            For Each rrows In bandDS.Tables("actualTable").Rows



                ' Example: an actualTable row with ordering_seq 5 gives the filter
                ' ordering_seq='5', and the string literal is converted to the column's type for
                ' the comparison.
                Dim rr() As Data.DataRow = sqlDS.Tables("q_belmemex_spa_peak").Select("ordering_seq='" & rrows("ordering_seq").ToString & "'")
                If rr.Length = 0 Then
                    Dim nr As Data.DataRow = sqlDS.Tables("q_belmemex_spa_peak").NewRow
                    For Each col As Data.DataColumn In sqlDS.Tables("q_belmemex_spa_peak").Columns
                        ' Every column is first filled from the first existing peak row; columns
                        ' not overwritten below keep that row's values.
                        nr(col.ColumnName) = sqlDS.Tables("q_belmemex_spa_peak").Rows(0)(col.ColumnName)
                    Next
                    ' CDbl throws on DBNull or non-numeric text, which ends the whole loop through
                    ' the Catch.
                    Dim peak_freq As Double = CDbl(rrows("peakfreq"))
                    Dim peak_level As Double = CDbl(rrows("peaklevel"))

                    nr.Item("ordering_seq") = rrows.Item("ordering_seq")
                    nr.Item("gmt_event") = sqlDS.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("gmt_event")
                    nr.Item("peak_freq") = peak_freq
                    nr.Item("peak_level") = peak_level
                    ' A fresh uuid keeps the new row distinct from the row it was cloned from.
                    nr.Item("uuid") = Guid.NewGuid.ToString
                    sqlDS.Tables("q_belmemex_spa_peak").Rows.Add(nr)
                End If

            Next

            ' A null ordering_seq in actualTable gives the filter ordering_seq='' and a cloned row
            ' with a null ordering_seq, which this call then removes again.
            removeNullOrderingSeqEntriesfromTables(sqlDS)

        Catch ex As Exception
            ok = False
        End Try
        Return ok
    End Function

    ''' <summary>
    ''' Matches button_name against column 3 ignoring case and returns the first match's column 1,
    ''' which is Nothing for a closed form; Nothing also when no row matches.
    ''' </summary>
    Friend Shared Function GetFormObjectFromFormList(button_name As String, active_test_data As ActiveTestData) As Object
        Dim forms_array(,) As Object = active_test_data.com.FormList
        Dim i As Int16
        For i = 0 To forms_array.GetUpperBound(0)
            If forms_array(i, 3).ToLower = button_name.ToLower Then
                Return forms_array(i, 1)
            End If
        Next

        Return Nothing

    End Function
    ''' <summary>
    ''' Reloads FormControlDef.xml on every call, so ButtonName values are already translated, and
    ''' button_name must be given in translated form. Returns the interface column of the Test row
    ''' matching the button and the current test name. No match makes dr(0) throw.
    ''' </summary>
    Friend Shared Function GetNameFromXML(button_name As String, active_test_data As ActiveTestData) As String
        Dim ds As DataSet = getFormControlDef(active_test_data.assemblyLocation)
        Dim dr() As DataRow = ds.Tables("Test").Select("ButtonName = '" & button_name & "' And Name = '" & active_test_data.com.CurrentTestName & "'")
        Return CStr(dr(0).Item("interface"))

    End Function

    ''' <summary>
    ''' Reads Req\FormControlDef.xml under assembly_location into a new DataSet. Then passes
    ''' MultiLang.TranslateDataset one TranslateDatasetOptOut naming the Test table and its four
    ''' display columns.
    ''' </summary>
    Public Shared Function getFormControlDef(ByVal assembly_location As String) As DataSet

        Try

            Dim ds As New DataSet
            ds.ReadXml(System.IO.Path.Combine(assembly_location, "Req", "FormControlDef.xml"))


            Dim translations As New TranslateDatasetOptOut
            translations.tableName = "Test"
            translations.columns.Add("TestDisplayName")
            translations.columns.Add("FullTitle")
            translations.columns.Add("ShortTitle")
            translations.columns.Add("ButtonName")

            Dim translatation_list As New Generic.List(Of TranslateDatasetOptOut)
            translatation_list.Add(translations)

            MultiLang.TranslateDataset(ds, translatation_list)

            Return ds

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' o is late-bound and must provide getActiveTestData. Returns the probe_name of the first
    ''' probe row matching probe_id, or an empty string when nothing matches or any step throws.
    ''' </summary>
    Friend Shared Function GetProbeIdDisplay(o As Object, ByVal probe_id As Int16, Optional ByRef server_probe_dataset As DataSet = Nothing) As String
        Dim probe_display As String = ""
        Try

            Dim row() As DataRow
            Dim active_test_data As ActiveTestData = o.getActiveTestData
            Dim p_dat = active_test_data.GetPDORef
            Dim form_list(,) As Object = active_test_data.com.FormList

            If server_probe_dataset Is Nothing Then
                Dim ds As DataSet = p_dat.getTestProbeDataset(probe_id)
                row = ds.Tables("q_belmemex_test_probe").Select("probe_id='" & CStr(probe_id) & "'")
            Else
                row = server_probe_dataset.Tables("q_belmemex_test_probe").Select("probe_id='" & CStr(probe_id) & "'")
                If row.Length = 0 Then
                    Dim ds As DataSet = p_dat.getTestProbeDataset(probe_id)
                    row = ds.Tables("q_belmemex_test_probe").Select("probe_id='" & CStr(probe_id) & "'")
                End If


            End If


            ' The returned name comes from this fresh server query, whatever the rows found above.
            Dim dataset As DataSet = p_dat.getTestProbeDataset(probe_id)
            row = dataset.Tables("q_belmemex_test_probe").Select("probe_id='" & CStr(probe_id) & "'")
            If row.Length > 0 Then

                probe_display = CStr(row(0).Item("probe_name"))
            End If
        Catch
            probe_display = ""
        End Try

        Return probe_display
    End Function

    ''' <summary>
    ''' Builds a reference to the current test and report info for the chart, then clones and
    ''' formats the chart, stores everything on the UI's drag-drop selection and starts the drag.
    ''' Returns True only when the drag was started. With no Return on the other paths, the result
    ''' is False when UpdateDragDropEventItems fails or an error is shown in a message box.
    ''' </summary>
    Friend Shared Function PerformChartDoDragDrop(active_test_data As ActiveTestData,
                                                  c1_chart As C1.Win.C1Chart.C1Chart,
                                                  chart_id As String,
                                                  report_id As String,
                                                  scale_index As Integer,
                                                  sending_chart_form As System.Windows.Forms.Form) As Boolean

        Try
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            ' The same string is stored as DragItemID and passed as the drag data, so a drop
            ' target can match the dropped data to the stored items.
            Dim drag_id As String = "EmaxChart_" & Now.ToShortTimeString
            Dim belmemex_ref_type_object As New methodInterfaceObjects.BelmemexRefType
            belmemex_ref_type_object.ObjectID = chart_id  'reportMakerID, a ReportID. I think it should be the ReportIndexID instead, as there can be 1 ReportID with multiple charts.  I.e. ReportIndexID would differentiate between each chart where ReportID doesn't.
            belmemex_ref_type_object.SiteID = active_test_data.com.m_AssetOrgSite
            belmemex_ref_type_object.AssetUUID = active_test_data.com.m_AssetUUID
            belmemex_ref_type_object.TestTypeID = CStr(active_test_data.com.m_TestTypeId)
            belmemex_ref_type_object.GMTEvent = active_test_data.com.m_GMTTestDateTime
            belmemex_ref_type_object.SectionID = active_test_data.com.m_BelmemexAssetSectionId
            belmemex_ref_type_object.ComponentID = 2
            belmemex_ref_type_object.export_type = "chart"
            Dim object_info_dataset As DataSet = XmlReportCreator.CreateBasicInfoXMLForReport(active_test_data, CInt(report_id), scale_index)
            Dim c_1_chart As New C1.Win.C1Chart.C1Chart
            ' Round-tripping through the chart's string form gives an independent copy, so the
            ' legend and font changes below don't touch the chart on screen.
            c_1_chart.LoadChartFromString(c1_chart.SaveChartToString)
            ' Errors while adjusting legend entries are only logged, so the drag still goes ahead
            ' with the unadjusted clone.
            Try
                Dim groups As C1.Win.C1Chart.ChartGroups
                groups = c_1_chart.ChartGroups
                Dim group_count As Integer = groups.Count
                Dim group As Integer
                Dim series_index As Integer = 0
                For group = 0 To group_count - 1
                    Dim series_list As C1.Win.C1Chart.ChartDataSeriesCollection
                    series_list = groups(group).ChartData.SeriesList
                    Dim series_list_count As Integer = series_list.Count
                    series_index = 0
                    Do While series_index <= series_list_count - 1
                        ' Hidden series keep their data but lose their legend entry, so the legend
                        ' forced visible below lists only shown series.
                        If series_list(series_index).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hidden Then
                            series_list(series_index).LegendEntry = False
                        End If
                        series_index += 1
                    Loop
                Next group

            Catch ex As Exception
                Debug.DisplayError(ex, "")

            End Try


            With c_1_chart

                .Legend.Visible = True
                .Legend.Style.Rotation = C1.Win.C1Chart.RotationEnum.Rotate0
                Dim pt_size As Integer = 7
                Dim fnt As System.Drawing.Font = .ChartLabels.DefaultLabelStyle.Font
                Dim fnt1 As System.Drawing.Font
                ' The new label font keeps the family of the current default label font but is 7
                ' point, regular style.
                fnt1 = New System.Drawing.Font(fnt.FontFamily, CSng(pt_size), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
                .ChartLabels.DefaultLabelStyle.Font = fnt1
            End With

            If UpdateDragDropEventItems(active_test_data,
                                             "chart",
                                             c_1_chart,
                                             belmemex_ref_type_object,
                                             object_info_dataset,
                                             drag_id) Then
                Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                ' The cursor is reset first because DoDragDrop doesn't return until the drop or
                ' cancel finishes.
                sending_chart_form.DoDragDrop(drag_id, DragDropEffects.All)
                Return True

            End If


        Catch ex As Exception
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            MessageBox.Show(ex.Message)
        End Try
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

    End Function

    ''' <summary>
    ''' Stores the drag id and reference object on the UI's ReportItems_DragDrop. For "chart" the
    ''' control goes to Chart and Spread is cleared; any other name stores it as the spread and
    ''' clears Chart, so only one is set. The info data set goes to ChartInfo or SpreadInfo, leaving
    ''' the other as it was. Returns False on any exception, possibly after some properties were
    ''' written.
    ''' </summary>
    Friend Shared Function UpdateDragDropEventItems(active_test_data As ActiveTestData,
                                                    cntr_name As String,
                                                    control_obj As Object,
                                                    belmemex_ref_type_object As methodInterfaceObjects.BelmemexRefType,
                                                    object_info_dataset As DataSet,
                                                    drag_id As String) As Boolean
        Try
            Dim u_int As Object = active_test_data.GetUIRef
            u_int.activeSelection.ReportItems_DragDrop.DragItemID = drag_id
            u_int.activeSelection.ReportItems_DragDrop.DragItemsList = belmemex_ref_type_object
            If cntr_name = "chart" Then
                u_int.activeSelection.ReportItems_DragDrop.Chart = control_obj
                u_int.activeSelection.ReportItems_DragDrop.Spread = Nothing
                u_int.activeSelection.ReportItems_DragDrop.ChartInfo = object_info_dataset
            Else
                u_int.activeSelection.ReportItems_DragDrop.Chart = Nothing
                u_int.activeSelection.ReportItems_DragDrop.spread = control_obj
                u_int.activeSelection.ReportItems_DragDrop.SpreadInfo = object_info_dataset
            End If
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reverses dropRegPeak. The working data set must be the one dropRegPeak used, so
    ''' m_IsTestSaved must not have changed in between. Removing a table by name throws when it is
    ''' absent, so a working set lacking either table returns False before anything is restored.
    ''' </summary>
    Friend Shared Function returnRegPeak(active_test_data As ActiveTestData) As Boolean
        Dim ok As Boolean = True
        Dim throw_exception As Boolean = True
        Dim drsCurrentlySavedTestData As New DataSet

        If Not active_test_data.com.m_IsTestSaved Then
            drsCurrentlySavedTestData = active_test_data.com.m_TestDataTemplate
        Else
            drsCurrentlySavedTestData = active_test_data.com.m_TestDataDataSet
        End If

        Try
            'Remove what is there if any

            drsCurrentlySavedTestData.Tables.Remove("q_belmemex_spa_peak")
            drsCurrentlySavedTestData.Tables.Remove("q_belmemex_spa_alarm_reg")

            Dim dtpeak As Data.DataTable = active_test_data.demod.dsBandAlarms.Tables("Original_q_belmemex_spa_peak").Copy
            dtpeak.TableName = "q_belmemex_spa_peak"
            drsCurrentlySavedTestData.Tables.Add(dtpeak)
            active_test_data.demod.dsBandAlarms.Tables.Remove("Original_q_belmemex_spa_peak")

            Dim dtreg As Data.DataTable = active_test_data.demod.dsBandAlarms.Tables("Original_q_belmemex_spa_alarm_reg").Copy
            dtreg.TableName = "q_belmemex_spa_alarm_reg"
            drsCurrentlySavedTestData.Tables.Add(dtreg)
            active_test_data.demod.dsBandAlarms.Tables.Remove("Original_q_belmemex_spa_alarm_reg")

        Catch ex As Exception
            ok = False
        End Try
        Return ok

    End Function
    ''' <summary>
    ''' Returns True only when the asset exists on the server and its current alarm registrations
    ''' match the dbReg snapshot from getDBReg. That means the same row count and, for every dbReg
    ''' row, a server row with the same ordering_seq and the same gmt_last_updated text. Example:
    ''' dbReg has 1 and 2, server has 1 and 3: counts match, seq 2 isn't found, so False. Two empty
    ''' tables count as unchanged.
    ''' </summary>
    Friend Shared Function noChangesToDB(active_test_data As ActiveTestData) As Boolean
        Dim p_dat = active_test_data.GetPDORef
        Dim u_int = active_test_data.GetUIRef
        Dim site_code As String = u_int.activeSelection.asset.asset_org_site
        Dim asset_uuid As String = u_int.activeSelection.asset.asset_UUID

        Dim ok As Boolean = True
        Dim count As Integer
        Try
            count = p_dat.getAssetCount(site_code, asset_uuid)
        Catch ex As Exception
            Return False
        End Try

        If count > 0 Then

            Try
                ' A missing dbReg table makes dbReg Nothing, and the Rows access below throws into
                ' the Catch, giving False.
                Dim dbReg As Data.DataTable = active_test_data.demod.dsBandAlarms.Tables("dbReg")

                Dim ds As DataSet = p_dat.getSpaAlarmReg(site_code, asset_uuid)
                Dim dt As Data.DataTable = ds.Tables("q_belmemex_spa_alarm_reg").Copy

                If dt.Rows.Count = dbReg.Rows.Count Then
                    If dt.Rows.Count > 0 Then

                        For Each row As DataRow In dbReg.Rows
                            ' A null ordering_seq can't convert to Integer and ends the check as
                            ' False through the Catch.
                            Dim order_number As Integer = row.Item("ordering_seq")


                            Dim find_row() As Data.DataRow = dt.Select("ordering_seq = '" & order_number & "'")
                            If find_row.Length > 0 Then
                                ' Timestamps are compared as their string forms, not parsed, so
                                ' the same instant must format identically on both sides.
                                Dim lastUpdate1 As String = row.Item("gmt_last_updated").ToString
                                Dim lastUpdate2 As String = find_row(0).Item("gmt_last_updated").ToString

                                If lastUpdate1 <> lastUpdate2 Then
                                    ok = False
                                    Exit For

                                End If

                            Else
                                ok = False
                                Exit For

                            End If


                        Next row
                    End If

                Else
                    ok = False
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                ok = False
            End Try

        Else
            ok = False
        End If
        Return ok
    End Function

    ''' <summary>
    ''' Marks the test event active on the server, tells the user, then clears eamTest and sets both
    ''' saved flags so isSaveDataEnabled stops forcing the unsaved state. It also sets
    ''' lc_test_status to 1 in the first event row of the saved test data set. If the server call
    ''' fails nothing local changes; if a later step throws, the message and earlier flag changes
    ''' remain while False is returned.
    ''' </summary>
    Friend Shared Function updateSaveEAMUnsavedTestRoutine(ByRef ui_ref As Object, ByRef active_test_data As ActiveTestData) As Boolean
        Dim p_dat = active_test_data.GetPDORef
        Dim ok As Boolean = False
        Try
            p_dat.editBelmeMexTestEventAsActive(ui_ref.activeselection.testhistory.test_event_uuid)
            MessageBox.Show(MultiLang.Translate("Test Saved!"), MultiLang.Translate("Success"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            ui_ref.activeselection.testhistory.eamTest = False
            active_test_data.com.m_IsTestSaved = True
            active_test_data.com.m_IsChangeSaved = True
            active_test_data.com.m_TestDataDataSet.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("lc_test_status") = 1
            'UI's not need to be updated, only the management/report page's and those are synchronized and updated 
            'from the local service that then wrote to the server, changing the status to 1
            ok = True
        Catch ex As Exception
            ok = False
        End Try
        Return ok

    End Function

End Class
