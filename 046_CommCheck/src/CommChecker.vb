Imports System.Reflection
Imports System.IO
Public Class CommChecker
    ''' <summary>
    ''' These fields are typed Object, so every member call on them is late-bound and resolved at
    ''' run time; a misspelled or missing member fails only when it runs.
    ''' </summary>
    Dim _online, _EMaxCalibration, _offline As Object
    Dim _MCIAssembly As System.Reflection.Assembly
    Dim _batteryStatus As Object
    Dim _assemblyLocation As String  'Location of our executing assembly

    Public Sub New()
        Try
            _assemblyLocation = Path.GetDirectoryName(System.Reflection.Assembly.GetAssembly(Me.GetType).Location)
            ' The DLL must sit in a Req folder beside this assembly. If any step here throws, the
            ' error is passed on to the caller, which shows it.
            _MCIAssembly = Assembly.LoadFrom(Path.Combine(_assemblyLocation, "Req", "MCI_CommCheck.DLL"))
            _online = Activator.CreateInstance(_MCIAssembly.GetType("CalreLin.OnLine"))
            _EMaxCalibration = Activator.CreateInstance(_MCIAssembly.GetType("CalreLin.EMaxCalibration"))
            _online.DeviceControlOn = False
            _offline = Activator.CreateInstance(_MCIAssembly.GetType("CalreLin.OffLine"))
            _batteryStatus = Activator.CreateInstance(_MCIAssembly.GetType("CalreLin.BatteryStatus"))
            _online.DeviceControlOn = False
            _offline.DeviceControlOn = False
            _online.DevconPath = Path.Combine(_assemblyLocation, "devcon.exe")


            _offline.SignalGeneratorFrequency = 60
            _offline.ExternalPeakResetDelay = 200
            _offline.ExternalPeakDetectDelay = 100
            _offline.ExternalSineResetDelay = 200
            _offline.ExternalSineDetectDelay = 100
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Function ConnectTester() As Boolean
        Try
            'Turns on testers USB, attempts to connect the power tester which
            ' 'wakes up' the tester
            'Returns whether connection was a success
            Dim ConnectSucceeded As Boolean
            Dim newSerialNumber As String = ""
            
            ' The USB connection must come before the serial read that wakes the tester.
            _online.USBConnect()

            ConnectSucceeded = _offline.GetTesterSerialNumber(newSerialNumber)
            'Removes flag from tester to not sleep for a minute
            _offline.TurnOnPowerTestingBacklight("", False)
            Return ConnectSucceeded
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function UpdateBatteryStatus() As Boolean
        Try
            'Updates battery information
            'Returns whether the onlines test will be passing
            Dim passing As Boolean = False

            passing = _online.UpdateBatteryStatus(False)

            Return passing
        Catch ex As Exception
            'Turns off USB
            TurnOffTesterUSB()

            ' Exit Function leaves the return value at its default, so a failure returns False
            ' after the USB is turned off.
            Exit Function
        End Try
    End Function
    Public ReadOnly Property BatteryPercentRemaining() As Integer
        Get
            Try
                Return _batteryStatus.PercentRemaining
            Catch ex As Exception
                ' -99 marks a failed read, so callers must check for it before showing a
                ' percentage.
                Return -99
            End Try
        End Get
    End Property

    Public ReadOnly Property BatteryTemperature() As Integer
        Get
            Try
                Return _batteryStatus.Temperature
            Catch ex As Exception
                Return -99
            End Try
        End Get
    End Property

    Public ReadOnly Property BatteryTimeToEmpty() As TimeSpan
        Get
            'Returns the estimated time to empty
            Try
                ' TimeToEmpty is taken as minutes, so 90 gives 1:30:00.
                Return New TimeSpan(0, _batteryStatus.TimeToEmpty, 0)
            Catch ex As Exception
                ' Nothing for a TimeSpan is TimeSpan.Zero, so a failed read looks the same as an
                ' empty battery.
                Return Nothing
            End Try
        End Get
    End Property

    Public Function GetSerialId(ByRef serialNumber As String) As Boolean
        Dim Serial As String
        Dim NotFound As Boolean
        Dim count As Integer
        Dim mess As String
        Dim Result As DialogResult
        Dim success As Boolean
        Try
            count = 0
            Serial = ""
            NotFound = False
            ' The loop ends only when the serial is read, the user cancels, or an exception is
            ' thrown.
            While 1
                Serial = ""

                'This sub grabs the current valid serial number
                ' The tester should have the memory it needs to hold the sn
                ' This serial number will not remain in the tester however
                ' The tester does reset when it loses power for a period of time
                ' The tester would then look to it's tester invocation file for the SN
                success = _offline.GetTesterSerialNumber(Serial)

                If success = True Then
                    'Removes flag from tester to not sleep for a minute
                    _offline.TurnOnPowerTestingBacklight("", False)

                    serialNumber = Serial

                    Return True

                Else

                    ' The caller's serialNumber already holds "Not Found" when the prompt is
                    ' shown, so it keeps that value if the user cancels.
                    Serial = "Not Found"
                    serialNumber = Serial
                    NotFound = True
                End If

                If NotFound = True Then
                    mess = ""
                    mess = mess & Environment.NewLine & "Please check the following:"
                    mess = mess & Environment.NewLine & "1.   USB connection from computer to tester."
                    mess = mess & Environment.NewLine & "2.   Modular Battery installed and seated."
                    mess = mess & Environment.NewLine & "3.   Modular Battery fully charged."
                    Result = MessageBox.Show(mess, "The Tester Is Not Responding", MessageBoxButtons.RetryCancel, MessageBoxIcon.Error)

                    ' Retry reconnects the tester before the next read, and Cancel ends the loop,
                    ' which returns False.
                    If Result = Windows.Forms.DialogResult.Retry Then ConnectTester() Else Exit While

                    NotFound = False
                Else
                    Exit While
                End If
            End While

            Return False


        Catch ex As Exception
            MessageBox.Show(ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            ' This runs on every exit, including the successful Return True, so the USB is always
            ' turned off after a serial read.
            TurnOffTesterUSB()
        End Try

        ' This is reached only after an exception and returns False.
        Return Nothing
    End Function

    ''' <summary>
    ''' Turns on the testers USB
    ''' </summary>
    ''' <remarks>In order to communicate with the Tester, the tester's USB needs to be turned on.</remarks>
    Private Sub TurnOnTesterUSB()
        Dim Result As String

        _online.DeviceControlOn = True

        If Not _online Is Nothing Then
            Result = ""
            _online.EnableTesterUSB(Result)
            ' A non-empty Result means enabling the USB failed.
            If Result <> "" Then Throw New Exception("Failed to turn on the tester: " & Result)
        Else
            Throw New Exception("Cannot turn on USB")
        End If

        _online.DeviceControlOn = False
    End Sub

    ''' <summary>
    ''' Turns off the testers USB
    ''' </summary>
    ''' <remarks>Once communication has completed the tester's communication figure should be turned off.</remarks>
    Public Sub TurnOffTesterUSB()
        ' This only calls TurnOffBacklight with an empty path.
        TurnOffBacklight("", False)
    End Sub
    Public Function TurnOnMceTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Try
            Return _offline.TurnOnMceTestingBacklight(FilePath, IsPractice)
        Catch ex As Exception
            ' Any exception from the call is reported as 3.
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

    Public Function GetTesterManifest(ByRef Message As String) As Boolean
        ' The trailing separator matters because the folder and test name are passed separately
        ' and the file is expected at FilePath plus TestName.xml.
        Dim FilePath As String = IO.Path.Combine(_assemblyLocation, "Req") & IO.Path.DirectorySeparatorChar
        Dim TestName As String = "TesterManifest"
        Dim FullPath As String = IO.Path.Combine(FilePath, TestName & ".xml") 'the file wher the xml will be written
        'Get the Tester Serial Number, and replace the beginning of contents 
        File.Delete(FullPath)
        _online.GetTesterManifest(FilePath, TestName, Message)

        Try 'Replace the ID that was obtained in the Manifest with what's on the tester
            Dim serial As String = ""
            ' This may prompt the user, and it turns the USB off when it finishes.
            GetSerialId(serial)
            If serial.ToLower.Contains("beta") Then
                serial = serial.ToLower
                serial = serial.Replace("beta", "")
            End If

            Dim IdTest As Integer
            ' A serial that is not an integer, such as "Not Found", replaces the first
            ' szSerialNumberStr value in the manifest. With
            ' "<szSerialNumberStr>ABC</szSerialNumberStr>" at index 0, the start is 0 + 19 = 19,
            ' the length is 22 - 19 = 3, and "ABC" becomes "* ID Unidentified *".
            If Not Integer.TryParse(serial, IdTest) Then 'not a number with the length, no id was found
                'Replace the First string
                Dim contents As String = File.ReadAllText(FullPath)

                Dim SerialStringStart As String = "<szSerialNumberStr>"
                Dim SerialStringEnd As String = "</szSerialNumberStr>"
                ' If the tag is absent, IndexOf returns -1 and Remove throws, which is caught
                ' below.
                Dim SerialStartIndex As Integer = contents.IndexOf(SerialStringStart) + SerialStringStart.Length
                Dim SerialLength As Integer = contents.IndexOf(SerialStringEnd) - SerialStartIndex
                Dim ContentsExtracted As String = contents.ToString
                Dim FirstRemoved As String = contents.Remove(SerialStartIndex, SerialLength)
                Dim NewTest As String = FirstRemoved.Insert(SerialStartIndex, "* ID Unidentified *")
                File.WriteAllText(FullPath, NewTest)

            End If
        Catch ex As Exception
            MessageBox.Show("Error retrieving tester serial number!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        ' The manifest is shown even when the serial replacement failed.
        Return DisplayTestResults(FullPath, Message)
    End Function

#Region "Test Functions"
    'These are the Tests that are available to be run on the tester
    Public Function RunResistanceToGroundSelfTest(ByRef message As String) As Boolean
        Dim FilePath As String = IO.Path.Combine(_assemblyLocation, "Req") & IO.Path.DirectorySeparatorChar
        Dim TestName As String = "RtgSelfTest"
        Dim FullPath As String = IO.Path.Combine(FilePath, TestName & ".xml")
        File.Delete(FullPath)
        _offline.RtgSelfTest(FilePath, TestName, message)

        Return DisplayTestResults(FullPath, message)

    End Function

    Public Function RunSwitchMoveTest(ByRef message As String) As Boolean
        Dim FilePath As String = IO.Path.Combine(_assemblyLocation, "Req") & IO.Path.DirectorySeparatorChar
        Dim TestName As String = "SwitchMoveTest"
        Dim FullPath As String = IO.Path.Combine(FilePath, TestName & ".xml")
        File.Delete(FullPath)
        _offline.SwitchMoveTest(FilePath, TestName, message)

        'Display the result
        Return DisplayTestResults(FullPath, message)
    End Function

    Public Function RunMceLeadCheckTest(ByRef message As String) As Boolean
        Dim FilePath As String = IO.Path.Combine(_assemblyLocation, "Req") & IO.Path.DirectorySeparatorChar
        Dim TestName As String = "MCELeadCheck"
        Dim FullPath As String = IO.Path.Combine(FilePath, TestName & ".xml")
        File.Delete(FullPath)
        _offline.MCELeadCheck(FilePath, TestName, message)

        Return DisplayTestResults(FullPath, message)
    End Function

    Public Function RunEmaxSelfTest(ByRef message As String) As Boolean
        Dim FilePath As String = IO.Path.Combine(_assemblyLocation, "Req") & IO.Path.DirectorySeparatorChar
        Dim TestName As String = "EMaxSelfTest"
        Dim FullPath As String = IO.Path.Combine(FilePath, TestName & ".xml")
        Dim Voltage As Long = 1000 'NOTE: adjust range when adjusting voltage
        ' Unlike the other tests, this call takes the full file path rather than a folder and a
        ' test name.
        File.Delete(FullPath)
        _EMaxCalibration.SelfTest(FullPath, Voltage, message)

        Return DisplayTestResults(FullPath, message)
    End Function
#End Region

    Private Function DisplayTestResults(ByVal filePath As String, ByRef Message As String) As Boolean

        ' The presence of the result file is the only success check made here.
        If File.Exists(filePath) Then

            'Open the resulting xml path in Internet Explorer
            Dim viewerProcess As New Process
            viewerProcess.StartInfo.FileName = "iexplore.exe"
            viewerProcess.StartInfo.Arguments = """" & filePath & """"
            viewerProcess.StartInfo.CreateNoWindow = True
            ' The viewer is started without waiting for it to close.
            viewerProcess.Start()
            viewerProcess.Dispose()

            'Puts the controller back into the ready for testing
            TurnOnReadyForTestingBacklight("")

            Return True
        Else
            MessageBox.Show("The requested file does not exist." & Environment.NewLine & filePath, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return False
        End If

    End Function
End Class
