' Names the three fault-zone display elements, numbered 0 to 2.
Namespace belmemex.diagnostic
    Public Enum faultZoneMessageList
        descriptionLabel
        faultZoneLabel
        faultZoneDescriptionTextBox
    End Enum
End Namespace
