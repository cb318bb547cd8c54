' Controller that owns the calibration database wrapper and its form. The constructor loads the
' summary and fills the form's tester list. Afterwards, form events call RefreshForTesterId and
' UploadCalFile, and the controller queries the database and pushes the results into the form.
' _summaryDS is reloaded on every RefreshGUI.
Imports DataSync.belmemex.datasync.calibraton
Imports belmemex.util

Namespace belmemex.datasync.calibration
Public Class CalFileManager
    Inherits BelmemexController

    Private _mceDatabase As MceDatabaseCalibrationFile
    Private _form As FormCalFileManager
    Private _summaryDS As DataSet

    Public Sub New(ByRef ref_references As ReferenceObjects)
        MyBase.New(ref_references)
        Try
            _mceDatabase = New MceDatabaseCalibrationFile(ref_references.Pdo)

            ' Passing Me gives the form the controller it calls back into. The tester list is
            ' filled below, before Show displays the form.
            _form = New FormCalFileManager(ref_references, Me)
            _form.setReferences(ref_references)

            _summaryDS = _mceDatabase.GetCalFileSummaryList()
            _form.PopulateListOfTesters(GenerateTesterList(_summaryDS))

        Catch ex As Exception
            ' Rethrowing keeps the original stack trace and passes any setup failure to the
            ' caller.
            Throw
        End Try
    End Sub

    Public Sub RefreshGUI()
        _summaryDS = _mceDatabase.GetCalFileSummaryList()
        _form.PopulateListOfTesters(GenerateTesterList(_summaryDS))
    End Sub

    Public Sub RefreshForTesterId(tester_id As String)
        _form.PopulateTesterInfo(GetTesterInfo(tester_id))
    End Sub

    ''' <summary>
    ''' Duplicate ids are removed and first-seen order is kept, so rows A, B, A give [A, B]. The
    ''' result is empty unless the dataset has the q_belmemex_cal_val_list table.
    ''' </summary>
    Private Function GenerateTesterList(asset_summary_dataset As DataSet) As List(Of String)
        Dim x = New List(Of String)

        If asset_summary_dataset.Tables.Contains("q_belmemex_cal_val_list") Then
            For Each rw In asset_summary_dataset.Tables(0).Select()
                If Not x.Contains(CStr(rw("tester_id"))) Then
                    x.Add(CStr(rw("tester_id")))
                End If
            Next
        End If

        Return x
    End Function

    ''' <summary>
    ''' Runs the same summary query, filtered to one tester. PopulateTesterInfo reads Tables(0) of
    ''' the result.
    ''' </summary>
    Public Function GetTesterInfo(tester_id As String) As DataSet
        Return _mceDatabase.GetCalFileSummaryList(tester_id)
    End Function

    Public Overloads Sub Show()
        _form.Show(False)
    End Sub

    ''' <summary>
    ''' The form calls this without tester_id, so it stays Nothing. Failures are shown here instead
    ''' of thrown, so the caller goes on to refresh.
    ''' </summary>
    Public Sub UploadCalFile(file_location As String, Optional tester_id As String = Nothing)
        If IO.File.Exists(file_location) Then
            Try
                Dim validator As New DataSet
                ' The reader refuses DTDs and has no resolver, so the file cannot pull in external
                ' resources.
                Dim reader_settings As New System.Xml.XmlReaderSettings With {.DtdProcessing = System.Xml.DtdProcessing.Prohibit, .XmlResolver = Nothing}
                Using reader = System.Xml.XmlReader.Create(file_location, reader_settings)
                    ' Loading into a DataSet serves as the validity check: XML that fails to parse
                    ' throws and is reported as an invalid calibration file.
                    validator.ReadXml(reader)
                End Using
                _mceDatabase.PushCalFileToDatabase(validator, tester_id)
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("The file selected was not a valid calibration file."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            MessageBox.Show(MultiLang.TranslateFormat("The file {0} does not exist on the system.", file_location), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
End Class
End Namespace
