' Holds a usage and pricing profile: hours per day, days per year, a derived hours-per-year value,
' and price and demand figures. Setting HoursDay or DaysYear recomputes HoursYear as their
' product. Every setter throws on out-of-range values, including when called from the
' parameterized constructor.
Option Explicit On
Option Strict On

Imports belmemex.util

Namespace belmemex.costanalysis
'''** Class: EnergyProfile
'''** Description: Energy Profile of an Asset
'''** Notes:
'''** Modification: New class 06/22/13
Public Class EnergyProfile

    ''' <summary>
    ''' The defaults are consistent: 24 times 365 is the stored 8760.
    ''' </summary>
    Private _hoursDay As Single = 24
    Private _daysYear As Single = 365
    Private _hoursYear As Single = 8760
    Private _energyPrice As Double = 0
    Private _monthlyDemand As Double = 0
    Private _peakDemandMonths As Single = 0

    Public Sub New()
    End Sub

    Public Sub New(ByVal HoursADay As Single, ByVal DaysYear As Single, ByVal EnergyPrice As Double, _
                   ByVal MonthlyDemand As Double, ByVal PeakDemandMonths As Single)
        Try
            ' HoursDay is first combined with the current DaysYear, and HoursYear is recomputed
            ' again after DaysYear is set. For example, 16 hours and 250 days end at 4000.
            Me.HoursDay = HoursADay
            Me.DaysYear = DaysYear
            _hoursYear = CalculcateHoursYear()
            Me.EnergyPrice = EnergyPrice
            Me.MonthlyDemand = MonthlyDemand
            Me.PeakDemandMonths = PeakDemandMonths

        Catch e As Exception
            ' An OutOfRangeException from any setter leaves the constructor, so no partly built
            ' object is returned.
            Throw e
        End Try
    End Sub

    Public Property HoursDay() As Single
        Get
            Return _hoursDay
        End Get
        Set(ByVal value As Single)
            If value > 24 Or value < 0 Then
                Throw New OutOfRangeException("Values must be between 0 and 24")
            End If
            _hoursDay = value
            Try
                _hoursYear = _hoursDay * _daysYear
            Catch e As Exception

            End Try
        End Set
    End Property
    Public Property DaysYear() As Single
        Get
            Return _daysYear
        End Get
        Set(ByVal value As Single)
            ' 0 is accepted and gives an HoursYear of 0.
            If value > 366 Or value < 0 Then
                Throw New OutOfRangeException("Values must be between 0 and 366")
            End If
            _daysYear = value
            Try
                _hoursYear = _hoursDay * _daysYear
            Catch e As Exception

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Read-only; it changes only through HoursDay and DaysYear.
    ''' </summary>
    Public ReadOnly Property HoursYear() As Single
        Get
            Return _hoursYear
        End Get
    End Property
    Public Property EnergyPrice() As Double
        Get
            Return _energyPrice
        End Get
        Set(ByVal value As Double)
            If value >= 0 Then
                _energyPrice = value
            Else
                Throw New OutOfRangeException("Energy price cannot be less than zero.")
            End If
        End Set
    End Property
    Public Property MonthlyDemand() As Double
        Get
            Return _monthlyDemand
        End Get
        Set(ByVal value As Double)
            ' Zero is accepted; only negative values throw.
            If value >= 0 Then
                _monthlyDemand = value
            Else
                Throw New OutOfRangeException("Monthly Demand must be greater than zero.")
            End If
        End Set
    End Property
    Public Property PeakDemandMonths() As Single
        Get
            Return _peakDemandMonths
        End Get
        Set(ByVal value As Single)
            ' Inclusive 0..12: 3 is stored, 13 throws.
            If value < 0 Or value > 12 Then
                Throw New OutOfRangeException("Peak demand months must be between 0 and 12")
            End If
            _peakDemandMonths = value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 if the multiplication throws.
    ''' </summary>
    Private Function CalculcateHoursYear() As Single
        Try
            Return Me.HoursDay * Me.DaysYear
        Catch e As Exception
            Return -1
        End Try
    End Function
End Class
End Namespace
