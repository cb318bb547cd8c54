' Runs two timed jobs for the main form: renewing the user's seat and a one-time enterprise check.
' The constructor wires both Tick handlers but leaves the timers off; StartSeatRenewTimers turns
' them on with a one-second first tick. The renewal handler then stretches its interval to
' SeatRenewTimerInterval. Each tick renews the seat, purges idle seats, sets the EAC flag once the
' server reports entries, and rebuilds a missing bus subscription. The enterprise check fires once
' and closes the application if it fails.
#Region "Imports"

Imports belmemex.util
Imports belmemex.util.selection

#End Region

Namespace belmemex.ui
Public Class SeatTimer

    Private _tmrEnterpriseCheck As New Timer
    Private _tmrRenewSeat As New Timer
    Private _seatManagement As SeatManagement
    Private _uiRef As MainForm
    Private _activeSelection As ActiveSelection

#Region "Constructor"

    Public Sub New(ByRef ui_ref As MainForm, ByRef seat_management As SeatManagement, ByRef active_selection As ActiveSelection)
        _uiRef = ui_ref
        _seatManagement = seat_management
        _activeSelection = active_selection

        InitializeTimers()
    End Sub

#End Region

    Private Sub InitializeTimers()
        AddHandler _tmrEnterpriseCheck.Tick, AddressOf EnterpriseCheckTickHandler
        AddHandler _tmrRenewSeat.Tick, AddressOf SeatRenewTickHandler
        _tmrEnterpriseCheck.Enabled = False
        _tmrRenewSeat.Enabled = False
    End Sub

    ''' <summary>
    ''' Nothing runs until this is called. The renewal timer starts only in network mode; the
    ''' enterprise timer starts only when the start mode is AccountManager, the form's AppMode is
    ''' AccountManager and the enterprise is new.
    ''' </summary>
    Public Sub StartSeatRenewTimers(ui_start_mode As UIMode)
        ' Setup Seat Renew Timer
        If _uiRef.isNetworkAppMode Then
            _tmrRenewSeat.Interval = 1000
            _tmrRenewSeat.Enabled = True
        End If

        If ui_start_mode = UIMode.AccountManager Then
            ' setup the enterprise check timer
            If (_uiRef.AppMode = AppMode.AccountManager And _uiRef.isNewEnterprise) Then

                _tmrEnterpriseCheck.Interval = 1000
                _tmrEnterpriseCheck.Enabled = True
            End If
        End If
    End Sub

    Private Sub SeatRenewTickHandler(sender As Object, e As EventArgs)
        Try
            Try
                ' Switched off while the work runs and back on in the Finally, so a slow or
                ' failing tick is not followed by another before it ends. After the first 1000 ms
                ' tick the interval becomes 90000 ms, so renewals then come every 90 seconds.
                _tmrRenewSeat.Enabled = False
                _tmrRenewSeat.Interval = SeatRenewTimerInterval

                ' REMOVE OLD SEATS, APP ADMIN DELETE SEATS IDLE FOR MORE THAN 120 SECS.
                If _seatManagement.PDO.connectToken.IsWebServices = False Or
                    (_seatManagement.PDO.connectToken.IsWebServices = True And (Not _uiRef.DevelopmentMode)) Then
                    ' Runs in every case except web services combined with development mode.
                    _seatManagement.DeleteExpiredSeats(120000, "8")
                End If

                ' UPDATE SEAT
                _seatManagement.RenewSeat(
                    _activeSelection.agent.agent_org_site,
                    _activeSelection.agent.agent_uuid,
                    _activeSelection.sessionID,
                    _activeSelection.appMode)

                ' Once the server reports at least one EAC entry, the flag is saved to the DBC
                ' file in the startup folder and set in memory, so later ticks skip this query.
                If _uiRef.activeSelection.isEACEnabled = False Then
                    Dim eacTotal = "0"
                    _seatManagement.PDO.getEACList(, , , True, eacTotal)

                    If CInt(eacTotal) > 0 Then
                        Dim myDBC As New DBCFile(Windows.Forms.Application.StartupPath)
                        myDBC.setEACEnabled = True
                        myDBC.SaveFile()
                        _uiRef.activeSelection.isEACEnabled = True
                    End If
                End If

                If _uiRef.activeSelection.isEACEnabled And _seatManagement.PDO.connectToken.IsWebServices Then
                    'check the subscription info
                    If (_uiRef.BUS_OBJECT.checkIfTopicSubscriptionExists(_uiRef.BUS_OBJECT._serviceBusAddress, _uiRef.BUS_OBJECT._receiverTopicName, _uiRef.BUS_OBJECT._subscriptionUserName) = False) Then

                        ' The bus is initialized again before the listener and sender are started
                        ' on it.
                        _uiRef.BUS_OBJECT.InitializeBus(_uiRef.BUS_OBJECT._serviceBusAddress, _uiRef.BUS_OBJECT._receiverTopicName, _uiRef.BUS_OBJECT._senderTopicName, _uiRef.BUS_OBJECT._subscriptionUserName)

                        Debug.WriteLine("initializeBusListener")
                        Dim temp_timeout As Int32 = 120
                        Try
                            ' A setting CInt cannot convert, such as non-numeric text, falls back
                            ' to 120 seconds.
                            temp_timeout = CInt(Configuration.ConfigurationManager.AppSettings("busTimeout")) 'in seconds
                        Catch ex As Exception
                            temp_timeout = 120
                        End Try

                        _uiRef.BUS_OBJECT.initializeBusListener(temp_timeout)
                        Debug.WriteLine("initializeBusSender")
                        _uiRef.BUS_OBJECT.initializeBusSender()
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        Finally
            _tmrRenewSeat.Enabled = True
        End Try
    End Sub

    Private Sub EnterpriseCheckTickHandler(sender As Object, e As EventArgs)
        ' Disabled at once and never re-enabled, so the check runs a single time, one second after
        ' start.
        _tmrEnterpriseCheck.Enabled = False
        Dim accountManager = _uiRef.getComponentRef("AccountManager")

        If (_seatManagement.EnterpriseCheck(
            _uiRef.Licensing.EnterpriseID,
            _uiRef.isNewEnterprise, accountManager) = False) Then
            _uiRef.CloseMainApp()
            Exit Sub
        End If

    End Sub

    Public ReadOnly Property SeatRenewTimerInterval() As Integer
        Get
            Return 90000
        End Get
    End Property

End Class
End Namespace
