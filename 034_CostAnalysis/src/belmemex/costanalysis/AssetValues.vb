' Stores one set of motor values behind properties, used as either the nameplate or the measured
' set of an AssetInfo. OutputShaftHP and FullLoadShaftOutput are linked through the factor 0.746,
' so assigning either one overwrites the other. The PowerFactor, SynchronousSpeed and Frequency
' setters throw on values outside their allowed ranges, while the other setters store anything.
' Clone builds a copy through the same setters.
Option Explicit On

Imports belmemex.util

Namespace belmemex.costanalysis
'''** Class: AssetValues
'''** Description:
'''** Notes:
'''** Modification: New class 06/22/13
Public Class AssetValues
    Implements ICloneable

    Private _dt As DataTable
    ''' <summary>
    ''' All numeric fields start at 0. For _frequency, 0 marks a value never set, since the
    ''' Frequency setter cannot store 0.
    ''' </summary>
    Private _voltage As Double = 0
    Private _outputShaftHP As Double = 0
    Private _serviceFactor As Single = 0
    Private _fullLoadShaftOutput As Double = 0
    Private _totalInputKw As Double = 0
    Private _currentFLA As Double = 0
    Private _powerFactor As Single = 0
    Private _speed As Double = 0
    Private _efficiency As Single = 0
    Private _percentFullLoad As Single = 0
    Private _torque As Double = 0
    Private _synchronousSpeed As Double = 0
    Private _frequency As Double = 0

    Public Sub New()
    End Sub

    Public Property Voltage() As Double
        Get
            Return _voltage
        End Get
        Set(ByVal value As Double)
            _voltage = value
        End Set
    End Property
    Public Property OutputShaftHP() As Double
        Get
            Return _outputShaftHP
        End Get
        Set(ByVal value As Double)
            _outputShaftHP = value
            ' Keeps the pair linked: an OutputShaftHP of 10 gives a FullLoadShaftOutput of 7.46.
            _fullLoadShaftOutput = value * 0.746
        End Set
    End Property
    Public Property ServiceFactor() As Single
        Get
            Return _serviceFactor
        End Get
        Set(ByVal value As Single)
            _serviceFactor = value
        End Set
    End Property
    Public Property FullLoadShaftOutput() As Double
        Get
            Return _fullLoadShaftOutput
        End Get
        Set(ByVal value As Double)
            _fullLoadShaftOutput = value
            ' Inverse of the OutputShaftHP setter: 7.46 gives back 10, so whichever of the two was
            ' assigned last decides both.
            _outputShaftHP = value / 0.746
        End Set
    End Property
    Public Property TotalInputKW() As Double
        Get
            Return _totalInputKw
        End Get
        Set(ByVal value As Double)
            _totalInputKw = value
        End Set
    End Property
    Public Property CurrentFLA() As Double
        Get
            Return _currentFLA
        End Get
        Set(ByVal value As Double)
            _currentFLA = value
        End Set
    End Property
    Public Property PowerFactor() As Single
        Get
            Return _powerFactor
        End Get
        Set(ByVal value As Single)
            ' Bounds are inclusive, so exactly 1 or -1 is stored. The error message is passed
            ' through MultiLang.Translate.
            If value > 1 Or value < -1 Then
                Throw New Exception(MultiLang.Translate("Invalid Power Factor: Max: 1, Min: -1"))
            End If
            _powerFactor = value
        End Set
    End Property
    Public Property Speed() As Double
        Get
            Return _speed
        End Get
        Set(ByVal value As Double)
            _speed = value
        End Set
    End Property
    Public Property Efficiency() As Single
        Get
            Return _efficiency
        End Get
        Set(ByVal value As Single)
            _efficiency = value
        End Set
    End Property
    Public Property PercentFullLoad() As Single
        Get
            Return _percentFullLoad
        End Get
        Set(ByVal value As Single)
            _percentFullLoad = value
        End Set
    End Property
    Public Property Torque() As Double
        Get
            Return _torque
        End Get
        Set(ByVal value As Double)
            _torque = value
        End Set
    End Property
    Public Property SynchronousSpeed() As Double
        Get
            Return _synchronousSpeed
        End Get
        Set(ByVal value As Double)
            ' Inclusive range: 0 and 3600 are accepted, 3601 throws.
            If value > 3600 Or value < 0 Then
                Throw New OutOfRangeException("Synchronous speed must be between 0 and 3600")
            End If
            _synchronousSpeed = value
        End Set
    End Property
    Public Property Frequency() As Double
        Get
            Return _frequency
        End Get
        Set(ByVal value As Double)
            ' Exact comparison on a Double: only 50 or 60 are stored, so 59.9 or the default 0
            ' throws.
            If Not value = 50 And Not value = 60 Then
                Throw New OutOfRangeException("Frequency must be either 50 or 60")
            End If
            _frequency = value
        End Set
    End Property

    ''' <summary>
    ''' Looks up the first row of _dt whose belmemex_as_nc_type_id matches id as text, then tests
    ''' whether value lies between that row's min and max, inclusive. Any failure, such as no
    ''' matching row, a null table or values that cannot be compared, returns False instead of
    ''' throwing.
    ''' </summary>
    Private Function CheckRange(ByVal value As Object, ByVal id As Integer) As Boolean
        Try
            Dim row As DataRow = _dt.Select("belmemex_as_nc_type_id = '" & id.ToString & "'")(0)
            ' Option Strict is off in this file, so value and the row items are compared
            ' late-bound.
            If value >= row.Item("min") And value <= row.Item("max") Then
                Return True
            Else
                Return False
            End If
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Values go through the validating setters. Frequency is copied only once it has been set,
    ''' and SynchronousSpeed must be within 0..3600 and PowerFactor within -1..1, or Clone throws.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim measuredout As New AssetValues
        With measuredout
            .Voltage = Voltage
            .OutputShaftHP = OutputShaftHP
            .ServiceFactor = ServiceFactor
            ' Assigned after OutputShaftHP, so the copy's pair is rebuilt from the source's
            ' FullLoadShaftOutput.
            .FullLoadShaftOutput = FullLoadShaftOutput
            .TotalInputKW = TotalInputKW
            .CurrentFLA = CurrentFLA
            .PowerFactor = PowerFactor
            .Speed = Speed
            .Efficiency = Efficiency
            .PercentFullLoad = PercentFullLoad
            .Torque = Torque
            .SynchronousSpeed = SynchronousSpeed
            If _frequency <> 0 Then
                .Frequency = Frequency
            End If
        End With
        Return measuredout
    End Function
End Class
End Namespace
