''' <summary>
''' Numeric codes 1 through 12 naming the kinds of message handled.
''' </summary>
Public Enum messageTypes
    Diagnostic = 1
    AlarmDetection = 2
    FaultDetection = 3
    FaultReport = 4
    RepairReport = 5
    WarningLevelsChange = 6
    HealthLevelChange = 7
    PreTest = 8
    AssetSchedule = 9
    SegmentSchedule = 10
    ScheduleAudit = 11
    EACEventMessages = 12
End Enum
