' Holds one set of analysis results as a single array of doubles and exposes each slot as a named
' property, plus a few lookups into a separately assigned asset summary DataSet. The number after
' the last underscore in each indexed property's name is the array slot it reads and writes, and
' slots run from 0 to 113, so the array must have at least 114 elements before every property can
' be used. The NP functions depend only on AssetSummary, and the indexed properties and
' currentzero depend only on ResultsArray, so either part works without the other being set.
' Nothing here computes averages, totals or imbalances; every stored value comes from whoever
' fills the array.
Namespace emax
''' <summary>
''' No constructor is declared, so a new instance starts with both ResultsArray and AssetSummary as
''' Nothing until a caller assigns them.
''' </summary>
Public Class ClsVariableType
    ''' <summary>
    ''' Backing store behind every indexed property; while it is Nothing, any indexed getter or
    ''' setter throws NullReferenceException.
    ''' </summary>
    Private _ResultsArray() As Double
    ''' <summary>
    ''' The setter keeps the caller's array reference rather than copying it and checks no length,
    ''' so writes through the named properties change the caller's array and later changes by the
    ''' caller show up here.
    ''' </summary>
    Public Property ResultsArray() As Double()
        Get
            Return _ResultsArray
        End Get
        Set(ByVal value As Double())
            _ResultsArray = value
        End Set
    End Property

    'Added for NP functionality
    Public AssetSummary As DataSet

    'Added for NP functionality
    Function NPBars() As Single
        ' AssetSummary must be assigned and hold a table named q_belmemex_as_sum, or this line
        ' throws. Every NP function uses the same fixed site and id pair and changes only the type
        ' id, here 4. Only the first matching row is read; any further matches are ignored.
        Dim drvArr() As DataRow = AssetSummary.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' and eu_db_id = '0' and belmemex_as_nc_type_id = '4'")
        ' An empty match returns 0, so a caller cannot tell a missing row from a stored value of
        ' zero.
        If drvArr.Length > 0 Then
            ' A null cell also yields 0, because converting DBNull to Single would throw.
            If drvArr(0)("data_value") IsNot System.DBNull.Value Then
                ' The cell comes back as Object and is converted to Single on return, so a
                ' non-numeric value throws InvalidCastException instead of yielding 0.
                Return drvArr(0)("data_value")
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function
    'Added for NP functionality
    Function NPSpeed() As Single
        ' Same lookup as NPBars with type id 13; an unset AssetSummary or a missing table still
        ' throws here, because only the no-row and null-value cases fall back to 0.
        Dim drvArr() As DataRow = AssetSummary.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' and eu_db_id = '0' and belmemex_as_nc_type_id = '13'")
        If drvArr.Length > 0 Then
            If drvArr(0)("data_value") IsNot System.DBNull.Value Then
                Return drvArr(0)("data_value")
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function
    'Added for NP functionality
    Function NPFLA() As Single
        ' Same filter with type id 10; the fallback rules match NPBars exactly.
        Dim drvArr() As DataRow = AssetSummary.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' and eu_db_id = '0' and belmemex_as_nc_type_id = '10'")
        If drvArr.Length > 0 Then
            If drvArr(0)("data_value") IsNot System.DBNull.Value Then
                Return drvArr(0)("data_value")
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function
    'Added for NP functionality
    Function NPVLT() As Single
        ' Type id 9 under the same fixed site and id filter.
        Dim drvArr() As DataRow = AssetSummary.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' and eu_db_id = '0' and belmemex_as_nc_type_id = '9'")
        If drvArr.Length > 0 Then
            If drvArr(0)("data_value") IsNot System.DBNull.Value Then
                Return drvArr(0)("data_value")
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function
    'Added for NP functionality
    Function NPPF() As Single
        ' Type id 6 under the same filter; the result is returned as stored, with no range check.
        Dim drvArr() As DataRow = AssetSummary.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' and eu_db_id = '0' and belmemex_as_nc_type_id = '6'")
        If drvArr.Length > 0 Then
            If drvArr(0)("data_value") IsNot System.DBNull.Value Then
                Return drvArr(0)("data_value")
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function
    'Added for NP functionality
    Function NPHP() As Single
        ' Type id 8 under the same filter, the last of the six NP lookups.
        Dim drvArr() As DataRow = AssetSummary.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' and eu_db_id = '0' and belmemex_as_nc_type_id = '8'")
        If drvArr.Length > 0 Then
            If drvArr(0)("data_value") IsNot System.DBNull.Value Then
                Return drvArr(0)("data_value")
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    'Added for NP functionality
    Function currentzero() As Single
        ' Both factors pass through the Single getters, so slots 56 and 43 are each narrowed
        ' before the multiply, and the array needs at least 57 elements; for example, 0.02 in slot
        ' 56 and 50 in slot 43 give 1.0.
        Return CurrentZero_56 * CurrentFundRMSavg_43
    End Function

    ' public property definitions

    Property VoltLtLFundRMS1_0() As Single
        Get
            ' Getters typed Single narrow the stored Double with CSng, keeping about seven
            ' significant digits, so 230.123456789 placed in slot 0 reads back as about 230.1235.
            Return CSng(ResultsArray(0))
        End Get
        Set(ByVal value As Single)
            ' Widening a Single to Double is exact, so a value written through this setter reads
            ' back unchanged; precision is lost only for values put into the array directly.
            ResultsArray(0) = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike its neighbours, this property is typed Double and returns the slot without CSng,
    ''' keeping full precision; the per-phase TotRMS slots 5, 9, 18, 22, 26, 32, 36 and 40 do the
    ''' same, while the averages at 44, 102 and 104 are Single.
    ''' </summary>
    Property VoltLtLTotRMS1_1() As Double
        Get
            Return ResultsArray(1)
        End Get
        Set(ByVal value As Double)
            ' The Double setter stores the value as given, so a read returns exactly what was
            ' written.
            ResultsArray(1) = value
        End Set
    End Property

    ''' <summary>
    ''' Per-phase values come in groups of four in the order FundRMS, TotRMS, Crest, THD, so field k
    ''' of phase p sits at 4*(p-1)+k; phase 2 Crest is 4+2 = 6.
    ''' </summary>
    Property VoltLtLCrest1_2() As Single
        Get
            Return CSng(ResultsArray(2))
        End Get
        Set(ByVal value As Single)
            ResultsArray(2) = value
        End Set
    End Property

    Property VoltLtLTHD1_3() As Single
        Get
            Return CSng(ResultsArray(3))
        End Get
        Set(ByVal value As Single)
            ResultsArray(3) = value
        End Set
    End Property

    ''' <summary>
    ''' Phase 2's group begins here at slot 4, right after phase 1's THD at 3.
    ''' </summary>
    Property VoltLtLFundRMS2_4() As Single
        Get
            Return CSng(ResultsArray(4))
        End Get
        Set(ByVal value As Single)
            ResultsArray(4) = value
        End Set
    End Property

    Property VoltLtLTotRMS2_5() As Double
        Get
            Return ResultsArray(5)
        End Get
        Set(ByVal value As Double)
            ResultsArray(5) = value
        End Set
    End Property

    Property VoltLtLCrest2_6() As Single
        Get
            Return CSng(ResultsArray(6))
        End Get
        Set(ByVal value As Single)
            ResultsArray(6) = value
        End Set
    End Property

    Property VoltLtLTHD2_7() As Single
        Get
            Return CSng(ResultsArray(7))
        End Get
        Set(ByVal value As Single)
            ResultsArray(7) = value
        End Set
    End Property

    ''' <summary>
    ''' Phase 3's group spans slots 8 to 11.
    ''' </summary>
    Property VoltLtLFundRMS3_8() As Single
        Get
            Return CSng(ResultsArray(8))
        End Get
        Set(ByVal value As Single)
            ResultsArray(8) = value
        End Set
    End Property

    Property VoltLtLTotRMS3_9() As Double
        Get
            Return ResultsArray(9)
        End Get
        Set(ByVal value As Double)
            ResultsArray(9) = value
        End Set
    End Property

    Property VoltLtLCrest3_10() As Single
        Get
            Return CSng(ResultsArray(10))
        End Get
        Set(ByVal value As Single)
            ResultsArray(10) = value
        End Set
    End Property

    Property VoltLtLTHD3_11() As Single
        Get
            Return CSng(ResultsArray(11))
        End Get
        Set(ByVal value As Single)
            ResultsArray(11) = value
        End Set
    End Property

    ''' <summary>
    ''' The average and imbalance at 12 and 13 are plain stored slots; nothing derives them from
    ''' slots 0, 4 and 8, so a caller that updates a phase must also update these.
    ''' </summary>
    Property VoltLtLFundRMSavg_12() As Single
        Get
            Return CSng(ResultsArray(12))
        End Get
        Set(ByVal value As Single)
            ResultsArray(12) = value
        End Set
    End Property

    Property VoltLtLFundRMSImbal_13() As Single
        Get
            Return CSng(ResultsArray(13))
        End Get
        Set(ByVal value As Single)
            ResultsArray(13) = value
        End Set
    End Property

    ''' <summary>
    ''' Slots 14 to 16 are standalone values with no neighbouring per-phase slots.
    ''' </summary>
    Property HarmonicVoltageFactor_14() As Single
        Get
            Return CSng(ResultsArray(14))
        End Get
        Set(ByVal value As Single)
            ResultsArray(14) = value
        End Set
    End Property

    Property VoltUnbalDeratFact_15() As Single
        Get
            Return CSng(ResultsArray(15))
        End Get
        Set(ByVal value As Single)
            ResultsArray(15) = value
        End Set
    End Property

    Property HarmonicDeratingFactor_16() As Single
        Get
            Return CSng(ResultsArray(16))
        End Get
        Set(ByVal value As Single)
            ResultsArray(16) = value
        End Set
    End Property

    ''' <summary>
    ''' The line-to-neutral block 17 to 30 repeats the line-to-line layout shifted by 17, so
    ''' VoltLtNCrest2 is 6+17 = 23 and VoltLtNFundRMSavg is 12+17 = 29.
    ''' </summary>
    Property VoltLtNFundRMS1_17() As Single
        Get
            Return CSng(ResultsArray(17))
        End Get
        Set(ByVal value As Single)
            ResultsArray(17) = value
        End Set
    End Property

    ''' <summary>
    ''' Another of the Double-typed TotRMS slots, read without narrowing.
    ''' </summary>
    Property VoltLtNTotRMS1_18() As Double
        Get
            Return ResultsArray(18)
        End Get
        Set(ByVal value As Double)
            ResultsArray(18) = value
        End Set
    End Property

    Property VoltLtNCrest1_19() As Single
        Get
            Return CSng(ResultsArray(19))
        End Get
        Set(ByVal value As Single)
            ResultsArray(19) = value
        End Set
    End Property

    Property VoltLtNTHD1_20() As Single
        Get
            Return CSng(ResultsArray(20))
        End Get
        Set(ByVal value As Single)
            ResultsArray(20) = value
        End Set
    End Property

    Property VoltLtNFundRMS2_21() As Single
        Get
            Return CSng(ResultsArray(21))
        End Get
        Set(ByVal value As Single)
            ResultsArray(21) = value
        End Set
    End Property

    Property VoltLtNTotRMS2_22() As Double
        Get
            Return ResultsArray(22)
        End Get
        Set(ByVal value As Double)
            ResultsArray(22) = value
        End Set
    End Property

    Property VoltLtNCrest2_23() As Single
        Get
            Return CSng(ResultsArray(23))
        End Get
        Set(ByVal value As Single)
            ResultsArray(23) = value
        End Set
    End Property

    Property VoltLtNTHD2_24() As Single
        Get
            Return CSng(ResultsArray(24))
        End Get
        Set(ByVal value As Single)
            ResultsArray(24) = value
        End Set
    End Property

    ''' <summary>
    ''' Phase 3 of the line-to-neutral block starts at 8+17 = 25.
    ''' </summary>
    Property VoltLtNFundRMS3_25() As Single
        Get
            Return CSng(ResultsArray(25))
        End Get
        Set(ByVal value As Single)
            ResultsArray(25) = value
        End Set
    End Property

    Property VoltLtNTotRMS3_26() As Double
        Get
            Return ResultsArray(26)
        End Get
        Set(ByVal value As Double)
            ResultsArray(26) = value
        End Set
    End Property

    Property VoltLtNCrest3_27() As Single
        Get
            Return CSng(ResultsArray(27))
        End Get
        Set(ByVal value As Single)
            ResultsArray(27) = value
        End Set
    End Property

    Property VoltLtNTHD3_28() As Single
        Get
            Return CSng(ResultsArray(28))
        End Get
        Set(ByVal value As Single)
            ResultsArray(28) = value
        End Set
    End Property

    ''' <summary>
    ''' Slots 29 and 30 mirror 12 and 13 and, like them, are stored rather than computed.
    ''' </summary>
    Property VoltLtNFundRMSavg_29() As Single
        Get
            Return CSng(ResultsArray(29))
        End Get
        Set(ByVal value As Single)
            ResultsArray(29) = value
        End Set
    End Property

    Property VoltLtNFundRMSImbal_30() As Single
        Get
            Return CSng(ResultsArray(30))
        End Get
        Set(ByVal value As Single)
            ResultsArray(30) = value
        End Set
    End Property

    ''' <summary>
    ''' The current block uses the same four-per-phase order shifted by 31, so phase 3 THD lands at
    ''' 31+11 = 42.
    ''' </summary>
    Property CurrentFundRMS1_31() As Single
        Get
            Return CSng(ResultsArray(31))
        End Get
        Set(ByVal value As Single)
            ResultsArray(31) = value
        End Set
    End Property

    ''' <summary>
    ''' Per-phase current TotRMS slots 32, 36 and 40 are Double-typed like their voltage
    ''' counterparts.
    ''' </summary>
    Property CurrentTotRMS1_32() As Double
        Get
            Return ResultsArray(32)
        End Get
        Set(ByVal value As Double)
            ResultsArray(32) = value
        End Set
    End Property

    Property CurrentCrest1_33() As Single
        Get
            Return CSng(ResultsArray(33))
        End Get
        Set(ByVal value As Single)
            ResultsArray(33) = value
        End Set
    End Property

    Property CurrentTHD1_34() As Single
        Get
            Return CSng(ResultsArray(34))
        End Get
        Set(ByVal value As Single)
            ResultsArray(34) = value
        End Set
    End Property

    Property CurrentFundRMS2_35() As Single
        Get
            Return CSng(ResultsArray(35))
        End Get
        Set(ByVal value As Single)
            ResultsArray(35) = value
        End Set
    End Property

    Property CurrentTotRMS2_36() As Double
        Get
            Return ResultsArray(36)
        End Get
        Set(ByVal value As Double)
            ResultsArray(36) = value
        End Set
    End Property

    Property CurrentCrest2_37() As Single
        Get
            Return CSng(ResultsArray(37))
        End Get
        Set(ByVal value As Single)
            ResultsArray(37) = value
        End Set
    End Property

    Property CurrentTHD2_38() As Single
        Get
            Return CSng(ResultsArray(38))
        End Get
        Set(ByVal value As Single)
            ResultsArray(38) = value
        End Set
    End Property

    Property CurrentFundRMS3_39() As Single
        Get
            Return CSng(ResultsArray(39))
        End Get
        Set(ByVal value As Single)
            ResultsArray(39) = value
        End Set
    End Property

    Property CurrentTotRMS3_40() As Double
        Get
            Return ResultsArray(40)
        End Get
        Set(ByVal value As Double)
            ResultsArray(40) = value
        End Set
    End Property

    Property CurrentCrest3_41() As Single
        Get
            Return CSng(ResultsArray(41))
        End Get
        Set(ByVal value As Single)
            ResultsArray(41) = value
        End Set
    End Property

    Property CurrentTHD3_42() As Single
        Get
            Return CSng(ResultsArray(42))
        End Get
        Set(ByVal value As Single)
            ResultsArray(42) = value
        End Set
    End Property

    ''' <summary>
    ''' Slot 43 is one of the two factors currentzero multiplies.
    ''' </summary>
    Property CurrentFundRMSavg_43() As Single
        Get
            Return CSng(ResultsArray(43))
        End Get
        Set(ByVal value As Single)
            ResultsArray(43) = value
        End Set
    End Property

    ''' <summary>
    ''' This average is Single, unlike the per-phase current TotRMS values it sits beside.
    ''' </summary>
    Property CurrentTotRMSavg_44() As Single
        Get
            Return CSng(ResultsArray(44))
        End Get
        Set(ByVal value As Single)
            ResultsArray(44) = value
        End Set
    End Property

    ''' <summary>
    ''' Slots 45 to 47 hold three separate imbalance values; slot 106 holds a further current
    ''' imbalance far from this group.
    ''' </summary>
    Property CurrentFundRMSImbalFLA_45() As Single
        Get
            Return CSng(ResultsArray(45))
        End Get
        Set(ByVal value As Single)
            ResultsArray(45) = value
        End Set
    End Property

    Property CurrentTotRMSImbalFLA_46() As Single
        Get
            Return CSng(ResultsArray(46))
        End Get
        Set(ByVal value As Single)
            ResultsArray(46) = value
        End Set
    End Property

    Property CurrentFundRMSImbal_47() As Single
        Get
            Return CSng(ResultsArray(47))
        End Get
        Set(ByVal value As Single)
            ResultsArray(47) = value
        End Set
    End Property

    ''' <summary>
    ''' Slots 48 to 56 hold triples in the order Pos, Neg, Zero: line-to-line from 48,
    ''' line-to-neutral from 51, current from 54.
    ''' </summary>
    Property VoltLtLPos_48() As Single
        Get
            Return CSng(ResultsArray(48))
        End Get
        Set(ByVal value As Single)
            ResultsArray(48) = value
        End Set
    End Property

    Property VoltLtLNeg_49() As Single
        Get
            Return CSng(ResultsArray(49))
        End Get
        Set(ByVal value As Single)
            ResultsArray(49) = value
        End Set
    End Property

    Property VoltLtLZero_50() As Single
        Get
            Return CSng(ResultsArray(50))
        End Get
        Set(ByVal value As Single)
            ResultsArray(50) = value
        End Set
    End Property

    Property VoltLtNPos_51() As Single
        Get
            Return CSng(ResultsArray(51))
        End Get
        Set(ByVal value As Single)
            ResultsArray(51) = value
        End Set
    End Property

    Property VoltLtNNeg_52() As Single
        Get
            Return CSng(ResultsArray(52))
        End Get
        Set(ByVal value As Single)
            ResultsArray(52) = value
        End Set
    End Property

    Property VoltLtNZero_53() As Single
        Get
            Return CSng(ResultsArray(53))
        End Get
        Set(ByVal value As Single)
            ResultsArray(53) = value
        End Set
    End Property

    Property CurrentPos_54() As Single
        Get
            Return CSng(ResultsArray(54))
        End Get
        Set(ByVal value As Single)
            ResultsArray(54) = value
        End Set
    End Property

    Property CurrentNeg_55() As Single
        Get
            Return CSng(ResultsArray(55))
        End Get
        Set(ByVal value As Single)
            ResultsArray(55) = value
        End Set
    End Property

    ''' <summary>
    ''' Slot 56 is the other currentzero factor, so a 0 here makes currentzero return 0 whatever
    ''' slot 43 holds.
    ''' </summary>
    Property CurrentZero_56() As Single
        Get
            Return CSng(ResultsArray(56))
        End Get
        Set(ByVal value As Single)
            ResultsArray(56) = value
        End Set
    End Property

    ''' <summary>
    ''' The power block uses four slots per phase in the order KW, KVAR, KVA, PF starting at
    ''' 57+4*(p-1), so phase 3 PF is 57+8+3 = 68.
    ''' </summary>
    Property KW_Phase1_57() As Single
        Get
            Return CSng(ResultsArray(57))
        End Get
        Set(ByVal value As Single)
            ResultsArray(57) = value
        End Set
    End Property

    Property KVAR_Phase1_58() As Single
        Get
            Return CSng(ResultsArray(58))
        End Get
        Set(ByVal value As Single)
            ResultsArray(58) = value
        End Set
    End Property

    Property KVA_Phase1_59() As Single
        Get
            Return CSng(ResultsArray(59))
        End Get
        Set(ByVal value As Single)
            ResultsArray(59) = value
        End Set
    End Property

    ''' <summary>
    ''' PF is stored independently; the class never derives it from the KW and KVA slots, so they
    ''' can disagree if the caller sets them separately.
    ''' </summary>
    Property PF_Phase1_60() As Single
        Get
            Return CSng(ResultsArray(60))
        End Get
        Set(ByVal value As Single)
            ResultsArray(60) = value
        End Set
    End Property

    Property KW_Phase2_61() As Single
        Get
            Return CSng(ResultsArray(61))
        End Get
        Set(ByVal value As Single)
            ResultsArray(61) = value
        End Set
    End Property

    Property KVAR_Phase2_62() As Single
        Get
            Return CSng(ResultsArray(62))
        End Get
        Set(ByVal value As Single)
            ResultsArray(62) = value
        End Set
    End Property

    Property KVA_Phase2_63() As Single
        Get
            Return CSng(ResultsArray(63))
        End Get
        Set(ByVal value As Single)
            ResultsArray(63) = value
        End Set
    End Property

    Property PF_Phase2_64() As Single
        Get
            Return CSng(ResultsArray(64))
        End Get
        Set(ByVal value As Single)
            ResultsArray(64) = value
        End Set
    End Property

    Property KW_Phase3_65() As Single
        Get
            Return CSng(ResultsArray(65))
        End Get
        Set(ByVal value As Single)
            ResultsArray(65) = value
        End Set
    End Property

    Property KVAR_Phase3_66() As Single
        Get
            Return CSng(ResultsArray(66))
        End Get
        Set(ByVal value As Single)
            ResultsArray(66) = value
        End Set
    End Property

    Property KVA_Phase3_67() As Single
        Get
            Return CSng(ResultsArray(67))
        End Get
        Set(ByVal value As Single)
            ResultsArray(67) = value
        End Set
    End Property

    Property PF_Phase3_68() As Single
        Get
            Return CSng(ResultsArray(68))
        End Get
        Set(ByVal value As Single)
            ResultsArray(68) = value
        End Set
    End Property

    ''' <summary>
    ''' Totals at 69 to 71 and the average PF at 72 follow phase 3 and are stored values, not sums
    ''' of the per-phase slots.
    ''' </summary>
    Property KW_PhaseTotal_69() As Single
        Get
            Return CSng(ResultsArray(69))
        End Get
        Set(ByVal value As Single)
            ResultsArray(69) = value
        End Set
    End Property

    Property KVAR_PhaseTotal_70() As Single
        Get
            Return CSng(ResultsArray(70))
        End Get
        Set(ByVal value As Single)
            ResultsArray(70) = value
        End Set
    End Property

    Property KVA_PhaseTotal_71() As Single
        Get
            Return CSng(ResultsArray(71))
        End Get
        Set(ByVal value As Single)
            ResultsArray(71) = value
        End Set
    End Property

    Property PF_PhaseAverage_72() As Single
        Get
            Return CSng(ResultsArray(72))
        End Get
        Set(ByVal value As Single)
            ResultsArray(72) = value
        End Set
    End Property

    ''' <summary>
    ''' Slots 73 to 76 repeat the KW, KVAR, KVA, PF order for the sequence set.
    ''' </summary>
    Property KW_PowerSeq_73() As Single
        Get
            Return CSng(ResultsArray(73))
        End Get
        Set(ByVal value As Single)
            ResultsArray(73) = value
        End Set
    End Property

    Property KVAR__PowerSeq_74() As Single
        Get
            Return CSng(ResultsArray(74))
        End Get
        Set(ByVal value As Single)
            ResultsArray(74) = value
        End Set
    End Property

    Property KVA_PowerSeq_75() As Single
        Get
            Return CSng(ResultsArray(75))
        End Get
        Set(ByVal value As Single)
            ResultsArray(75) = value
        End Set
    End Property

    Property PF_PowerSeq_76() As Single
        Get
            Return CSng(ResultsArray(76))
        End Get
        Set(ByVal value As Single)
            ResultsArray(76) = value
        End Set
    End Property

    ''' <summary>
    ''' Slots 77 to 79 are standalone stored values placed between the power and impedance blocks.
    ''' </summary>
    Property ApproxEfficiency_77() As Single
        Get
            Return CSng(ResultsArray(77))
        End Get
        Set(ByVal value As Single)
            ResultsArray(77) = value
        End Set
    End Property

    Property OutputHP_78() As Single
        Get
            Return CSng(ResultsArray(78))
        End Get
        Set(ByVal value As Single)
            ResultsArray(78) = value
        End Set
    End Property

    Property OutputKW_79() As Single
        Get
            Return CSng(ResultsArray(79))
        End Get
        Set(ByVal value As Single)
            ResultsArray(79) = value
        End Set
    End Property

    ''' <summary>
    ''' Impedance uses triples per phase in the order Real, Mag, Ang starting at 80+3*(p-1); phase 2
    ''' Ang is 80+3+2 = 85.
    ''' </summary>
    Property ImpReal_Phase1_80() As Single
        Get
            Return CSng(ResultsArray(80))
        End Get
        Set(ByVal value As Single)
            ResultsArray(80) = value
        End Set
    End Property

    Property ImpMag_Phase1_81() As Single
        Get
            Return CSng(ResultsArray(81))
        End Get
        Set(ByVal value As Single)
            ResultsArray(81) = value
        End Set
    End Property

    Property ImpAng_Phase1_82() As Single
        Get
            Return CSng(ResultsArray(82))
        End Get
        Set(ByVal value As Single)
            ResultsArray(82) = value
        End Set
    End Property

    Property ImpReal_Phase2_83() As Single
        Get
            Return CSng(ResultsArray(83))
        End Get
        Set(ByVal value As Single)
            ResultsArray(83) = value
        End Set
    End Property

    Property ImpMag_Phase2_84() As Single
        Get
            Return CSng(ResultsArray(84))
        End Get
        Set(ByVal value As Single)
            ResultsArray(84) = value
        End Set
    End Property

    Property ImpAng_Phase2_85() As Single
        Get
            Return CSng(ResultsArray(85))
        End Get
        Set(ByVal value As Single)
            ResultsArray(85) = value
        End Set
    End Property

    Property ImpReal_Phase3_86() As Single
        Get
            Return CSng(ResultsArray(86))
        End Get
        Set(ByVal value As Single)
            ResultsArray(86) = value
        End Set
    End Property

    Property ImpMag_Phase3_87() As Single
        Get
            Return CSng(ResultsArray(87))
        End Get
        Set(ByVal value As Single)
            ResultsArray(87) = value
        End Set
    End Property

    Property ImpAng_Phase3_88() As Single
        Get
            Return CSng(ResultsArray(88))
        End Get
        Set(ByVal value As Single)
            ResultsArray(88) = value
        End Set
    End Property

    ''' <summary>
    ''' Slots 89 to 100 come in groups of four, SelMag, SelAng, MutMag, MutAng, for Zero at 89, Pos
    ''' at 93 and Neg at 97, so Neg MutAng is 97+3 = 100.
    ''' </summary>
    Property ImpSelMag_Zero_89() As Single
        Get
            Return CSng(ResultsArray(89))
        End Get
        Set(ByVal value As Single)
            ResultsArray(89) = value
        End Set
    End Property

    Property ImpSelAng_Zero_90() As Single
        Get
            Return CSng(ResultsArray(90))
        End Get
        Set(ByVal value As Single)
            ResultsArray(90) = value
        End Set
    End Property

    Property ImpMutMag_Zero_91() As Single
        Get
            Return CSng(ResultsArray(91))
        End Get
        Set(ByVal value As Single)
            ResultsArray(91) = value
        End Set
    End Property

    Property ImpMutAng_Zero_92() As Single
        Get
            Return CSng(ResultsArray(92))
        End Get
        Set(ByVal value As Single)
            ResultsArray(92) = value
        End Set
    End Property

    Property ImpSelMag_Pos_93() As Single
        Get
            Return CSng(ResultsArray(93))
        End Get
        Set(ByVal value As Single)
            ResultsArray(93) = value
        End Set
    End Property

    Property ImpSelAng_Pos_94() As Single
        Get
            Return CSng(ResultsArray(94))
        End Get
        Set(ByVal value As Single)
            ResultsArray(94) = value
        End Set
    End Property

    Property ImpMutMag_Pos_95() As Single
        Get
            Return CSng(ResultsArray(95))
        End Get
        Set(ByVal value As Single)
            ResultsArray(95) = value
        End Set
    End Property

    Property ImpMutAng_Pos_96() As Single
        Get
            Return CSng(ResultsArray(96))
        End Get
        Set(ByVal value As Single)
            ResultsArray(96) = value
        End Set
    End Property

    Property ImpSelMag_Neg_97() As Single
        Get
            Return CSng(ResultsArray(97))
        End Get
        Set(ByVal value As Single)
            ResultsArray(97) = value
        End Set
    End Property

    Property ImpSelAng_Neg_98() As Single
        Get
            Return CSng(ResultsArray(98))
        End Get
        Set(ByVal value As Single)
            ResultsArray(98) = value
        End Set
    End Property

    Property ImpMutMag_Neg_99() As Single
        Get
            Return CSng(ResultsArray(99))
        End Get
        Set(ByVal value As Single)
            ResultsArray(99) = value
        End Set
    End Property

    Property ImpMutAng_Neg_100() As Single
        Get
            Return CSng(ResultsArray(100))
        End Get
        Set(ByVal value As Single)
            ResultsArray(100) = value
        End Set
    End Property

    ''' <summary>
    ''' Slot 101 closes the impedance section and is a single stored value.
    ''' </summary>
    Property ImpedenceImbalance_101() As Single
        Get
            Return CSng(ResultsArray(101))
        End Get
        Set(ByVal value As Single)
            ResultsArray(101) = value
        End Set
    End Property

    ''' <summary>
    ''' The total-RMS average and imbalance for line-to-line (102, 103) and line-to-neutral (104,
    ''' 105) sit after the impedance block, away from their fundamental counterparts at 12, 13, 29
    ''' and 30, so slot order does not follow group order.
    ''' </summary>
    Property VoltLtLTotRMSavg_102() As Single
        Get
            Return CSng(ResultsArray(102))
        End Get
        Set(ByVal value As Single)
            ResultsArray(102) = value
        End Set
    End Property

    Property VoltLtLTotRMSImbal_103() As Single
        Get
            Return CSng(ResultsArray(103))
        End Get
        Set(ByVal value As Single)
            ResultsArray(103) = value
        End Set
    End Property

    Property VoltLtNTotRMSavg_104() As Single
        Get
            Return CSng(ResultsArray(104))
        End Get
        Set(ByVal value As Single)
            ResultsArray(104) = value
        End Set
    End Property

    Property VoltLtNTotRMSImbal_105() As Single
        Get
            Return CSng(ResultsArray(105))
        End Get
        Set(ByVal value As Single)
            ResultsArray(105) = value
        End Set
    End Property

    ''' <summary>
    ''' This current imbalance is stored separately from the one at slot 46; neither is derived from
    ''' the other.
    ''' </summary>
    Property CurrentTotRMSImbal_106() As Single
        Get
            Return CSng(ResultsArray(106))
        End Get
        Set(ByVal value As Single)
            ResultsArray(106) = value
        End Set
    End Property

    ''' <summary>
    ''' Slot 107 is a standalone stored value placed just before the per-phase maxima.
    ''' </summary>
    Property EstimatedTorqueOutput_107() As Single
        Get
            Return CSng(ResultsArray(107))
        End Get
        Set(ByVal value As Single)
            ResultsArray(107) = value
        End Set
    End Property

    ''' <summary>
    ''' Per-phase maxima use two runs of three: the amplitude of phase p at 107+p and its frequency
    ''' at 110+p, so phase 3 uses 110 and 113.
    ''' </summary>
    Property MaxAmp1_108() As Single
        Get
            Return CSng(ResultsArray(108))
        End Get
        Set(ByVal value As Single)
            ResultsArray(108) = value
        End Set
    End Property

    Property MaxAmp2_109() As Single
        Get
            Return CSng(ResultsArray(109))
        End Get
        Set(ByVal value As Single)
            ResultsArray(109) = value
        End Set
    End Property

    Property MaxAmp3_110() As Single
        Get
            Return CSng(ResultsArray(110))
        End Get
        Set(ByVal value As Single)
            ResultsArray(110) = value
        End Set
    End Property

    Property MaxAmpFreq1_111() As Single
        Get
            Return CSng(ResultsArray(111))
        End Get
        Set(ByVal value As Single)
            ResultsArray(111) = value
        End Set
    End Property

    Property MaxAmpFreq2_112() As Single
        Get
            Return CSng(ResultsArray(112))
        End Get
        Set(ByVal value As Single)
            ResultsArray(112) = value
        End Set
    End Property

    Property MaxAmpFreq3_113() As Single
        Get
            ' Slot 113 is the highest index used, so an array of fewer than 114 elements makes
            ' this property throw IndexOutOfRangeException while the lower slots still work.
            Return CSng(ResultsArray(113))
        End Get
        Set(ByVal value As Single)
            ResultsArray(113) = value
        End Set
    End Property
End Class
End Namespace
