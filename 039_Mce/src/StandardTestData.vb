' Builds a fixed-size dialog in code and fills its box with the test's current ambient
' temperature. On Change it checks the typed value, corrects the stored resistances again and
' saves them through the data handler. The form is both view and controller: the button handler
' calls ChangeTemperature, then RefreshTestHistory, and reports through DisplayMessage. The
' temperature work goes through a second interface of the same handler object.
Imports belmemex.util

''' <summary>
''' The standard test data dialog (MceInterface.initFormStandardData / GetStandardTestData): shows
''' the ambient temperature a saved standard test was corrected to and lets the user change it.
''' The change corrects the test's resistances again (resistance to ground: doubling every 10 °C
''' above 40 °C; phase to phase: the copper constant 234.5), writes them through the data handler
''' and refreshes the asset's test history.
''' </summary>
Public Class StandardTestData
    Inherits Form
    Implements IStandardTestDataView, IStandardTestDataController

    ''' <summary>
    ''' _ui is untyped, so RefreshAndUpdateInfo is bound at run time; a missing member only surfaces
    ''' as the refresh failure message.
    ''' </summary>
    Private ReadOnly _ui As Object
    Private ReadOnly _pdo As Object
    Private ReadOnly _handler As IStandardTestDataHandler
    Private ReadOnly _temperatureData As ITestTemperatureDataHandler
    Private ReadOnly _labelTemp As New Label
    Private ReadOnly _textTemp As New TextBox
    Private ReadOnly _buttonChange As New Button
    Private ReadOnly _buttonClose As New Button

    Public Sub New(ByRef ui_ref As Object, ByRef pdo_ref As Object, ByVal data_handler As IStandardTestDataHandler)
        _ui = ui_ref
        _pdo = pdo_ref
        _handler = data_handler
        ' TryCast leaves this Nothing when the handler does not also implement
        ' ITestTemperatureDataHandler; CurrentAmbientTemp then shows 0 and ChangeTemperature
        ' refuses every change.
        _temperatureData = TryCast(data_handler, ITestTemperatureDataHandler)
        Text = MultiLang.Translate("Standard Test Data")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(340, 110)
        _labelTemp.SetBounds(12, 15, 180, 20)
        _labelTemp.Text = MultiLang.Translate("Ambient Temperature (°C)")
        _textTemp.SetBounds(200, 12, 120, 20)
        _buttonChange.SetBounds(140, 65, 85, 28)
        _buttonChange.Text = MultiLang.Translate("Change")
        _buttonClose.SetBounds(235, 65, 85, 28)
        _buttonClose.Text = MultiLang.Translate("Close")
        ' Cancel closes the modal dialog without code, and CancelButton below makes Esc do the
        ' same.
        _buttonClose.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {_labelTemp, _textTemp, _buttonChange, _buttonClose})
        CancelButton = _buttonClose
        AddHandler _buttonChange.Click, AddressOf ButtonChange_Click
    End Sub

    ''' <summary>Shows the test's temperature in a modal dialog.</summary>
    Public Sub InitFormAsDialogBox()
        ' Filled before showing, because ShowDialog blocks until the dialog closes.
        _textTemp.Text = CurrentAmbientTemp.ToString
        ShowAsDialog()
    End Sub

    Public Sub ShowAsDialog() Implements IStandardTestDataView.ShowAsDialog
        ShowDialog()
    End Sub

    Public Sub DisplayMessage(ByVal message As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) Implements IStandardTestDataView.DisplayMessage
        MessageBox.Show(message, caption, buttons, icon)
    End Sub

    Public ReadOnly Property CurrentAmbientTemp As Single Implements IStandardTestDataController.CurrentAmbientTemp
        Get
            If _temperatureData Is Nothing Then Return 0
            Return _temperatureData.GetCurrentTemperature()
        End Get
    End Property

    ''' <summary>
    ''' Acceptance rests only on whether CheckTemperatureFromUserInput leaves errorMessage as
    ''' Nothing; its returned value is ignored here.
    ''' </summary>
    Public Function IsTemperatureWithinRange(ByVal newTemp As String, ByRef errorMessage As String) As Boolean Implements IStandardTestDataController.IsTemperatureWithinRange
        errorMessage = Nothing
        UserInputGeneral.CheckTemperatureFromUserInput(newTemp, errorMessage, Nothing)
        Return errorMessage Is Nothing
    End Function

    ''' <summary>
    ''' Corrects the test's resistances to newTemp and saves them: Success, or Failure with
    ''' errorMessage when the temperature is refused or the save fails.
    ''' </summary>
    Public Function ChangeTemperature(ByVal newTemp As String, Optional ByRef errorMessage As String = "") As ChangeResult Implements IStandardTestDataController.ChangeTemperature
        ' Validation comes first, so a refused value leaves the stored test untouched.
        If Not IsTemperatureWithinRange(newTemp, errorMessage) Then Return ChangeResult.Failure
        If _temperatureData Is Nothing Then
            errorMessage = MultiLang.Translate("This test holds no temperature.")
            Return ChangeResult.Failure
        End If
        Dim dummy As String = Nothing
        ' The text is parsed again to get the number, since the check above returns only a yes or
        ' no. The message goes to dummy so errorMessage stays Nothing for this already accepted
        ' input.
        Dim temperature As Single = UserInputGeneral.CheckTemperatureFromUserInput(newTemp, dummy, Nothing)
        ' Each correction runs only for a test part the data holds, so a test with neither part
        ' still gets its new base temperature saved.
        If _temperatureData.ContainsPhaseToGroundTest() Then
            Dim measured As Single = _temperatureData.GetMeasuredPhaseToGroundMOhms()
            Dim corrected As Single
            Dim folder As String = ""
            Global.Mce.belmemex.mce.ResistanceCalculations.CalculateResToGNDCorrected(measured, corrected, temperature, folder)
            _temperatureData.UpdateResToGroundCorrectedMohms(corrected)
        End If
        If _temperatureData.ContainsPhase1ToPhase2Test() Then
            Dim measured As Single = _temperatureData.GetMeasuredPhase1ToPhase2Mohms()
            Dim corrected As Single
            ' Unlike the ground correction, the phase-to-phase correction is given the asset
            ' section id instead of a folder.
            Global.Mce.belmemex.mce.ResistanceCalculations.CalculateResPhToPhCorrected(measured, corrected, temperature, _handler.GetBelmemexAssetSectionId())
            _temperatureData.UpdatePhase1ToPhase2CorrectedMohms(corrected)
        End If
        ' The new base temperature is stored after both corrections and before the save, so one
        ' SaveTestData call writes all of them together.
        _temperatureData.UpdateBaseAmbientTemperature(temperature)
        Dim result As ChangeResult = _handler.SaveTestData()
        ' Any result other than Success gets the generic save message, and that result is passed
        ' back unchanged.
        If result <> ChangeResult.Success Then errorMessage = MultiLang.Translate("The test data could not be saved.")
        Return result
    End Function

    Public Sub RefreshTestHistory() Implements IStandardTestDataController.RefreshTestHistory
        Try
            ' Any exception from the late-bound call, or from GetAssetUUID, is caught and shown as
            ' an error box rather than raised.
            _ui.RefreshAndUpdateInfo(_handler.GetAssetUUID())
        Catch ex As Exception
            DisplayMessage(MultiLang.Translate("Failed to refresh the Test History for this asset."), MultiLang.Translate("Refresh Failed"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ButtonChange_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim message As String = Nothing
        ' Refresh and the success message happen only after a successful save.
        If ChangeTemperature(_textTemp.Text, message) = ChangeResult.Success Then
            RefreshTestHistory()
            DisplayMessage(MultiLang.Translate("Temperature updated successfully"), MultiLang.Translate("Update Successful"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Setting DialogResult closes the modal dialog; on failure it stays open so the user
            ' can correct the value.
            DialogResult = DialogResult.OK
        Else
            DisplayMessage(message, MultiLang.Translate("Update Failed"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

End Class
