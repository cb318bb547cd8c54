Option Strict On
Option Explicit On

Imports System

Public Class CommEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Values from 1001 up are errors, so the two groups can be told apart by range.
    ''' </summary>
    Public Enum CommEvents
        None = 0
        ' Communication events.
        [Send] = 1
        Receive = 2
        CTS = 3
        DSR = 4
        CD = 5
        Ring = 6

        ' EOF event indicates the end of a log file.
        EOF = 7

        ' Error events.
        [Break] = 1001
        CTSTO = 1002
        DSRTO = 1003
        Frame = 1004
        Overrun = 1005
        CDTO = 1006
        RxOver = 1007
        TxFull = 1008
        DCB = 1009
        IOE = 1010
        Mode = 1011
        RxParity = 1012
    End Enum

    Private _event As CommEvents = CommEvents.None
    Private _length As Integer = 0

    ' EventArgs constructed with a CommEvent. Set Length to zero.
    Public Sub New(ByVal [event] As CommEvents)
        MyBase.New()
        Me._event = [event]
    End Sub

    ' EventArgs constructed with a CommEvent and length of buffer associated
    ' with a Send or Receive CommEvent. 'length' specifies the length of the 
    ' Send buffer.
    Public Sub New(ByVal [event] As CommEvents, ByVal length As Integer)
        MyBase.New()
        Me._event = [event]
        Me._length = length
    End Sub

    ' Get the comm event, Send, Receive, RxParity, etc.
    Public ReadOnly Property [Event]() As CommEvents
        Get
            Return Me._event
        End Get
    End Property

    ' Get the length of the Send buffer.
    Public ReadOnly Property Length() As Integer
        Get
            Return Me._length
        End Get
    End Property
End Class
