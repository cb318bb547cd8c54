' Holds one record that pairs an anc-side item (site, id, type code) with an eu-side item, and
' names a field and whether its data is character or numeric; the constructor leaves data_value
' unset.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.Data.OleDb
Imports Util.MiscFuncs

Public Class missingNumCharEntry
    Public anc_db_site As String
    Public anc_db_id As Integer
    Public anc_type_code As Integer
    Public eu_db_site As String
    Public eu_db_id As Integer
    Public eu_type_code As Integer
    Public is_char_data As Boolean
    Public field_name As String
    Public data_value As String

    ''' <summary>
    ''' Both ids arrive as strings and CInt converts them, so non-numeric text throws and "7.5"
    ''' rounds to 8.
    ''' </summary>
    Public Sub New(ByVal anc_db_site As String, ByVal anc_db_id As String, ByVal anc_type_code As Integer, ByVal eu_db_site As String, ByVal eu_db_id As String, ByVal eu_type_code As Integer, ByVal field_name As String, ByVal is_char_data As Boolean)
        Me.anc_db_site = anc_db_site
        Me.anc_db_id = CInt(anc_db_id)
        Me.anc_type_code = anc_type_code
        Me.eu_db_site = eu_db_site
        Me.eu_db_id = CInt(eu_db_id)
        Me.eu_type_code = eu_type_code
        Me.field_name = field_name
        Me.is_char_data = is_char_data
    End Sub
End Class
