Imports System.IO.Ports

''' <summary>
''' The serial port the P-series tester is driven through, in the form the MCE run uses it (port number, "baud, parity,
''' data bits, stop bits" settings, PortOpen, Input draining the buffer, Output, handshake lines). The device name of port
''' n is My.Settings.SerialPortName with n in place of {0}. A device whose driver has no modem-control lines (a
''' pseudo-terminal, which SerialPort cannot open) is read and written as a plain character device.
''' </summary>
Public Class RS232
    Private _port As SerialPort
    Private _device As IO.FileStream
    Private _reader As Threading.Thread
    Private ReadOnly _received As New Text.StringBuilder
    Private _commPort As Short = 1
    Private _settings As String = "9600, N, 8, 1"
    Private _timeout As Integer = 10
    Private _dtr As Boolean
    Private _rts As Boolean

    Public Property CommPort As Short
        Get
            Return _commPort
        End Get
        Set(value As Short)
            _commPort = value
        End Set
    End Property

    ''' <summary>"9600, N, 8, 1": baud rate, parity (N/E/O/M/S), data bits, stop bits.</summary>
    Public Property Settings As String
        Get
            Return _settings
        End Get
        Set(value As String)
            _settings = value
            If _port IsNot Nothing Then ApplySettings(_port)
        End Set
    End Property

    ''' <summary>Characters one Input reads; 0 reads all that are waiting.</summary>
    Public Property InputLength As Integer

    ''' <summary>Read and write timeout in seconds.</summary>
    Public Property Timeout As Integer
        Get
            Return _timeout
        End Get
        Set(value As Integer)
            _timeout = value
            If _port IsNot Nothing Then
                _port.ReadTimeout = value * 1000
                _port.WriteTimeout = value * 1000
            End If
        End Set
    End Property

    Public ReadOnly Property PortName As String
        Get
            Return String.Format(My.Settings.SerialPortName, _commPort)
        End Get
    End Property

    ''' <summary>Opens (True) or closes (False) the port; reads True while it is open.</summary>
    Public Property PortOpen As Boolean
        Get
            Return (_port IsNot Nothing AndAlso _port.IsOpen) OrElse _device IsNot Nothing
        End Get
        Set(value As Boolean)
            If value Then
                If PortOpen Then Return
                Dim port As New SerialPort(PortName)
                ApplySettings(port)
                port.ReadTimeout = _timeout * 1000
                port.WriteTimeout = _timeout * 1000
                Try
                    port.Open()
                    _port = port
                    SetLines()
                Catch ex As IO.IOException When IO.File.Exists(PortName)
                    OpenDevice()
                End Try
            ElseIf _port IsNot Nothing Then
                _port.Close()
                _port = Nothing
            ElseIf _device IsNot Nothing Then
                Dim device = _device
                _device = Nothing
                ' Closed once its reader has left its last read.
                _reader.Join()
                device.Dispose()
            End If
        End Set
    End Property

    Public Property DTREnable As Boolean
        Get
            Return _dtr
        End Get
        Set(value As Boolean)
            _dtr = value
            SetLines()
        End Set
    End Property

    Public Property RTSEnable As Boolean
        Get
            Return _rts
        End Get
        Set(value As Boolean)
            _rts = value
            SetLines()
        End Set
    End Property

    ''' <summary>
    ''' State of a handshake input line ("CTS", "DSR" or "CD"). A link without handshake lines (a three-wire cable or a
    ''' pseudo-terminal, where the driver cannot read them) is wired with RTS looped back to CTS and DTR to DSR and CD, so
    ''' there the line follows this port's own output line while the port is open.
    ''' </summary>
    Public Function CheckLineStatus(line As String) As Boolean
        If Not PortOpen Then Return False
        If _port IsNot Nothing Then
            Try
                Select Case line.ToUpperInvariant()
                    Case "CTS" : Return _port.CtsHolding
                    Case "DSR" : Return _port.DsrHolding
                    Case "CD" : Return _port.CDHolding
                End Select
            Catch ex As IO.IOException
            Catch ex As InvalidOperationException
            End Try
        End If
        If line.ToUpperInvariant() = "CTS" Then Return _rts
        Return _dtr
    End Function

    Public ReadOnly Property InBufferCount As Integer
        Get
            If _device IsNot Nothing Then
                SyncLock _received
                    Return _received.Length
                End SyncLock
            End If
            If Not PortOpen Then Return 0
            Return _port.BytesToRead
        End Get
    End Property

    ''' <summary>Reads what has arrived; "" when nothing has.</summary>
    Public ReadOnly Property Input As String
        Get
            If _device IsNot Nothing Then
                SyncLock _received
                    Dim waiting As String = _received.ToString()
                    _received.Clear()
                    Return waiting
                End SyncLock
            End If
            If Not PortOpen OrElse _port.BytesToRead = 0 Then Return ""
            Return _port.ReadExisting()
        End Get
    End Property

    Public Sub Output(text As String)
        If _device IsNot Nothing Then
            Dim bytes() As Byte = Global.System.Text.Encoding.ASCII.GetBytes(text)
            _device.Write(bytes, 0, bytes.Length)
            _device.Flush()
            Return
        End If
        _port.Write(text)
    End Sub

    ''' <summary>Opens the port's device for reading and writing; a background reader collects what arrives.</summary>
    Private Sub OpenDevice()
        Dim device As New IO.FileStream(PortName, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite, 1)
        _device = device
        ' The reader reads only what has arrived (poll) and ends when the port is closed: a device closed while its
        ' read waits would free its number for the next file or socket opened, whose first bytes that read would take.
        Dim waiting As New PollFd With {.Fd = CInt(device.SafeFileHandle.DangerousGetHandle()), .Events = 1}
        Dim reader As New Threading.Thread(
            Sub()
                Dim buffer(255) As Byte
                Try
                    Do While _device Is device
                        If poll(waiting, 1, 100) <= 0 Then Continue Do
                        Dim count As Integer = device.Read(buffer, 0, buffer.Length)
                        If count <= 0 Then Exit Do
                        SyncLock _received
                            _received.Append(Global.System.Text.Encoding.ASCII.GetString(buffer, 0, count))
                        End SyncLock
                    Loop
                Catch ex As Exception
                    ' The device is gone.
                End Try
            End Sub)
        reader.IsBackground = True
        _reader = reader
        reader.Start()
    End Sub

    Private Structure PollFd
        Public Fd As Integer
        Public Events As Short
        Public Revents As Short
    End Structure

    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function poll(ByRef fds As PollFd, count As UInteger, timeout As Integer) As Integer
    End Function

    Private Sub ApplySettings(port As SerialPort)
        Dim parts() As String = _settings.Split(","c)
        port.BaudRate = CInt(parts(0).Trim())
        Select Case parts(1).Trim().ToUpperInvariant()
            Case "E" : port.Parity = Parity.Even
            Case "O" : port.Parity = Parity.Odd
            Case "M" : port.Parity = Parity.Mark
            Case "S" : port.Parity = Parity.Space
            Case Else : port.Parity = Parity.None
        End Select
        port.DataBits = CInt(parts(2).Trim())
        port.StopBits = If(parts(3).Trim() = "2", StopBits.Two, StopBits.One)
        port.Handshake = Handshake.None
    End Sub

    ''' <summary>Sets DTR and RTS on the open port; on a link without handshake lines they are kept here only.</summary>
    Private Sub SetLines()
        If _port Is Nothing OrElse Not _port.IsOpen Then Return
        Try
            _port.DtrEnable = _dtr
            _port.RtsEnable = _rts
        Catch ex As IO.IOException
        End Try
    End Sub
End Class
