' Shows a list of tester ids, lets the user pick one to see its calibration upload history, and
' uploads new calibration files. The form does no data access itself: handlers call back into the
' controller (RefreshForTesterId, UploadCalFile, RefreshGUI), and the controller pushes results
' back through PopulateListOfTesters and PopulateTesterInfo. _currentSelection is the state shared
' between the selection handler and the upload handler, so the chosen tester can be found again
' after the list is rebuilt.
Option Explicit On
Option Strict On

Imports belmemex.util

Public Class FormCalFileManager

    Private _controller As belmemex.datasync.calibration.CalFileManager

    ''' <summary>
    ''' Text of the last selected tester id. It stays Nothing until a selection is made and keeps
    ''' its value when the list view is cleared.
    ''' </summary>
    Private _currentSelection As String

    Public Sub New(ByRef reference_object As ReferenceObjects, ByRef cal_file_manager_controller As belmemex.datasync.calibration.CalFileManager)

        ' This call is required by the designer.
        MyBase.New(reference_object, True)
        InitializeComponent()

        ' Every handler below uses _controller, so it must be assigned here before the form can
        ' raise events.
        _controller = cal_file_manager_controller
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnUploadCalFile_Click(sender As Object, e As EventArgs) Handles btnUploadCalFile.Click
        Try
            If lvTesterIds.SelectedItems.Count > 0 Then
                ' The id is captured before the upload because RefreshGUI clears and refills the
                ' list, which loses the selection.
                _currentSelection = lvTesterIds.SelectedItems(0).Text
            End If

            If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

                _controller.UploadCalFile(OpenFileDialog.FileName)
                ' The order matters: upload, rebuild the tester list, reload history for the
                ' stored id, then reselect that id. UploadCalFile reports a bad file in its own
                ' message box and returns normally, so the refresh still runs.
                _controller.RefreshGUI()

                LoadInfoForSelectedID()

                'Search for the device we uploaded the file for
                For i = 0 To lvTesterIds.Items.Count - 1
                    ' If the stored id is no longer in the rebuilt list, nothing is selected.
                    ' Selecting an item can raise SelectedIndexChanged, which loads the history
                    ' again.
                    If lvTesterIds.Items(i).Text = _currentSelection Then
                        lvTesterIds.Items(i).Selected = True
                        lvTesterIds.Items(i).Focused = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred!") & Environment.NewLine & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing first means repeated refreshes replace the list instead of appending to it. An
    ''' empty list leaves the view empty.
    ''' </summary>
    Public Sub PopulateListOfTesters(incoming_list As List(Of String))
        lvTesterIds.Items.Clear()
        For Each device_id In incoming_list
            lvTesterIds.Items.Add(device_id)
        Next
    End Sub

    Private Sub lvSerialIds_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvTesterIds.SelectedIndexChanged
        ' When nothing is selected, the previous id is kept, so the history for that tester is
        ' reloaded rather than cleared.
        If lvTesterIds.SelectedItems.Count > 0 Then
            _currentSelection = lvTesterIds.SelectedItems(0).Text
        End If
        LoadInfoForSelectedID()
    End Sub

    Private Sub LoadInfoForSelectedID()
        Try
            ' Skipped until some tester has been chosen. The controller answers by calling
            ' PopulateTesterInfo.
            If Not String.IsNullOrEmpty(_currentSelection) Then
                _controller.RefreshForTesterId(_currentSelection)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while retrieving that tester's calibration file"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub PopulateTesterInfo(tester_dataset As DataSet)
        Try
            ' The header labels come from the first row only. An empty table makes all_rows(0)
            ' throw, which is caught below and shown as an error.
            Dim all_rows = tester_dataset.Tables(0).Select()
            Dim row = all_rows(0)

            lblTesterID.Text = MultiLang.TranslateFormat("Tester ID: {0}", row("tester_id"))
            ' gmt_uploaded goes through convertDateTime with the current time zone before display,
            ' while date_calibrated is formatted as stored.
            Dim local_uploaded = BelmemexTimeZoneInformation.convertDateTime(True, BelmemexTimeZoneInformation.CurrentTimeZone, CDate(row("gmt_uploaded")))
            lblLastUploaded.Text = MultiLang.TranslateFormat("Last Updated: {0}", BelmemexTimeZoneInformation.FormatDisplayDateTime(local_uploaded))
            lblLastCalibrationDate.Text = MultiLang.TranslateFormat("Last Calibration Date: {0}", BelmemexTimeZoneInformation.FormatDisplayDateTime(CDate(row("date_calibrated"))))

            lvHistory.Items.Clear()
            For Each rw In all_rows
                Dim uploaded_on = CDate(rw("gmt_uploaded"))
                Dim uploaded_local_time = BelmemexTimeZoneInformation.convertDateTime(True, BelmemexTimeZoneInformation.CurrentTimeZone, uploaded_on)
                Dim uploaded_display_date_time = BelmemexTimeZoneInformation.FormatDisplayDateTime(uploaded_local_time)
                Dim calibration_date = BelmemexTimeZoneInformation.FormatDisplayDateTime(CDate(rw("date_calibrated")))
                ' Each row becomes one history line, with the upload time first and the
                ' calibration date as a sub-item, in table order.
                Dim item As New ListViewItem(uploaded_display_date_time)
                item.SubItems.Add(calibration_date)
                lvHistory.Items.Add(item)
            Next

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to populate the tester calibration information"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
