''' <summary>
''' Declares FormSimpleSearch with no members here, beside UserTemplateList, a record of template
''' fields held as plain strings.
''' </summary>
Class FormSimpleSearch

End Class

    Friend Class UserTemplateList
        Public TextVal As String
        ''' <summary>
        ''' Text has no checks of its own: it reads and writes the public TextVal field directly, so
        ''' a change made through either one shows in the other.
        ''' </summary>
        Property Text() As String
            Get
                Return TextVal
            End Get
            Set(ByVal Value As String)
                TextVal = Value
            End Set
        End Property
        Public user_g_aa_id As String
        Public tmp_name As String
        Public belmemex_asset_type As String
        Public user_defined As String
        Public tmp_id As String
        Public agent_name As String
        Public date_created As String
        Public gmt_last_updated As String
        Public rstat_type_code As String
        Public as_db_site As String
        Public as_db_id As String
        Public as_type_code As String
        Public lc_aa_tmp_id As String
    End Class
