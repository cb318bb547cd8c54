Namespace belmemex.util

    ''' <summary>
    ''' Asset types; the value is the belmemex_as_type_id of the asset tables. UnKnown (0) is what
    ''' a selection without a type id gets.
    ''' </summary>
    Public Enum BelmemexAssetType
        UnKnown = 0
        ASSET_TYPE_INDUCTION_MOTOR = 1
        ASSET_TYPE_SYNCHRONOUS_MOTOR = 2
        ' The AC machine types the MTAP configuration allows (BelteDor MtapWorkflow). As with the
        ' two above, the numbers are this library's.
        InductionMotor = ASSET_TYPE_INDUCTION_MOTOR
        WoundRotor = 3
        PermanentMagnetMotor = 4
        Motor = 5
        Generator = 6
    End Enum

End Namespace
