Namespace belmemex.util

    ''' <summary>
    ''' Asset types; the value is the belmemex_as_type_id of the asset tables. UnKnown (0) is what
    ''' a selection without a type id gets.
    ''' </summary>
    Public Enum BelmemexAssetType
        UnKnown = 0
        ASSET_TYPE_INDUCTION_MOTOR = 1
        ASSET_TYPE_SYNCHRONOUS_MOTOR = 2
    End Enum

End Namespace
