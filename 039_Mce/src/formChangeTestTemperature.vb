' Dialog that lets the user type a new temperature for one stored test and applies it. A click on
' the change button first runs `CheckTemperature`, which validates the text and sets the button's
' enabled state. Only when that passes does `changeTemperature` build a handler and a controller
' for the test. That test is identified by the shared asset, section, test type and event-time
' fields. After a successful change, the history is refreshed through the UI object using the same
' asset UUID.
Imports belmemex.util

Public Class FormChangeTestTemperature

    Dim _testSetupDS As New DataSet
    Dim _ui As Object
    Dim _pdo As Object
    Dim _asset_org_site As String
    Dim _asset_UUID As String
    Dim _belmemex_as_sect_id As String
    Dim _test_type_id As String
    Dim _min_gmt_event As String
    Dim _max_gmt_event As String
    Dim _belmemex_mloc_id As String = "6"

    Public Sub New(ByRef uiRef As Object, ByRef pdoRef As Object)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not uiRef Is Nothing Then
            _ui = uiRef
        Else
            Throw New ArgumentNullException("UI ref cannot be null")
        End If

        If Not pdoRef Is Nothing Then
            _pdo = pdoRef
        Else
            Throw New ArgumentNullException("PDO ref cannot be null")
        End If

    End Sub

    Private Function VerifyTemperature(ByVal textToVerify As String) As Boolean

        Dim msgStr As String = Nothing
        ' Validity rests only on `msgStr`: the check reports a problem by setting it, and that
        ' message is shown as is.
        Dim temp As Single = UserInputGeneral.CheckTemperatureFromUserInput(textToVerify, msgStr, _testSetupDS, 1, 17)
        If Not msgStr Is Nothing Then
            MessageBox.Show(msgStr, MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True


    End Function

    Private Function CheckTemperature() As Boolean

        Dim errorString As String = ""
        Dim textToVerify As String = tboxTemp.Text

        ' The change button's enabled state follows the result of the most recent check.
        If VerifyTemperature(textToVerify) Then
            Me.btnChangeTemp.Enabled = True
            Return True
        Else
            Me.btnChangeTemp.Enabled = False
            Return False
        End If

    End Function

    Public Sub RefreshTestHistory()

        'update this form's data
        Try
            ' Any exception from the refresh is reported in a message box rather than passed on to
            ' the caller.
            _ui.RefreshAndUpdateInfo(_asset_UUID)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Failed to refresh the Test History for this asset."), MultiLang.Translate("Refresh Failed"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnChangeTemp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeTemp.Click
        If CheckTemperature() Then
            Dim errString As String = Nothing
            If changeTemperature(errString) Then
                ' On a form shown with `ShowDialog`, setting `DialogResult` closes it once this
                ' handler returns, after the refresh and the confirmation have run.
                Me.DialogResult = DialogResult.OK
                RefreshTestHistory()
                MessageBox.Show(MultiLang.Translate("Temperature updated successfully"), MultiLang.Translate("Update Successful"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' `errString` holds either the controller's message or the text of an exception
                ' caught in `changeTemperature`.
                MessageBox.Show(errString, MultiLang.Translate("Update Failed"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Corrects the selected test's resistances to the temperature typed and saves them, through
    ''' the standard test data handler of the test (asset, section, test type, test time). False
    ''' with err_string when that fails.
    ''' </summary>
    Private Function changeTemperature(ByRef err_string As String) As Boolean
        Try
            Dim args As New ZenroLin.TestDataIdentifierArgs
            args.Selection = New ZenroLin.SelectionIdentifier(_asset_org_site, _asset_UUID)
            ' `Val` reads the leading number of the text and gives 0 when there is none, so
            ' `"12abc"` becomes 12 and non-numeric ids become 0 instead of throwing.
            args.SectionType = CInt(Val(_belmemex_as_sect_id))
            args.TestType = CInt(Val(_test_type_id))
            args.TestDate = _min_gmt_event
            Dim handler As New StandardTestDataHandler(_ui, _pdo, args)
            Dim controller As New StandardTestData(_ui, _pdo, handler)
            ' The raw text box contents are passed again rather than a parsed value. Any result
            ' other than `Success` returns `False`, leaving `err_string` as set by the controller.
            Return controller.ChangeTemperature(tboxTemp.Text, err_string) = ChangeResult.Success
        Catch ex As Exception
            ' Failures while building the handler or controller end up here, and their message
            ' becomes the error text.
            err_string = ex.Message
            Return False
        End Try
    End Function

End Class
