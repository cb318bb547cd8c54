' Wraps a measurement DLL that is loaded at run time from the Req folder beside this assembly. The
' constructor creates late-bound OnLine, OffLine and BatteryStatus objects from it, and the rest
' of the class forwards settings and hardware calls to them, mostly to the OffLine object. Callers
' must pass the UI object through setUiRef before anything that reads ui or the battery monitor.
' They must also set the location through setLocation before the report methods that write XML
' under it. Test sequences follow one order: enable tester USB, start logging, measure, power off
' or close the port, set the ready-for-testing backlight, disable USB, finish logging. Option
' Compare Text makes the string comparisons and Select Case matches here case-insensitive, so
' "UpdateBatteryStatus" matches the case "updatebatterystatus".
Option Compare Text

Imports MCIRunM.ModularTesterBatteryMonitor
Imports System.IO
Imports System.Reflection

Public Class ClsMCIRun
    Implements IMSeriesMCIRun
    Implements IDisposable

    ''' <summary>
    ''' Declared without a type, so it is Object; it is only assigned through setReportRef.
    ''' </summary>
    Protected report
    ''' <summary>
    ''' Base folder for the report methods; each one appends "Req" and a test name, so it must be
    ''' set through setLocation before they run.
    ''' </summary>
    Protected assemblyLocation As String
    ''' <summary>
    ''' Object reference stored by setPdoRef.
    ''' </summary>
    Protected pdo
    ''' <summary>
    ''' Late-bound UI object, Nothing until setUiRef. Members such as isPractice, serialid,
    ''' testerfound, Licensing, activeselection and DebugMode are resolved on it at run time, so any
    ''' method touching them fails while it is Nothing.
    ''' </summary>
    Protected ui

    ''' <summary>
    ''' Assembly loaded from Req\MCI.dll; TestCycle also creates its form type from it.
    ''' </summary>
    Private _MCIAssembly As System.Reflection.Assembly
    ''' <summary>
    ''' These three objects are instances of types from the DLL, so every member access on them is
    ''' late-bound. If LoadMCIDll stopped on a missing file, some of them stay Nothing, and any
    ''' later call through them throws.
    ''' </summary>
    Private _online
    Private _offline
    Private _batteryStatus
    ''' <summary>
    ''' Text form of the tester ID, filled by SetupTesterSerialID; it may end in "*" when it came
    ''' from the license serial instead of the tester.
    ''' </summary>
    Private _serialID As String
    ''' <summary>
    ''' Built by setUiRef, or on demand by GetModularTesterBatteryMonitor; UpdateBatteryStatus and
    ''' BatteryMonitor read it directly and do not create it.
    ''' </summary>
    Private _batteryMonitor As ModularTesterBatteryMonitor
    ''' <summary>
    ''' Created in LoadMCIDll after the DLL objects exist, so it stays Nothing if loading failed
    ''' earlier; the discharge methods and LoadConfigurationFile depend on it.
    ''' </summary>
    Private _cfgLoader As ModularConfigurationFileLoader

    ''' <summary>
    ''' When True, MTapSerialNumber returns _overridentMtapId without asking the hardware; only
    ''' Debug_SetMtapIdOverride changes these two fields.
    ''' </summary>
    Private _override As Boolean = False
    Private _overridentMtapId As String = "1"

    WriteOnly Property setReportRef()
        Set(value)
            report = value
        End Set
    End Property

    WriteOnly Property setLocation() As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property
    ''' <summary>
    ''' The argument is only copied into pdo, so passing it ByRef has no effect on the caller.
    ''' </summary>
    Public Sub setPdoRef(ByRef pdoObject)
        pdo = pdoObject
    End Sub
    ''' <summary>
    ''' Each call builds a new battery monitor bound to the new UI, replacing any earlier one, so
    ''' references taken from BatteryMonitor before this call keep pointing at the old monitor.
    ''' </summary>
    Public Sub setUiRef(ByRef uiRef) Implements IMSeriesMCIRun.setUiRef
        ui = uiRef
        _batteryMonitor = New ModularTesterBatteryMonitor(Me, ui)
    End Sub

    'Properties
    ReadOnly Property Online()
        Get
            Return _online
        End Get
    End Property
    ReadOnly Property Offline()
        Get
            Return _offline
        End Get
    End Property

    ReadOnly Property MCIAssembly()
        Get
            Return _MCIAssembly
        End Get
    End Property
    ReadOnly Property BatteryStatus()
        Get
            Return _batteryStatus
        End Get
    End Property

    ReadOnly Property SerialID() As String
        Get
            Return _serialID
        End Get
    End Property

    ''' <summary>
    ''' Unlike BatteryMonitor, this goes through GetModularTesterBatteryMonitor and so creates the
    ''' monitor if setUiRef has not run yet.
    ''' </summary>
    Public ReadOnly Property TesterBatteryMonitor() As ModularTesterBatteryMonitor
        Get
            Return GetModularTesterBatteryMonitor()
        End Get
    End Property

    ''' <summary>
    ''' This and the following settings read or write the OffLine object directly; their values come
    ''' from whatever LoadConfigurationFile or the DLL last placed there.
    ''' </summary>
    Public ReadOnly Property LeadCheckOff As Boolean
        Get
            Return _offline.LeadCheckOff
        End Get
    End Property

    ''' <summary>
    ''' GuiDeEnergizedCheck sets this to True for the duration of the de-energized check and back to
    ''' False afterwards.
    ''' </summary>
    Public Property ShowVoltageStatusForm As Boolean
        Set(value As Boolean)
            _offline.ShowVoltageStatusForm = value
        End Set
        Get
            Return _offline.ShowVoltageStatusForm
        End Get
    End Property

    ReadOnly Property MceTestLoopOn As Boolean
        Get
            Return _offline.MceTestLoopOn
        End Get
    End Property
    ReadOnly Property MceTestLoopSaveOn As Boolean
        Get
            Return _offline.MceTestLoopSaveOn
        End Get
    End Property
    ReadOnly Property NumberOfMceTestLoops As Integer
        Get
            Return _offline.NumberOfMceTestLoops
        End Get
    End Property

    ReadOnly Property MceCapTestLoopOn As Boolean
        Get
            Return _offline.MceCapTestLoopOn
        End Get
    End Property

    ReadOnly Property NumberOfCapTestLoops As Integer
        Get
            Return _offline.NumberOfCapTestLoops
        End Get
    End Property

    Public Property MagneticDischargeOn As Boolean
        Set(value As Boolean)
            _offline.MagneticDischargeOn = value
        End Set
        Get
            Return _offline.MagneticDischargeOn
        End Get
    End Property

    ReadOnly Property MagneticDischargeOn_R As Boolean
        Get
            Return _offline.MagneticDischargeOn_R
        End Get
    End Property

    ReadOnly Property MagneticDischargeTime_R As Integer
        Get
            Return _offline.MagneticDischargeTime_R
        End Get
    End Property

    ReadOnly Property RtgTestLoopOn As Boolean
        Get
            Return _offline.RtgTestLoopOn
        End Get
    End Property

    ReadOnly Property PITestLoopSaveOn As Boolean
        Get
            Return _offline.PITestLoopSaveOn
        End Get
    End Property

    'Functions
    Sub New()
        ' Every instance loads the DLL and builds its own OnLine and OffLine objects here,
        ' including the temporary instance created inside TurnOffTesterUSB.
        LoadMCIDll()
    End Sub

    Public Sub LoadMCIDll()
        Try
            ' The DLL, devcon.exe and the default config path are all located relative to the
            ' folder of the assembly that contains this class, not relative to assemblyLocation.
            Dim path = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetAssembly(Me.GetType).Location)
            ' Assembly.LoadFrom returns the already loaded assembly when the same path is
            ' requested again, so repeated construction does not load a second copy.
            _MCIAssembly = System.Reflection.Assembly.LoadFrom(IO.Path.Combine(path, "Req", "MCI.dll"))
            ' Types are looked up by name. If a name is missing, GetType returns Nothing and
            ' CreateInstance throws, which lands in the general handler below.
            _online = Activator.CreateInstance(_MCIAssembly.GetType("CalreLin.OnLine"))
            _online.DeviceControlOn = False
            _offline = Activator.CreateInstance(_MCIAssembly.GetType("CalreLin.OffLine"))
            _batteryStatus = Activator.CreateInstance(_MCIAssembly.GetType("CalreLin.BatteryStatus"))

            ' The loader receives this instance; it is created only after the three DLL objects
            ' exist.
            _cfgLoader = New ModularConfigurationFileLoader(Me)
            _online.DeviceControlOn = False
            _offline.DeviceControlOn = False
            ' The OnLine object is given the full path of devcon.exe in the same folder as this
            ' assembly.
            _online.DevconPath = IO.Path.Combine(path, "devcon.exe")
        Catch fileFound As FileNotFoundException
            ' A missing file is only reported to the user and not rethrown, so construction
            ' completes with the remaining fields left Nothing.
            MessageBox.Show(String.Concat("Error! The following file was not found!: ", fileFound.FileName, Environment.NewLine, fileFound.Message), "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            ' Any other failure is rethrown as a new exception that carries only the original
            ' message text.
            Throw New Exception("Error in loading MCImDLL" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' DeviceControlOn is raised only around EnableTesterUSB and lowered afterwards. If the DLL
    ''' fills errMsg, the exception is thrown before the reset, so the flag is left True.
    ''' </summary>
    Public Sub TurnOnTesterUSB()
        If _online IsNot Nothing Then
            _online.DeviceControlOn = True
            Dim errMsg = ""
            _online.EnableTesterUSB(errMsg)
            If errMsg <> "" Then Throw New Exception("Failed to turn on the tester: " & errMsg)
        Else
            ' Reached when LoadMCIDll did not create the OnLine object.
            Throw New Exception("Cannot turn on USB")
        End If
        _online.DeviceControlOn = False

    End Sub
    Public Sub TurnOffTesterUSB()
        'Do not remove this code...Need to allow the Tester to disconnect from WIFI without
        'bringing up the WIFI popup. Calling this will effectively disconnect from wifi
        Dim tstClass As ClsMCIRun = New ClsMCIRun
        Dim msg As String = ""
        ' The backlight call goes through the temporary instance's own OffLine object, not this
        ' instance's; the empty string fills the FilePath parameter.
        tstClass.TurnOffBacklight(msg)
        'For now, do nothing since we have no way to disable USB
        Return
    End Sub
    ''' <summary>
    ''' At most two attempts are made, with a fixed 5-second pause between them. Whatever
    ''' serialNumber the second attempt leaves behind is what the caller sees, even on failure.
    ''' </summary>
    Private Function GetTesterSerialNumber(ByRef serialNumber As String) As Boolean
        Dim status As Boolean

        Debug.Info("About to reach out to the tester to get the serial ID number")
        'Try to get the tester ID the first time
        status = GetSerialNumberHelper(serialNumber)

        If status = True Then
            Return True
        Else
            Debug.Danger("GetTesterSerialNumberStatus returned FALSE. Going to try again after 5 seconds")
            'Else if the tester serial number fails, try again after 5 seconds
            Threading.Thread.Sleep(5000)
            Return GetSerialNumberHelper(serialNumber)
        End If
    End Function

    ''' <summary>
    ''' Success from the OffLine serial query switches the tester to the power-on backlight and then
    ''' to the ready-for-testing backlight, in that order. The return codes of both backlight calls
    ''' are ignored, so the result depends only on the query.
    ''' </summary>
    Private Function GetSerialNumberHelper(ByRef serialNumber As String) As Boolean

        Dim status As Boolean = _offline.GetTesterSerialNumber(serialNumber)

        If status Then
            'As with other turn on backlight calls, although current firmware ignores the password, later firmware using 
            'these backlight calls will requre this parameter...pass an empty string
            Dim errMsg As String = ""
            Dim IsPractice As Boolean = False
            ' errMsg and IsPractice are passed ByRef, so they are reset before the second
            ' backlight call in case the first one changed them.
            TurnOnPowerOnBacklight(errMsg, IsPractice)
            errMsg = ""
            IsPractice = False
            TurnOnReadyForTestingBacklight(errMsg, IsPractice)
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Loops until a usable ID is found or the user cancels, leaving the outcome in ui.testerfound,
    ''' ui.serialid and _serialID.
    ''' </summary>
    Public Sub SetupTesterSerialID() Implements IMSeriesMCIRun.SetupTesterSerialID
        'Log how long it takes to get the tester ID
        Dim setupSerialSW As Stopwatch = Stopwatch.StartNew()

        Dim serialNumber As String = ""

        Try
            ' Without a UI this throws, and the exception is wrapped by the handler at the end of
            ' the method.
            If ui IsNot Nothing Then
                'Start getting the serial number from the actual tester
                If ui.isPractice = True Then
                    ui.serialid = "0"
                    ui.znumber = 0
                    ui.TesterFound = True
                    Exit Sub
                End If

                ' Counts retries for information only; the loop ends solely through one of its
                ' Exit Do statements.
                Dim numOfAttempts = 0
                Dim testerNotFoundMsgNeeded = False
                Debug.Info("Turning on tester USB")
                ' USB is enabled once before the first attempt and again after each Retry;
                ' TurnOnTesterUSB throws if the DLL reports an error.
                TurnOnTesterUSB()

                Do
                    Dim tstFound As Boolean = GetTesterSerialNumber(serialNumber)

                    ' There are three cases: a non-empty ID containing "beta", any other non-empty
                    ' ID, and an empty ID. String.Contains and String.Replace compare ordinally
                    ' regardless of Option Compare Text, so the text is lower-cased first.
                    If serialNumber <> "" Then
                        If serialNumber.ToLower.Contains("beta") = True Then
                            serialNumber = serialNumber.ToLower
                            serialNumber = serialNumber.Replace("beta", "")
                            ' Example: "BETA12" becomes "beta12", then "12", and TryParse stores
                            ' 12 back into the string field as "12". For "beta" alone the
                            ' remainder "" fails to parse, so the field becomes "0".
                            Integer.TryParse(serialNumber, _serialID)

                            ' An ID of "0", whether from a failed parse or from the tester itself,
                            ' counts as not found and leads to the Retry/Cancel prompt.
                            If CDbl(_serialID) > 0 Then
                                ui.testerfound = True
                                ui.serialid = _serialID
                                Exit Do
                            Else
                                ui.testerfound = False
                                ui.serialid = _serialID
                                testerNotFoundMsgNeeded = True
                            End If

                        Else
                            ' A non-empty, non-beta ID is used only when the query reported
                            ' success. On failure no prompt flag is set, so the loop ends below
                            ' with ui.testerfound unchanged.
                            If tstFound = True Then
                                Dim idValue As Integer
                                ui.testerfound = True
                                ' A numeric ID is normalized, so "0042" becomes "42". A
                                ' non-numeric one, such as "X1", falls back to the license serial
                                ' with a trailing "*", for example "5531*"; PSeriesUnitID strips
                                ' that star.
                                If Int32.TryParse(serialNumber, idValue) = True Then
                                    Debug.Warning("Found an ID on the Tester")
                                    _serialID = idValue.ToString
                                Else
                                    Debug.Warning("Tester ID was blank. Reverting to the Tester ID from the CDKey")
                                    _serialID = String.Format("{0}*", ui.Licensing.SerialNumber)
                                End If
                                ui.serialid = _serialID
                                Exit Do
                            End If
                        End If
                    Else
                        Debug.Info("serialNumber is blank on the tester")
                        ' Since serialNumber is empty in this branch, TryParse always fails, so a
                        ' successful query here always yields the license serial plus "*".
                        If tstFound = True Then
                            Dim idValue As Integer
                            ui.testerfound = True
                            If Int32.TryParse(serialNumber, idValue) = True Then
                                Debug.Warning("Found an ID on the Tester")
                                _serialID = idValue.ToString
                            Else
                                Debug.Warning("Tester ID was blank. Reverting to the Tester ID from the CDKey")
                                _serialID = String.Format("{0}*", ui.Licensing.SerialNumber)
                            End If
                            ui.serialid = _serialID
                            Exit Do
                        Else
                            ' Both a failed query and an empty ID lead to the prompt.
                            testerNotFoundMsgNeeded = True
                        End If
                    End If

                    If testerNotFoundMsgNeeded = True Then
                        ' Retry marks the tester as missing, re-enables USB and loops again.
                        ' Cancel ends the loop, leaving testerfound as the current pass set it.
                        If InformUser.CheckTesterConnection(MessageBoxButtons.RetryCancel) = Windows.Forms.DialogResult.Retry Then
                            _serialID = "0"
                            ui.testerfound = False
                            numOfAttempts += 1

                            TurnOnTesterUSB()
                        Else
                            numOfAttempts = 3
                            Exit Do
                        End If
                        ' Cleared so that the next pass decides afresh whether to prompt.
                        testerNotFoundMsgNeeded = False
                    Else
                        Exit Do
                    End If
                Loop
                ' Set after the loop on both the found and the cancelled paths.
                ui.znumber = 0
            Else
                Throw New Exception("UI cannot be null")
            End If
        Catch ex As Exception
            ' Every failure, including the missing-UI case, is wrapped with the last serial text
            ' read, and the original exception is kept as the inner exception.
            Throw New Exception(String.Format("Exception occurred in SetupTesterSerialID. The serial number returned from the tester was {0}", serialNumber), ex)
        End Try

        ' The elapsed time is logged only when the method completes normally.
        setupSerialSW.Stop()
        Debug.DisplayTimer("SetupTesterSerialId, getting tester id", setupSerialSW)

    End Sub

    ''' <summary>
    ''' Dispatch by name. Option Compare Text makes the match case-insensitive, unknown names do
    ''' nothing, and arguments is not read. The battery update result is discarded.
    ''' </summary>
    Public Sub MethodInterface(interfaceName As String, arguments As Object)
        Try
            Select Case interfaceName
                Case "updatebatterystatus"
                    Dim result = UpdateBatteryStatus()
                Case "closecomponent"
                    ShutDownTester()
            End Select
        Catch ex As Exception
            ' Only the message of the original exception is kept.
            Throw New Exception("Exception caught in MethodInterface: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' TurnOffTesterUSB only builds a temporary instance and turns its backlight off.
    ''' </summary>
    Private Sub ShutDownTester()
        TurnOffTesterUSB()
    End Sub

    ''' <summary>
    ''' The battery monitor is updated only when the OnLine object's battery update succeeds for the
    ''' UI's practice flag; otherwise False is returned without touching the monitor.
    ''' TestTimeRemaining is passed through ByRef to the monitor.
    ''' </summary>
    Public Function UpdateTestBatteryStatus(Optional ByRef TestTimeRemaining As Integer = 1) As Boolean
        If _online.UpdateBatteryStatus(ui.isPractice) Then
            Return UpdateBatteryStatus(TestTimeRemaining)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' When EnableDisableUSB is True, the same fileID string serves as the text buffer for both
    ''' EnableTesterUSB and DisableTesterUSB. The ready-for-testing backlight is set in every case.
    ''' </summary>
    Public Function GetBatteryStatus(Optional EnableDisableUSB As Boolean = False) As Boolean
        Dim fileID As String = ""

        If EnableDisableUSB Then
            _online.EnableTesterUSB(fileID)
        End If
        ' Only a result equal to eCaptureStatus.Complete counts as success.
        Dim status As Boolean = _online.UpdateBatteryStatus(False) = eCaptureStatus.Complete

        TurnOnReadyForTestingBacklight("")
        If EnableDisableUSB Then
            fileID = fileID & vbLf
            _online.DisableTesterUSB(fileID)
        End If

        Return status
    End Function
    ''' <summary>
    ''' USB is always enabled through TurnOnTesterUSB, which can throw. The monitor is refreshed
    ''' whether or not the OnLine update succeeds, while the return value and ui.testerfound follow
    ''' that update.
    ''' </summary>
    Public Function GetAndUpdateBatteryStatus(Optional EnableDisableUSB As Boolean = False) As Boolean
        Dim retVal As Boolean
        If EnableDisableUSB Then
            Dim fileID As String = ""
            _online.EnableTesterUSB(fileID)
        End If
        TurnOnTesterUSB()
        If _online.UpdateBatteryStatus(ui.IsPractice) Then
            Dim TimeRemainingTillEndOfTest As Integer = 1
            UpdateBatteryStatus(TimeRemainingTillEndOfTest)
            retVal = True
            ui.testerfound = True
        Else
            retVal = False
            Dim TimeRemainingTillEndOfTest As Integer = 1
            UpdateBatteryStatus(TimeRemainingTillEndOfTest)
            ui.testerfound = False
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Needs _batteryMonitor to exist; it is built by setUiRef or GetModularTesterBatteryMonitor.
    ''' </summary>
    Public Function UpdateBatteryStatus(Optional ByRef TestTimeRemaining As Integer = 1) As Boolean
        Return _batteryMonitor.UpdateBatteryStatus(TestTimeRemaining)
    End Function

    ''' <summary>
    ''' Opens the report in Internet Explorer, quoting the path so folders with spaces survive.
    ''' Process.Start throws if the program cannot be started. The Using block releases only the
    ''' Process object; the browser keeps running, and this method does not wait for it.
    ''' </summary>
    Public Function DisplayTestResults(ByVal FilePath As String, ByRef Message As String) As Boolean
        Using p2 As New Process
            p2.StartInfo.FileName = "iexplore.exe"
            p2.StartInfo.Arguments = """" & FilePath & """"
            p2.StartInfo.CreateNoWindow = True
            p2.Start()
        End Using

        TurnOnReadyForTestingBacklight("")
        ' The result is True whenever the browser starts; Message is not changed here.
        Return True
    End Function

    ''' <summary>
    ''' The DLL receives the folder with a trailing separator and the bare test name, while FilePath
    ''' rebuilds the same name for display. Example: with assemblyLocation "C:\App", the DLL gets
    ''' "C:\App\Req\" and "TesterManifest", and "C:\App\Req\TesterManifest.xml" is opened.
    ''' </summary>
    Public Function GetTesterManifest(ByRef Message As String) As Boolean

        Dim TestLocation = assemblyLocation
        Dim TestName = "TesterManifest"
        Dim FilePath = IO.Path.Combine(TestLocation, "Req", TestName & ".xml")

        ' The DLL's own return value is not used; the result comes from DisplayTestResults.
        _online.GetTesterManifest(IO.Path.Combine(TestLocation, "Req") & IO.Path.DirectorySeparatorChar, TestName, Message)
        Return DisplayTestResults(FilePath, Message)

    End Function
    ''' <summary>
    ''' Unlike the other report methods, SelfTest receives the full file path, and the report is
    ''' shown only when the capture status is Complete; otherwise the result is False.
    ''' </summary>
    Public Function EMaxSelfTest(ByRef Message As String) As Boolean

        Dim TestLocation = assemblyLocation
        Dim TestName = "EMaxSelfTest"
        Dim FilePath = IO.Path.Combine(TestLocation, "Req", TestName & ".xml")

        Dim IsPractice As Boolean = False
        Dim fileID As String = ""
        Dim result As Boolean
        _online.EnableTesterUSB(fileID)
        Dim rtrn = _online.SelfTest(FilePath, Message)
        If rtrn <> eCaptureStatus.Complete Then
            result = False
        Else
            _online.DisableTesterUSB(fileID)
            result = DisplayTestResults(FilePath, Message)
        End If
        _online.DisableTesterUSB(fileID)

        Return result

    End Function
    ''' <summary>
    ''' Same report pattern as GetTesterManifest, but run through the OffLine object.
    ''' </summary>
    Public Function PowerBatteryStatus(ByRef Message As String) As Boolean
        Dim TestLocation = assemblyLocation
        Dim TestName = "PowerBatteryStatus"
        Dim FilePath = IO.Path.Combine(TestLocation, "Req", TestName & ".xml")

        _offline.PowerBatteryStatus(IO.Path.Combine(TestLocation, "Req") & IO.Path.DirectorySeparatorChar, TestName, Message)


        Return DisplayTestResults(FilePath, Message)

    End Function

    ''' <summary>
    ''' Writes MCELeadCheck.xml under assemblyLocation\Req through the OffLine object and shows it.
    ''' </summary>
    Public Function MCELeadCheck(ByRef Message As String) As Boolean

        Dim TestLocation = assemblyLocation
        Dim TestName = "MCELeadCheck"
        Dim FilePath = IO.Path.Combine(TestLocation, "Req", TestName & ".xml")

        _offline.MCELeadCheck(IO.Path.Combine(TestLocation, "Req") & IO.Path.DirectorySeparatorChar, TestName, Message)

        Return DisplayTestResults(FilePath, Message)

    End Function

    ''' <summary>
    ''' Writes SwitchMoveTest.xml the same way and shows it.
    ''' </summary>
    Public Function SwitchMoveTest(ByRef Message As String) As Boolean

        Dim TestLocation = assemblyLocation
        Dim TestName = "SwitchMoveTest"
        Dim FilePath = IO.Path.Combine(TestLocation, "Req", TestName & ".xml")

        _offline.SwitchMoveTest(IO.Path.Combine(TestLocation, "Req") & IO.Path.DirectorySeparatorChar, TestName, Message)

        Return DisplayTestResults(FilePath, Message)

    End Function

    ''' <summary>
    ''' Reads the graph flags from the configuration of the component whose location the UI returns
    ''' for "1". The method returns True whatever RetrieveGraphData reports.
    ''' </summary>
    Public Function PIGraphData(ByRef Message As String) As Boolean

        Dim path As String = ui.getComponentAssemblyLocation("1")

        Dim rawDataFlag = True
        Dim averagedDataFlag = True
        Dim curfitDataFlag = False

        RetrieveGraphData(path, rawDataFlag, averagedDataFlag, curfitDataFlag)

        Return True

    End Function

    ''' <summary>
    ''' Reads Req\mcecfg.xml and takes the first row of the PI_Graph_Data table; Select("") returns
    ''' every row. CurvefitData is not read.
    ''' </summary>
    Public Shared Function RetrieveGraphData(ByVal assemblyLocation As String, ByRef RawData As Boolean, ByRef AveragedData As Boolean, ByRef CurvefitData As Boolean) As Boolean
        Try
            Dim outDs As New DataSet
            outDs.ReadXml(Path.Combine(assemblyLocation, "Req", "mcecfg.xml"))

            Dim foundRowsPDO As DataRow() = outDs.Tables("PI_Graph_Data").Select("")
            ' The cell values are converted to Boolean by late binding, so text such as "True" or
            ' "false" is accepted.
            RawData = foundRowsPDO(0).Item("RawData")
            AveragedData = foundRowsPDO(0).Item("AveragedData")

            Return True


        Catch ex As Exception
            ' A missing file, table or row, or an unconvertible value, ends here with a message
            ' and a False result. A flag assigned before the failure keeps its new value.
            MessageBox.Show("Invalid value", "RetrieveGraphData", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the whole file from the loaded DataSet. Constraints are switched off so the load
    ''' does not fail on them. CurvefitData is not stored.
    ''' </summary>
    Public Shared Function SaveGraphData(ByVal assemblyLocation As String, ByVal RawData As Boolean, ByVal AveragedData As Boolean, ByVal CurvefitData As Boolean) As Boolean
        Try
            Dim outDs As New DataSet
            outDs.EnforceConstraints = False
            outDs.ReadXml(Path.Combine(assemblyLocation, "Req", "mcecfg.xml"))

            Dim foundRowsPDO As DataRow() = outDs.Tables("PI_Graph_Data").Select("")
            foundRowsPDO(0).Item("RawData") = RawData
            foundRowsPDO(0).Item("AveragedData") = AveragedData
            ' The file is written only after both cells are set, so a failure before this point
            ' leaves the file unchanged.
            outDs.WriteXml(Path.Combine(assemblyLocation, "Req", "mcecfg.xml"))

            Return True
        Catch ex As Exception
            MessageBox.Show("Invalid value", "SaveGraphData", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Creates the monitor on first use with the current ui, which may still be Nothing.
    ''' </summary>
    Public Function GetModularTesterBatteryMonitor() As ModularTesterBatteryMonitor
        If _batteryMonitor Is Nothing Then
            _batteryMonitor = New ModularTesterBatteryMonitor(Me, ui)

        End If
        Return _batteryMonitor
    End Function

    ''' <summary>
    ''' Returns the field as it is, without creating the monitor.
    ''' </summary>
    ReadOnly Property BatteryMonitor() As ModularTesterBatteryMonitor
        Get
            Return _batteryMonitor
        End Get
    End Property

    ''' <summary>
    ''' cfgFilepath is relative, so it is resolved against the process's current directory rather
    ''' than this assembly's folder.
    ''' </summary>
    Public Function DeEnergizeMotorCheck(Optional ByVal DischargeMode As Enums = Enums.MceDischargeMode,
                                         Optional ByVal cfgFilepath As String = "..\..\MCE\bin\Req\mcecfg.xml") As Boolean
        Dim bSuccess As Boolean = False
        Dim IsPractice As Boolean = False

        Try
            Dim MessageText As String = ""
            _cfgLoader.LoadDischargeProperties(cfgFilepath)
            Dim CommPort As Short = 1

            Dim FilePath As String = ".\"
            Dim LeaveHVPortOpen As Boolean = False
            Dim mofavLocalRequired As Boolean = False

            Dim DischargeTime As Short = 900
            Dim errMsg As String = ""
            Dim maxVoltage As Short = 0


            ' The fixed value 899 is what is handed to MCEPowerOn as its first argument.
            maxVoltage = 899

            _offline.TestLogOn = True
            ' VB's And evaluates every operand, so logging starts and power-on is attempted even
            ' when enabling USB fails; all three must succeed for a True result.
            If _offline.EnableTesterUSB(errMsg) And LogDataToFile(FilePath, "DeEnergizeMotorCheck") And
                        _offline.MCEPowerOn(maxVoltage, FilePath, IsPractice) Then
                bSuccess = True
            End If
            ' Power is switched off on the normal path whether or not power-on succeeded, and the
            ' cleanup runs in the fixed order: backlight, USB, logging.
            _offline.MCEPowerOff(IsPractice)

            TurnOnReadyForTestingBacklight("")

            _offline.DisableTesterUSB(errMsg)
            _offline.FinishLogging()
        Catch ex As Exception
            ' On error the exception is logged as its own node before the same cleanup runs. The
            ' result stays whatever bSuccess held when the error occurred.
            MessageBox.Show(String.Format("An error occurred: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Dim errorMsg = ex.Message
            _offline.StartLogNode("Exception")
            _offline.LogData("Message", ex.Message)
            _offline.FinishLogNode("Exception")
            _offline.MCEPowerOff(IsPractice)
            TurnOnReadyForTestingBacklight("")

            _offline.DisableTesterUSB(errorMsg)
            _offline.FinishLogging()
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Buttons are disabled and the voltage form enabled for the duration of the check. If any step
    ''' throws, the following steps, including EnableAllButtons, are skipped and the result is
    ''' False.
    ''' </summary>
    Public Function GuiDeEnergizedCheck() As Boolean
        Try
            BatteryMonitor.DisableAllButtons()

            ShowVoltageStatusForm = True

            ' Assigning to the function name sets the return value, which the remaining statements
            ' do not change.
            GuiDeEnergizedCheck = DeEnergizeMotorCheck(Enums.MceDischargeMode, "..\..\MCE\bin\Req\mcecfg.xml")

            ShowVoltageStatusForm = False
            ' The battery monitor is refreshed after the check.
            UpdateBatteryStatus()

            BatteryMonitor.EnableAllButtons()

        Catch ex As Exception
            MessageBox.Show(String.Format("An error occurred: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' RtgDischargeMode is the default mode here, while DeEnergizeMotorCheck defaults to
    ''' MceDischargeMode. DischargeMode is passed to the DLL's DeEnergizedCheck along with the fixed
    ''' time of 300.
    ''' </summary>
    Public Function DischargeMotor(Optional ByVal DischargeMode As Enums = Enums.RtgDischargeMode,
                                   Optional ByVal cfgFilepath As String = "..\..\MCE\bin\Req\mcecfg.xml") As Boolean
        Dim bSuccess As Boolean
        Try
            _cfgLoader.LoadDischargeProperties(cfgFilepath)

            Dim MessageText As String = ""
            Dim CommPort As Short = 1
            Dim FilePath As String = ".\"
            Dim IsPractice As Boolean = False
            Dim LeaveHVPortOpen As Boolean = False
            Dim bRecalibrate As Boolean = False
            Dim DischargeTime As Short = 300
            Dim errMsg = ""

            _offline.TestLogOn = True
            ' All four operands run because And does not short-circuit; the result is True only
            ' when each one returns a true value.
            If _offline.EnableTesterUSB(errMsg) And
                LogDataToFile(FilePath, "DischargeMotor") And
                _offline.OpenHVCommport(CommPort, FilePath, IsPractice, errMsg) And
                _offline.DeEnergizedCheck(CommPort, FilePath, DischargeTime, DischargeMode, MessageText, IsPractice, bRecalibrate) Then
                bSuccess = True
            End If
            ' The port is closed without leaving HV power on. This cleanup also runs before an
            ' exception is rethrown with only its message.
            _offline.CloseHVCommport(FilePath, LeaveHVPortOpen, IsPractice)

            TurnOnReadyForTestingBacklight("")

            _offline.DisableTesterUSB(errMsg)
            _offline.FinishLogging()
        Catch ex As Exception
            ' Cleanup in the handler ignores its own errors, so the rethrown exception always
            ' describes the original failure.
            Try
                _offline.CloseHVCommport(".\", False, False)
                _offline.DisableTesterUSB("")
                _offline.FinishLogging()
            Catch
            End Try
            Throw New Exception("Failed to discharge the motor: " & ex.Message)
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Uses the selected asset's details when it has a UUID, or "N/S" placeholders otherwise. Any
    ''' exception, for example a missing ui or selection, is swallowed and the function returns
    ''' False, which makes the callers' And chains fail.
    ''' </summary>
    Private Function LogDataToFile(ByVal filePath As String, ByVal actionPerformed As String) As Boolean
        Try
            If ui.activeselection.asset.asset_UUID IsNot Nothing Then
                Return _offline.StartLogging(filePath, actionPerformed, ui.activeselection.asset.name,
                                         ui.activeselection.asset.asset_location, ui.activeselection.asset.asset_UUID,
                                         ui.activeselection.site.site_code
                                         )
            Else
                Return _offline.StartLogging(filePath, actionPerformed, "N/S",
                                         "N/S", "N/S",
                                         "N/S"
                                         )
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The DLL form receives this instance's OffLine and OnLine objects and the folder of this
    ''' assembly. ShowDialog blocks until the form closes, and only then is True returned.
    ''' </summary>
    Public Function TestCycle() As Boolean
        Try
            Dim path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim params(2) As Object
            params(0) = _offline
            params(1) = _online
            params(2) = path
            Dim TestCycleForm As Object = Activator.CreateInstance(_MCIAssembly.GetType("CalreLin.TestCycleForm"), params)
            TestCycleForm.ShowDialog()
            Return True
        Catch ex As Exception
            Throw New Exception("Failed test cycle: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' In override mode the stored ID is returned without contacting the hardware. Otherwise the
    ''' OnLine object fills the ID ByRef, and any error is logged and turned into "".
    ''' </summary>
    Public ReadOnly Property MTapSerialNumber() As String
        Get
            Dim serialNumber As String = ""
            Try
                If _override = True Then
                    serialNumber = _overridentMtapId
                    Debug.WriteLine("MTap is currently overriden. Returning: " & _overridentMtapId)
                Else
                    serialNumber = ""
                    Online.getMTapSerialNumber(serialNumber)
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                serialNumber = ""
            End Try

            Return serialNumber
        End Get
    End Property

    ''' <summary>
    ''' The override changes only while the UI is in debug mode, but the log line is written every
    ''' time, and it shows the requested values even when they were not applied.
    ''' </summary>
    Public Sub Debug_SetMtapIdOverride(ByVal override As Boolean, Optional idToReturnOnRequest As String = "1")
        If ui.DebugMode Then
            _override = [override]
            _overridentMtapId = idToReturnOnRequest
        End If
        Debug.WriteLine(String.Format("Set the MTAP override as: {0} and the ID to return will be: {1}", [override].ToString.ToUpper, idToReturnOnRequest))
    End Sub

    Public Property UsingMTapPT() As Boolean
        Get
            Return _online.UsingMTapPT
        End Get
        Set(value As Boolean)
            _online.UsingMTapPT = value
        End Set
    End Property

    ''' <summary>
    ''' Connected means the MTap ID parses to a positive integer: "17" gives True, while "0", "",
    ''' "-3" and "A12" give False. The default override ID "1" counts as connected.
    ''' </summary>
    Public Function isMtapConnected() As Boolean
        Dim result As Integer = 0
        Integer.TryParse(Me.MTapSerialNumber, result)
        Select Case result
            Case Is > 0
                Return True
            Case Else
                Return False
        End Select

    End Function
    'OFFLINE LOAD
    Public Sub LoadConfigurationFile(filePath As String)
        ' With Option Compare Text, comparing a string to Nothing treats it as "", so both tests
        ' accept an empty path, and a Nothing path is replaced as well.
        If filePath = Nothing Or filePath = "" Then
            filePath = IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "Req", "mcecfg.xml")
        End If

        ' The loader writes the configuration values into the OffLine object, which the forwarding
        ' properties then expose.
        _cfgLoader.LoadConfigurationFile(filePath, _offline)
    End Sub

    ''' <summary>
    ''' TestValue and DataQuality are ValueType parameters, so the results come back boxed.
    ''' </summary>
    Public Function ContinuityCheck(ByVal LeadNum As Short, ByVal TestLimit As Single, ByRef TestValue As ValueType, ByRef DataQuality As ValueType, ByVal FilePath As String, ByRef MessageText As String, ByVal IsPractice As Boolean) As Short
        Return _offline.ContinuityCheck(LeadNum, TestLimit, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function 'ContinuityCheck
    'MCELoadCfg data
    Public ReadOnly Property UseDataSmoothing() As Boolean
        Get
            Return _offline.UseDataSmoothing
        End Get
    End Property

    Public ReadOnly Property UsePolynomialCurveFit() As Boolean
        Get
            Return _offline.UsePolynomialCurveFit
        End Get
    End Property

    Public Property UseContinuousRead() As Boolean
        Get
            Return _offline.UseContinuousRead
        End Get
        Set(value As Boolean)
            _offline.UseContinuousRead = value
        End Set
    End Property
    'MCE discharge test cfg
    ReadOnly Property PSeriesUnitID() As Short
        Get
            Dim unitID As Short = 0
            ' Example: "5531*" gives 5531. Nothing, "", non-numeric text or a number outside the
            ' Short range such as "40000" leave the value at 0.
            Short.TryParse(If(SerialID, "").TrimEnd("*"c), unitID)
            Return unitID
        End Get
    End Property

    Public Property PrePITestDischarge() As Boolean
        Get
            Return _offline.PrePITestDischarge
        End Get
        Set(value As Boolean)
            _offline.PrePITestDischarge = value
        End Set
    End Property

    Public ReadOnly Property PreStepVoltageTestDischarge() As Boolean
        Get
            Return _offline.PreStepVoltageTestDischarge
        End Get
    End Property

    Public ReadOnly Property UseDeEnergizedVoltageCheckForPreTest() As Boolean
        Get
            Return _offline.UseDeEnergizedVoltageCheckForPreTest
        End Get
    End Property

    Public Property RtgInducedVoltageCheckOn() As Boolean
        Get
            Return _offline.RtgInducedVoltageCheckOn
        End Get
        Set(value As Boolean)
            _offline.RtgInducedVoltageCheckOn = value
        End Set
    End Property

    'MCE lead check test cfg
    ReadOnly Property PreDischargeDeEnergizeOn() As Boolean
        Get
            Return _offline.PreDischargeDeEnergizeOn
        End Get
    End Property
    WriteOnly Property DeEnergizeOverrideOn() As Boolean
        Set(value As Boolean)
            _offline.DeEnergizeOverrideOn = value
        End Set
    End Property

    ' MCE control parameter => TestLaunchCfg
    Public Property TestLogOn() As Boolean
        Get
            Return _offline.TestLogOn
        End Get
        Set(value As Boolean)
            _offline.TestLogOn = value
        End Set
    End Property

    Public Property MinimumLeadCheckImpedance() As Single
        Get
            Return _offline.MinimumLeadCheckImpedance
        End Get
        Set(value As Single)
            _offline.MinimumLeadCheckImpedance = value
        End Set
    End Property

    Public Property MaximumLeadCheckImpedance() As Single
        Get
            Return _offline.MaximumLeadCheckImpedance
        End Get
        Set(value As Single)
            _offline.MaximumLeadCheckImpedance = value
        End Set
    End Property

    ''' <summary>
    ''' Each backlight helper returns the DLL's code, but turns any exception into the value 3
    ''' instead of letting it propagate. Callers pass an empty string or an error buffer as
    ''' FilePath.
    ''' </summary>
    Public Function TurnOnPowerOnBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Try
            Return _offline.TurnOnPowerOnBacklight(FilePath, IsPractice)
        Catch ex As Exception
            Return 3
        End Try

    End Function

    Public Function TurnOnReadyForTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Try
            Return _offline.TurnOnReadyForTestingBacklight(FilePath, IsPractice)
        Catch ex As Exception
            Return 3
        End Try

    End Function

    Public Function TurnOnEmaxTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Try
            Return _offline.TurnOnEmaxTestingBacklight(FilePath, IsPractice)
        Catch ex As Exception
            Return 3
        End Try
    End Function

    Public Function TurnOnMceTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Try
            Return _offline.TurnOnMceTestingBacklight(FilePath, IsPractice)
        Catch ex As Exception
            Return 3
        End Try
    End Function

    Public Function TurnOffBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Try
            Return _offline.TurnOffBacklight(FilePath, IsPractice)
        Catch ex As Exception
            Return 3
        End Try
    End Function

    ''' <summary>
    ''' USB is enabled first. If that throws, the error is shown and rethrown, and no power call
    ''' is made.
    ''' </summary>
    Public Function MCEPowerOn(ByRef UnitID As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

        Dim ErrorStr As String = ""

        Try
            ' The error text filled by EnableTesterUSB is not checked; the power call is made
            ' whenever enabling does not throw.
            _offline.EnableTesterUSB(ErrorStr)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw
        End Try

        Return _offline.MCEPowerOn(UnitID, FilePath, IsPractice)

    End Function

    ''' <summary>
    ''' Same pattern as MCEPowerOn: enable USB, show and rethrow if that throws, then forward the
    ''' call.
    ''' </summary>
    Public Function MCEPowerUp(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

        Dim ErrorStr As String = ""

        Try
            _offline.EnableTesterUSB(ErrorStr)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw
        End Try

        Return _offline.MCEPowerUp(FilePath, IsPractice)

    End Function

    ''' <summary>
    ''' USB is enabled before powering down as well.
    ''' </summary>
    Public Function MCEPowerDown(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

        Dim ErrorStr As String = ""

        Try
            _offline.EnableTesterUSB(ErrorStr)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw
        End Try

        Return _offline.MCEPowerDown(FilePath, IsPractice)

    End Function

    ''' <summary>
    ''' Appends a "logs" folder to the given path, for example "C:\Data" becomes "C:\Data\logs".
    ''' </summary>
    Private Function GetLogPath(ByVal filePath As String) As String
        Return IO.Path.Combine(filePath, "logs")
    End Function
    Public Function StartLogging(ByVal filePath As String, ByVal testName As String, Optional ByVal assetName As String = "", Optional ByVal assetLocation As String = "", Optional ByVal assetUUID As String = "", Optional ByVal assetOrgSite As String = "") As Boolean
        Return _offline.StartLogging(filePath, testName, assetName, assetLocation, assetUUID, assetOrgSite)
    End Function

    Public Function FinishLogging() As Boolean
        Return _offline.FinishLogging()
    End Function

    ''' <summary>
    ''' Delegates to MCEPowerOff on the OffLine object.
    ''' </summary>
    Public Function CloseCommport(Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.MCEPowerOff(IsPractice)
    End Function


    ''' <summary>
    ''' No return type is declared, so the DLL's result is returned as Object.
    ''' </summary>
    Public Function MCEPowerOff(Optional ByVal IsPractice As Boolean = False)
        Return _offline.MCEPowerOff(IsPractice)
    End Function

    ''' <summary>
    ''' zChipID is filled ByRef by the DLL, and the battery status is refreshed afterwards. CShort
    ''' converts True to -1 and False to 0.
    ''' </summary>
    Public Function UnitIDCheck(ByRef zChipID As Long, Optional ByRef IsPractice As Boolean = False) As Short
        Dim found As Boolean = _offline.ModUnitIDCheck(zChipID, IsPractice)
        Dim TimeRemainingTillEndOfTest As Integer = 1
        UpdateBatteryStatus(TimeRemainingTillEndOfTest)

        Return CShort(found)

    End Function

    Public Function CloseHVCommport(ByRef FilePath As String, ByVal LeavePowerOn As Boolean, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.CloseHVCommport(FilePath, False, IsPractice)
    End Function

    ''' <summary>
    ''' These combo-box light helpers forward straight to the DLL and return its codes.
    ''' </summary>
    Public Function ComboBoxGreenOn(ByRef IsPractice As Boolean) As Short
        Return _offline.ComboBoxGreenOn(IsPractice)
    End Function

    Public Function ComboBoxGreenOff(ByRef IsPractice As Boolean) As Short
        Return _offline.ComboBoxGreenOff(IsPractice)
    End Function

    Public Function ComboBoxRedOn(ByRef IsPractice As Boolean) As Short
        Return _offline.ComboBoxRedOn(IsPractice)
    End Function

    Public Function ComboBoxRedOff(ByRef IsPractice As Boolean) As Short
        Return _offline.ComboBoxRedOff(IsPractice)
    End Function

    ''' <summary>
    ''' The DLL can write an error description into message through the ByRef parameter.
    ''' </summary>
    Public Function OpenHVCommport(ByRef CommPort As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False, Optional ByRef message As String = "") As Short
        Return _offline.OpenHVCommport(CommPort, FilePath, IsPractice, message)
    End Function

    Public Function SetUISONonRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.SetUISONonRamping(Voltage, FilePath, IsPractice)
    End Function

    Public Function ReadCurrent(ByRef DataQuality As Short, ByRef RawDataCur As Single, ByRef RawDataRes As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.ReadCurrent(DataQuality, RawDataCur, RawDataRes, FilePath, IsPractice)
    End Function

    ''' <summary>
    ''' MLocName defaults to the label "De-Energized Motor Check" and is forwarded with the other
    ''' arguments unchanged.
    ''' </summary>
    Public Function DeEnergizedCheck(ByRef CommPort As Short, ByRef FilePath As String,
                                               ByRef maxDischargeTime As Short, ByRef DisChargeMode As Short,
                                               Optional ByRef MLocName As String = "De-Energized Motor Check",
                                               Optional ByRef IsPractice As Boolean = False,
                                               Optional ByRef CloseOpenAISPort As Boolean = True) As Short

        Return _offline.DeEnergizedCheck(CommPort, FilePath, maxDischargeTime, DisChargeMode, MLocName, IsPractice, CloseOpenAISPort)
    End Function

    Public Function SetNewStepUISO(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.SetNewStepUISO(Voltage, FilePath, IsPractice)
    End Function

    Public Function ReadResistance(ByRef DataQuality As Short, ByRef RawData As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.ReadResistance(DataQuality, RawData, FilePath, IsPractice)
    End Function

    Public Function ReadResistancePlus(ByRef DataQuality As Short, ByRef RawData As Single, ByRef OutputVoltage As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.ReadResistancePlus(DataQuality, RawData, OutputVoltage, FilePath, IsPractice)
    End Function

    Public Function LogData(ByRef Tag As String, ByRef Data As String) As Short
        Return _offline.LogData(Tag, Data)
    End Function

    Public Function LogResistance(ByRef Resistance As Single, ByRef AverageResistance As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.LogResistance(Resistance, AverageResistance, FilePath, IsPractice)
    End Function

    Public Function LogPI(ByRef RawDataPI As Single, ByRef PolynomialPI As Single, ByRef MovingAveragePI As Single, ByRef PIndex As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.LogPI(RawDataPI, PolynomialPI, MovingAveragePI, PIndex, FilePath, IsPractice)
    End Function

    Public Function LogDA(ByRef RawDataDA As Single, ByRef PolynomialDA As Single, ByRef MovingAverageDA As Single, ByRef DA As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.LogDA(RawDataDA, PolynomialDA, MovingAverageDA, DA, FilePath, IsPractice)
    End Function

    ''' <summary>
    ''' Up to 2500 V the voltage is set at once; above it the supply is stepped up from 2000 V by 500 V every 400 ms, and
    ''' the first step that fails stops the ramp and gives the result.
    ''' </summary>
    Public Function SetUISOWithRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        ' Example: 3200 is set as 2500, 3000 and then 3200, with a 400 ms pause after each step
        ' that succeeds; 2600 is set as 2500 and then 2600. Math.Min keeps the last step at the
        ' target, and the 500S literal keeps the arithmetic in Short.
        If Not Voltage > 2500 Then Return _offline.SetUISONonRamping(Voltage, FilePath, IsPractice)
        Dim voltSetting As Short = 2000
        Do While voltSetting < Voltage
            voltSetting = Math.Min(voltSetting + 500S, Voltage)
            SetUISOWithRamping = _offline.SetUISONonRamping(voltSetting, FilePath, IsPractice)
            ' Here a return value of 1 is treated as a successful step.
            If SetUISOWithRamping <> 1 Then Exit Do
            Threading.Thread.Sleep(400)
        Loop
    End Function

    Public Function HVPowerToleranceCheck(ByRef commandedVoltage As Short, ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.HVPowerToleranceCheck(commandedVoltage, DataQuality, FilePath, IsPractice)
    End Function

    ''' <summary>
    ''' Values printed after the call are those the DLL wrote back through the ByRef parameters.
    ''' </summary>
    Public Function LeadCheck(ByVal CaptureMode As Short, ByRef Lead As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Dim result As Short = _offline.LeadCheck(CaptureMode, Lead, TestValue, DataQuality, FilePath, MessageText, IsPractice)
        Debug.WriteLine("Lead Check Results")
        Debug.WriteLine("Lead: " & Lead.ToString)
        Debug.WriteLine("TestValue: " & TestValue.ToString)
        Debug.WriteLine("DataQuality: " & DataQuality.ToString)
        Debug.WriteLine("FilePath: " & FilePath.ToString)
        Debug.WriteLine("MessageText: " & MessageText.ToString)
        Debug.WriteLine("IsPractice: " & IsPractice.ToString)
        Debug.WriteLine("--------------------------")

        Return result

    End Function

    ''' <summary>
    ''' The capture helpers return the DLL's status code and deliver their measurements through
    ''' ByRef parameters.
    ''' </summary>
    Public Function CaptureResPhToPh(ByRef CalValue() As Single, ByVal ResistanceMode As Short, ByRef PhToPh As Short, ByRef ScaleFactor As Single, ByRef InitialScale As String, ByRef ActualScale As String, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.CaptureResPhToPh(ResistanceMode, PhToPh, ScaleFactor, InitialScale, ActualScale, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

    Public Function CaptureIndPhToPh(ByRef CalValue() As Single, ByRef ResisVal As Single, ByRef PhToPh As Short, ByRef TestFreq As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.CaptureIndPhToPh(ResisVal, PhToPh, TestFreq, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

    Public Function CaptureCapToGND(ByRef CalValue() As Single, ByRef LeadNum As Short, ByRef CapValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.CaptureCapToGND(LeadNum, CapValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

    Public Function SupplyShort(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return _offline.SupplyShort(FilePath, IsPractice)
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Set after the first Dispose so later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposal sets device control on both objects and enables tester USB, then drops every
        ' DLL object. If TurnOnTesterUSB throws, the references are kept and the flag stays False,
        ' so a later Dispose tries again; after a full dispose, calls that reach the DLL objects
        ' fail.
        If Not Me.disposedValue Then
            If disposing Then
                _online.DeviceControlOn = True
                _offline.DeviceControlOn = True
                TurnOnTesterUSB()
                _cfgLoader = Nothing
                _batteryStatus = Nothing
                _batteryMonitor = Nothing
                _online = Nothing
                _offline = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
