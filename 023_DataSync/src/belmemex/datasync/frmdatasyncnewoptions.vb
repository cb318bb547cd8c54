' Options dialog for data sync. It shows check boxes and GMT date pickers for message, test and
' asset downsync, loads their check states from sync_options.xml, and on OK copies every choice
' into the owning sync window and writes the check states back to the file. Callers must set
' setLocation and setDataSync before FormInitialize. FormInitialize builds the file path, fills
' default date ranges, applies any dates passed in, loads the file and then recomputes which
' controls are enabled. The CheckedChanged handlers keep dependent controls enabled or cleared as
' the user clicks, and the ValueChanged handlers stop each begin date from passing its end date.
' Dates go only to the sync window; the file holds just the check states.
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.IO

Namespace belmemex.datasync
Public Class frmdatasyncnewoptions
    Private _UI As Object
    ''' <summary>
    ''' Sync window that receives the chosen options on OK and builds the template options file when
    ''' it is missing or being rewritten; it must be set before FormInitialize.
    ''' </summary>
    Private _datasyncRef As FrmDataSyncNew
    ''' <summary>
    ''' Full path to Req\sync_options.xml under the assembly location; it stays unset until
    ''' FormInitialize runs, and both loading and saving depend on it.
    ''' </summary>
    Private _XMLOptionsFile As String
    Private _assemblyLocation As String

    Public WriteOnly Property setLocation As String
        Set(value As String)
            _assemblyLocation = value
        End Set
    End Property

    Public WriteOnly Property setDataSync As Global.DataSync.belmemex.datasync.FrmDataSyncNew
        Set(value As Global.DataSync.belmemex.datasync.FrmDataSyncNew)
            _datasyncRef = value
        End Set
    End Property
    Public Sub setUiRef(ByRef UI As Object)
        _UI = UI
    End Sub
    Public Sub okButtonClick(sender As Object, e As System.EventArgs) Handles okButton.Click
        Try
            _datasyncRef.downsyncMsg = Me.downsyncMsgCB.Checked
            _datasyncRef.syncMessageBlob = Me.syncMsgBlobCB.Checked
            _datasyncRef.useMessageDate = Me.useMsgDatesCB.Checked
            ' Each picker value is turned into text with CStr and then passed to the shared
            ' formatter, and the result is stored on the sync window.
            _datasyncRef.beginMsgDate = Global.belmemex.util.General.convertTestDateTimeStandardFormat(CStr(beginMsgGMTPicker.Value), 0)
            _datasyncRef.endMsgDate = Global.belmemex.util.General.convertTestDateTimeStandardFormat(CStr(endMsgGMTPicker.Value), 0)
            _datasyncRef.downsyncTest = Me.downsyncTestCB.Checked
            _datasyncRef.useTestDates = Me.dlTestOptionDateRange.Checked
            _datasyncRef.useBaseline = Me.dlTestOptionLastBaseline.Checked
            ' If both test options are checked, the last-baseline choice wins and the date range
            ' is turned off.
            If dlTestOptionLastBaseline.Checked Then
                _datasyncRef.useTestDates = False
            End If
            _datasyncRef.downsyncTestRawData = Me.downsyncTestRawDataCB.Checked
            _datasyncRef.beginTestDate = Global.belmemex.util.General.convertTestDateTimeStandardFormat(CStr(beginTestGMTPicker.Value), 0)
            _datasyncRef.endTestDate = Global.belmemex.util.General.convertTestDateTimeStandardFormat(CStr(endTestGMTPicker.Value), 0)
            ' Schedule sync is switched off on every OK, whatever its earlier value.
            _datasyncRef.syncSchedules = False
            _datasyncRef.refreshAssetOnDownsync = Me.refreshLocalAssetCB.Checked
            _datasyncRef.clearDeletedAsset = Me.clearDeletedCB.Checked
            ' Every field above is already set on the sync window before saving, so a failed save
            ' still leaves the new options in memory.
            Me.saveOptionsXML()
        Catch ex As System.Exception
            Debug.DisplayError(ex, "Datasync save options")
            Dim title As String = Global.belmemex.util.MultiLang.Translate("Save Options Error")
            Dim dlgMesg As String = Global.belmemex.util.MultiLang.TranslateFormat("An error occurred while trying to save your preferences.{0}Please reopen the preferences and try again.", Environment.NewLine)
            MessageBox.Show(dlgMesg, title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Runs on both success and failure, so the dialog closes even after the error message.
            Me.Close()
        End Try
    End Sub
    Public Sub cancelButtonClick(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Overridden with an empty body and without calling the base, so the form's GotFocus event is
    ''' not raised.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
    End Sub

    Private Sub downsyncTestCB_CheckedChanged(sender As Object, e As EventArgs) Handles downsyncTestCB.CheckedChanged
        Me.testOptionsGB.Enabled = downsyncTestCB.Checked
        If Not downsyncTestCB.Checked Then
            downsyncTestRawDataCB.Enabled = False
            Me.endTestGMTPicker.Enabled = False
            Me.beginTestGMTPicker.Enabled = False
        Else
            downsyncTestRawDataCB.Enabled = True
            Me.endTestGMTPicker.Enabled = True
            Me.beginTestGMTPicker.Enabled = True
            ' Overwrites the two lines above, so the test pickers follow the date-range option
            ' once tests are turned on.
            Me.endTestGMTPicker.Enabled = dlTestOptionDateRange.Checked
            Me.beginTestGMTPicker.Enabled = dlTestOptionDateRange.Checked
        End If
    End Sub

    Private Sub downsyncMsgCB_CheckedChanged(sender As Object, e As EventArgs) Handles downsyncMsgCB.CheckedChanged
        If Not downsyncMsgCB.Checked Then
            ' Clearing useMsgDatesCB below also raises msgDatesCB_CheckedChanged when its state
            ' changes, which disables the pickers and their labels.
            syncMsgBlobCB.Checked = False
            syncMsgBlobCB.Enabled = False
            Me.endMsgGMTPicker.Enabled = False
            Me.beginMsgGMTPicker.Enabled = False
            useMsgDatesCB.Checked = False
            useMsgDatesCB.Enabled = False
        Else
            syncMsgBlobCB.Enabled = True
            Me.endMsgGMTPicker.Enabled = True
            Me.beginMsgGMTPicker.Enabled = True
            useMsgDatesCB.Enabled = True
            ' The message pickers stay disabled after messages are turned back on, until
            ' useMsgDatesCB is checked.
            endMsgGMTPicker.Enabled = False
            beginMsgGMTPicker.Enabled = False
        End If
    End Sub
    Protected Sub BeginMsgDateValueChanged(sender As Object, e As EventArgs) Handles beginMsgGMTPicker.ValueChanged
        ' Moves begin back to end if it reaches or passes it. Only begin is checked here, so
        ' moving the end picker earlier is not clamped.
        If beginMsgGMTPicker.Value >= Me.endMsgGMTPicker.Value Then beginMsgGMTPicker.Value = Me.endMsgGMTPicker.Value
    End Sub
    Protected Sub BeginTestDateValueChanged(sender As Object, e As EventArgs) Handles beginTestGMTPicker.ValueChanged
        If beginTestGMTPicker.Value >= Me.endTestGMTPicker.Value Then beginTestGMTPicker.Value = Me.endTestGMTPicker.Value
    End Sub

    Private Sub msgDatesCB_CheckedChanged(sender As Object, e As EventArgs) Handles useMsgDatesCB.CheckedChanged
        Dim enable As Boolean = Me.useMsgDatesCB.Checked

        beginMsgGMTPicker.Enabled = enable
        beginMsgGMTLabel.Enabled = enable
        endMsgGMTPicker.Enabled = enable
        endMsgGMTLabel.Enabled = enable
    End Sub
    ''' <summary>
    ''' Each empty argument keeps its computed default. A non-empty argument goes through
    ''' Date.Parse, which throws on text it cannot read.
    ''' </summary>
    Public Sub FormInitialize(Optional ByVal start_test_date As String = "", Optional ByVal end_test_date As String = "", Optional ByVal start_messsage_date As String = "", Optional ByVal end_message_date As String = "")
        Dim rightNow As Date
        Dim nowGMT As Date
        Dim datestring As String

        Me._XMLOptionsFile = Path.Combine(_assemblyLocation, "Req", "sync_options.xml")

        ' The end default is GMT now plus one day, minus GMT now's hour, minute and second
        ' plus one second. If GMT now is 14:30:20 on day D, end is D 23:59:59 and begin, 31
        ' days earlier plus one second, is D-30 00:00:00.
        rightNow = Now()
        datestring = Global.belmemex.util.General.getCurrentGMTFormat()
        ' When the GMT text contains a hyphen followed by seven digits, only its first 19
        ' characters are kept before CDate converts it.
        If Regex.IsMatch(datestring, "-[0-9]{7}") Then
            datestring = datestring.Substring(0, 19)
        End If

        nowGMT = CDate(datestring)
        ' Keeps the unshifted time so its hour, minute and second can be taken off after the day
        ' is added.
        rightNow = nowGMT
        nowGMT = nowGMT.Add(TimeSpan.FromDays(1))
        nowGMT = nowGMT.Subtract(TimeSpan.FromHours(rightNow.Hour))
        nowGMT = nowGMT.Subtract(TimeSpan.FromMinutes(rightNow.Minute))
        nowGMT = nowGMT.Subtract(TimeSpan.FromSeconds(rightNow.Second + 1))
        'give user the ability to click on the field and refresh with the current date.  I figured it was best not to have a 'today' option as the user could manually type in something that may have more importance like today-??
        Me.endMsgGMTPicker.Value = nowGMT
        Me.endTestGMTPicker.Value = nowGMT
        nowGMT = nowGMT.Subtract(TimeSpan.FromDays(31))
        nowGMT = nowGMT.Add(TimeSpan.FromSeconds(1))
        Me.beginMsgGMTPicker.Value = nowGMT
        Me.beginTestGMTPicker.Value = nowGMT

        If start_test_date <> "" Then
            nowGMT = Date.Parse(start_test_date)
            Me.beginTestGMTPicker.Value = nowGMT
        End If

        If end_test_date <> "" Then
            nowGMT = Date.Parse(end_test_date)
            Me.endTestGMTPicker.Value = nowGMT
        End If

        If start_messsage_date <> "" Then
            nowGMT = Date.Parse(start_messsage_date)
            Me.beginMsgGMTPicker.Value = nowGMT
        End If

        If end_message_date <> "" Then
            nowGMT = Date.Parse(end_message_date)
            Me.endMsgGMTPicker.Value = nowGMT
        End If

        ' Baseline is the default before loading, so it stays selected if the file has no
        ' frombaseline column or loading stops early.
        Me.dlTestOptionLastBaseline.Checked = True
        getOptionsFromXML()
        ' Must run after loading, because setting Checked during loading fires handlers in file
        ' order and can leave enabled states that do not match the final checks.
        refreshCheckBoxes()
    End Sub

    Private Sub refreshCheckBoxes()
        ' The test pickers follow only the date-range option here, whatever the state of
        ' downsyncTestCB.
        If Me.dlTestOptionDateRange.Checked Then
            beginTestGMTPicker.Enabled = True
            endTestGMTPicker.Enabled = True
        Else
            beginTestGMTPicker.Enabled = False
            endTestGMTPicker.Enabled = False
        End If

        If Me.downsyncMsgCB.Checked = False Then
            syncMsgBlobCB.Checked = False
            syncMsgBlobCB.Enabled = False
            useMsgDatesCB.Checked = False
            useMsgDatesCB.Enabled = False

            beginMsgGMTPicker.Enabled = False
            endMsgGMTPicker.Enabled = False
        Else
            syncMsgBlobCB.Enabled = True
            useMsgDatesCB.Enabled = True
        End If
        ' Runs after the message block, so when messages are off the just-cleared useMsgDatesCB
        ' disables the pickers again.
        If useMsgDatesCB.Checked Then
            beginMsgGMTPicker.Enabled = True
            endMsgGMTPicker.Enabled = True
        Else
            beginMsgGMTPicker.Enabled = False
            endMsgGMTPicker.Enabled = False
        End If
    End Sub
    Private Sub getOptionsFromXML()
        Dim opds As New DataSet
        Try
            Dim dc As DataColumn
            Dim boolValue As Boolean = False
            Dim colname As String
            ' A missing file is first built by the sync window, so reading normally finds the
            ' template.
            If Not File.Exists(Me._XMLOptionsFile) Then
                _datasyncRef.createOptionsXML()
            End If
            opds.ReadXml(Me._XMLOptionsFile)
            'older version of file did not have this table
            For Each dc In opds.Tables("message").Columns
                ' Only row 0 is read. A value counts as true only when its text lowercases to
                ' "true", so empty, DBNull or any other text gives false.
                If opds.Tables("message").Rows(0)(dc.ColumnName).ToString().ToLower() = "true" Then
                    boolValue = True
                Else
                    boolValue = False
                End If
                ' Column names are matched without regard to case, and columns not listed below
                ' are ignored.
                colname = dc.ColumnName.ToLower
                Select Case colname
                    Case "getmessages"
                        downsyncMsgCB.Checked = boolValue
                    Case "getattachments"
                        syncMsgBlobCB.Checked = boolValue
                    Case "msgdates"
                        useMsgDatesCB.Checked = boolValue
                End Select
            Next
            For Each dc In opds.Tables("test").Columns
                If opds.Tables("test").Rows(0)(dc.ColumnName).ToString().ToLower() = "true" Then
                    boolValue = True
                Else
                    boolValue = False
                End If
                colname = dc.ColumnName.ToLower
                Select Case colname
                    Case "gettests"
                        downsyncTestCB.Checked = boolValue
                    Case "gettestrawdata"
                        downsyncTestRawDataCB.Checked = boolValue
                    Case "frombaseline"
                        dlTestOptionLastBaseline.Checked = boolValue
                        ' The date-range option is always set to the opposite of the stored
                        ' baseline flag, because only the baseline flag is saved.
                        dlTestOptionDateRange.Checked = Not boolValue
                End Select
            Next
            For Each dc In opds.Tables("asset").Columns
                If opds.Tables("asset").Rows(0)(dc.ColumnName).ToString().ToLower() = "true" Then
                    boolValue = True
                Else
                    boolValue = False
                End If
                colname = dc.ColumnName.ToLower
                Select Case colname
                    Case "assetdatadown"
                        refreshLocalAssetCB.Checked = boolValue
                    Case "cleardeletedassets"
                        clearDeletedCB.Checked = boolValue
                End Select
            Next
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' The file is deleted and rebuilt by the main window before filling row 0, so only the columns
    ''' its template creates are saved. On failure the earlier file is put back and the error is
    ''' passed on, so okButtonClick shows its error dialog.
    ''' </summary>
    Private Sub saveOptionsXML()
        Dim opds As New DataSet()
        Dim oldContents As Byte() = Nothing
        Try
            If File.Exists(Me._XMLOptionsFile) Then
                ' The old bytes are kept so the catch block can restore them if rebuilding or
                ' writing fails.
                oldContents = File.ReadAllBytes(_XMLOptionsFile)
                File.Delete(_XMLOptionsFile)
            End If
            _datasyncRef.createOptionsXML()
            opds.ReadXml(Me._XMLOptionsFile)
            With opds.Tables("message").Rows(0)
                ' Boolean.ToString writes "True" or "False", which getOptionsFromXML lowercases
                ' before comparing with "true".
                .Item("getMessages") = downsyncMsgCB.Checked.ToString()
                .Item("getAttachments") = syncMsgBlobCB.Checked.ToString()
                .Item("msgDates") = useMsgDatesCB.Checked.ToString()
            End With
            With opds.Tables("test").Rows(0)
                .Item("getTests") = downsyncTestCB.Checked.ToString()
                .Item("getTestRawData") = downsyncTestRawDataCB.Checked.ToString()
                ' Only the baseline flag is stored; the date-range option is rebuilt from it on
                ' load, and picker dates are never written to the file.
                .Item("fromBaseline") = dlTestOptionLastBaseline.Checked.ToString()
            End With
            With opds.Tables("asset").Rows(0)
                .Item("assetdatadown") = refreshLocalAssetCB.Checked.ToString
                .Item("cleardeletedassets") = clearDeletedCB.Checked.ToString
            End With
            ' Replaces the freshly built template with the filled-in DataSet.
            opds.WriteXml(Me._XMLOptionsFile)
        Catch ex As System.Exception
            ' If no file existed before, there is nothing to put back, and whatever
            ' createOptionsXML or WriteXml left in place stays.
            If oldContents IsNot Nothing Then
                File.WriteAllBytes(Me._XMLOptionsFile, oldContents)
            End If
            Throw
        End Try
    End Sub

    Private Sub dlTestOptionLastBaseline_CheckedChanged(sender As Object, e As EventArgs) Handles dlTestOptionLastBaseline.CheckedChanged
        ' Turning baseline on disables both test pickers and turning it off enables them, whatever
        ' the state of downsyncTestCB.
        beginTestGMTPicker.Enabled = Not dlTestOptionLastBaseline.Checked
        endTestGMTPicker.Enabled = Not dlTestOptionLastBaseline.Checked
    End Sub
End Class
End Namespace
