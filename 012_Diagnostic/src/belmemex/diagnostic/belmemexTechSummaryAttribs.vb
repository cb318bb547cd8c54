Namespace belmemex.diagnostic
    Public Class belmemexTechSummaryAttribs
        ' This class will be used to store DockPanel class information
        ' when a DockPanel is opened we will add an instance of this class to
        ' a hash table in order to connect the dockpanel to the main control.
        ' this object should include everything in the Main Table.
        Public belmemex_as_sect_id As String

        Public rstat_type_code As String
        Public belmemex_as_type_name As String
        Public belmemex_tech_class_id As String
        Public belmemex_class_name As String
        Public belmemex_as_sect_name As String
        Public test_type_id As String
        Public test_name As String
        ''' <summary>
        ''' This is held as text, so sorting on it as a string puts "10" before "9" unless it is
        ''' converted first.
        ''' </summary>
        Public test_ordering_seq As String


        Public rightTabPageLoaded As Boolean
        Public spreadRef As Object

        Public dataButtonSelected As Boolean
        Public dataMethodCall As String
        ''' <summary>
        ''' This is also text and must be parsed before any counting.
        ''' </summary>
        Public numberOfTests As String

        Public testSelectionButtonSelected As String
        Public testSelectionMethodCall As String
        Public test_loc_names() As String

        Public testLocSelectedIndex As Integer


    End Class
End Namespace
