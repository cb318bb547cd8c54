Namespace belmemex.report
    Partial Public Class Chart
        ''' <summary>The chart control itself (the designer draws it into a report picture).</summary>
        Public Property chart As C1.Win.C1Chart.C1Chart
            Get
                Return cy
            End Get
            Set(value As C1.Win.C1Chart.C1Chart)
                cy = value
            End Set
        End Property
    End Class

    Partial Public Class Spread
        ''' <summary>The grid control itself (the designer draws it into a report picture).</summary>
        Public Property spread As FarPoint.Win.Spread.FpSpread
            Get
                Return cz
            End Get
            Set(value As FarPoint.Win.Spread.FpSpread)
                cz = value
            End Set
        End Property
    End Class
End Namespace
