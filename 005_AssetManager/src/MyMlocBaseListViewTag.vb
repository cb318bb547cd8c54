''' <summary>
''' The base type id is held as text and paired with its display name.
''' </summary>
Public Structure MyMlocBaseListViewTag
    ''' <summary>
    ''' Represents the properties saved in the .tag property for items of the Measurement Location Base creation listview.
    ''' </summary>
    Public belmemex_mloc_base_type_id As String
    Public name As String
End Structure
