Namespace Global.ZenroLin
''' <summary>
''' How IMCERun.LeadCheck measures the leads; the tester driver receives it as a Short. The
''' plain check is 0, the value the callers pass as CType(0, eLeadCheckMode), under each name that
''' the MCE parts give it.
''' </summary>
Public Enum eLeadCheckMode As Short
    NotDefined = 0
    Normal = 0
    Resistance = 0
    leadCheckNormal = 0
    LC = 0
    FirstCheck = 1
    Continued = 2
    LastCheck = 3
    LC_NO_CAL = 4
    LC_WITH_CAL = 5
    ACOnly = 6
    BothRTDs = 7
    OneRTD = 8
    OverTestVoltage = 9
    IncludeAllLeads = 10
End Enum
End Namespace
