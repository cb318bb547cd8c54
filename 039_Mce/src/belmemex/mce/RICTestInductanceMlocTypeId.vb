' The ids are explicit and not sequential, so each must be kept exactly as written.
Namespace belmemex.mce
Public Enum RICTestInductanceMlocTypeId As Int32
    PhaseOneToTwo = 38
    PhaseTwoToThree = 119
    PhaseThreeToOne = 120
End Enum
End Namespace
