' Builds the display form for a requested Emax view. az picks a form class by the interface enum
' and constructs it around the ActiveTestData taken from args and the ReferenceObjects held since
' construction. It then runs FormInitialize and returns the form as Object. The demodulation
' spectrum path also registers the form in atd.com.FormList, resolves the speed through
' calculations.Demod and applies default filter values before returning.
Imports Util
Imports ZenroLin.Emax

Public Class DisplayInterface
    'these functions are called by zenroLin.PopulateDisplay(routines
    'they create the correct display and pass in the appropriate data structures
    'and return the display
    'the functions MUST have had their data collected previously 

    Private refs As ReferenceObjects
    ''' <summary>
    ''' Every form az builds, and the Demod calculation, receive this same ReferenceObjects
    ''' instance.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        refs = references
    End Sub

    ''' <summary>
    ''' args must hold the test data under the key "atd"; if the key is missing, the Dictionary
    ''' indexer throws before any form is built. An unmatched enum value returns Boolean False
    ''' instead of a form, so callers must check the type.
    ''' </summary>
    Public Function az(interfaceName As EmaxDisplayInterfaces, args As Dictionary(Of String, Object)) As Object
        Dim atd As ZenroLin.belmemex.emax.ActiveTestData = args("atd")
        Select Case interfaceName
            Case EmaxDisplayInterfaces.eccenSpectrum
                Dim result As New EccentricitySpectrumForm(atd, refs)
                result.FormInitialize()
                Return result
            Case EmaxDisplayInterfaces.inrush
                Dim result As New SixChannelInRushForm(atd, refs)
                result.FormInitialize()
                Return result
            Case EmaxDisplayInterfaces.rotorEvalTD
                Dim result As New RotorEvalTimeDomainForm(atd, refs)
                result.FormInitialize()
                Return result
            Case EmaxDisplayInterfaces.rotorEvalSpec
                Dim result As New RotorEvalSpectrumForm(atd, refs)
                result.FormInitialize()
                Return result
            Case EmaxDisplayInterfaces.demodSpec
                Dim result As New DemodSpectrumForm(atd, refs)
                result.FormInitialize()

                Dim dc As calculations.Demod
                Try
                    ' FormList is replaced by a fresh 2 by 2 array, with bounds 0 to 1 in each
                    ' dimension, and the demod spectrum form sits at (0, 1). A failure here is
                    ' only displayed, and setup continues.
                    atd.com.FormList = New Object(1, 1) {}
                    atd.com.FormList(0, 1) = result
                Catch ex As Exception
                    Debug.DisplayError(ex, "")
                End Try
                dc = New calculations.Demod(refs, atd, Nothing)
                'update default test parameters with default values in config file 
                atd.demod.Speed = dc.UserVerifySpeed(result)                  'call default speed w/ no commenting, & without changing previous speed result
                result.UpdateSpeedOnGui()
                ' The flag is set before SetDefaultValues runs.
                atd.demod.Spec.LoadedOnceBefore = True
                EmaxCalculations.SetDefaultValues(atd)              'set default filter values from atd.config
                Return result
            Case EmaxDisplayInterfaces.demodTd
                Dim result As New DemodTimeDomainForm(atd, refs)
                result.FormInitialize()
                Return result
            Case EmaxDisplayInterfaces.dcpowerTD
                Dim result As New DCPowerTimeDomainForm(atd, refs)
                result.FormInitialize()
                Return result
            Case EmaxDisplayInterfaces.dccurrentspec
                Dim result As New DCCurrentSpectrumForm(atd, refs)
                result.FormInitialize()
                Return result
            Case EmaxDisplayInterfaces.dccurrentTD
                Dim result As New DCCurrentTimeDomainForm(atd, refs)
                result.FormInitialize()
                Return result
            Case EmaxDisplayInterfaces.inRush2Dx
                Dim result As New InRushForm(atd, refs)
                result.FormInitialize()
                Return result
            Case EmaxDisplayInterfaces.powerPhasor
                ' PowerPhasorForm takes refs first and atd second, the reverse of the other form
                ' constructors.
                Dim result As New PowerPhasorForm(refs, atd)
                result.FormInitialize()
                Return result
            Case Else
                Return False
        End Select
    End Function

End Class
