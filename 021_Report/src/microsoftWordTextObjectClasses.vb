''' <summary>
''' Plain data holders describe the images and text boxes found in a Word report template.
''' BelmeMexWordImageTag parses a pipe-delimited image tag into named fields, and getImageRefString
''' writes those fields back out. Each specialised text box class copies a subset of a
''' MicrosoftWordTextBoxObject in its constructor. The shared tag string becomes anc_type_code,
''' belmemex_ml_type_id or columnName, depending on which text box type is built. Only
''' new_text_value is left for the caller to fill.
''' </summary>
Public Class MicrosoftWordImageObject
    Public ID As String 'unique id 
    Public tag As BelmeMexWordImageTag
    Public imageInBytes As Byte()
    Public text As String
    Public image_width As String
    Public image_height As String
    Public wordDocTagStr As String
    Public image_scale_index As String

End Class
Public Class MicrosoftWordTextBoxObject
    Public asset_org_site As String
    Public asset_UUID As String
    Public as_db_site As String
    Public as_db_id As String
    Public as_type_code As String
    Public gmt_event As String
    Public use_last_test_date As Integer
    Public ID As String 'unique id
    ''' <summary>
    ''' Selects the branch ReportImageLoader.LoadTextBoxData uses to produce the text for this box.
    ''' </summary>
    Public text_box_type As textFieldType
    Public tag As String
    Public currrent_text_value As String
    Public new_text_value As String
    Public num_or_char As String
    Public test_type_id As Integer
    Public belmemex_as_sect_id As String

End Class
Public Class MicrosoftWordNPTextBoxObject
    Public ID As String
    Public anc_type_code As String
    Public num_or_char As numCharType
    Public new_text_value As String
    Public Sub New(ByVal TBO As MicrosoftWordTextBoxObject)
        ID = TBO.ID
        anc_type_code = TBO.tag
        num_or_char = TBO.num_or_char
    End Sub
End Class
Public Class MicrosoftWordTestTextBoxObject
    Public ID As String
    Public test_type_id As Integer
    Public belmemex_as_sect_id As String
    Public belmemex_ml_type_id As String
    Public new_text_value As String
    Public Sub New(ByVal TBO As MicrosoftWordTextBoxObject)
        ID = TBO.ID
        belmemex_ml_type_id = TBO.tag
        belmemex_as_sect_id = TBO.belmemex_as_sect_id
        test_type_id = TBO.test_type_id
    End Sub
End Class
Public Class MicrosoftWordAgentTextBoxObject
    Public ID As String
    Public columnName As String
    Public new_text_value As String
    Public Sub New(ByVal TBO As MicrosoftWordTextBoxObject)
        ID = TBO.ID
        columnName = TBO.tag
    End Sub
End Class

Public Class BelmeMexWordImageTag
    Public asset_org_site As String
    Public asset_UUID As String
    Public gmt_event As String
    Public belmemex_as_test_type As String
    Public belmemex_as_sect_id As String
    Public object_name As String
    Public object_id As String
    Public component_id As techClass
    Public use_last_test_date As Integer
    Public test_name As String
    Public section_name As String
    Public image_width As String
    Public image_height As String
    Public image_scale_index As String
    ''' <summary>
    ''' The constructor overwrites this default with "-2" before parsing, so a built tag carries
    ''' "-1" only when the tag string's ninth part says so.
    ''' </summary>
    Public visible_legend_settings As String = "-1"
    Public Enum techClass
        MCE = 1
        EMAX = 2
    End Enum
    Public Sub New(ByVal wordDocTagString As String, Optional ByVal imageWidth As String = "", Optional ByVal imageHeight As String = "")
        ' Split on "|", a tag such as "a|b|c|d|1|0|T|S" gives 8 parts, and a 10-part tag adds the
        ' legend option and the scale index; a string with no pipe gives 1 part and falls to the
        ' defaults below.
        Dim wordTagSubstrings As String() = wordDocTagString.Split("|")
        ' "-2" marks values absent from the tag string; setChartVisibleLegendBasedOnImageTag
        ' leaves the chart unchanged for that value.
        image_scale_index = "-2"
        visible_legend_settings = "-2"
        If wordTagSubstrings.Length = 8 Or wordTagSubstrings.Length = 10 Then
            belmemex_as_test_type = wordTagSubstrings(0)
            belmemex_as_sect_id = wordTagSubstrings(1)
            object_name = wordTagSubstrings(2)
            object_id = wordTagSubstrings(3)
            ' The part is expected as the numeric enum code, for example "2" gives EMAX; a part
            ' that does not convert throws out of the constructor, since nothing here catches it.
            component_id = CType(wordTagSubstrings(4), BelmeMexWordImageTag.techClass)
            use_last_test_date = wordTagSubstrings(5)
            test_name = wordTagSubstrings(6)
            section_name = wordTagSubstrings(7)
            If wordTagSubstrings.Length = 10 Then
                visible_legend_settings = wordTagSubstrings(8)
                image_scale_index = wordTagSubstrings(9)
            End If
        Else
            ' Tags of any other length get empty text, MCE and use_last_test_date 1, while the
            ' legend and scale values keep "-2".
            belmemex_as_test_type = ""
            belmemex_as_sect_id = ""
            object_name = ""
            object_id = ""
            component_id = BelmeMexWordImageTag.techClass.MCE
            use_last_test_date = 1
            test_name = ""
            section_name = ""
        End If
        ' Width and height are set only when passed, otherwise they stay Nothing.
        If Not imageWidth = "" Then image_width = imageWidth
        If Not imageHeight = "" Then image_height = imageHeight
    End Sub
    Public Function getImageRefString() As String
        ' Always writes 10 parts, with the enum as its number, so an 8-part tag comes back as 10
        ' parts ending in "|-2|-2", and parsing that string again restores the same field values.
        Return belmemex_as_test_type & "|" & belmemex_as_sect_id & "|" & object_name & "|" & object_id & "|" & component_id & "|" & use_last_test_date & "|" & test_name & "|" & section_name & "|" & visible_legend_settings & "|" & image_scale_index
    End Function
End Class
