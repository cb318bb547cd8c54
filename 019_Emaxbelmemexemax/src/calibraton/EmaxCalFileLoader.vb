' Reads the tester's calibration file and hands the dataset to the DataSync component's
' server-probe update. This happens only when the late-bound UI reports a matching, found tester
' in tester app mode with EMax tech present. Failures from reading or updating end in an error
' message box instead of reaching the caller.
Namespace calibraton
    Public Class EmaxCalFileLoader

#Region "Member Variables"
        ''' <summary>
        ''' Late-bound, so the members used below are resolved at run time, and a missing member
        ''' fails only when it is reached.
        ''' </summary>
        Private _ui As Object
        Private _localCalFile As Global.belmemex.util.CalFileIO

#End Region 'Member Variables

#Region "Constructors"

        Public Sub New(ByRef ui_ref As Object, ByVal cal_file_io As Global.belmemex.util.CalFileIO)
            If ui_ref Is Nothing Then Throw New ArgumentNullException
            _ui = ui_ref
            _localCalFile = cal_file_io
        End Sub

#End Region 'Constructors

        Public Sub LoadCalFile()
            ' And does not short-circuit, so both flags are read even when the first is False.
            If _ui.TesterMatch = True And _ui.TesterFound = True Then
                If _ui.IsAppModeTester Then
                    LoadAppModeTesterCalFile()
                End If
            End If
        End Sub

#Region "Private Methods"
        Private Sub LoadAppModeTesterCalFile()
            If (_ui.ContainsEMaxTech = True) Then
                Try
                    Dim cal_file As DataSet = _localCalFile.GetCalFile()
                    UpdateProbesList(cal_file)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, Global.belmemex.util.MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Sub
        Private Sub UpdateProbesList(ByVal calibration_file_dataset As DataSet)
            Try
                _ui.GetComponentRef("DataSync").methodInterface("updateserverprobes", calibration_file_dataset)
            Catch ex As Exception
                ' The translated message with its error code replaces the underlying exception's
                ' text, and that is what the message box in LoadAppModeTesterCalFile displays.
                Throw New Exception(Global.belmemex.util.MultiLang.Translate("An error occurred while attempting to update the server probes. Error Code:#956-LCFUSP"))
            End Try
        End Sub
#End Region 'Private Methods
    End Class
End Namespace
