' Exercises component "1" of the main program in three ways: the menus it builds from its
' interface file, the test and data methods it offers the asset manager for each test type, and
' the standard test data dialog's temperature change. The menu and asset-manager tests need only a
' McePart. The dialog tests hand the dialog a SavedStandardTest fake whose fields record each
' corrected reading, the new temperature and every save, so the asserts read the outcome straight
' from the fake.
Imports UI.belmemex.ui

''' <summary>
''' Component "1" in the main program: its menus from its interface file, the tests and data
''' viewers it offers the asset manager, and the standard test data's temperature change.
''' </summary>
Public Class ComponentTests

    <Fact>
    Public Sub InterfaceFile_GivesTheMceMenu_WhoseItemsRunComponent1()
        ' Stand-alone mode here; the other tests use McePart's default.
        Dim mce As New McePart(Global.belmemex.util.AppMode.StandAlone)

        mce.Form.ConstructUIMenus()

        ' Single fails the test if no top-level item, or more than one, reads "MCE"; Cast(Of
        ' BelmemexMenuItem) throws if any child is a plain MenuItem, so every entry must carry a
        ' component name and a method.
        Dim menu = mce.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "MCE")
        Dim items = menu.MenuItems.Cast(Of BelmemexMenuItem)().ToList()
        Assert.Equal("AC Standard Test", items(0).Text)
        Assert.Equal("showacstandardtest", items(0).method)
        Assert.All(items, Sub(i) Assert.Equal("1", i.componentName))
        Assert.Contains(items, Function(i) i.method = "showDCComboTest")
        ' The count pins the whole menu: an item added to or dropped from the interface file shows
        ' up here.
        Assert.Equal(10, items.Count)
    End Sub

    <Fact>
    Public Sub AssetManager_IsOfferedTheMceTestsAndViewers_ByTestType()
        Dim mce As New McePart

        ' The configuration is loaded before any of the queries below run.
        mce.Component.loadConfigEmaxXml()

        ' AC standard (5) and step voltage (9) tests and their viewers; the auto test (17) has no viewer.
        Assert.True(CBool(mce.Component.isTestEnabled("5")))
        Assert.Equal("showacstandardtest", CStr(mce.Component.getMethodName("Test", "5")))
        Assert.Equal("showstepvoltagedata", CStr(mce.Component.getMethodName("Data", "9")))
        Assert.True(CBool(mce.Component.isTestEnabled("17")))
        Assert.False(CBool(mce.Component.isDataEnabled("17")))
        ' An EMAX test type is not the MCE's.
        Assert.False(CBool(mce.Component.isTestEnabled("12")))
        ' For a type the component does not offer, the method lookup yields Nothing rather than an
        ' empty name.
        Assert.Null(mce.Component.getMethodName("Test", "12"))
    End Sub

    ''' <summary>A saved standard test's readings, as the data layer hands them to the data dialog.</summary>
    Public Class SavedStandardTest
        Implements IStandardTestDataHandler, ITestTemperatureDataHandler
        ''' <summary>
        ''' Starting readings are 40 °C, 100 MΩ to ground and 10 Ω between phases; the -1 corrected
        ''' values mean "never written", so a test can tell whether the dialog stored a correction.
        ''' </summary>
        Public Temperature As Single = 40
        Public ToGround As Single = 100
        Public PhaseToPhase As Single = 10
        Public CorrectedToGround As Single = -1
        Public CorrectedPhaseToPhase As Single = -1
        ''' <summary>
        ''' Counts the SaveTestData calls.
        ''' </summary>
        Public Saves As Integer

        Public Function SaveTestData() As ChangeResult Implements IStandardTestDataHandler.SaveTestData
            Saves += 1
            Return ChangeResult.Success
        End Function
        Public Function GetTestTypeId() As Integer Implements IStandardTestDataHandler.GetTestTypeId
            Return 5
        End Function
        Public Function GetAssetUUID() As String Implements IStandardTestDataHandler.GetAssetUUID
            Return "A1"
        End Function
        Public Function GetBelmemexAssetSectionId() As Integer Implements IStandardTestDataHandler.GetBelmemexAssetSectionId
            ' Section 3 is the one whose phase-to-phase correction uses the 25 °C winding
            ' temperature that the worked number further down relies on.
            Return 3
        End Function
        Public Function GetCurrentTemperature() As Single Implements ITestTemperatureDataHandler.GetCurrentTemperature
            Return Temperature
        End Function
        Public Function GetMeasuredPhaseToGroundMOhms() As Single Implements ITestTemperatureDataHandler.GetMeasuredPhaseToGroundMOhms
            Return ToGround
        End Function
        Public Function GetMeasuredPhase1ToPhase2Mohms() As Single Implements ITestTemperatureDataHandler.GetMeasuredPhase1ToPhase2Mohms
            Return PhaseToPhase
        End Function
        Public Function GetTestSetupdDs() As DataSet Implements ITestTemperatureDataHandler.GetTestSetupdDs
            ' An empty set-up, so the dialog gets no set-up rows from this fake.
            Return New DataSet
        End Function
        Public Function ContainsPhase1ToPhase2Test() As Boolean Implements ITestTemperatureDataHandler.ContainsPhase1ToPhase2Test
            Return True
        End Function
        Public Function ContainsPhaseToGroundTest() As Boolean Implements ITestTemperatureDataHandler.ContainsPhaseToGroundTest
            Return True
        End Function
        ''' <summary>
        ''' The Update methods write back into the public fields, which is how the asserts see what
        ''' the dialog computed.
        ''' </summary>
        Public Sub UpdateBaseAmbientTemperature(newAmbTemp As Single) Implements ITestTemperatureDataHandler.UpdateBaseAmbientTemperature
            Temperature = newAmbTemp
        End Sub
        Public Sub UpdatePhase1ToPhase2CorrectedMohms(mohmsCorrected As Single) Implements ITestTemperatureDataHandler.UpdatePhase1ToPhase2CorrectedMohms
            CorrectedPhaseToPhase = mohmsCorrected
        End Sub
        Public Sub UpdateResToGroundCorrectedMohms(mohmsCorrected As Single) Implements ITestTemperatureDataHandler.UpdateResToGroundCorrectedMohms
            CorrectedToGround = mohmsCorrected
        End Sub
    End Class

    <Fact>
    Public Sub StandardTestData_NewTemperature_CorrectsTheReadingsAgain_AndSavesThem()
        Dim mce As New McePart
        Dim saved As New SavedStandardTest
        Dim dialog As New StandardTestData(mce.Form, mce.Form.getComponentRef("PDL"), saved)
        Dim message As String = Nothing

        ' The dialog's starting temperature comes from GetCurrentTemperature, which returns 40.
        Assert.Equal(40.0F, dialog.CurrentAmbientTemp)
        Assert.Equal(ChangeResult.Success, dialog.ChangeTemperature("50", message))

        ' 100 MΩ to ground at 50 °C: 200; 10 Ω phase to phase (section 3, 25 °C): 10 × 259.5 / 284.5 = 9.1213.
        Assert.Equal(200.0F, saved.CorrectedToGround)
        ' Compared to three decimal places, so 9.1213 and the stored Single both round to 9.121.
        Assert.Equal(9.1213, CDbl(saved.CorrectedPhaseToPhase), 3)
        Assert.Equal(50.0F, saved.Temperature)
        Assert.Equal(1, saved.Saves)
    End Sub

    <Fact>
    Public Sub StandardTestData_TemperatureOutOfRangeOrNoNumber_IsRefused_AndNothingSaved()
        Dim mce As New McePart
        Dim saved As New SavedStandardTest
        Dim dialog As New StandardTestData(mce.Form, mce.Form.getComponentRef("PDL"), saved)
        Dim message As String = Nothing

        Assert.Equal(ChangeResult.Failure, dialog.ChangeTemperature("250", message))
        Assert.Equal("The temperature must be between -40 and 200.", message)
        ' Cleared so that the next assert sees only the message for "warm".
        message = Nothing
        Assert.Equal(ChangeResult.Failure, dialog.ChangeTemperature("warm", message))
        Assert.Equal("Please enter a valid temperature.", message)
        ' Neither refused value reaches a save or a correction: the save count stays 0 and the -1
        ' marker is untouched.
        Assert.Equal(0, saved.Saves)
        Assert.Equal(-1.0F, saved.CorrectedToGround)
    End Sub

End Class
