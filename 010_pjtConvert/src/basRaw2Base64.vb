' Turns raw measurement data, from a DataSet or a supplied Double array, into one byte array per
' measurement location, stored in the elements of strAryMlocs. Data flows through three steps.
' First, Raw2Array unpacks little-endian signed 16-bit words from the OLE_RAW_DATA column, and
' CalStartup can join those words into 32-bit floats. Next, sortArray splits the interleaved
' stream into a [location, sample] matrix. Last, array2byteArray writes each location's row as
' 4-byte single-precision values through NumberToieee. The number of locations comes from
' UBound(strAryMlocs), and each producer sizes its array so UBound equals the count of values,
' which sortArray relies on.
Imports Microsoft.VisualBasic.ControlChars
Imports pjtConvert.mGlobal
Module basRaw2Base64

    ''' <summary>
    ''' With isDouble True the first row's OLE_RAW_DATA blob is decoded. Otherwise column 0 of every
    ''' row is one value, or with RIC True columns 0 to 4 of each row become five locations
    ''' directly, so strAryMlocs then needs at least five elements.
    ''' </summary>
    Sub Raw2Base64(ByRef ds As DataSet, ByRef strAryMlocs() As Object, ByRef isDouble As Boolean, ByRef RIC As Boolean)
        Dim iaryRawData() As Double = New Double() {1}
        Dim laryMlocs(0, 0) As Double
        Dim intMlocs As Short

        intMlocs = UBound(strAryMlocs)
        If isDouble = True Then
            Raw2Array(ds, iaryRawData)
            sortArray(intMlocs, iaryRawData, laryMlocs)

        Else
            ' The upper bound equals the row count, leaving one spare slot, so UBound gives
            ' sortArray the number of values.
            ReDim iaryRawData(ds.Tables(0).Rows.Count)
            'MODIFIED ON FEB 24 2003
            If RIC = False Then
                Dim row As DataRow
                Dim i As Integer = 0
                For Each row In ds.Tables(0).Rows
                    iaryRawData(i) = row.Item(0)
                    i = i + 1
                Next
                sortArray(intMlocs, iaryRawData, laryMlocs)
            Else
                ' Five rows, one per column, and one column per DataRow; intMlocs is not used on
                ' this path.
                ReDim laryMlocs(4, ds.Tables(0).Rows.Count - 1)
                Dim row As DataRow
                Dim i As Integer = 0
                For Each row In ds.Tables(0).Rows
                    laryMlocs(0, i) = row.Item(0)
                    laryMlocs(1, i) = row.Item(1)
                    laryMlocs(2, i) = row.Item(2)
                    laryMlocs(3, i) = row.Item(3)
                    laryMlocs(4, i) = row.Item(4)
                    i = i + 1
                Next
            End If
            ' Lets the form process pending messages during a long load.
            System.Windows.Forms.Application.DoEvents()

        End If
        'MODIFIED ON FEB 24 2003
        array2byteArray(laryMlocs, strAryMlocs)


    End Sub
    Sub Raw2Base64(ByRef iaryRawData() As Double, ByRef strAryMlocs() As Object)
        Dim laryMlocs(0, 0) As Double, sMeasLocs As Short

        sMeasLocs = UBound(strAryMlocs)
        sortArray(sMeasLocs, iaryRawData, laryMlocs)
        array2byteArray(laryMlocs, strAryMlocs)

    End Sub


    ''' <summary>
    ''' Only the isDouble path converts data; when isDouble is False laryMlocs keeps its single zero
    ''' element, so only strAryMlocs(0) is written.
    ''' </summary>
    Sub Raw2Base64Demod(ByRef ds As DataSet, ByRef strAryMlocs() As Object, ByRef isDouble As Boolean, ByRef RIC As Boolean)
        Dim iRawData() As Double = New Double() {1}
        Dim sData() As Double = New Double() {1}
        Dim laryMlocs(0, 0) As Double, intMlocs As Short

        intMlocs = UBound(strAryMlocs)
        If isDouble = True Then

            Raw2Array(ds, iRawData)
            ' CalStartup joins each pair of 16-bit words into one Single, halving the value count
            ' before deinterleaving.
            CalStartup(iRawData, sData)
            sortArray(intMlocs, sData, laryMlocs)
        End If
        array2byteArray(laryMlocs, strAryMlocs)


    End Sub


    ''' <summary>
    ''' Reads only the first row. Each sample is two bytes, low byte first, read as signed 16-bit;
    ''' bytes &amp;HFE,&amp;HFF give 255*256+254 = 65534, which becomes -2. Returns the sample
    ''' count, which is also the array's upper bound, leaving one trailing zero.
    ''' </summary>
    Function Raw2Array(ByVal dsRecord As DataSet, ByRef iaryRawData() As Double) As Integer
        Dim count As Integer
        Dim itir As Integer
        itir = 0
        Dim i As Integer
        Dim itd As Short, itc As Short

        count = dsRecord.Tables(0).Rows(0)("ole_raw_data").length
        ReDim iaryRawData(count / 2)
        i = count / 2
        While (itir < count)
            itc = (dsRecord.Tables(0).Rows(0).Item("OLE_RAW_DATA"))(itir)
            itd = (dsRecord.Tables(0).Rows(0).Item("OLE_RAW_DATA"))(itir + 1)
            Dim tstr As Integer
            tstr = (itd * 256) + itc
            ' Two's complement: values from 32768 upward wrap to negatives.
            If tstr >= 32768 Then
                tstr = tstr - 65536
            End If
            iaryRawData(itir / 2) = tstr
            itir = itir + 2
            System.Windows.Forms.Application.DoEvents()

        End While


        Raw2Array = i
    End Function
    ''' <summary>
    ''' iMeasLocs is the last location index, so values arrive in frames of iMeasLocs+1. Example: 3
    ''' locations and UBound 12 give columns 0 to 3, and ib runs 0, 3, 6, 9, filling four samples
    ''' per location. Only 1, 3 or 6 locations are filled; any other count leaves the zeroed matrix.
    ''' </summary>
    Sub sortArray(ByRef iMeasLocs As Short, ByRef iaryRawData() As Double, ByRef iaryMlocs(,) As Double)
        ReDim iaryMlocs(iMeasLocs, (UBound(iaryRawData) / (iMeasLocs + 1)) - 1)
        Dim ic, id, ie, jc, jd, je As Integer
        Select Case iMeasLocs + 1
            Case 1
                For ib As Integer = 0 To UBound(iaryRawData) - 1 Step iMeasLocs + 1
                    iaryMlocs(0, ic) = iaryRawData(ib)
                    ic = ic + 1
                Next
            Case 3
                For ib As Integer = 0 To UBound(iaryRawData) - 1 Step iMeasLocs + 1
                    iaryMlocs(0, id) = iaryRawData(ib)
                    iaryMlocs(1, jc) = iaryRawData(ib + 1)
                    iaryMlocs(2, je) = iaryRawData(ib + 2)
                    id = id + 1
                    jc = jc + 1
                    je = je + 1
                Next
            Case 6
                For ib As Integer = 0 To UBound(iaryRawData) - 1 Step iMeasLocs + 1
                    iaryMlocs(0, ic) = iaryRawData(ib)
                    iaryMlocs(1, id) = iaryRawData(ib + 1)
                    iaryMlocs(2, ie) = iaryRawData(ib + 2)
                    iaryMlocs(3, jc) = iaryRawData(ib + 3)
                    iaryMlocs(4, jd) = iaryRawData(ib + 4)
                    iaryMlocs(5, je) = iaryRawData(ib + 5)
                    ic = ic + 1
                    id = id + 1
                    ie = ie + 1
                    jc = jc + 1
                    jd = jd + 1
                    je = je + 1
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Each location row i becomes one byte array with four bytes per sample, plus one trailing
    ''' byte, stored in strAryMlocs(i).
    ''' </summary>
    Sub array2byteArray(ByRef laryMlocs(,) As Double, ByRef strAryMlocs() As Object)
        Dim itmpbase(3) As Byte
        Dim ifln(4 * (UBound(laryMlocs, 2) + 1)) As Byte
        Dim ieflh As Integer
        Dim i As Integer
        Dim j As Integer
        For i = 0 To UBound(laryMlocs, 1)
            For j = 0 To UBound(laryMlocs, 2)
                NumberToieee(laryMlocs(i, j), itmpbase)
                ifln(ieflh) = itmpbase(0)
                ifln(ieflh + 1) = itmpbase(1)
                ifln(ieflh + 2) = itmpbase(2)
                ifln(ieflh + 3) = itmpbase(3)
                ieflh = ieflh + 4
                System.Windows.Forms.Application.DoEvents()
            Next j
            strAryMlocs(i) = ifln
            ' A new array is needed because strAryMlocs(i) now holds a reference to the previous
            ' one; refilling it would overwrite that location's bytes.
            ReDim ifln(4 * (UBound(laryMlocs, 2) + 1))
            ieflh = 0
        Next i

    End Sub
    ''' <summary>
    ''' Builds the single-precision bit pattern by hand: the magnitude is scaled into [1,2) while
    ''' the biased exponent, starting at 127, is adjusted, then exponent and mantissa bits are
    ''' packed into an Integer. Example: 1.0 gives 127*2^23 = &amp;H3F800000, output as bytes 00,
    ''' 00, 80, 3F.
    ''' </summary>
    Sub NumberToieee(ByRef myval As Object, ByRef tmpBytes() As Byte)
        Dim sign As Integer, exponent As Integer, fraction As Integer
        Dim value1 As Double, bString As String, i As Short, j As Short

        If myval = 0 Then
            tmpBytes(0) = 0
            tmpBytes(1) = 0
            tmpBytes(2) = 0
            tmpBytes(3) = 0
        Else
            value1 = myval
            If value1 < 0 Then
                sign = 1
                value1 = Math.Abs(value1)
            Else
                sign = 0
            End If
            exponent = 127
            If value1 < 1 Then
                Do While value1 < 1
                    value1 = value1 * 2
                    exponent = exponent - 1
                Loop
            Else
                Do While value1 >= 2
                    value1 = value1 / 2
                    exponent = exponent + 1
                Loop
            End If
            value1 = value1 - 1
            fraction = exponent * (2 ^ 23) + value1 * (2 ^ 23)
            If sign Then
                ' Adding -2^31 sets the top sign bit in two's complement, so -1.0 gives
                ' &HBF800000.
                fraction = -2 ^ 31 + fraction
            End If
            bString = Hex(fraction)
            j = 0
            i = 7
            ' Hex pairs are taken from the right end, at positions 7, 5, 3, 1, so the least
            ' significant byte comes first.
            Do While i >= 0
                tmpBytes(j) = CShort("&h" & _
                              Mid$(bString, i, 2))
                j = j + 1
                i = i - 2
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Each pair of raw words forms one 32-bit pattern, the first word being the low half and the
    ''' second the high half. sData gets an upper bound of inum, so UBound again equals the number
    ''' of results.
    ''' </summary>
    Sub CalStartup(ByRef iRawData() As Double, ByRef sData() As Double)
        Dim iFrac As Integer, iExp As Integer, iTotA As Single, iPtr As Short, bFrac As Boolean, iexpp, ifrpp As Integer
        Dim inum As Short
        inum = UBound(iRawData) / 2
        ReDim sData(inum)
        For iPtr = 0 To inum - 1
            bFrac = False 'init the bfrac flag
            If iRawData(iPtr * 2) < 0 Then
                ' A negative low word is lifted by 2^16 back to its unsigned 0 to 65535 value.
                iFrac = iRawData(iPtr * 2) + (2 ^ 15) + (2 ^ 15)
            Else
                iFrac = iRawData(iPtr * 2)
            End If
            If iRawData(iPtr * 2 + 1) < 0 Then
                ' Only 2^15 is added, which clears the sign bit; bFrac remembers it so the
                ' combined value stays inside Integer range.
                iExp = iRawData(iPtr * 2 + 1) + (2 ^ 15)
                bFrac = True
            Else
                iExp = iRawData(iPtr * 2 + 1)
            End If
            iexpp = iExp
            ifrpp = iFrac
            iExp = iExp * (2 ^ 16)
            iExp = iExp + iFrac 'Add in the fraction
            If bFrac Then 'if our iexp is negative
                ' Subtracting 2^31 restores the sign bit; building the value with that bit already
                ' set would overflow Integer.
                iExp = iExp - (2 ^ 31) 'adjust
            End If
            Call CopyMemory(iTotA, iExp, 4) 'change it over to a single
            sData(iPtr) = iTotA
        Next iPtr
        Call CopyMemory(iTotA, 0, 4)

    End Sub

End Module
