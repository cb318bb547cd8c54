''' <summary>
''' Holds three Double values: service factor, efficiency and power factor.
''' </summary>
Public Structure InsufficientData
    Dim serviceFactor As Double
    Dim efficiency As Double
    Dim powerFactor As Double
End Structure
