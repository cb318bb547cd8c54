Option Explicit On

''' <summary>
''' Smooths single misreads: shut-off is reported only after BUFFER_SIZE BelowRange results in a
''' row.
''' </summary>
Public Class MceBufferedLowLimitChecker

    Private _buffer As New Queue(Of RtgLowLimitShutOffCheck)
    Private _lastDeQueuedResult As RtgLowLimitShutOffCheck = RtgLowLimitShutOffCheck.BelowRange
    Private Const BUFFER_SIZE As Integer = 3

    ''' <summary>
    ''' Determines the need for proform a low limit shut off. MceLimitShutOff.CheckLowLimitShutoff() does the check, this wrapper adds buffering on the answer. The current configuration buffers 3 results.
    ''' If 1 of 3 are WithinRange then the buffer will return WithinRange. ClearBuffer() to override with all misreads.
    ''' </summary>
    Public Function CheckBufferedLowLimitShutOff(ByVal voltage As Integer, ByVal resistance As Single, Optional ByVal overrideResistanceValue As Single = -1) As RtgLowLimitShutOffCheck

        Dim shutOffCheck As RtgLowLimitShutOffCheck = MceLimitShutoff.CheckLowLimitShutOff(voltage, resistance, overrideResistanceValue)

        _buffer.Enqueue(shutOffCheck)

        ' Keeps only the newest BUFFER_SIZE results, dropping the oldest first.
        While _buffer.Count > BUFFER_SIZE
            _lastDeQueuedResult = _buffer.Dequeue
            Console.WriteLine(String.Format("Dumped {0} from the queue.", _lastDeQueuedResult))
        End While

        ' Until the buffer is full, WithinRange is returned, so three reads must follow each
        ' ClearBuffer. Example: Below, Below, Within gives WithinRange; three Below give
        ' BelowRange.
        If _buffer.Contains(RtgLowLimitShutOffCheck.WithinRange) Or _buffer.Count < BUFFER_SIZE Then
            Return RtgLowLimitShutOffCheck.WithinRange
        Else
            Return RtgLowLimitShutOffCheck.BelowRange
        End If

    End Function
    Public Sub ClearBuffer()
        _buffer.Clear()
    End Sub
    ''' <summary>
    ''' Returns a copy, oldest first; changing it leaves the buffer untouched.
    ''' </summary>
    Public ReadOnly Property Buffer As RtgLowLimitShutOffCheck()
        Get
            Return _buffer.ToArray()
        End Get
    End Property
    Public ReadOnly Property MaxBufferSize As Integer
        Get
            Return BUFFER_SIZE
        End Get
    End Property

End Class
