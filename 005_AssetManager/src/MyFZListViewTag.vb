''' <summary>
''' Both fields are strings, so a numeric zone id is stored as text.
''' </summary>
Public Structure MyFZListViewTag
    ''' <summary>
    ''' Represents the properties saved in the .tag property for items of the Fault Zone Creation listview.
    ''' </summary>
    Public faultzone_id As String
    Public name As String
End Structure
