' Carries one report session's settings between forms: saved state and file location, the action
' taken, the template choice, and the asset or asset type the report is bound to. DesignerForm
' reads isBatch, isSingleMotor and the asset fields to build its summaries and to check the main
' selection.
Namespace belmemex.report
Public Class clsReportDetails

    Public rptSaved As Boolean = False
    Public rptName As String = ""
    Public rptID As String = ""
    Public rptFileName As String = ""
    Public rptFileLocation As String = ""
    Public previewFromDesigner As Boolean = False

    Public isDesign As Boolean
    Public isPrintOnly As Boolean
    Public isSingleMotor As Boolean
    Public isBatch As Boolean
    Public TemplateID As String
    Public TemplateName As String
    Public isDefault As Boolean
    Public isDetailReport As Boolean = False
    Public rptActionTaken As rptActionType = rptActionType.Designer
    Public selectedTemplateType As TemplateTypes = TemplateTypes.none
    Enum rptActionType
        none = 0
        Designer = 1
        Designer_wNewData = 2
        PrintPreview = 3
        PrintPreview_wNewData = 4
        PrintOnly = 5
        PrintOnly_wNewData = 6
    End Enum

    Enum TemplateTypes
        none = 0
        SystemTemplates = 1
        SystemDefaultTemplates = 2
        UserDefinedTemplates = 3
    End Enum

    Public asset_segmentsite As String = ""
    Public asset_segment_uuid As String = ""
    Public asset_org_site As String = ""
    Public asset_UUID As String = ""
    Public asset_name As String = ""

    Public as_db_site As String = ""
    Public as_db_id As String = ""
    Public as_type_code As String = ""
    Public belmemex_as_type_name As String = ""
    ''' <summary>
    ''' DesignerForm treats "-1" here as accepting a current selection of any asset type.
    ''' </summary>
    Public belmemex_as_type_id As String = ""

End Class
End Namespace
