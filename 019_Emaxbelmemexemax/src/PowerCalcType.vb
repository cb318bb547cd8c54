''' <summary>
''' The PowerType the calculations hand the maths library (MfcLibrary): the captures pass 1 for an
''' AC (RMS) test and 2 for a DC test (ClsTest).
''' </summary>
Public Enum PowerCalcType As Short
    Rms = 1
    DC = 2
End Enum
