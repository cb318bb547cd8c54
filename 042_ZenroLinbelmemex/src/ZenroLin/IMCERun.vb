Imports ZenroLin.belmemex
Imports ZenroLin.belmemex.emax
Namespace Global.ZenroLin
''' <summary>
''' Most members return a Short status and take FilePath and IsPractice ByRef, so an implementation
''' may write back into the caller's variables. DataQuality is a Short, and eDataQuality uses the
''' same values 1 to 4.
''' </summary>
Public Interface IMCERun

    ' property to test if data smoothing is on
    ReadOnly Property UseDataSmoothing As Boolean

    ' property to test if polynomial curve fit for PI trending is on
    ReadOnly Property UsePolynomialCurveFit As Boolean

    ' property to test if we are starting a continuous read of data
    Property UseContinuousRead As Boolean

    'MTAP ID to tell if we have a PSeries or MSeries device (used in PowerUp())
    ReadOnly Property PSeriesUnitID As Short

    ' I wonder what all is involved in doing a PI Pre-test discharge????
    ReadOnly Property PrePITestDischarge As Boolean

    ' I wonder what all is involved in doing a Step Voltage (SV) Pre-test discharge????
    ReadOnly Property PreStepVoltageTestDischarge As Boolean

    'New DAQ Card Module BrakeResistor ON variable
    ReadOnly Property UseDeEnergizedVoltageCheckForPreTest As Boolean

    ' check if run time de-energized voltage threshold is enabled
    ReadOnly Property RtgInducedVoltageCheckOn As Boolean

    ' check if pre-discharge for de-energized check is enabled
    ReadOnly Property PreDischargeDeEnergizeOn As Boolean

    ' allow the AISC code to set this as it sees fit
    WriteOnly Property DeEnergizeOverrideOn As Boolean

    ' check if we don't want to do a lead check or any hardware function
    ReadOnly Property LeadCheckOff As Boolean

    ' minimum lead check value
    Property MinimumLeadCheckImpedance As Single

    ' maximum lead check value
    Property MaximumLeadCheckImpedance As Single

    ' test if a UI form is displayed UI Voltage Status messages
    Property ShowVoltageStatusForm As Boolean

    ' test if MCE Test Loop is on
    ReadOnly Property MceTestLoopOn As Boolean

    ' test if MCE Test Loop is on save output
    ReadOnly Property MceTestLoopSaveOn As Boolean

    ' get the number of MCE Test Loops to run
    ReadOnly Property NumberOfMceTestLoops As Integer

    ' test if MCE Cal Test loop is on
    ReadOnly Property MceCapTestLoopOn As Boolean

    ' get the number of MCE cal loops to run
    ReadOnly Property NumberOfCapTestLoops As Integer

    ' test/set the magnetic discharge flag
    Property MagneticDischargeOn As Boolean

    ' test the magnetic discharge flag
    ReadOnly Property MagneticDischargeOn_R As Boolean

    ' read the magnetic discharge time
    ReadOnly Property MagneticDischargeTime_R As Integer

    ' test if rotor test loops are on
    ReadOnly Property RtgTestLoopOn As Boolean

    ' test if PI test loop save is on
    ReadOnly Property PITestLoopSaveOn As Boolean

    ''' <summary>
    ''' Dispatches by a name string with an untyped payload, like the asset manager calls in the
    ''' controller.
    ''' </summary>
    Sub setUiRef(ByRef UI As Object)
    Sub methodinterface(interfaceName As String, o As Object)


#Region " SETUP METHODS "

    ' *-*-*-*-* Setup --- Finish*-*-*-*-*

    Sub Setup()

    ' end of Setup method

#End Region

#Region " SMOOTH DATA "
    ' *-*-*-*-* SmoothData --- Finish*-*-*-*-*


    'This method calculates the moving average using the user provided smoothing amount.
    'Modifies:
    'TestResults - array holding Data to be smoothed
    'Parameters:
    'TestsCompleted - The number of tests already completed
    ' The number of elements to the TestResults array
    ' (1st dimension) is assumed to be equal (TestsCompleted + 1).  This is because this sub will
    ' run only once the number of Tests Completed is equal to the value given in the form objRunTest.txtBox(2).Text (a user provided value)
    'TestResults - an array of floats - the 2nd dimension must be of at least a size of (TestsCompleted + 1)
    Function SmoothData(ByVal TestsCompleted As Integer, ByVal TestResults(,) As Single) As Single

#End Region

#Region " DATA BUFFER METHODS "
    ' *-*-*-*-* StartTest --- Finish*-*-*-*-*


    'This method is called by the users by clicking a button that starts the testing
    'loop. This procedure will copy all the test settings to the Test Results Dialog
    'Box, saved the test settings to a database, and begin the testing control
    'procedure.
    Function StartTest(assemblyLocation As String,
                       logName As String,
                       TestName As String,
                          Optional assetName As String = "",
                          Optional assetLocation As String = "",
                          Optional assetUUId As String = "",
                          Optional assetOrgSite As String = "") As Boolean

    ' end of StartTest method

    ' *-*-*-*-* FinishTest --- Finish*-*-*-*-*


    'This method turns off multiple devices and checks a flag that may be set by
    'the user
    'at any time during the test from the abort dialog before the end of the sub will
    'pop-up. If the flag was not set by the user, the test was not aborted. If it was
    'a dialog shall pop-up to save the tests. This procedure will end all test sequences, save
    'and plot all test data and unload all plotting data.
    Function FinishTest() As Boolean

    ''' <summary>
    ''' This overload sits beside the parameterless FinishTest, and an implementation must provide
    ''' both.
    ''' </summary>
    Function FinishTest(gmtTestTime As String, testCompleted As Boolean) As Boolean

    ' end of FinishTest

#End Region

#Region " UPDATE BATTERY STATUS "
    ' *-*-*-*-* UpdateBatteryStatus --- Finish*-*-*-*-*

    'This method checks the value of the battery status and informs the user.
    Function UpdateBatteryStatus(Optional ByRef IsPractice As Boolean = False) As Boolean

    ' end of UpdateBatteryStatus function

#End Region

#Region " BACKLIGHTS "

    ' *-*-*-*-* TurnOnPowerOnBacklight --- Finish*-*-*-*-*

    'Routine to turn on backlight for instruction to turn on controller for Ready for Testing state.
    Function TurnOnPowerOnBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    ' end of TurnOnPowerOnBacklight() function


    ' *-*-*-*-* TurnOnReadyForTestingBacklight --- Finish*-*-*-*-*

    'Routine to turn on backlight for instruction to begin ready for testing state.
    Function TurnOnReadyForTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    ' end of TurnOnReadyForTestingBacklight() function


    ' *-*-*-*-* TurnOnEmaxTestingBacklight --- Finish*-*-*-*-*

    'Routine to turn on backlight for instruction to begin emax testing state.
    Function TurnOnEmaxTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    ' end of TurnOnEmaxTestingBacklight() function


    ' *-*-*-*-* TurnOnMceTestingBacklight --- Finish*-*-*-*-*

    ' Routine to turn on backlight for instruction to begin MCE testing state.
    Function TurnOnMceTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
    ' end of TurnOnMceTestingBacklight() function


#End Region

#Region "POWER UP/ POWER DOWN "

    ' *-*-*-*-* MCEPowerUp --- Finish*-*-*-*-*

    ' determine whether we are PSeries (brake resistor) or MSeries (Compliance Test Chamber)
    ' then pop up the appropriate checklist form
    Function MCEPowerUp(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    ' end of MCEPowerUp() function


    ' *-*-*-*-* MCEPowerDown --- Finish*-*-*-*-*

    'Device AISC400_I - Power ' provides routine and variable declarations for power off
    'Routine calls Acusveyor in ANSI compliant manner.
    'The string S is used to store the data passed up and o ' calls are made on AISC400 then an error value ' number is checked and flagged if
    'an error code has been returned ' and
    'value from the port TIMER1.
    'the string is cleared.

    ' SYNTAX: ERROR NUMBER = MCEPowerDown() ' receives an L2 code from the instrument and strips out
    ' On exit: the string T shall contain a
    ' string is returned to the calling sub ' program then the string should be flushed ' ulErrNum - returned error value
    Function MCEPowerDown(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    ' end of MCEPowerDown() function


    ' *-*-*-*-* MCEPowerOn --- Finish*-*-*-*-*

    Function MCEPowerOn(ByRef CommPort As Short,
                        ByRef UnitID As Short,
                        ByRef FilePath As String,
                        Optional ByRef IsPractice As Boolean = False) As Short

    ' end of MCEPowerOn() function


    ' *-*-*-*-* MCEPowerOff --- Finish*-*-*-*-*
    Function MCEPowerOff(Optional ByRef IsPractice As Boolean = False) As Short

    ' end of MCEPowerOff() function

    ' *-*-*-*-* CloseCommport --- Finish*-*-*-*-*

    'This subroutine is used to close the Comm Port
    Function CloseCommport(Optional ByRef IsPractice As Boolean = False) As Short

    ' end of CloseCommport() function

#End Region

#Region " UNIT ID CHECK "
    ' *-*-*-*-* UnitIDCheck --- Finish*-*-*-*-*
    Function UnitIDCheck(ByRef zChipID As Long, Optional ByRef IsPractice As Boolean = False) As Short

    ' end of UnitIDCheck() function


#End Region

#Region " COMBO BOX CONTROL "
    ' *-*-*-*-* ComboBoxGreenOn --- Finish*-*-*-*-*

    Function ComboBoxGreenOn(Optional ByRef IsPractice As Boolean = False) As Short

    ' end of ComboBoxGreenOn() function


    ' *-*-*-*-* ComboBoxGreenOff --- Finish*-*-*-*-*

    Function ComboBoxGreenOff(Optional ByRef IsPractice As Boolean = False) As Short

    ' end of ComboBoxGreenOff() function


    ' *-*-*-*-* ComboBoxRedOn --- Finish*-*-*-*-*

    Function ComboBoxRedOn(Optional ByRef IsPractice As Boolean = False) As Short

    ' end of ComboBoxRedOn() function


    ' *-*-*-*-* ComboBoxRedOff --- Finish*-*-*-*-*

    Function ComboBoxRedOff(Optional ByRef IsPractice As Boolean = False) As Short

    ' end of ComboBoxRedOff() function

#End Region

#Region " COMM PORT METHODS "
    ' *-*-*-*-* CloseHVCommport --- Finish*-*-*-*-*
    'Close Com Port.
    Function CloseHVCommport(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False, Optional ByVal leavePowerOn As Boolean = True) As Short

    ' end of CloseHVCommport() function

    ' *-*-*-*-* OpenHVCommport --- Finish *-*-*-*-*

    ' Open communication port for device
    ' Open files to log testing data and verifying ChipID
    Function OpenHVCommport(ByRef CommPort As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
    ' end of OpenHVCommport() function

    ' *-*-*-*-* SetFunction --- Finish*-*-*-*-*

    Function SetFunction(ByRef Code As String, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    ' end of SetFunction() function

    ' *-*-*-*-* SetUISONonRamping --- Finish for PSeries*-*-*-*-*

    Function SetUISONonRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    ' end of SetUISONonRamping function

    ' *-*-*-*-* SetHVPowerSupplyOn --- Finish for PSeries*-*-*-*-*

    '*********************************************************************************************
    ' FUNCTION: Turns HV Power Supply on and sets limiting current to 5 Amps
    '*********************************************************************************************

    Function SetHVPowerSupplyOn(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    ' end of Set HV Power Supply On function

    ' *-*-*-*-* ReadCurrent --- Finish for PSeries*-*-*-*-*

    ' * This procedure reads the current in Milliamps
    ' * and converts the input value into volts.

    Function ReadCurrent(ByRef DataQuality As Short, ByRef RawDataCur As Single,
                         ByRef RawDataRes As Single, ByRef FilePath As String,
                         Optional ByRef IsPractice As Boolean = False) As Short

    ' end of ReadCurrent sub

    ' *-*-*-*-* DeEnergizedCheck --- Finish for PSeries*-*-*-*-*
    '*********************************************************************************************
    ' FUNCTION: Performs Discharge of Direct-current link of DC bus. It discharges the parision by asking
    ' the power supply to deliver approximately 5 Amps and then reads the voltage of the link
    ' until it is below the Un-Energized Voltage Threshold. If it fails to discharge below this
    ' threshold it reports an error.
    '*********************************************************************************************


    Function DeEnergizedCheck(ByRef CommPort As Short, ByRef FilePath As String,
                              ByRef maxDischargeTime As Short, ByRef DisChargeMode As Short,
                              Optional ByRef MLocName As String = "De-Energized Motor Check",
                              Optional ByRef IsPractice As Boolean = False,
                              Optional ByRef CloseOpenAISPort As Boolean = True) As Short

    ' end of DeEnergizedCheck function

    ' *-*-*-*-* SetHVPowerSupplyOff --- Finish for PSeries*-*-*-*-*

    '*********************************************************************************************
    ' FUNCTION: Turns HV Power Supply off
    '*********************************************************************************************

    Function SetHVPowerSupplyOff(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    'end of SetHVPowerSupplyOff sub

    ' *-*-*-*-* SetNewStepUISO --- Finish for PSeries*-*-*-*-*

    Function SetNewStepUISO(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    ' end of SetNewStepUISO function

    ' *-*-*-*-* ReadResistance --- Finish for PSeries*-*-*-*-*

    ' * This procedure reads the milli-ohms
    ' * and converts the input value into ohms.
    Function ReadResistance(ByRef DataQuality As Short, ByRef RawData As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    'end of ReadResistance Sub

    ' *-*-*-*-* ReadResistancePlus --- Finish for PSeries*-*-*-*-*
    ' * This procedure reads the milli-ohms
    'and return the HV voltage in addition to resistance
    Function ReadResistancePlus(ByRef DataQuality As Short, ByRef RawData As Single,
                                ByRef OutputVoltage As Single, ByRef FilePath As String,
                                Optional ByRef IsPractice As Boolean = False) As Short

    'end of ReadResistancePlus Sub

    ' *-*-*-*-* LogData --- Finish for PSeries *-*-*-*-*
    'Output function to log testing data in testing Dialog Box
    Function LogData(ByRef Tag As String, ByRef Data As String) As Short


    ' This is a general logging function that will be used for *
    ' logging Resistance, PI, DA and SV. Instead of typing out *
    ' each label for the different measurements using Localize.txt *
    ' to translate the labels, it will be easier to send a message *
    ' tag to this function instead.  This function should pull the *
    ' phrases from Localize.txt for the listbox entries.  It should also *
    ' Log to the engineering log, but it should send the phrases in *
    ' English. *

    ' This function also writes the results to the TestResult object

    ' end of LogData sub


    ' *-*-*-*-* LogResistance --- Finish for PSeries*-*-*-*-*
    '*********************************************************************************************
    'Subroutine sends testing results to logging function
    '*********************************************************************************************
    Function LogResistance(ByRef Resistance As Single,
                           ByRef AverageResistance As Single,
                           ByRef FilePath As String,
                           Optional ByRef IsPractice As Boolean = False) As Short

    'End of LogResistance sub

    ' *-*-*-*-* LogPI --- FInish for PSeries*-*-*-*-*
    'Subroutine sends testing results to logging function
    Function LogPI(ByRef RawDataPI As Single, ByRef PolynomialPI As Single,
                   ByRef MovingAveragePI As Single, ByRef PIndex As Single,
                   ByRef FilePath As String,
                   Optional ByRef IsPractice As Boolean = False) As Short


    ' End of LogPI sub

    ' *-*-*-*-* LogDA --- FInish for PSeries*-*-*-*-*
    'Subroutine sends testing results to logging function
    Function LogDA(ByRef RawDataDA As Single, ByRef PolynomialDA As Single,
                   ByRef MovingAverageDA As Single, ByRef DA As Single,
                   ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    'End of LogDA sub

    ' *-*-*-*-* SetUISOWithRamping --- Finish for PSeries*-*-*-*-*

    Function SetUISOWithRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
    'end of SetUISOWithRamping function

    ' *-*-*-*-* HVPowerToleranceCheck --- Finish*-*-*-*-*

    ' FUNCTION: To confirm the voltage is within acceptable tolerance of the commanded voltage.
    ' It  does this by reading the instantaneous voltage  every 1/10 second until the voltage is
    ' within the percentage specified in the devices accuracy or it times out. The Maximum
    ' allowed time to reach the commanded voltage is specified as RESPONSE_TIME_LIMIT constant.
    Function HVPowerToleranceCheck(ByRef commandedVoltage As Short, ByRef DataQuality As Short,
                                   ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

    'end of HVPowerToleranceCheck function


#End Region

#Region " RUN TEST ROUTINES"

    ' *-*-*-*-* LeadCheck --- Finish*-*-*-*-*

    ' FUNCTION: Measure the resistance or inductance the Motor, transformers, filters or cables.
    '*********************************************************************************************

    Function LeadCheck(ByRef CalValue() As Single, ByRef Lead As Short, ByRef TestValue As Single,
                       ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String,
                       Optional ByRef IsPractice As Boolean = False,
                       Optional ByVal CaptureMode As eLeadCheckMode = eLeadCheckMode.NotDefined) As Short

    ' end of LeadCheck sub

    ' *-*-*-*-* CaptureResPhToPh --- Finish*-*-*-*-*

    ' This function captures resistance by comparing to a user input scaling factor.
    '
    Function CaptureResPhToPh(ByRef CalValue() As Single, ByVal ResistanceMode As Short, ByRef PhToPh As Short,
                              ByRef ScaleFactor As Single, ByRef InitialScale As String,
                              ByRef ActualScale As String, ByRef TestValue As Single,
                              ByRef DataQuality As Short, ByRef FilePath As String,
                              ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short

    'end of CaptureResPhToPh sub


    ' *-*-*-*-* CaptureIndPhToPh --- Finish
    'SUBROUTINE: CaptureIndPhToPh
    'This sub is used to measure the inductance phase to phase.
    'Input: PhToPh - a numbered parameter corresponding to the phase to phase inductance value
    'location to measure
    ' NOTE: The possible permutation
    ' (1 <=> 2, 1 <=> 3, 2 <=> 3) and phase to all
    '(1, 2, 3) are what has been defined in the documentation
    Function CaptureIndPhToPh(ByRef CalValue() As Single, ByRef ResisVal As Single, ByRef PhToPh As Short,
                          ByRef TestFreq As Short, ByRef TestValue As Single,
                          ByRef DataQuality As Short, ByRef FilePath As String,
                          ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short

    'end of CaptureIndPhToPh sub


    ' *-*-*-*-* CaptureBarToBarResPhToPh --- Finish*-*-*-*-*

    Function CaptureBarToBarResPhToPh(ByVal ResistanceMode As Short, ByRef PhToPh As Short,
                                  ByRef ScaleFactor As Single, ByRef InitialScale As String,
                                  ByRef ActualScale As String, ByRef TestValue As Single,
                                  ByRef DataQuality As Short, ByRef FilePath As String,
                                  ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
    'end of CaptureBarToBarResPhToPh sub
#End Region

#Region " CONTINUITY CHECK"
    ''' <summary>
    ''' Unlike the other captures, TestValue and DataQuality are System.ValueType, and FilePath and
    ''' IsPractice are passed ByVal. IsPractice is required here.
    ''' </summary>
    Function ContinuityCheck(ByVal LeadNum As Short, ByVal TestLimit As Single,
                          ByRef TestValue As System.ValueType, ByRef DataQuality As System.ValueType,
                          ByVal FilePath As String, ByRef MessageText As String, ByVal IsPractice As Boolean) As Short


    ''' <summary>
    ''' CalValue is passed ByRef as a whole array.
    ''' </summary>
    Function CaptureCapToGND(ByRef CalValue() As Single, ByRef LeadNum As Short, ByRef CapValue As Single,
                             ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String,
                             Optional ByRef IsPractice As Boolean = False) As Short
    'end of CaptureCapToGND Sub

    Function CalculateIndImbal(ByRef IndPH12 As Single,
                            ByRef IndPH13 As Single,
                            ByRef IndPH23 As Single,
                            ByRef IndImb As Single,
                            ByRef DataQuality As Short) As Short

    'end of CalculateIndImbal sub

    'SUBROUTINE: CalculateImbal
    'Modifies: IndImb - The percent imbalance between any three inductance
    ' values
    'Calculates the imbalance between inductance values.
    'Parameters:
    'IndPH12 - a number equal to the inductance value between
    'phases 1 and 2, IndPH13 - a number equal to the inductance value
    ' between phases 1 and 3, IndPh23 - a number equal to the inductance value
    ' between pahses 2 and 3, IndImb - a number equal to the percent imbalance
    ' between three inductances. DataQuality - variable that will be set to the
    ' appropriate rating of the captured data. Possible Values: 1, 2, 3 or 4.
    '

    Function CalculateResImbal(ByRef ResPH12 As Single,
                          ByRef ResPH13 As Single,
                          ByRef ResPH23 As Single,
                          ByRef ResImb As Single,
                          ByRef DataQuality As Short) As Short

#End Region

#Region " SHORTS "
    'This subrtouine handles the shorting out for surge testing.
    '*****************************************************************************************
    Function SupplyShort(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
#End Region

#Region " PRETEST AND POSTTEST LOGIC "
    ' *-*-*-* RunPreTestLogic ---Finish *-*-*-*-*
    Sub RunPreTestLogic()

    ' *-*-*-* RunPostTestLogic ---Finish *-*-*-*-*
    Sub RunPostTestLogic()

#End Region

#Region "MCE SETUP"
    Function ModSetupCheckBar(ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
#End Region

End Interface
End Namespace
