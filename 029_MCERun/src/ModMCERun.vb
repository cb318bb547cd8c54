' Drives a tester and its high-voltage supply over one shared serial port object, dbc, together
' with a late-bound COM object whose MCEOpenPort flag is cleared before a port is taken and set
' back to True when it is released or an open is refused. The 9600-baud open and close pair checks
' the tester through the RTS/CTS handshake, while the 2400-baud high-voltage open sends REMOTE and
' its close sends DOWN. Each command function reads off stale input, writes a text command,
' collects input until a CR LF ends the reply, and classifies the reply mostly by whether it
' contains OK or FAIL, logging through LogString. ModDeEnergizedCheck opens the high-voltage port
' itself and shows the discharge form, and ModHVDischarge, which updates that form's labels, sends
' its commands on whatever port dbc has open. IsPractice makes the open, close and command
' functions return fixed results without port traffic, but ModReadCurrent and ModReadResistance
' pass it only to logging.
Imports belmemex

Module ModMCERun
    ''' <summary>
    ''' Late-bound COM object created on first use by whichever open or close routine runs first;
    ''' only its MCEOpenPort property is used, cleared before this module opens a port and set True
    ''' after a close or a refused open.
    ''' </summary>
    Private objComServ As Object
    ''' <summary>
    ''' The single serial port object every function here reads and writes; ModOpenSerPort
    ''' configures it at 9600 baud and ModOpenHVCommPort at 2400, so only one of those setups is
    ''' live at a time and the matching open must run before commands are sent.
    ''' </summary>
    Public dbc As New RS232
    Public Const MyCRLF As String = vbCrLf

    ''' <summary>
    ''' Opens dbc at 9600 baud and proves the tester is there through the handshake: CTS must be low
    ''' before the open and must go high within 5 s of raising RTS. Returns NoError on success or in
    ''' practice mode, and ExternalError on any failure, because every failure path throws into the
    ''' Catch, which reports it.
    ''' </summary>
    Function ModOpenSerPort(ByRef CommPort As Short, Optional ByRef IsPractice As Boolean = False) As Short
        ' This Function attempts to open Comm Port if not already open

        Try
            ' Practice mode jumps past all port and COM work straight to the NoError result.
            If IsPractice Then GoTo SkipCommStuff

            ' A port this program still holds (the tester powered on before) is closed first, as ModOpenHVCommPort does:
            ' its own raised RTS would read below as the tester already on.
            If dbc.PortOpen Then ModCloseCommPort(IsPractice)

            ' The same lazy creation appears in each open and close routine, so whichever runs
            ' first makes the object.
            If objComServ Is Nothing Then
                objComServ = CreateObject("MceComService.ClscomService")
            End If

            Debug.WriteLine("ModOpenSerPort Check MceComService.ClscomService Status")

            ' A True flag is cleared before this module takes the port; ModCloseCommPort,
            ' ModCloseHVCommport and the refused-open branch below are where it goes back to True.
            If objComServ.MCEOpenPort = True Then

                Debug.WriteLine("ModOpenSerPort MceComService.ClscomService Status = " & Str(objComServ.MCEOpenPort))
                Debug.WriteLine("ModOpenSerPort Set MceComService.ClscomService Status = False")
                objComServ.MCEOpenPort = False
            End If

            Dim InitStr As String
            Dim RetStr As String
            Dim Strt As Date

            Debug.WriteLine("Pause 500")
            pause(500)

            ' 9600 baud, no parity, 8 data bits, 1 stop bit.
            InitStr = "9600, N, 8, 1"

            dbc.CommPort = CommPort
            dbc.Settings = InitStr
            dbc.InputLength = 0
            dbc.Timeout = 10
            Dim ret As Boolean

            ' Before Opening the port so use fct lib or dev kit lib that does not
            ' alter the Tx and Rx lines.
            ret = dbc.CheckLineStatus("CTS")

            Debug.WriteLine("ModOpenSerPort Check MCEOn Status")
            Debug.WriteLine("ModOpenSerPort MCEOn Status = " & Str(ret))

            ' A high CTS before this program has opened the port or raised RTS is treated as the
            ' tester already being on, so the open is refused: the flag is restored to True and
            ' the Throw sends control to the Catch, giving ExternalError.
            If ret = True Then

                ModOpenSerPort = False

                Debug.WriteLine("ModOpenSerPort Check MceComService.ClscomService Status")
                If objComServ Is Nothing Then
                    objComServ = CreateObject("MceComService.ClscomService")
                End If
                If objComServ.MCEOpenPort = False Then

                    Debug.WriteLine("ModOpenSerPort MceComService.ClscomService Status = " & Str(objComServ.MCEOpenPort))
                    Debug.WriteLine("ModOpenSerPort Set MceComService.ClscomService Status = True")
                    objComServ.MCEOpenPort = True
                End If

                Throw New Exception

            End If

            ' Setting PortOpen opens the port; reading it back catches an open that did not take.
            dbc.PortOpen = True

            If Not dbc.PortOpen Then
                Throw New Exception
            End If

            ' DTR is held low for 500 ms before RTS goes high; the CTS wait below then looks for
            ' the tester answering that RTS.
            dbc.DTREnable = False
            pause(500)

            dbc.RTSEnable = True
            ' Polls CTS for up to 5 s, pumping the message loop between checks so the window keeps
            ' responding.
            Strt = DateTime.Now.AddSeconds(5)
            Do
                Application.DoEvents()
                ret = dbc.CheckLineStatus("CTS")
            Loop Until ret Or (DateTime.Now >= Strt)

            ' A CTS that never rises closes the port again through ModCloseCommPort, which also
            ' lowers the lines and restores the flag, then fails the open.
            If ret = False Then
                ModCloseCommPort()
                Throw New Exception
            End If

            ' For 500 ms after the handshake any bytes the tester sends are read and thrown away,
            ' so later command replies start from an empty buffer.
            Strt = DateTime.Now.AddMilliseconds(500)
            Do
                Application.DoEvents()
                If dbc.InBufferCount >= 1 Then
                    RetStr = dbc.Input
                End If
            Loop While DateTime.Now < Strt

SkipCommStuff:

            ModOpenSerPort = NoError

        Catch ex As Exception

            Call Debug.DisplayError(ex, "Attempting to open the comm port: Inside ModOpenSerPort")
            ModOpenSerPort = ExternalError

        End Try

    End Function

    ''' <summary>
    ''' Releases the 9600-baud port: lowers RTS and DTR, closes, waits 1 s, then sets the COM flag
    ''' True and waits another 500 ms. With the port already closed only the flag step and the 500
    ''' ms wait run; practice mode returns NoError without touching anything, and exceptions are
    ''' reported and give ExternalError.
    ''' </summary>
    Function ModCloseCommPort(Optional ByRef IsPractice As Boolean = False) As Short
        ' This function closes the comm port if it is still open

        If IsPractice Then

            ModCloseCommPort = NoError

        Else

            Try

                Dim MyTimer As Short
                Debug.WriteLine("ModCloseCommPort Check dbc.PortOpen Status")

                Debug.WriteLine("ModCloseCommPort dbc.PortOpen Status = " & Str(dbc.PortOpen))

                ' Handshake lines are dropped before the port closes, and the 1 s pause follows
                ' the close.
                If dbc.PortOpen Then

                    dbc.RTSEnable = False
                    dbc.DTREnable = False

                    Debug.WriteLine("ModCloseCommPort Set Port to close")
                    dbc.PortOpen = False

                    Debug.WriteLine("ModCloseCommPort Pause 1000")

                    Debug.WriteLine("Pause 1000")
                    MyTimer = 1000
                    pause(MyTimer)

                End If

                ' The flag goes back to True even when the port was already closed, so every call
                ' that gets this far leaves it set.
                If objComServ Is Nothing Then
                    objComServ = CreateObject("MceComService.ClscomService")
                End If
                Debug.WriteLine("ModCloseCommPort Check MceComService.ClscomService Status")
                If objComServ.MCEOpenPort = False Then

                    Debug.WriteLine("ModCloseCommPort MceComService.ClscomService Status = " & Str(objComServ.MCEOpenPort))
                    Debug.WriteLine("ModCloseCommPort Set MceComService.ClscomService Status = True")
                    objComServ.MCEOpenPort = True
                End If

                Debug.WriteLine("Pause 500")

                MyTimer = 500
                pause(MyTimer)

                ModCloseCommPort = NoError

            Catch ex As Exception

                Call Debug.DisplayError(ex, "Attempting to close the comm port")
                ModCloseCommPort = ExternalError

            End Try

        End If

    End Function

    ''' <summary>
    ''' Ends the high-voltage session: if the port is open it logs, sends DOWN, waits 1 s, logs
    ''' again, lowers RTS and DTR and closes; then, open or not, it sets the COM flag True and waits
    ''' 500 ms. Practice mode only waits 2 s. Returns NoError, or ExternalError after reporting an
    ''' exception; the wait cursor is reset on both paths.
    ''' </summary>
    Function ModCloseHVCommport(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        If IsPractice Then
            pause(2000)
            Return NoError
        End If
        Dim Message(0) As String
        Dim MyTimer As Short

        Try
            Cursor.Current = Cursors.WaitCursor

            Debug.WriteLine("ModCloseHVCommPort Check dbc.PortOpen Status")
            Debug.WriteLine("ModCloseHVCommPort dbc.PortOpen Status = " & Str(dbc.PortOpen))

            If dbc.PortOpen = True Then

                Message(0) = " ,            ,            , CloseAIScommport, DOWN Started ; " & NEWLINE(0)
                LogString(Message, FilePath, 1, IsPractice)

                ' No reply to DOWN is read; the fixed 1 s pause is the only wait before the lines
                ' drop and the port closes.
                dbc.Output("DOWN" & vbCrLf)
                pause(1000)

                Message(0) = " ,            ,            , CloseAIScommport, DOWN Completed ; " & NEWLINE(0)
                LogString(Message, FilePath, 1, IsPractice)

                dbc.RTSEnable = False
                dbc.DTREnable = False

                Debug.WriteLine("ModCloseHVCommPort Set Port to Close")
                dbc.PortOpen = False

                Debug.WriteLine("ModCloseHVCommPort Pause 1000")

                Debug.WriteLine("Pause 1000")
                MyTimer = 1000
                pause(MyTimer)

            End If
            If objComServ Is Nothing Then
                objComServ = CreateObject("MceComService.ClscomService")
            End If
            Debug.WriteLine("ModCloseHVCommport Check MceComService.ClscomService Status")
            If objComServ.MCEOpenPort = False Then

                Debug.WriteLine("ModCloseHVCommport MceComService.ClscomService Status = " & Str(objComServ.MCEOpenPort))
                Debug.WriteLine("ModCloseHVCommport Set MceComService.ClscomService to True")
                objComServ.MCEOpenPort = True
            End If

            Debug.WriteLine("Pause 500")

            MyTimer = 500
            pause(MyTimer)
            Cursor.Current = Cursors.Default

            ModCloseHVCommport = NoError

        Catch ex As Exception

            Call Debug.DisplayError(ex, "Attempting to open the comm port: Inside ModCloseHVCommport")
            Cursor.Current = Cursors.Default
            ModCloseHVCommport = ExternalError

        End Try

    End Function

    ''' <summary>
    ''' Opens dbc at 2400 baud for the high-voltage supply and puts it into remote mode. An already
    ''' open port is first shut down with ModCloseHVCommport, which sends DOWN, and a failed
    ''' shutdown aborts. The result is NoError only when ModSetRemote returns NoError; every other
    ''' outcome ends in the Catch with ExternalError, and the cursor is restored in Finally.
    ''' Practice mode returns 1 without touching the port.
    ''' </summary>
    Function ModOpenHVCommPort(ByRef CommPort As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False, Optional ByRef TimeOut As Short = 3) As Short
        ' This Function attempts to open Comm Port if not already open

        Dim i As Short
        Dim InitStr As String
        Dim RetStr As String
        Dim ret As Boolean
        Dim MyTimer As Short

        Dim RetVal As Short
        ModOpenHVCommPort = NoError
        Dim Message(0) As String

        If IsPractice Then
            Return 1
        End If

        Try

            Debug.WriteLine("Check dc.open status")
            ret = dbc.PortOpen
            Debug.WriteLine("dc.open status = " & Str(ret))

            If ret = True Then

                Debug.WriteLine("Check ModCloseHVCommport status")
                RetVal = ModCloseHVCommport(FilePath, IsPractice)
                Debug.WriteLine("ModCloseHVCommport status = " & Str(RetVal))
                If RetVal <> NoError Then Throw New Exception

            End If

            Cursor.Current = Cursors.WaitCursor
            If objComServ Is Nothing Then
                objComServ = CreateObject("MceComService.ClscomService")
            End If
            Debug.WriteLine("ModOpenHVCommPort Check objComServ.MCEOpenPort status")

            ' As in ModOpenSerPort, a set flag is cleared before the port is taken.
            If objComServ.MCEOpenPort = True Then

                Debug.WriteLine("ModOpenHVCommPort objComServ.MCEOpenPort status = " & Str(objComServ.MCEOpenPort))
                Debug.WriteLine("ModOpenHVCommPort Set objComServ.MCEOpenPort to False")
                objComServ.MCEOpenPort = False

            End If

            Debug.WriteLine("Pause 500")
            pause(500)

            InitStr = "2400, N, 8, 1"

            dbc.CommPort = CommPort
            dbc.Settings = InitStr
            dbc.InputLength = 0
            dbc.Timeout = 15

            ' The port is closed at this point, since an open port was shut above or the call has
            ' already thrown, so toggling PortOpen opens it; the read-back catches an open that
            ' did not take.
            dbc.PortOpen = Not dbc.PortOpen
            If Not dbc.PortOpen Then
                Throw New Exception
            End If

            ' Unlike the 9600-baud open, both RTS and DTR are raised and no CTS check is made; the
            ' supply then gets 3 s before the REMOTE command.
            dbc.RTSEnable = True
            dbc.DTREnable = True

            pause(3000)

            ' ModSetRemote returns 1 on an OK reply, 3 on other text and 0 on none; only a value
            ' equal to NoError lets the open succeed.
            RetVal = ModSetRemote(FilePath, IsPractice)

            If RetVal <> NoError Then Throw New Exception

            pause(500)

            ModOpenHVCommPort = RetVal

        Catch ex As Exception

            Call Debug.DisplayError(ex, "Attempting to open the comm port: Inside ModOpenHVCommPort")
            ModOpenHVCommPort = ExternalError

        Finally

            Cursor.Current = Cursors.Default

        End Try

    End Function

    ''' <summary>
    ''' Sends REMOTE and polls the reply every 500 ms for up to 3 s, logging either the timeout with
    ''' whatever arrived or the elapsed time. Result: 1 when the reply contains OK, after which BEEP
    ''' is sent with a 100 ms pause; 3 for any other text; 0 for no text; ExternalError after a
    ''' reported exception. Practice mode returns NoError.
    ''' </summary>
    Function ModSetRemote(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        ' This function tries to set the power supply to the Remote mode of operation

        Try

            Dim RetStr As String
            Dim rt As Short
            Dim MyTimeout As Date
            Dim MyTimer As Short
            Dim StartTime As DateTime
            Dim G As Short
            Dim len1 As Short
            Dim Message(0) As String

            If IsPractice Then

                ModSetRemote = NoError
                Exit Function

            End If

            StartTime = DateTime.Now

            ' Reading Input before sending drops stale bytes, so the text collected below belongs
            ' to this command; every command function here does the same before it writes.
            RetStr = dbc.Input
            dbc.Output("REMOTE" & vbCrLf)
            MyTimeout = DateTime.Now.AddSeconds(3)

            RetStr = ""

            Do
                Application.DoEvents()
                MyTimer = 500
                pause(MyTimer)
                RetStr = RetStr & dbc.Input
                ' InStr gives the line feed's position, or 0, and Len(RetStr) > 1 gives -1 or 0,
                ' so the bitwise And is nonzero only when a line feed has arrived and the text is
                ' longer than one character. The last two characters, the CR LF ending, are then
                ' cut: OK followed by CR LF, four characters, becomes OK.
                If InStr(1, RetStr, vbLf) And Len(RetStr) > 1 Then
                    RetStr = Mid$(RetStr, 1, Len(RetStr) - 2)
                    ' rt is a Short, so True is stored as -1; the loop test and the later rt = 0
                    ' timeout check both rely on that.
                    rt = True
                Else
                    rt = False
                End If
            Loop Until rt = True Or (DateTime.Now >= MyTimeout)
            len1 = Len(RetStr)

            If rt = 0 Then
                Message(0) = " ,            ,            ,      REMOTE,  ModSetRemote TimeOut Error, No CrLf -- RetVal Val, " & RetStr & NEWLINE(0)
                LogString(Message, FilePath, 1, IsPractice)
            Else
                Message(0) = " ,            ,            ,      REMOTE,  ModSetRemote CrLf Found -- TestTime, " & DateTime.Now.Subtract(StartTime).ToString & NEWLINE(0)
                LogString(Message, FilePath, 1, IsPractice)
            End If

            ' len1 is measured after trimming, so a reply that was only CR LF trims to empty and
            ' gives 0, the same as no reply at all.
            If len1 >= 1 Then
                If InStr(RetStr, "OK") <> 0 Then
                    G = 1
                Else
                    G = 3
                End If
            Else
                G = 0
            End If

            If G = 1 Then
                ' BEEP is sent only after an OK; its reply is left in the buffer for the next
                ' command's pre-send read to discard.
                dbc.Output("BEEP" & vbCrLf)
                MyTimer = 100
                pause(MyTimer)
            End If

            ModSetRemote = G

        Catch ex As Exception
            Call Debug.DisplayError(ex, $"ModSetRemote FilePath: {FilePath} IsPractice: {IsPractice}")
            ModSetRemote = ExternalError
        End Try

    End Function

    ''' <summary>
    ''' Confirms the motor circuit is de-energized. It first loops closing and reopening the
    ''' high-voltage port until that succeeds or the user cancels the retry prompt, which shows a
    ''' high-voltage warning and returns ExternalError. It then shows the discharge dialog
    ''' repeatedly: NoError when the dialog reports NoError, 3 when the reading equals the dialog's
    ''' communication-error value, 2 when the user cancels the manual-discharge prompt, and another
    ''' pass after OK. The port is closed at the end; exceptions are reported and rethrown.
    ''' </summary>
    Function ModDeEnergizedCheck(ByRef CommPort As Short, ByRef FilePath As String, ByRef maxDischargeTime As Short, ByRef DisChargeMode As Short, Optional ByRef MLocName As String = Nothing, Optional ByRef IsPractice As Boolean = False, Optional ByRef CloseOpenAISPort As Boolean = True) As Short
        'This Function checks the motor to see if it is de-energized.
        'If not then it prompts user when motor is engergized signaling discharge has stopped
        Dim [Continue] As Boolean
        Dim RetVal As Short
        Dim l_ExecStatus As Short
        Dim l_dischargeVolt As Single
        Dim l_commErrorVoltageValue As Single
        Dim l_Tolerance As Single
        Dim Message(1) As String
        Dim l_message As String
        Dim l_Title As String
        Dim Result As Short

        Try

            ' A Nothing name is replaced with a translated default, and because the parameter is
            ' ByRef the caller's variable receives it too.
            If MLocName Is Nothing Then MLocName = util.MultiLang.Translate("De-Energized Motor Check")
            Message(0) = " <<< START >>> HVDeEnergizedMotorCheck" & vbCrLf
            LogString(Message, FilePath, 1, IsPractice)

            [Continue] = False
            Do Until [Continue] = True
                ' Each attempt starts with a close, which sends DOWN if the port is still open,
                ' before reopening at 2400 baud and entering remote mode.
                RetVal = ModCloseHVCommport(FilePath, IsPractice)
                If ModOpenHVCommPort(CommPort, FilePath, IsPractice, 1) <> NoError Then
                    ' Retry goes round for another close-and-open; Cancel ends the call with the
                    ' high-voltage warning and ExternalError.
                    Result = InformUser.CheckTesterConnection(MessageBoxButtons.RetryCancel)
                    If Result = MsgBoxResult.Cancel Then
                        Dim sMessage As String
                        Dim sTitle As String
                        sMessage = NEWLINE(0) & util.MultiLang.Translate("Caution! High voltage may still exist on the motor.")
                        sMessage = sMessage & NEWLINE(0) & util.MultiLang.Translate("Manually discharge the motor before disconnecting the tester.")
                        sTitle = util.MultiLang.Translate("The Tester Is Not Responding")
                        Result = MsgBox(sMessage, MsgBoxStyle.Critical, sTitle)
                        ModDeEnergizedCheck = ExternalError
                        Exit Function
                    End If
                Else

                    [Continue] = True

                End If
            Loop

            Do While True

                ' The timer stays disabled while the dialog's properties are set and is enabled
                ' just before ShowDialog, so its ticks begin only once every setting is in place.
                frmHVDischarge.DefInstance.TimerHVStart.Enabled = False
                frmHVDischarge.DefInstance.FilePath = FilePath
                frmHVDischarge.DefInstance.DisTime = maxDischargeTime
                frmHVDischarge.DefInstance.Text = MLocName
                frmHVDischarge.DefInstance.DisChargeMode = DisChargeMode
                frmHVDischarge.DefInstance.FunctionLabel.Text = util.MultiLang.Translate("Measuring Circuit Voltage:")
                frmHVDischarge.DefInstance.lblDisVolt.Text = util.MultiLang.Translate("Checking.... Please Wait")
                frmHVDischarge.DefInstance.IsPractice = IsPractice
                ' The tolerance is fixed at 15 before each pass and read back after, so the value
                ' logged and shown in the prompt is whatever the dialog left there.
                frmHVDischarge.DefInstance.VoltageTolerance = 15
                frmHVDischarge.DefInstance.TimerHVStart.Enabled = True
                frmHVDischarge.DefInstance.ShowDialog()
                ' Results are copied out first because the instance is closed and its DefInstance
                ' reference set to Nothing right after.
                l_ExecStatus = frmHVDischarge.DefInstance.ExecutionStatus
                l_commErrorVoltageValue = frmHVDischarge.DefInstance.commErrorVoltageValue
                l_Tolerance = frmHVDischarge.DefInstance.VoltageTolerance
                l_dischargeVolt = frmHVDischarge.DefInstance.DisVolt

                frmHVDischarge.DefInstance.Close()
                frmHVDischarge.DefInstance = Nothing

                Message(0) = " >>> HVDeEnergizedMotorCheck, observed / tolerance voltages " & "" & l_dischargeVolt & " / " & l_Tolerance & MyCRLF
                LogString(Message, FilePath, 1, IsPractice)
                If l_ExecStatus = NoError Then

                    ModDeEnergizedCheck = NoError
                    Message(0) = " <<< ModDeEnergizedCheck (motor not energized)" & vbCrLf
                    LogString(Message, FilePath, 1, IsPractice)
                    Exit Do

                End If

                ' A reading equal to the dialog's communication-error value is logged as a
                ' communication error, and the loop ends with 3 instead of asking the user to
                ' discharge.
                If (l_dischargeVolt = l_commErrorVoltageValue) Then
                    Message(0) = " <<< discharge communication error - discharge voltage = " & "" & l_dischargeVolt & "v" & vbCrLf
                    LogString(Message, FilePath, 1, IsPractice)
                    ModDeEnergizedCheck = 3
                    Exit Do
                Else

                    Message(0) = " >>> ModDeEnergizedCheck (prompt user to manually De-Energize the motor)" & vbCrLf
                    LogString(Message, FilePath, 1, IsPractice)

                    l_Title = util.MultiLang.Translate("Energized Motor WARNING!")
                    ' Int drops the fraction for display: 37.8 is shown as 37.
                    l_message = util.MultiLang.TranslateFormat("Circuit Voltage = {0}v", Int(l_dischargeVolt)) & vbCr & vbCrLf
                    l_message = l_message & util.MultiLang.TranslateFormat("Manually discharge voltage <{0}v then select OK", l_Tolerance) & MyCRLF

                    ' Ask the user to discharge the circuit
                    ' if volt > tolerance then wait for the user to discharge the circuit.
                    If MsgBox(l_message, MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, l_Title) = MsgBoxResult.Ok Then

                        ' OK only logs; Do While True then shows the dialog again to take a new
                        ' reading.
                        Message(0) = " >>> ModDeEnergizedCheck (motor engergized - continuing to discharge voltage)" & vbCrLf
                        Message(1) = " >>> " & "" & MLocName & " >>> HVDeEnergizedMotorCheck" & vbCrLf
                        LogString(Message, FilePath, 2, IsPractice)

                    Else

                        Message(0) = " >>> ModDeEnergizedCheck (motor engergized - not discharging voltage)" & vbCrLf
                        Message(1) = " <<< EXIT " & "" & MLocName & " >>> HVDeEnergizedMotorCheck" & vbCrLf
                        LogString(Message, FilePath, 2, IsPractice)

                        ModDeEnergizedCheck = 2
                        Exit Do

                    End If

                End If

            Loop

            ' Runs after every Exit Do path, while the Exit Function on a cancelled retry skips
            ' it; a close that fails replaces the result with its own code.
            RetVal = ModCloseHVCommport(FilePath, IsPractice)

            If RetVal <> NoError Then ModDeEnergizedCheck = RetVal
            Message(0) = " <<< END >>> ModDeEnergizedCheck" & vbCrLf
            LogString(Message, FilePath, 1, IsPractice)

        Catch ex As Exception
            Debug.DisplayError(ex, "ModDeenergizedCheck")
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Sends STOP and waits up to 10 s for a CR LF reply, writing a status label on the discharge
    ''' form while it waits, so that form must be usable when this runs. Returns NoError for a reply
    ''' containing OK, ExternalError for other text, and 0 when nothing came back; practice mode
    ''' returns NoError.
    ''' </summary>
    Function ModSetHVPowerSupplyOff(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        ' This function sets the power supply to the Stop mode of operation

        If IsPractice Then
            Return NoError
        End If

        Dim RetStr As String
        Dim rt As Short
        Dim MyTimeout As Date
        Dim MyTimer As Short
        Dim StartTime As DateTime
        Dim Message(0) As String
        Dim G As Short
        Dim len1 As Short

        StartTime = DateTime.Now
        Cursor.Current = Cursors.WaitCursor

        ' Stale input is read off before STOP goes out.
        RetStr = dbc.Input
        dbc.Output("STOP" & vbCrLf)
        MyTimeout = DateTime.Now.AddSeconds(10)

        RetStr = ""
        Do
            frmHVDischarge.DefInstance.lblMessageCheck.Text = "In the loop"
            Application.DoEvents()
            RetStr = RetStr & dbc.Input
            If InStr(1, RetStr, vbLf) And Len(RetStr) > 1 Then
                RetStr = Mid$(RetStr, 1, Len(RetStr) - 2)
                rt = True
            Else
                rt = False
            End If
        Loop Until rt = True Or (DateTime.Now >= MyTimeout)

        frmHVDischarge.DefInstance.lblMessageCheck.Text = "Out of the loop"
        Application.DoEvents()

        len1 = Len(RetStr)
        If rt = 0 Then
            Message(0) = " ,            ,            ,        STOP,  ModSetHVPowerSupplyOff TimeOut Error, No CrLf -- RetVal Val, " & RetStr & NEWLINE(0)
            LogString(Message, FilePath, 1, IsPractice)

            ' After a timeout, input is read and thrown away for another 3 s so a late STOP reply
            ' is not taken as the answer to the next command; the other command functions use the
            ' same drain.
            MyTimeout = DateTime.Now.AddSeconds(3)
            Do
                Application.DoEvents()
                RetStr = dbc.Input
                RetStr = ""
            Loop Until (DateTime.Now >= MyTimeout)
        Else
            Message(0) = " ,            ,            ,        STOP,  ModSetHVPowerSupplyOff CrLf Found -- TestTime, " & DateTime.Now.Subtract(StartTime).ToString & NEWLINE(0)
            LogString(Message, FilePath, 1, IsPractice)
        End If

        ' len1 was taken before the drain emptied RetStr, so a partial timed-out reply still
        ' counts as text and, with no OK left to find, gives ExternalError.
        If len1 >= 1 Then
            If InStr(RetStr, "OK") <> 0 Then
                G = NoError
            Else
                G = ExternalError
            End If
        Else
            ' False converts to 0 in the Short result.
            G = False
        End If

        Cursor.Current = Cursors.Default
        ModSetHVPowerSupplyOff = G

    End Function

    ''' <summary>
    ''' Sends one UISO voltage command and keeps collecting replies, without resending, for up to 9
    ''' s overall, each read waiting up to 3 s for a CR LF. Returns 1 as soon as a reply contains OK
    ''' and ExternalError at once for a reply containing FAIL;10,0; otherwise, after 9 s, the last
    ''' classification stands: 3 for other text, 0 for fewer than two characters. Practice mode
    ''' returns 1.
    ''' </summary>
    Function ModSetUISONonRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        ' This function sends the voltage setting to the power supply

        If IsPractice Then
            Return 1
        End If

        Dim RetStr As String
        Dim rt As Short
        Dim MyTimeout As Date
        Dim StartTime As DateTime
        Dim Message(0) As String
        Dim G As Short
        Dim len1 As Short
        Dim Timer As Date

        StartTime = DateTime.Now
        Cursor.Current = Cursors.WaitCursor

        ' Timer is the overall 9 s deadline; MyTimeout below is re-armed to 3 s on each outer
        ' pass.
        Timer = DateTime.Now.AddSeconds(9)

        RetStr = dbc.Input
        dbc.Output("UISO " & "" & Voltage & NEWLINE(0))

        Do
            Application.DoEvents()
            MyTimeout = DateTime.Now.AddSeconds(3)

            RetStr = ""
            ' This inner read does not pump the message loop; DoEvents runs once per outer pass.
            Do
                RetStr = RetStr & dbc.Input
                If InStr(1, RetStr, vbLf) And Len(RetStr) > 1 Then
                    RetStr = Mid$(RetStr, 1, Len(RetStr) - 2)
                    rt = True
                Else
                    rt = False
                End If
            Loop Until rt = True Or (DateTime.Now >= MyTimeout)
            len1 = Len(RetStr)

            If rt = 0 Then
                Message(0) = " ,            ,            ,     SetUISO,  SetUISO " & "" & Voltage & " TimeOut Error, No CrLf -- RetVal Val, " & RetStr & NEWLINE(0)
                LogString(Message, FilePath, 1, IsPractice)
            Else
                Message(0) = " ,            ,            ,     SetUISO,  SetUISO " & "" & Voltage & " CrLf Found -- TestTime, " & DateTime.Now.Subtract(StartTime).ToString & NEWLINE(0)
                LogString(Message, FilePath, 1, IsPractice)
            End If

            ' Two characters are needed here, not one as in the other command functions, so a
            ' one-character reply counts as nothing and gives 0.
            If len1 >= 2 Then
                If InStr(RetStr, "OK") <> 0 Then
                    G = 1
                ElseIf InStr(RetStr, "FAIL;10,0") <> 0 Then
                    Cursor.Current = Cursors.Default
                    Return ExternalError
                Else
                    G = 3
                End If
            Else
                G = 0
            End If
        Loop Until DateTime.Now >= Timer Or G = 1

        Cursor.Current = Cursors.Default
        Return G

    End Function

    ''' <summary>
    ''' Brings the test-lead voltage down after a test until a reading lands in the window above
    ''' -VoltageTolerance and at most VoltageTolerance. Mode 0 works against a 900 s deadline, reads
    ''' volts from STATUS? and steps the UISO setting down as the voltage falls; mode 1 runs for
    ''' DisTime seconds and converts counts from CALIBRATE 6,x,x,1 with countsPerVolt. A missed
    ''' deadline returns 0 in mode 1, or in mode 0 asks whether to rerun; refusing leads to
    ''' manual-discharge prompts. DisVolt returns through its ByRef parameter, and
    ''' frmHVDischarge.DefInstance is used throughout.
    ''' </summary>
    Function ModHVDischarge(ByRef DisVolt As Single, ByRef DisChargeMode As Short, ByRef DisTime As Short, ByRef FilePath As String, ByRef VoltageTolerance As Single, ByRef countsPerVolt As Single, Optional ByRef IsPractice As Boolean = False) As Short
        'This Function discharges the voltage remaining on the test leads after the test
        'samples have been taken

        Const Title As String = ""
        Dim DataQuality As Short
        Const TheEnd As Short = 1000
        Dim MyTimer As Short
        Dim DisEndTime As Date
        ' Volts that were present on the motor at the end of the test
        Dim DisVolt4 As Single : Dim Qmess As String
        Dim RetVal As String
        Dim rt As Short
        Dim len1 As Short
        Dim COUNT1 As Short
        Dim FinV As Short
        Dim StartV1 As Short
        Dim sFV4 As String
        Dim reTest As Short
        Dim realStartTime As Date
        Dim RStartDT As Date
        Dim Volts As Short
        Dim lastDischargeTime As Boolean
        Dim DischargeTime As Date
        Dim dTotalDisTime As Long
        Dim Message(0) As String
        Dim FunctionStatus As Short = NoError
        Dim UserResponse As Short
        Dim DischargeWasComplete As Boolean = True
        Dim StrtTime As Date
        Dim MyTimerEnd As Date


        Try

            Qmess = ""
            COUNT1 = 0
            reTest = 0
            ' RStartDT marks the start of the whole call for the final log; DischargeTime marks
            ' the start of the current run for the elapsed-seconds label.
            RStartDT = Date.Now
            lastDischargeTime = False

            ' A DisChargeMode other than 0 or 1 leaves MyTimerEnd at its default date, which is
            ' already past, so the first inner pass ends at once and the mode-0 rerun prompt
            ' follows unless that reading is in the window.
            Select Case DisChargeMode
                Case 0 'discharge to zero volts
                    DischargeTime = DateTime.Now
                    MyTimerEnd = DischargeTime.AddSeconds(900) ' Set End time to reasonable time to exit loop
                Case 1 ' discharge for a set time
                    DischargeTime = DateTime.Now
                    MyTimerEnd = DischargeTime.AddSeconds(DisTime) ' Set End time as derived from screen setup time
            End Select
            Dim has_shown_dtm As Boolean = False
            ' DischargeWasComplete starts True and here means another run is wanted; it goes False
            ' on success or when the user declines a rerun.
            Do While DischargeWasComplete

                ' Put the RCOURE output in standby state
                RetVal = ModSetHVPowerSupplyOff(FilePath, IsPractice)

                ' COUNT1 tracks how far down the UISO ladder below the current run has stepped;
                ' each run starts again at the top.
                COUNT1 = 0

                ' Mode 1 sets the supply to 5000 once per run after the STOP; mode 0 sets its
                ' levels from the readings below.
                If DisChargeMode = 1 Then
                    ModSetUISONonRamping(5000, FilePath, IsPractice)
                End If

                Do
                    ' -9999 is the no-reading sentinel: it stays when the reply times out, is too
                    ' short or contains FAIL, and because it is at or below -VoltageTolerance it
                    ' never counts as discharged.
                    DisVolt = -9999
                    MyTimer = 500
                    pause(MyTimer)
                    ' One 10 s deadline covers both reads in this pass, so the second reply only
                    ' gets whatever time the first one left.
                    DisEndTime = DateTime.Now.AddSeconds(10)
                    realStartTime = DateTime.Now
                    If IsPractice = False Then

                        RetVal = dbc.Input

                        ' The reply to this first STATUS? is only logged; the value used comes
                        ' from the mode-specific query sent next.
                        Qmess = "STATUS?"
                        dbc.Output("STATUS?" & vbCrLf)

                        RetVal = ""
                        Application.DoEvents()
                        Do
                            frmHVDischarge.DefInstance.lblMessageCheck.Text = "In the loop"
                            Application.DoEvents()
                            RetVal = RetVal & dbc.Input
                            If InStr(1, RetVal, vbLf) And Len(RetVal) > 1 Then
                                RetVal = Mid$(RetVal, 1, Len(RetVal) - 2)
                                rt = True
                            Else
                                rt = False
                            End If
                        Loop Until rt = True Or (DateTime.Now >= DisEndTime)
                        len1 = Len(RetVal)

                        Message(0) = " ,            ,     " & Qmess & ",  " & RetVal & ",  , " & NEWLINE(0)
                        LogString(Message, FilePath, 1, IsPractice)

                        Select Case DisChargeMode
                            Case 0
                                Qmess = "STATUS?"
                                dbc.Output("STATUS?" & vbCrLf)
                            Case 1
                                Qmess = "CALIBRATE 6,x,x,1"
                                dbc.Output("CALIBRATE 6,x,x,1" & vbCrLf)
                        End Select
                        RetVal = ""

                        Do
                            frmHVDischarge.DefInstance.lblMessageCheck.Text = "In the loop"
                            Application.DoEvents()
                            RetVal = RetVal & dbc.Input
                            If InStr(1, RetVal, vbLf) And Len(RetVal) > 1 Then
                                RetVal = Mid$(RetVal, 1, Len(RetVal) - 2)
                                rt = True
                            Else
                                rt = False
                            End If
                        Loop Until rt = True Or (DateTime.Now >= DisEndTime)

                        len1 = Len(RetVal)

                        If rt = 0 Then
                            ' The tester-connection message shows only on the first timeout of a
                            ' run; later timeouts just update the label, for example 65 s after
                            ' DischargeTime it reads Discharging..... 65 seconds. A rerun resets
                            ' has_shown_dtm.
                            If has_shown_dtm = False Then
                                InformUser.CheckTesterConnection(MessageBoxButtons.OK)
                            End If
                            dTotalDisTime = DateDiff(DateInterval.Second, DischargeTime, DateTime.Now)
                            frmHVDischarge.DefInstance.lblDisVolt.Text = util.MultiLang.TranslateFormat("Discharging..... {0} seconds", dTotalDisTime)
                            has_shown_dtm = True
                        End If

                        frmHVDischarge.DefInstance.lblMessageCheck.Text = "Out of the loop"
                        Application.DoEvents()

                        If rt = 0 Then
                            Message(0) = " ,       Error,     " & Qmess & ",  HVDischarge TimeOut Error, NO CrLf Found -- RetVal Val, " & RetVal & NEWLINE(0)
                            LogString(Message, FilePath, 1, IsPractice)

                            ' As in the command functions, 3 s of input is read and discarded
                            ' after a timeout.
                            DisEndTime = DateTime.Now.AddSeconds(3)
                            Do
                                Application.DoEvents()
                                RetVal = dbc.Input
                                RetVal = ""
                            Loop Until DateTime.Now >= DisEndTime
                        Else
                            Message(0) = " ,            ,     " & Qmess & ",  HVDischarge, CrLf Found -- Return Data Test Time, " & DateTime.Now.Subtract(realStartTime).ToString & " RetVal Val: " & RetVal & NEWLINE(0)
                            LogString(Message, FilePath, 1, IsPractice)
                        End If

                        frmHVDischarge.DefInstance.lblMessageCheck.Text = "InStr(RetVal, FAIL"
                        Application.DoEvents()
                        ' A reply containing FAIL, or shorter than 34 characters, leaves DisVolt
                        ' at -9999 for this pass.
                        If InStr(RetVal, "FAIL") = 0 Then
                            If len1 >= 34 Then
                                frmHVDischarge.DefInstance.lblMessageCheck.Text = "Count >= 34 "
                                Application.DoEvents()
                                If DisChargeMode = 0 Then
                                    frmHVDischarge.DefInstance.lblMessageCheck.Text = "DisChargeMode = 0 "
                                    Application.DoEvents()
                                    FinV = Len(RetVal)
                                    ' Mode 0 reads the number starting two characters after the
                                    ' first comma; Val stops at the first character that cannot be
                                    ' part of a number, so any later fields are ignored.
                                    StartV1 = InStr(RetVal, ",") + 2
                                    DisVolt = Val(Mid(RetVal, StartV1, FinV))
                                ElseIf DisChargeMode = 1 Then
                                    frmHVDischarge.DefInstance.lblMessageCheck.Text = "DisChargeMode = 1 "
                                    Application.DoEvents()
                                    Dim DisVStr As String
                                    'starts with last comma
                                    Dim StartV3 As Short = InStrRev(RetVal, ",")
                                    Dim FinV3 As Short = Len(RetVal)
                                    DisVStr = Mid(RetVal, StartV3 + 1, FinV3 - StartV3)
                                    ' Conversion example: with countsPerVolt 18.69, a field of
                                    ' 18.69 counts gives 1 * 1122 = 1122.
                                    DisVolt = Val(DisVStr)
                                    ' observed voltage in counts:  if 1 volt = 18.69 counts, then we need to convert

                                    DisVolt = (DisVolt / countsPerVolt) * 1122.0

                                    ' A negative result is replaced by the field running from two
                                    ' characters after the last semicolon to just before the last
                                    ' comma, scaled by 3200 instead of 1122.
                                    If DisVolt < 0 Then
                                        frmHVDischarge.DefInstance.lblMessageCheck.Text = "DisVolt < 0 "
                                        Application.DoEvents()
                                        StartV3 = InStrRev(RetVal, ";") + 1
                                        FinV3 = InStrRev(RetVal, ",") - 1
                                        DisVStr = Mid(RetVal, StartV3 + 1, FinV3 - StartV3)
                                        DisVolt = Val(DisVStr)
                                        DisVolt = (DisVolt / countsPerVolt) * 3200
                                    End If
                                End If
                            Else
                                frmHVDischarge.DefInstance.lblMessageCheck.Text = "intReTest = intReTest + 1"
                                Application.DoEvents()
                                ' reTest only numbers short replies in the log; it never ends the
                                ' loop.
                                reTest = reTest + 1
                                Message(0) = " ,       Error,            ,            ,  HVDischarge, RetVal string not correct length (>=34): " & len1 & ", ReTest Try #" & reTest & NEWLINE(0)
                                LogString(Message, FilePath, 1, IsPractice)
                            End If
                        Else
                            'Not necessary to use multilingual for a debug only message. 
                            Message(0) = " ,       Error,            ,            ,  HVDischarge, FAIL found in string: " & NEWLINE(0)
                            LogString(Message, FilePath, 1, IsPractice)
                            frmHVDischarge.DefInstance.lblMessageCheck.Text = "HVDischarge, FAIL found"
                            Application.DoEvents()
                        End If
                    Else
                        ' In practice mode the reading is 0, inside any positive tolerance window.
                        DisVolt = 0 ' Discharge Complete in 0 seconds....Practice only
                    End If
                    frmHVDischarge.DefInstance.lblMessageCheck.Text = "DisVolt " & DisVolt
                    Application.DoEvents()
                    ' Readings at or below -VoltageTolerance, including the -9999 sentinel, skip
                    ' the display and the ladder.
                    If DisVolt > -VoltageTolerance Then
                        frmHVDischarge.DefInstance.lblDisVolt.Text = "" & Int(DisVolt) & " Volts"
                        If DisChargeMode = 0 Then
                            ' Mode 0 needs two in-window readings: the first sets 5000, zeroes
                            ' COUNT1, marks lastDischargeTime and waits 1 s; the next in-window
                            ' reading clears the mark, which is what the loop's exit test waits
                            ' for. Out-of-window readings between them leave the mark set. Mode 1
                            ' never sets the mark, so its first in-window reading ends the loop.
                            If DisVolt > -VoltageTolerance And DisVolt <= VoltageTolerance Then
                                If lastDischargeTime = False Then
                                    ModSetUISONonRamping(5000, FilePath, IsPractice)
                                    Message(0) = " ,            ,            , HVDischarge, Current Voltage (<=2400); " & DisVolt & NEWLINE(0)
                                    LogString(Message, FilePath, 1, IsPractice)
                                    lastDischargeTime = True
                                    COUNT1 = 0
                                    pause(1000)
                                Else
                                    lastDischargeTime = False
                                End If
                            End If
                            ' Descending ladder, at most one step per reading and each step once
                            ' per run, in order: at or below 1750 set 2450, then at or below 600
                            ' set 950, at or below 250 set 450, at or below 125 set 225. Example:
                            ' a steady 500 reading moves COUNT1 from 0 to 1, setting 2450, and on
                            ' the next pass from 1 to 2, setting 950.
                            If DisVolt <= 125 And COUNT1 = 3 Then
                                ModSetUISONonRamping(225, FilePath, IsPractice)
                                COUNT1 = COUNT1 + 1
                                Message(0) = " ,            ,            , HVDischarge, Current Voltage (<=125); " & DisVolt & NEWLINE(0)
                                LogString(Message, FilePath, 1, IsPractice)
                            ElseIf DisVolt <= 250 And COUNT1 = 2 Then
                                ModSetUISONonRamping(450, FilePath, IsPractice)
                                COUNT1 = COUNT1 + 1
                                Message(0) = " ,            ,            , HVDischarge, Current Voltage (<=250); " & DisVolt & NEWLINE(0)
                                LogString(Message, FilePath, 1, IsPractice)
                            ElseIf DisVolt <= 600 And COUNT1 = 1 Then
                                ModSetUISONonRamping(950, FilePath, IsPractice)
                                COUNT1 = COUNT1 + 1
                                Message(0) = " ,            ,            , HVDischarge, Current Voltage (<=600); " & DisVolt & NEWLINE(0)
                                LogString(Message, FilePath, 1, IsPractice)
                            ElseIf DisVolt <= 1750 And COUNT1 = 0 Then
                                ModSetUISONonRamping(2450, FilePath, IsPractice)
                                COUNT1 = COUNT1 + 1
                                Message(0) = " ,            ,            , HVDischarge, Current Voltage (<=1750); " & DisVolt & NEWLINE(0)
                                LogString(Message, FilePath, 1, IsPractice)
                            End If
                        End If
                        frmHVDischarge.DefInstance.lblMessageCheck.Text = "DisVolt < 15"
                        Application.DoEvents()

                    End If
                    Message(0) = " ,            ,            , HVDischarge, DischargeVoltage, " & DisVolt & NEWLINE(0)
                    LogString(Message, FilePath, 1, IsPractice)

                    frmHVDischarge.DefInstance.lblMessageCheck.Text = Format(DateTime.Now, "hh:mm:ss") & "-" & Format(MyTimerEnd, "hh:mm:ss")
                    Application.DoEvents()
                Loop Until (lastDischargeTime = False And (DisVolt > -(VoltageTolerance) And DisVolt <= VoltageTolerance)) Or DateTime.Now >= MyTimerEnd

                frmHVDischarge.DefInstance.lblMessageCheck.Text = "DisVolt > -VoltageTolerance"
                Application.DoEvents()
                ' The inner loop ended either on its exit reading or at the deadline; an in-window
                ' DisVolt here is success and stops the outer loop.
                If DisVolt > -(VoltageTolerance) And DisVolt <= VoltageTolerance Then
                    frmHVDischarge.DefInstance.lblDisVolt.Text = "< " & VoltageTolerance & " Volts"
                    DischargeWasComplete = False
                ElseIf DateTime.Now >= MyTimerEnd Then

                    If DisChargeMode = 1 Then 'in fault voltage level check discharge should be seen AFTER the set time if the DisVolt > 0 
                        DischargeWasComplete = False
                        ' Returning here skips the manual-discharge loop, the completion log and
                        ' closing the form, and gives 0.
                        Return (0)
                    Else
                        ' A -9999 reading at the deadline means the last pass produced no value,
                        ' so this prompt leaves the voltage out.
                        If DisVolt = -9999 Then 'Condition seen within the last loop time and showing "Caculating Volts. 
                            UserResponse = MsgBox(util.MultiLang.Translate("Voltage discharge did not occur in the " &
                                                                                "expected time period.") & MyCRLF &
                                                    util.MultiLang.Translate("Do you want to continue discharging the " &
                                                                                "motor circuit?") & vbCr & vbCrLf &
                                                    util.MultiLang.Translate("1. Click 'Yes' to rerun discharge.") &
                                                    MyCRLF &
                                                    util.MultiLang.Translate("2. Click 'No' to manually discharge the " &
                                                                                "motor circuit.") & MyCRLF,
                                                    MsgBoxStyle.YesNo, util.MultiLang.Translate("Insufficient Voltage " &
                                                                                                "Discharge!!"))

                        Else
                            UserResponse = MsgBox(util.MultiLang.Translate("Voltage discharge did not occur in the " &
                                                                           "expected time period.") & MyCRLF &
                                                    util.MultiLang.Translate("Do you want to continue discharging the " &
                                                                           "motor circuit?") & vbCr & vbCrLf &
                                                    util.MultiLang.Translate("Discharge voltage is: ") & DisVolt &
                                                    vbCr & vbCrLf &
                                                    util.MultiLang.Translate("1. Click 'Yes' to rerun discharge.") &
                                                    MyCRLF &
                                                    util.MultiLang.Translate("2. Click 'No' to manually discharge the " &
                                                                           "motor circuit.") & MyCRLF,
                                                    MsgBoxStyle.YesNo, util.MultiLang.Translate("Insufficient Voltage " &
                                                                                              "Discharge!!"))
                        End If

                        ' VB reads this as assigning the comparison, so it is True only when the
                        ' user chose Yes.
                        DischargeWasComplete = UserResponse = vbYes
                        If DischargeWasComplete Then
                            ' Yes restarts with a fresh deadline and lets the connection message
                            ' show again; No leaves DisVolt outside the window, so the manual loop
                            ' below runs.
                            has_shown_dtm = False
                            Select Case DisChargeMode
                                Case 0 'discharge to zero volts
                                    DischargeTime = DateTime.Now
                                    MyTimerEnd = DischargeTime.AddSeconds(900) ' Set End time to reasonable time to exit loop
                                Case 1 ' discharge for a set time
                                    DischargeTime = DateTime.Now
                                    MyTimerEnd = DischargeTime.AddSeconds(DisTime) ' Set End time as derived from screen setup time
                            End Select
                        End If

                    End If
                End If
            Loop

            ' The user is asked to discharge by hand until a reading is inside the tolerance
            ' window. Readings here always use the STATUS? parsing, whatever the mode.
            Do While DisVolt > VoltageTolerance Or DisVolt <= -VoltageTolerance
                ' Each OK is followed by one STATUS? read; a timed-out, short or FAIL reply leaves
                ' DisVolt unchanged, so the same prompt returns, and a -9999 sentinel keeps the
                ' loop going until a real in-window value is read.
                UserResponse = MsgBox(util.MultiLang.TranslateFormat("{0} Volts still exists on the motor circuit.", Int(DisVolt)) & vbCr & vbCrLf &
                                      util.MultiLang.Translate("Manually discharge the motor circuit before continuing.") & vbCr & vbCrLf &
                                      util.MultiLang.Translate("1. Click 'OK' after you've discharged the circuit.") & MyCRLF,
                                      MsgBoxStyle.OkOnly, util.MultiLang.Translate("Insufficient Voltage Discharge!!"))

                DisEndTime = DateTime.Now.AddSeconds(10)
                realStartTime = DateTime.Now

                RetVal = dbc.Input

                Qmess = "STATUS?"
                dbc.Output("STATUS?" & vbCrLf)

                RetVal = ""
                Do
                    Application.DoEvents()
                    RetVal = RetVal & dbc.Input
                    If InStr(1, RetVal, vbLf) And Len(RetVal) > 1 Then
                        RetVal = Mid$(RetVal, 1, Len(RetVal) - 2)
                        rt = True
                    Else
                        rt = False
                    End If
                Loop Until rt = True Or (DateTime.Now >= DisEndTime)
                len1 = Len(RetVal)

                If rt = 0 Then
                    Message(0) = " ,            ,     " & Qmess & ",  HVDischarge TimeOut Error, No CrLf -- RetVal Val, " & RetVal & NEWLINE(0)
                    LogString(Message, FilePath, 1, IsPractice)

                    DisEndTime = DateTime.Now.AddSeconds(3)
                    Do
                        Application.DoEvents()
                        RetVal = dbc.Input
                        RetVal = ""
                    Loop Until DateTime.Now >= DisEndTime
                Else
                    Message(0) = " ,            ,     " & Qmess & ",  HVDischarge, CrLf Found -- Return Data Test Time, " & DateTime.Now.Subtract(realStartTime).ToString & " RetVal Val: " & RetVal & NEWLINE(0)
                    LogString(Message, FilePath, 1, IsPractice)
                End If

                If InStr(RetVal, "FAIL") = 0 Then
                    If len1 >= 34 Then
                        FinV = Len(RetVal)
                        StartV1 = InStr(RetVal, ",") + 2
                        ' Same field as in mode 0 above: the number starting two characters after
                        ' the first comma.
                        DisVolt = Val(Mid(RetVal, StartV1, FinV))
                        frmHVDischarge.DefInstance.lblDisVolt.Text = "" & Int(DisVolt) & " Volts"
                    Else
                        reTest = reTest + 1
                        Message(0) = " ,       Error,            ,            ,  HVDischarge, RetVal string not correct length (>=34): " & len1 & ", ReTest Try #" & reTest & NEWLINE(0)
                        LogString(Message, FilePath, 1, IsPractice)
                    End If
                Else
                    Message(0) = " ,       Error,            ,            ,  HVDischarge, FAIL found in string: " & NEWLINE(0)
                    LogString(Message, FilePath, 1, IsPractice)
                End If
            Loop

            Message(0) = " ,            ,            ,  HVDischarge, Complete Discharge -- Test Time, " & DateTime.Now.Subtract(RStartDT).ToString & NEWLINE(0)
            LogString(Message, FilePath, 1, IsPractice)

            pause(1000)

            ' The final reading goes into the form's DisVolt property before the form closes;
            ' ModDeEnergizedCheck reads that property after its dialog returns.
            frmHVDischarge.DefInstance.DisVolt = DisVolt
            frmHVDischarge.DefInstance.Close()

        Catch ex As Exception

            Call Debug.DisplayError(ex, "in ModHVDischarge")
            Throw ex

        End Try

        ' FunctionStatus is never changed from NoError, so a normal end returns NoError; the
        ' mode-1 deadline path has already returned 0.
        Return FunctionStatus

    End Function

    ''' <summary>
    ''' Sends FUNCTION followed by Code and waits up to 10 s for a CR LF reply, draining input for 3
    ''' s after a timeout. Returns 1 when the reply contains OK, 3 for other text, 0 for none;
    ''' practice mode returns 1. Because len1 is taken before the drain, a partial timed-out reply
    ''' gives 3.
    ''' </summary>
    Function ModSetFunction(ByRef Code As String, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        ' This function sets the power supply to the desired function

        If IsPractice Then
            Return 1
        End If

        Dim RetStr As Object
        Dim rt As Short
        Dim MyTimeout As Date
        Dim MyTimer As Short
        Dim StartTime As DateTime
        Dim Message(0) As String
        Dim EX As Short
        Dim len1 As Short

        StartTime = DateTime.Now
        Cursor.Current = Cursors.WaitCursor

        RetStr = dbc.Input
        dbc.Output("FUNCTION " & Code & NEWLINE(0))
        MyTimeout = DateTime.Now.AddSeconds(10)

        RetStr = ""
        Do
            Application.DoEvents()
            RetStr = RetStr & dbc.Input
            If InStr(1, RetStr, vbLf) And Len(RetStr) > 1 Then
                RetStr = Mid$(RetStr, 1, Len(RetStr) - 2)
                rt = True
            Else
                rt = False
            End If
        Loop Until rt = True Or (DateTime.Now >= MyTimeout)

        len1 = Len(RetStr)
        If rt = 0 Then
            Message(0) = " ,            ,            ,    FUNCTION,  SetFunction TimeOut Error, No CrLf -- RetVal Val, " & RetStr & NEWLINE(0)
            LogString(Message, FilePath, 1, IsPractice)

            MyTimeout = DateTime.Now.AddSeconds(3)
            Do
                Application.DoEvents()
                RetStr = dbc.Input
                RetStr = ""
            Loop Until Now >= MyTimeout
        Else
            Message(0) = " ,            ,            ,    FUNCTION,  SetFunction " & Code & " CrLf Found -- TestTime, " & DateTime.Now.Subtract(StartTime).ToString & NEWLINE(0)
            LogString(Message, FilePath, 1, IsPractice)
        End If

        If len1 >= 1 Then
            If InStr(RetStr, "OK") <> 0 Then
                EX = 1
            Else
                EX = 3
            End If
        Else
            EX = 0
        End If

        Cursor.Current = Cursors.Default
        ModSetFunction = EX

    End Function

    ''' <summary>
    ''' Sends START and waits up to 10 s for a reply. Every call, practice included, first waits 1
    ''' s; practice then waits 5 s more and returns NoError. An OK reply is followed by a further 5
    ''' s wait before returning 1; other text gives 3, none gives 0.
    ''' </summary>
    Function ModSetHVPowerSupplyOn(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        ' This function sets the power supply to the Start mode of operation

        Dim RetStr As String
        Dim rt As Short
        Dim MyTimeout As Date
        Dim MyTimer As Short
        Dim StartTime As DateTime
        Dim Message(0) As String
        Dim G As Short
        Dim len1 As Short

        Cursor.Current = Cursors.WaitCursor

        MyTimer = 1000
        pause(MyTimer)

        If IsPractice Then

            MyTimer = 5000
            pause(MyTimer)
            Cursor.Current = Cursors.Default
            Return NoError

        End If

        StartTime = DateTime.Now

        RetStr = dbc.Input
        dbc.Output("START" & vbCrLf)
        MyTimeout = DateTime.Now.AddSeconds(10)

        RetStr = ""
        Do
            Application.DoEvents()
            RetStr = RetStr & dbc.Input
            If InStr(1, RetStr, vbLf) And Len(RetStr) > 1 Then
                RetStr = Mid$(RetStr, 1, Len(RetStr) - 2)
                rt = True
            Else
                rt = False
            End If
        Loop Until rt = True Or (DateTime.Now >= MyTimeout)
        len1 = Len(RetStr)

        If rt = 0 Then
            Message(0) = " ,            ,            ,       START,  SetAISPowerSupplyOn TimeOut Error, No CrLf -- RetVal Val, " & RetStr & NEWLINE(0)
            LogString(Message, FilePath, 1, IsPractice)

            MyTimeout = DateTime.Now.AddSeconds(3)
            Do
                Application.DoEvents()
                RetStr = dbc.Input
                RetStr = ""
            Loop Until Now >= MyTimeout
            ' The function result is never assigned on this path, so a timeout returns the default
            ' 0 without classifying the partial reply.
            Cursor.Current = Cursors.Default
        Else
            Message(0) = " ,            ,            ,       START,  SetAISPowerSupplyOn CrLf Found -- TestTime, " & DateTime.Now.Subtract(StartTime).ToString & NEWLINE(0)
            LogString(Message, FilePath, 1, IsPractice)

            If len1 >= 1 Then
                If InStr(RetStr, "OK") <> 0 Then
                    G = 1
                Else
                    G = 3
                End If
            Else
                G = 0
            End If

            If G = 1 Then
                MyTimer = 5000
                pause(MyTimer)
            End If

            Cursor.Current = Cursors.Default

            ModSetHVPowerSupplyOn = G
        End If

    End Function

    ''' <summary>
    ''' Queries STATUS? and turns the reply into RawDataRes and RawDataCur, the current being the
    ''' value after the comma divided by RawDataRes and multiplied by 1,000,000. DataQuality is set
    ''' to 1 on entry, ConformedCurrent for a computed value and 4 for zero, out-of-range,
    ''' open-line, FAIL or timeout cases. A parsed or FAIL reply returns NoError; a reported
    ''' exception gives ExternalError with RawDataCur 0.
    ''' </summary>
    Function ModReadCurrent(ByRef FilePath As String, ByRef DataQuality As Short, ByRef RawDataCur As Single, ByRef RawDataRes As Single, Optional ByRef IsPractice As Boolean = False) As Short
        ' This subroutine actively monitors the leads safety loop while testing for current thus making sure all conditions needed to test are satisfied

        Dim RetStr As Object
        Dim CurVal As Single
        Dim ValStr As String
        Dim NewChar As String
        Dim NPower As Short
        Dim COUNT1 As Short
        Dim EndP As Short
        Dim len1 As Short
        Dim k, Q As Short
        Dim Fault As Object
        Dim StartTime, EndTime As Date
        Dim Message(0) As String
        Dim MyTimer As Short

        Q = 0

        Try

            Q = 0

            ' Every path through the body sets Q to at least 1, 32767 on a parsed reply and 1 on a
            ' short or FAIL reply, so the body runs once per call.
            Do While Q < 1

                DataQuality = 1

                StartTime = DateTime.Now

                RetStr = dbc.Input
                dbc.Output("STATUS?" & vbCrLf)

                MyTimer = 200
                ' A 200 ms pause comes before reading starts; the 10 s deadline is set after it.
                pause(MyTimer)

                EndTime = DateTime.Now.AddSeconds(10)

                RetStr = ""
                Do
                    Application.DoEvents()
                    RetStr = RetStr & dbc.Input
                    ' Unlike the command functions, only the line feed is tested here, not a
                    ' length above one.
                    If InStr(1, RetStr, vbLf) Then
                        RetStr = Mid$(RetStr, 1, Len(RetStr) - 2)
                        k = True
                    Else
                        k = False
                    End If
                Loop Until k = True Or (DateTime.Now >= EndTime)

                len1 = Len(RetStr)
                If k = 0 Then
                    Message(0) = " ,            ,            ,     STATUS?,  ReadCurrent TimeOut Error, No CrLf -- RetVal Val, " & RetStr & NEWLINE(0)
                    LogString(Message, FilePath, 1, IsPractice)

                    EndTime = DateTime.Now.AddSeconds(3)
                    Do
                        Application.DoEvents()
                        RetStr = dbc.Input
                        RetStr = ""
                    Loop Until DateTime.Now >= EndTime

                    ' On timeout the outputs become -9999 and 4 and the result 0; the checks below
                    ' still run on the emptied reply.
                    RawDataCur = -9999
                    DataQuality = 4

                    ModReadCurrent = 0

                Else
                    Message(0) = " ,            ,            ,     STATUS?,  ReadCurrent, CrLf Found -- TestTime, " & DateTime.Now.Subtract(StartTime).ToString & " RetVal Val: " & RetStr & NEWLINE(0)
                    LogString(Message, FilePath, 1, IsPractice)
                End If

                If InStr(RetStr, "FAIL") = 0 Then
                    If len1 >= 34 Then
                        NPower = 0
                        ' Resistance field: the characters after the first semicolon up to the
                        ' next comma, with the scan limited to 3 s.
                        NPower = InStr(RetStr, ";") + 1
                        EndP = Len(RetStr)

                        ValStr = Nothing
                        EndTime = DateTime.Now.AddSeconds(3)
                        Do
                            Application.DoEvents()

                            NewChar = Mid$(RetStr, NPower, 1)
                            If NewChar <> "," Then ValStr = ValStr & NewChar
                            NPower = NPower + 1
                        Loop Until NewChar = "," Or (DateTime.Now >= EndTime)
                        RawDataRes = Val(ValStr)
                        ValStr = Nothing

                        ' Reading at NPower + 1 skips the character right after the comma, and Mid
                        ' returns empty past the end, so nothing is added there. Example: for a
                        ' tail of ;500, 20 the first loop gives 500 and this loop skips the space
                        ' and gives 20.
                        Do
                            'Looking for end of valstring
                            NewChar = Mid$(RetStr, NPower + 1, 1)

                            If NewChar <> "" Then
                                ValStr = ValStr & NewChar
                            End If

                            NPower = NPower + 1
                        Loop Until NPower > EndP

                        ' Worked example: CurVal 20 and RawDataRes 500 give 20 / 500 * 1,000,000 =
                        ' 40,000. A zero current gives 0 with quality 4; a zero resistance with a
                        ' nonzero current gives 999999.
                        CurVal = Val(ValStr)

                        'Calculate Current measured from counts to microAmps
                        If CurVal = 0 Then
                            RawDataCur = 0
                            DataQuality = 4

                            ModReadCurrent = NoError
                        Else
                            If RawDataRes = 0 Then
                                RawDataCur = 999999 'Out of Range
                                DataQuality = 4

                                ModReadCurrent = NoError

                            Else
                                RawDataCur = (CurVal / RawDataRes) * 1000000.0
                                DataQuality = ConformedCurrent
                                ModReadCurrent = NoError

                            End If

                        End If
                        ' When both are zero, this replaces the zero-current result with -9999 for
                        ' an open line.
                        If CurVal = 0 And RawDataRes = 0 Then
                            RawDataCur = -9999 'Open Line
                            DataQuality = 4
                            ModReadCurrent = NoError

                        End If

                        Q = 32767
                    Else
                        Q = Q + 1

                        'Not necessary to translate debug strings
                        Message(0) = " ,       Error,            ,            ,  ReadCurrent, RetVal string not correct length (Int5KV >=34) (AIS >=28): " & len1 & ", ReTest Try #" & Q & NEWLINE(0)
                        LogString(Message, FilePath, 1, IsPractice)

                    End If
                Else
                    Q = Q + 1

                    Message(0) = " ,       Error,            ,            ,  ReadCurrent, FAIL found in string: " & NEWLINE(0)
                    LogString(Message, FilePath, 1, IsPractice)

                    RawDataCur = 0
                    DataQuality = 4
                    ModReadCurrent = NoError
                End If
            Loop

        Catch ex As Exception
            Call Debug.DisplayError(ex, "in ModReadCurrent")
            RawDataCur = 0
            ModReadCurrent = ExternalError
        End Try

    End Function

    ''' <summary>
    ''' Sends one UISO voltage command, waits 1 s, then up to 10 s for a reply, draining 3 s after a
    ''' timeout. Returns 1 for OK, 3 for other text, including a partial timed-out reply since len1
    ''' is taken before the drain, and 0 for none; practice mode returns NoError. Unlike
    ''' ModSetUISONonRamping it stops listening after the first reply.
    ''' </summary>
    Function ModSetNewStepUISO(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        ' This Subsrutine Sends the Next Voltage step to the power suply

        Dim rt As Short
        Dim MyTimeout As Date
        Dim MyTimer As Short
        Dim StartTime As DateTime
        Dim Message(0) As String
        Dim RetStr As Object
        Dim G As Short
        Dim len1 As Short

        If IsPractice Then
            Return NoError
        End If

        StartTime = DateTime.Now
        Cursor.Current = Cursors.WaitCursor

        RetStr = dbc.Input
        dbc.Output("UISO " & "" & Voltage & NEWLINE(0))

        MyTimer = 1000
        pause(MyTimer)
        MyTimeout = DateTime.Now.AddSeconds(10)

        RetStr = ""
        Do
            Application.DoEvents()
            RetStr = RetStr & dbc.Input
            If InStr(1, RetStr, vbLf) And Len(RetStr) > 1 Then
                RetStr = Mid$(RetStr, 1, Len(RetStr) - 2)
                rt = True
            Else
                rt = False
            End If
        Loop Until rt = True Or (DateTime.Now >= MyTimeout)

        len1 = Len(RetStr)
        If rt = 0 Then
            Message(0) = " ,            ,            ,        UISO,  SetNewStepUISO " & "" & Voltage & " TimeOut Error, No CrLf -- RetVal Val, " & RetStr & NEWLINE(0)
            LogString(Message, FilePath, 1, IsPractice)

            MyTimeout = DateTime.Now.AddSeconds(3)
            Do
                Application.DoEvents()
                RetStr = dbc.Input
                RetStr = ""
            Loop Until Now >= MyTimeout
        Else
            Message(0) = " ,            ,            ,        UISO,  SetNewStepUISO " & "" & Voltage & " CrLf Found -- TestTime, " & DateTime.Now.Subtract(StartTime).ToString & NEWLINE(0)
            LogString(Message, FilePath, 1, IsPractice)
        End If

        If len1 >= 1 Then
            If InStr(RetStr, "OK") <> 0 Then
                G = 1
            Else
                G = 3
            End If
        Else
            G = 0
        End If

        Cursor.Current = Cursors.Default
        ModSetNewStepUISO = G

    End Function

    ''' <summary>
    ''' Queries STATUS? and puts the field after the first semicolon, up to the next comma, divided
    ''' by 1,000,000 into RawData, logged with three decimals. The result comes from i: 1 for a
    ''' parsed or FAIL reply, 0 for a short reply, 3 after a reported exception, and ExternalError
    ''' returned directly when the field scan reaches position 30000.
    ''' </summary>
    Function ModReadResistance(ByRef FilePath As String, ByRef DataQuality As Short, ByRef RawData As Single, Optional ByRef IsPractice As Boolean = False) As Short
        ' This Subroutine monitors the voltage difference between the motor and the RGURD while an MCE test is running

        Dim RetStr As String
        Dim ans As Short
        Dim NewChar As String
        Dim len1 As Short
        Dim i, Q, NPower As Short
        Dim Fin1 As Short
        Dim StartTime, EndTime As Date
        Dim Message(0) As String
        Dim MyTimer As Short

        Try

            Q = 0

            ' As in ModReadCurrent, every path sets Q to at least 1, so the body runs once.
            Do While Q < 1

                DataQuality = 1
                i = 0
                StartTime = DateTime.Now

                RetStr = dbc.Input
                dbc.Output("STATUS?" & vbCrLf)

                MyTimer = 200
                pause(MyTimer)

                EndTime = DateTime.Now.AddSeconds(10)

                RetStr = ""
                Do
                    Application.DoEvents()
                    RetStr = RetStr & dbc.Input
                    If InStr(1, RetStr, vbLf) Then
                        RetStr = Mid$(RetStr, 1, Len(RetStr) - 2)
                        ans = True
                    Else
                        ans = False
                    End If
                Loop Until ans = True Or (DateTime.Now >= EndTime)

                len1 = Len(RetStr)
                If ans = 0 Then
                    Message(0) = " ,            ,            ,     STATUS?,  ReadResistance TimeOut Error, No CrLf -- RetVal Val, " & RetStr & NEWLINE(0)
                    LogString(Message, FilePath, 1, IsPractice)

                    EndTime = DateTime.Now.AddSeconds(3)
                    Do
                        Application.DoEvents()
                        RetStr = dbc.Input
                        RetStr = ""
                    Loop Until DateTime.Now >= EndTime
                    RawData = -9999
                    DataQuality = 4

                    ' The final ModReadResistance = i replaces this assignment.
                    ModReadResistance = 0
                Else
                    Message(0) = " ,            ,            ,     STATUS?, ReadResistance, CrLf Found -- TestTime, " & DateTime.Now.Subtract(StartTime).ToString & " RetVal Val: " & RetStr & NEWLINE(0)
                    LogString(Message, FilePath, 1, IsPractice)
                End If
                If InStr(RetStr, "FAIL") = 0 Then
                    If len1 >= 34 Then
                        NPower = 0
                        NPower = InStr(RetStr, ";") + 1
                        EndTime = DateTime.Now.AddSeconds(3)
                        Fin1 = Len(RetStr)
                        Dim sRawData As String = Nothing
                        Dim NChar As String
                        Do
                            Application.DoEvents()
                            NChar = Mid$(RetStr, NPower, 1)
                            If NChar <> "," Then sRawData = sRawData & NChar
                            ' The position guard keeps the Short index well below its 32767 limit;
                            ' a scan that reaches 30000 without finding a comma gives -9999,
                            ' quality 4 and ExternalError.
                            If NPower >= 30000 Then
                                RawData = -9999
                                DataQuality = 4

                                Return ExternalError
                            Else

                                NPower = NPower + 1

                            End If
                        Loop Until NChar = "," Or (DateTime.Now >= EndTime)
                        ' Example: a field of 2500000 gives RawData 2.5, logged as 2.500.
                        RawData = (Val(sRawData) / 1000000)


                        DataQuality = ConformedCurrent

                        i = 1

                        Q = 32767
                        Message(0) = " ,            , Rtn_MEG1   , Rext Raw    , " & Format(RawData, "####0.000") & NEWLINE(0)
                        LogString(Message, FilePath, 1, IsPractice)
                    Else
                        Q = Q + 1
                        Message(0) = " ,       Error,            ,            ,  ReadResistance, RetVal string not correct length (Int5KV >=34) (AIS >=28): " & len1 & ", ReTest Try #" & Q & NEWLINE(0)
                        LogString(Message, FilePath, 1, IsPractice)
                    End If

                Else
                    Q = Q + 1
                    Message(0) = " ,       Error,            ,            ,  ReadResistance, FAIL found in string: " & NEWLINE(0)
                    LogString(Message, FilePath, 1, IsPractice)

                    RawData = -9999
                    DataQuality = 4

                    i = 1

                End If

            Loop

        Catch ex As Exception

            Call Debug.DisplayError(ex, "in ModReadResistance")
            RawData = -9999
            i = 3

        End Try

        ModReadResistance = i

    End Function

    ''' <summary>
    ''' Checks the applied voltage against commandedVoltage: up to four times it sends CALIBRATE
    ''' 6,x,x,1, reads the value between the last comma and the last carriage return, scales it, and
    ''' sets DataQuality to ConformedCurrent when within 25 %, else 4. It then re-sends REMOTE
    ''' through ModSetRemote; if that is not NoError the tester-connection message shows and 0 is
    ''' returned, and if DataQuality is still 1 the user is told the voltage is unavailable and 1 is
    ''' returned. Practice mode sets ConformedCurrent and returns NoError.
    ''' </summary>
    Function ModHVPowerToleranceCheck(ByRef commandedVoltage As Short, ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        ' Checks to see if the Motor Circuit Voltage Applied Is Within tolerance of intended voltage

        Dim RetVal As String
        Dim objstartTime As Date
        Dim objEndTime As Date
        Dim Volstr As String = ""
        Dim startVolt As Short
        Dim EndVolt As Short
        Dim strvolt As String
        Dim intCounter As Short
        Dim ModRun As Short
        Dim MyTimer As Short
        Dim Message(0) As String
        Dim Volt As Single

        If IsPractice Then
            DataQuality = ConformedCurrent
            Return NoError
        End If

        ModHVPowerToleranceCheck = 0 'Modhvvoltagecheck returns this by default for not pass 
        DataQuality = 1 'START with no conformance AND SET IF CONFORMANCE IS TRUE

        ' A zero command skips the readings, which keeps the 25 % test from dividing by zero;
        ' DataQuality then stays 1, so the unavailable-voltage message follows.
        If commandedVoltage = 0 Then
            DataQuality = 1
        Else

            MyTimer = 500
            pause(MyTimer)

            For intCounter = 0 To 3

                MyTimer = 500
                pause(MyTimer)

                'Retrieve Starting Voltage From The Power Supply
                Volstr = ""
                ' No stale-input read comes before this command, so Volstr collects whatever was
                ' already buffered along with the reply.
                dbc.Output("CALIBRATE 6,x,x,1" & vbCrLf)

                objstartTime = DateTime.Now

                objEndTime = objstartTime.AddSeconds(10)
                Do
                    Application.DoEvents()
                    Volstr = Volstr & dbc.Input
                    If InStr(1, Volstr, vbLf) <> 0 Then
                        EndVolt = InStrRev(Volstr, ",")
                        startVolt = InStrRev(Volstr, vbCr)
                        ' Mid takes the text after the last comma through the last carriage
                        ' return, and Val stops at that carriage return.
                        strvolt = Mid(Volstr, EndVolt + 1, startVolt - EndVolt)
                        Volt = Val(strvolt)
                        ' Scaling example: a raw value of 53687100 gives 110225000 / 100000 =
                        ' 1102.25.
                        Volt = ((Volt / 53687100) * 110225000.0) / 100000

                        ' Relative error test: commanded 1000 with 1200 observed gives 0.2, within
                        ' 0.25, so it conforms; 1300 observed gives 0.3 and quality 4.
                        If Math.Abs((Volt - commandedVoltage) / commandedVoltage) <= 0.25 Then
                            DataQuality = ConformedCurrent
                            ModHVPowerToleranceCheck = NoError
                        Else
                            DataQuality = 4
                            ModHVPowerToleranceCheck = NoError
                        End If
                        Exit Do
                    End If
                Loop Until DateTime.Now > objEndTime

                ' Only a DataQuality of 2 ends the four attempts early; otherwise every attempt
                ' runs and the last parsed reading's quality stands, and with no reply ever parsed
                ' it stays 1.
                If DataQuality = 2 Then
                    Exit For
                End If

            Next intCounter

        End If

        ' Runs whether or not readings were taken, so the supply is always put back into remote
        ' mode before the result is decided.
        If ModSetRemote(FilePath, IsPractice) <> NoError Then
            InformUser.CheckTesterConnection(MessageBoxButtons.OK)
            ModHVPowerToleranceCheck = 0
        Else
            If DataQuality = 1 Then
                ModRun = MsgBox(util.MultiLang.Translate("Selected voltage is unavailable. Retest. If problem persists contact BelmeMex."),
                MsgBoxStyle.Critical)
                ModHVPowerToleranceCheck = 1
            End If
        End If

        ' Logs the final quality, the commanded and last observed voltage (0 if none was parsed)
        ' and the 25 % tolerance.
        Message(0) = " , ModHVPowerToleranceCheck (" & CStr(DataQuality) & "), commanded / observed voltages / tolerance % " & CStr(commandedVoltage) & " / " & CStr(Volt) & " / " & 0.25 & MyCRLF
        LogString(Message, FilePath, 1, IsPractice)

    End Function

    ''' <summary>
    ''' Up to 2500 the voltage is set in a single ModSetUISONonRamping call; above that it climbs
    ''' from 2500 in 500 steps with 400 ms pauses, the last step capped at the target, and stops at
    ''' the first step whose result is not NoError. Example: 3700 is set as 2500, 3000, 3500, then
    ''' 3700. The result is that of the last call made.
    ''' </summary>
    Function ModSetUISOWithRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        ' This function sends command to the power supply at a controled voltage incerase rates
        Dim VoltSetting As Short = 2000
        If Not Voltage > 2500 Then
            ModSetUISOWithRamping = ModSetUISONonRamping(Voltage, FilePath, IsPractice)
        Else
            Do While VoltSetting < Voltage
                VoltSetting = VoltSetting + 500

                ' Capping the step keeps the final setting equal to the target rather than past
                ' it.
                If VoltSetting > Voltage Then VoltSetting = Voltage
                ModSetUISOWithRamping = ModSetUISONonRamping(VoltSetting, FilePath, IsPractice)

                If Not (ModSetUISOWithRamping = NoError) Then Exit Do
                pause(400)
            Loop
        End If

    End Function


End Module
