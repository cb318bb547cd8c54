' Dialog for editing the station tester voltage and temperature in a shared SimplifiedData object,
' and for switching station settings on or off. The constructor fills the voltage list from the
' test-setup DataSet, then SetValuesOnForm copies the stored values into the controls. Each
' control handler writes its change straight into SimplifiedData, and SetValuesOnForm runs again
' after each change of state so the controls match. Save and Cancel only set DialogResult.
Option Explicit On

Imports belmemex.util
Imports belmemex.simplified
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace belmemex.assetmanager.simplified
Public Class FormShopSettings
    Dim _dsTestSetup As DataSet
    Dim _ui As Object
    Dim _simplifiedData As SimplifiedData

    Public Sub New(ByRef uiRef As Object, ByRef dsTestSetup As DataSet, ByRef simplifiedData As SimplifiedData)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _ui = uiRef
        _dsTestSetup = dsTestSetup
        _simplifiedData = simplifiedData

        PopulateVoltageValues()
        SetValuesOnForm()

        ErrorProvider.DataSource = tboxTemperature
        ErrorProvider.SetIconAlignment(tboxTemperature, ErrorIconAlignment.MiddleRight)

    End Sub

    Private Sub PopulateVoltageValues()

        Try

            ' Voltages come from the rows whose ts_list_id is '15'. Selecting the entry that
            ' matches the stored voltage fires SelectedIndexChanged, which writes it back as an
            ' Integer. Any exception, such as a missing table, is swallowed and can leave the list
            ' partly or wholly empty.
            Dim rows As DataRow() = _dsTestSetup.Tables("q_belmemex_ts_list_values").Select("ts_list_id = '15'")
            For Each row As DataRow In rows
                cboxVoltage.Items.Add(row("ts_list_value"))
                If row("ts_list_value") = _simplifiedData.StationTesterVoltage Then cboxVoltage.SelectedIndex = cboxVoltage.Items.Count - 1
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub SetValuesOnForm()

        If _simplifiedData.UseStationSettings Then
            btnUseStationSettings.Text = MultiLang.Translate("Disable Test Station Settings")
            gbSettings.Enabled = True
            tboxTemperature.Text = _simplifiedData.StationTesterTemperature
        Else
            btnUseStationSettings.Text = MultiLang.Translate("Enable Test Station Settings")
            gbSettings.Enabled = False
            ' Clearing the box fires TextChanged, whose blank branch stores 0. Saving and
            ' restoring the value keeps it, so a stored 40 stays 40 while the box shows nothing.
            Dim savedTemperature As Single = _simplifiedData.StationTesterTemperature
            tboxTemperature.Text = ""
            _simplifiedData.StationTesterTemperature = savedTemperature
        End If

        cboxVoltage.SelectedItem = _simplifiedData.StationTesterVoltage

    End Sub

    ''' <summary>
    ''' Both properties read the shared object, so they include edits whether the dialog ends with
    ''' OK or Cancel.
    ''' </summary>
    Public ReadOnly Property SelectedVoltage As Integer
        Get
            Return _simplifiedData.StationTesterVoltage
        End Get
    End Property

    Public ReadOnly Property SelectedTemperature As Single
        Get
            Return _simplifiedData.StationTesterTemperature
        End Get
    End Property

    Private Sub cboxVoltage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboxVoltage.SelectedIndexChanged

        ' With no selection, for example when the list is empty, the stored voltage becomes 0.
        If cboxVoltage.SelectedItem IsNot Nothing Then
            _simplifiedData.StationTesterVoltage = CInt(cboxVoltage.SelectedItem)
        Else
            _simplifiedData.StationTesterVoltage = 0
        End If
    End Sub

    Private Sub tboxTemperature_TextChanged(sender As Object, e As EventArgs) Handles tboxTemperature.TextChanged

        If tboxTemperature.Text.Trim <> String.Empty Then

            Dim errMsg As String = Nothing
            Dim temp As Single = UserInputGeneral.CheckTemperatureFromUserInput(tboxTemperature.Text, errMsg, _dsTestSetup, 1, 17)

            ' errMsg stays Nothing on success. On failure the stored temperature keeps its last
            ' valid value, and only the colours, the error marker and the Save button change.
            If errMsg = Nothing Then
                ErrorProvider.SetError(tboxTemperature, "")
                tboxTemperature.BackColor = Color.White
                tboxTemperature.ForeColor = Color.Black

                _simplifiedData.StationTesterTemperature = temp
                btnSave.Enabled = True
            Else
                ErrorProvider.SetError(tboxTemperature, errMsg)
                tboxTemperature.BackColor = Color.Red
                tboxTemperature.ForeColor = Color.White
                btnSave.Enabled = False
            End If
        Else
            ' Blank text stores 0 without validation; Save is disabled while station settings are
            ' in use, and the error marker keeps its last state.
            _simplifiedData.StationTesterTemperature = 0.0F
            btnSave.Enabled = Not _simplifiedData.UseStationSettings
        End If

    End Sub

    Private Sub btnRestoreDefaults_Click(sender As Object, e As EventArgs) Handles btnRestoreDefaults.Click

        ' With station settings disabled, SetValuesOnForm clears the box but keeps the stored
        ' temperature.
        _simplifiedData.StationTesterTemperature = 40.0F
        _simplifiedData.StationTesterVoltage = 500
        SetValuesOnForm()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        DialogResult = DialogResult.Cancel

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        DialogResult = DialogResult.OK

    End Sub

    Private Sub tboxTemperature_Click(sender As Object, e As EventArgs) Handles tboxTemperature.Click

        ' This runs only when the first StationTester preference row asks for an on-screen
        ' keyboard. The number pad starts from the current text. SetValuesOnForm then rewrites the
        ' box, which can run validation again through TextChanged.
        If CType(_ui.SystemPreferences, SystemPreferencesDS).StationTester(0).DisplayOnScreenKeyboard Then

            Dim fNumbers As New FormNumbers("0")
            fNumbers.tboxInput.Text = tboxTemperature.Text
            If fNumbers.ShowDialog = DialogResult.OK Then
                _simplifiedData.StationTesterTemperature = CSng(fNumbers.InputNumber)
            End If
            fNumbers.Dispose()
            SetValuesOnForm()
        End If

    End Sub

    Private Sub btnUseStationSettings_Click(sender As Object, e As EventArgs) Handles btnUseStationSettings.Click

        EnableDisableSettings()

    End Sub

    Private Sub EnableDisableSettings()

        ' Turning the setting off blanks the box but keeps the stored temperature.
        _simplifiedData.UseStationSettings = Not _simplifiedData.UseStationSettings
        SetValuesOnForm()

    End Sub

End Class
End Namespace
