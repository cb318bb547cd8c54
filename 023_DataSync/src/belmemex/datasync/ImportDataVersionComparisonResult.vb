' Result of comparing an intended data version with the system's version.
Namespace belmemex.datasync
Public Enum ImportDataVersionComparisonResult
    VersionsAreTheSame
    IntendedVersionIsNewerThanSystemVersion
    SystemVersionIsNewerThanIntendedVersion
End Enum
End Namespace
