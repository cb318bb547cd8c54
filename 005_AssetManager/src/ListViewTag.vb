''' <summary>
''' Represents the properties saved in the .tag property for items in the listview box.
''' </summary>
''' <remarks></remarks>
Public Structure ListViewTag
    Public key As String
    Public belmemex_eu_name As String
    ''' <summary>
    ''' The section id is held as text, like the other fields.
    ''' </summary>
    Public belmemex_as_sect_id As String
End Structure
