Namespace belmemex.util.selection

    ''' <summary>
    ''' What the program has selected and set up for this session: the agent and their rights,
    ''' the application mode, the selected site, segment, asset and test, the tester, and the
    ''' database and version facts the start-up found.
    ''' </summary>
    Public Class ActiveSelection
        Public agent As New Agent
        Public agentrights As New AgentRights
        Public appMode As AppMode
        Public appModeText As String = ""
        Public asset As New Asset
        Public site As New Site
        Public segment As New Segment
        Public test As New Test
        Public testHistory As New TestHistory
        ''' <summary>The assets list (getAssetsList) of the asset in use.</summary>
        Public assetsList As DataSet
        Public hardware As New Hardware
        Public TimeZone As New TimeZone
        Public DateTimeFormat As New DateTimeFormat

        Public NodeType As String = ""
        Public historian As New Historian
        Public EAC As New Eac
        Public reportitems_dragdrop As New ReportItemsDragDrop
        ' The assets chosen in multi-select mode (one row per asset), and the asset list of the active asset.
        Public UIMultiSelectionDataSet As DataSet = NewMultiSelectionDataSet()
        Public EnterpriseID As String = ""
        Public UISelectionMode As Integer

        Public ReadOnly Property isSingleSelectMode As Boolean
            Get
                Return Not isMultiSelectMode
            End Get
        End Property

        Public Sub setMultiSelectMode()
            isMultiSelectMode = True
            UISelectionMode = enumarationSelectionMode.multi_selection
        End Sub

        Public Sub setSingleSelectMode()
            isMultiSelectMode = False
            UISelectionMode = enumarationSelectionMode.single_selection
        End Sub

        Private Shared Function NewMultiSelectionDataSet() As DataSet
            Dim ds As New DataSet("UpdateUIMultiselect")
            Dim t = ds.Tables.Add("item")
            For Each c In {"asset_org_site", "asset_UUID", "name", "lc_user_as_tag", "as_db_site", "as_db_id", "as_type_code", "belmemex_as_type_id",
                           "asset_segmentsite", "asset_segment_uuid", "ordering_seq", "lc_health_level_id", "belmemex_health_name", "lc_color_code",
                           "lc_aa_tmp_id", "lc_aa_local_as", "lc_model_created", "circuit", "watch_list_id"}
                t.Columns.Add(c, GetType(String))
            Next
            Return ds
        End Function
        Public isMultiSelectMode As Boolean
        Public isPractice As Byte
        Public isValidation As Boolean
        Public isEACEnabled As Boolean
        Public sessionID As String = ""
        Public BasePath As String = ""
        Public calPath As String = ""
        Public WSHTTPAddress As String = ""
        Public LOGIN_AUTHENTICATION_MODE As Integer

        Public CurrentDBVersion As String = ""
        Public DBVersion As String = ""
        Public MinimumSupportedDBVersion As String = ""
        Public MinimumSupportedMCEGoldVersion As String = ""
        Public RequiredServerVersion As String = ""
        Public spVersion As String = ""
        Public srVersion As String = ""

        Public TechComponent As New DataSet
        Public AppSecurity As DataSet
        Public belmemexLogonSiteList As DataSet
        Public dsServerProbes As DataSet
        Public MCEGoldPasswordReq As passwordRequirements
        Public actualLogFileTime As String = ""
        Public eacOnPremEndDate As DateTime

        ''' <summary>
        ''' Time left until eacOnPremEndDate (end of that day): whole days, the hours past those
        ''' days, and all hours as a positive number. Negative when the date has passed.
        ''' </summary>
        Public Sub getOnPremSubscriptionDaysLeft(ByRef days_left As Integer, ByRef hours_left As Integer, ByRef hours_abs As Integer)
            Dim remaining As TimeSpan = eacOnPremEndDate.Date.AddDays(1) - DateTime.Now
            days_left = CInt(Math.Truncate(remaining.TotalDays))
            hours_left = remaining.Hours
            hours_abs = CInt(Math.Abs(Math.Truncate(remaining.TotalHours)))
        End Sub

        ''' <summary>How many selected assets the summary reports hand the data layer in one call.</summary>
        Public pdoDSCallSize As Integer = 100
        ''' <summary>The run log's file name the tester component gave the test that started last.</summary>
        Public initialLogFileName As String = ""
    End Class

End Namespace
