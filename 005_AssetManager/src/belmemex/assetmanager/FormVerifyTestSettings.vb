' Lets the user confirm or change the test location and ambient temperature before a test, and
' then saves those choices. VerifyTestSetupSettings does all of its work from its constructor. It
' reads the ambient temperature, the candidate locations and the current location through
' TestSetupDataInterface, then builds and shows FormVerifyTestSettings. On OK it saves the
' location and, for MCE tests, the temperature. The form holds the temperature in Celsius and
' converts to and from the display unit chosen by the SpecialTempDisplay preference. Its
' ShowTestLocations event lets the owner open a separate location selection form while the dialog
' is up.
Imports belmemex.util

Namespace belmemex.assetmanager
Public Class FormVerifyTestSettings

    ''' <summary>
    ''' Pairs a location item ID with its display text. ToString supplies the text the combo box
    ''' shows, while tag and getTestLocItemID both return the ID; btnOk_Click reads it late-bound
    ''' through tag.
    ''' </summary>
    Public Class cboBoxItemTestLocation
        Private _testLocItemId As Integer
        Private _testLocText As String

        Public ReadOnly Property getTestLocItemID() As Integer
            Get
                Return _testLocItemId
            End Get
        End Property

        Public ReadOnly Property tag() As Integer
            Get
                Return _testLocItemId
            End Get
        End Property

        Public ReadOnly Property getText() As String
            Get
                Return _testLocText
            End Get
        End Property


        Public Sub New(testLocItemId As Integer, displayText As String)
            _testLocItemId = testLocItemId
            _testLocText = displayText
        End Sub

        Public Overrides Function ToString() As String
            Return _testLocText
        End Function
    End Class

    Private _temperature As Single
    Private _testLocItemID As Integer
    Public _uiInForm

    ''' <summary>
    ''' Each testLocations row holds the location name at index 0 and the item ID, as text, at index
    ''' 1. ambientTemperature arrives in Celsius.
    ''' </summary>
    Public Sub New(testLocations As List(Of String()), ambientTemperature As Single, selectedTestLocItemID As Integer, showMCEOptions As Boolean, _ui As Object)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CenterToScreen()

        _uiInForm = _ui
        _temperature = ambientTemperature
        _testLocItemID = selectedTestLocItemID
        AddItemsToTestLocations(testLocations, selectedTestLocItemID)
        ' A preference of 1 shows Fahrenheit; 0 or any other value shows Celsius unchanged. Int
        ' truncates before CInt, so 1.7 becomes 1 rather than rounding to 2.
        Select Case CInt(Int(_ui.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
            Case 0
                tboxTemp.Text = _temperature.ToString
                lblDegrees.Text = MultiLang.Translate("°C")
            Case 1
                ' The value goes through text and back to Double, so a stored 20 shows as the
                ' Fahrenheit equivalent of 20 °C.
                tboxTemp.Text = General.ConvertCelsiusToFahrenheit(Convert.ToDouble(_temperature.ToString)).ToString
                lblDegrees.Text = MultiLang.Translate("°F")
            Case Else
                tboxTemp.Text = _temperature.ToString
                lblDegrees.Text = MultiLang.Translate("°C")
        End Select

        ' The temperature controls appear only for MCE tests; otherwise the passed value is kept
        ' but cannot be edited.
        If showMCEOptions = True Then
            lblTemp.Visible = True
            tboxTemp.Visible = True
            lblDegrees.Visible = True
        Else
            lblTemp.Visible = False
            tboxTemp.Visible = False
            lblDegrees.Visible = False
        End If

    End Sub

    Public Property Temperature As Single
        Get
            Return _temperature
        End Get
        Set(value As Single)
            _temperature = value
        End Set
    End Property

    ''' <summary>
    ''' The property is typed String but backed by an Integer. The getter converts implicitly, and
    ''' the setter's CInt throws on text that is not numeric.
    ''' </summary>
    Public Property TestLocItemID As String
        Get
            Return _testLocItemID
        End Get
        Set(value As String)
            _testLocItemID = CInt(value)
            cboxTestLocation.SelectedItem = _testLocItemID
        End Set
    End Property

    ''' <summary>
    ''' Setting DialogResult to None keeps the dialog open so the user can correct the input.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        ' Converts the entry back to Celsius for storage, mirroring the constructor's display
        ' choice.
        Select Case CInt(Int(_uiInForm.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
            Case 0
                _temperature = MultiLang.ParseNumberToInvariantCulture(tboxTemp.Text)
            Case 1
                Dim valueAsC As String = ""
                Dim valueAsF As Double
                ' Fahrenheit text is parsed with the current culture; text that is not a number
                ' stops here and leaves _temperature unchanged.
                If Not Double.TryParse(tboxTemp.Text, valueAsF) Then
                    Me.DialogResult = DialogResult.None
                    Return
                End If
                ' For example, 68 °F converts to 20 °C, which then goes through text to Single.
                valueAsC = General.ConvertFahrenheitToCelsius(valueAsF).ToString
                _temperature = CSng(MultiLang.ParseNumberToInvariantCulture(valueAsC))

            Case Else
                _temperature = CSng(MultiLang.ParseNumberToInvariantCulture(tboxTemp.Text))
        End Select
        ' The temperature has already been updated at this point, so a missing selection keeps the
        ' dialog open with the new temperature stored.
        If cboxTestLocation.SelectedItem Is Nothing Then
            Me.DialogResult = DialogResult.None
            Return
        End If
        _testLocItemID = cboxTestLocation.SelectedItem.tag

    End Sub

    ''' <summary>
    ''' When several rows match selectedTestLocItemID, the last match wins. When none match, the
    ''' first entry is selected. An empty list leaves no selection.
    ''' </summary>
    Private Sub AddItemsToTestLocations(testLocations As List(Of String()), selectedTestLocItemID As Integer)

        Dim testLocName As String
        Dim testLocItemID As Integer
        Dim arrItem As String()
        Dim currentSelectedItem As Integer = 0
        Dim indexItem As Integer = 0

        For Each arrItem In testLocations
            testLocName = arrItem(0)
            testLocItemID = arrItem(1)
            Dim cboboxitem As New cboBoxItemTestLocation(testLocItemID, testLocName)
            Me.cboxTestLocation.Items.Add(cboboxitem)
            ' The text ID is compared to an Integer through an implicit conversion.
            If arrItem(1) = selectedTestLocItemID Then
                currentSelectedItem = indexItem
            End If
            indexItem += 1
        Next

        If cboxTestLocation.Items.Count > 0 Then
            cboxTestLocation.SelectedIndex = currentSelectedItem
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        RaiseEvent ShowTestLocations()
    End Sub

    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
    End Sub

    Public Event ShowTestLocations()


End Class

''' <summary>
''' The constructor blocks until the user closes the dialog, and the save happens before it returns.
''' </summary>
Public Class VerifyTestSetupSettings
    Public ui
    Private _setupDS As DataSet
    Private _assetSectId As Integer
    Private _testTypeId As Integer
    Private _formVerifyTestSettings As FormVerifyTestSettings
    ''' <summary>
    ''' Holds False after a cancelled dialog, so callers can read from it whether verification went
    ''' ahead.
    ''' </summary>
    Public _isMceTest As Boolean = True
    Private _dataInterface As TestSetupDataInterface
    Private _testLocationsArray As List(Of String())


    Public Sub New(ByRef uiRef As [Object], ByRef dsTestSetup As DataSet, testTypeId As Integer, isMCETest As Boolean)
        ui = uiRef
        _setupDS = dsTestSetup
        _testTypeId = testTypeId
        _isMceTest = isMCETest
        ' Must run before SetupForm, which needs _assetSectId to look up the current location.
        _assetSectId = GetAssetSectionId(_testTypeId)

        _dataInterface = New TestSetupDataInterface(ui, dsTestSetup)
        SetupForm()
        UserVerifyAndSaveTempAndTestLocation()
    End Sub

    Private Sub SetupForm()

        Dim ambientTemperature As Single
        ' Search type 1 is used for MCE tests and 2 otherwise, the same rule as in
        ' OpenTestLocationsForm.
        Dim testLocationSearchType As Integer = 1
        Dim currentTestLocId As Integer
        Dim assetId As Integer = ui.activeSelection.Asset.drive_on_asset
        If _isMceTest = False Then testLocationSearchType = 2
        ambientTemperature = _dataInterface.GetAmbientTemperature
        _testLocationsArray = _dataInterface.GetTestLocationsForThisAsset(-1, testLocationSearchType, assetId)
        currentTestLocId = _dataInterface.GetCurrentTestLocItemID(_assetSectId, _testTypeId)

        _formVerifyTestSettings = New FormVerifyTestSettings(_testLocationsArray, ambientTemperature, currentTestLocId, _isMceTest, ui)
        AddHandler _formVerifyTestSettings.ShowTestLocations, AddressOf OpenTestLocationsForm
    End Sub

    Private Function GetAssetSectionId(testTypeId As Integer) As Integer
        ' Takes belmemex_as_sect_id from the first row whose test_type_id matches. With no
        ' matching row, the (0) index throws.
        Return _setupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='" & testTypeId.ToString & "'")(0)("belmemex_as_sect_id")
    End Function

    ''' <summary>
    ''' Minimizes the verify dialog while the selection form runs modally, then restores it. The
    ''' current location is reloaded from the data interface because the selection form may have
    ''' changed it.
    ''' </summary>
    Private Sub OpenTestLocationsForm()
        _formVerifyTestSettings.WindowState = FormWindowState.Minimized

        Dim updateTestLocForm As FormTestLocSelection = New FormTestLocSelection
        Dim excite_type As Integer = ui.activeselection.asset.excite_type
        Dim assetId As Integer = ui.activeselection.asset.drive_on_asset
        Dim testLocationSearchType As Integer = 1

        If _isMceTest = False Then testLocationSearchType = 2
        updateTestLocForm.formInitialize(_setupDS, _testTypeId, _assetSectId, testLocationSearchType, assetId, excite_type, False, -1, False)
        updateTestLocForm.ShowDialog()
        updateTestLocForm.Dispose()

        _formVerifyTestSettings.WindowState = FormWindowState.Normal

        _formVerifyTestSettings.TestLocItemID = _dataInterface.GetCurrentTestLocItemID(_assetSectId, _testTypeId)

        Dim testLocItem As FormVerifyTestSettings.cboBoxItemTestLocation

        ' Selects the combo entry whose ID matches the reloaded location. If none matches, the
        ' previous selection stays.
        For i = 0 To _formVerifyTestSettings.cboxTestLocation.Items.Count - 1
            testLocItem = _formVerifyTestSettings.cboxTestLocation.Items.Item(i)
            If testLocItem.getTestLocItemID = _formVerifyTestSettings.TestLocItemID Then

                _formVerifyTestSettings.cboxTestLocation.SelectedIndex = i
                Exit For
            End If

        Next

    End Sub

    Private Sub UserVerifyAndSaveTempAndTestLocation()

        Try
            If _formVerifyTestSettings.ShowDialog = DialogResult.OK Then

                ' Temperature is already in Celsius here, because btnOk_Click converted it.
                Dim newTemp As Single = _formVerifyTestSettings.Temperature
                Dim newTestLoc As FormVerifyTestSettings.cboBoxItemTestLocation
                newTestLoc = _formVerifyTestSettings.cboxTestLocation.SelectedItem
                Dim newTestLocationItemId As Integer = newTestLoc.getTestLocItemID

                _dataInterface.SaveTestLocation(newTestLocationItemId, _assetSectId, _testTypeId)

                If _isMceTest Then
                    _dataInterface.SaveAmbientTemperature(newTemp, _testTypeId)
                End If
            Else
                ' Cancelling clears the MCE flag so callers can tell that verification did not
                ' complete.
                _isMceTest = False
            End If
        Catch ex As Exception
            Throw New Exception(MultiLang.Translate("An exception occurred while attempting to verify the test location and temperature"))
        Finally
            ' The form is disposed on every path, so an instance cannot show the dialog a second
            ' time.
            _formVerifyTestSettings.Dispose()
        End Try
    End Sub
End Class
End Namespace
