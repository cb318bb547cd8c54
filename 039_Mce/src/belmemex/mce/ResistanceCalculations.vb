' Corrects measured resistances to a reference temperature. Phase-to-phase results are scaled by
' (234.5 + reference)/(234.5 + ambient), and the section lookup supplies the reference. Insulation
' results to ground are scaled by 2^((ambient − 40)/10) and then rounded by magnitude. Both public
' functions write their result through ByRef arguments and return 1.
Namespace belmemex.mce
Public Class ResistanceCalculations
    Public Shared Function CalculateResPhToPhCorrected(ByRef Result As Single, ByRef CorrectedResult As Single, ByRef AmbTemp As Single, belmemex_as_section_id As Int32) As Short
        Dim WindingtempConst As Integer

        ' Sections 3, 5, 19 and 21 use 25 and every other section uses 40; for example, section 3
        ' with Result 10 at 20 °C gives 10 × 259.5/254.5 ≈ 10.196.
        WindingtempConst = CInt(GetColdWindingTemperatureConstant(belmemex_as_section_id))
        CorrectedResult = Result * ((234.5 + WindingtempConst) / (234.5 + AmbTemp))

        CalculateResPhToPhCorrected = 1
    End Function

    Private Shared Function GetColdWindingTemperatureConstant(assetSectionId As Int32) As Single
        Select Case assetSectionId

            Case 3 : Return 25
            Case 5 : Return 25
            Case 19 : Return 25
            Case 21 : Return 25
            Case Else : Return 40 'General case

        End Select

    End Function

    Public Shared Function CalculateResToGNDCorrected(ByRef Meg_Result As Single, ByRef Meg_Corrected As Single, ByRef AmbTemp As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short

        Dim values(0) As String

        If AmbTemp = 40.0 Then
            Meg_Corrected = Meg_Result
            CalculateResToGNDCorrected = 1
            Exit Function
        End If

        ' Rounds the ambient to one decimal (CInt rounds halves to even) and writes it back to the
        ' caller's AmbTemp.
        AmbTemp = AmbTemp * 10.0
        AmbTemp = CInt(AmbTemp)
        AmbTemp = AmbTemp / 10.0


        ' Doubles for each 10 °C above 40, so 100 at 30 °C becomes 50.
        Meg_Corrected = Meg_Result * (2 ^ ((AmbTemp - 40.0F) / 10.0F))
        Meg_Corrected = MegRoundOff(Meg_Corrected, IsPractice)
        CalculateResToGNDCorrected = 1

    End Function

    Private Shared Function MegRoundOff(ByRef megRext As Single, Optional ByRef IsPractice As Boolean = False) As Double

        ' Practice mode truncates to a whole number instead of using the stepped rounding.
        If IsPractice = True Then
            Return Int(megRext)
        Else
            Dim temp As Double

            temp = megRext
            ' The steps run in order, so a value rounded up into the next band is rounded again
            ' there: below 100 to 0.1, below 500 to 1, below 1000 to 10, else to 100; 1234.5 gives
            ' 1200.
            If temp < 100.0 Then
                temp = temp * 10
                temp = CInt(temp)
                temp = temp / 10
            End If
            If temp >= 100.0 And temp < 500.0 Then
                temp = CInt(temp)
            End If
            If temp >= 500.0 And temp < 1000.0 Then
                temp = temp / 10
                temp = CInt(temp)
                temp = temp * 10
            End If
            If temp >= 1000.0 Then
                temp = temp / 100
                temp = CInt(temp)
                temp = temp * 100
            End If

            Return temp
        End If
    End Function

End Class
End Namespace
