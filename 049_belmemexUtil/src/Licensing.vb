Namespace belmemex.util

    ''' <summary>
    ''' What the licence file (MCEGold.dss) says, read from its dataset. It decides nothing by
    ''' itself: the program makes its checks with these values where it always made them.
    ''' Tables read: appmode(mode), appmodename(name), license_to(name), model(name),
    ''' enterprise_info(id), serial(number), unit_id(z8_number), app_use(internal, validation),
    ''' sp_info(version), sr_info(version), lockout_asset_type(belmemex_as_type_id),
    ''' lockout_ComponentName(ComponentName). A missing table leaves its value empty.
    ''' </summary>
    Public Class Licensing

        Private ReadOnly _modes As New List(Of Integer)
        Private ReadOnly _lockoutAssetTypes As New List(Of String)
        Private ReadOnly _lockoutComponents As New List(Of String)

        Public Property LicenseDataset As DataSet
        Public Property AppModeName As String = ""
        Public Property LicensedToName As String = ""
        Public Property ModelName As String = ""
        Public Property EnterpriseID As String = ""
        Public Property SerialNumber As String = ""
        Public Property Z8Number As String = ""
        Public Property IsInternal As Boolean
        Public Property isValidation As Boolean
        Public Property ServicePackVersion As String = ""
        Public Property SpecialReleaseVersion As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal dss_dataset As DataSet)
            LicenseDataset = dss_dataset
            If dss_dataset Is Nothing Then Exit Sub
            If dss_dataset.Tables.Contains("appmode") Then
                For Each row As DataRow In dss_dataset.Tables("appmode").Rows
                    Dim mode As Integer
                    If Integer.TryParse(row("mode").ToString, mode) AndAlso Not _modes.Contains(mode) Then _modes.Add(mode)
                Next
            End If
            AppModeName = FirstValue(dss_dataset, "appmodename", "name")
            LicensedToName = FirstValue(dss_dataset, "license_to", "name")
            ModelName = FirstValue(dss_dataset, "model", "name")
            EnterpriseID = FirstValue(dss_dataset, "enterprise_info", "id")
            SerialNumber = FirstValue(dss_dataset, "serial", "number")
            Z8Number = FirstValue(dss_dataset, "unit_id", "z8_number")
            IsInternal = IsSet(FirstValue(dss_dataset, "app_use", "internal"))
            isValidation = IsSet(FirstValue(dss_dataset, "app_use", "validation"))
            ServicePackVersion = FirstValue(dss_dataset, "sp_info", "version")
            SpecialReleaseVersion = FirstValue(dss_dataset, "sr_info", "version")
            AddColumnValues(dss_dataset, "lockout_asset_type", "belmemex_as_type_id", _lockoutAssetTypes)
            AddColumnValues(dss_dataset, "lockout_ComponentName", "ComponentName", _lockoutComponents)
        End Sub

        Private Shared Function FirstValue(ByVal ds As DataSet, ByVal table As String, ByVal column As String) As String
            If Not ds.Tables.Contains(table) Then Return ""
            With ds.Tables(table)
                If .Rows.Count = 0 OrElse Not .Columns.Contains(column) OrElse .Rows(0).IsNull(column) Then Return ""
                Return .Rows(0)(column).ToString.Trim
            End With
        End Function

        Private Shared Function IsSet(ByVal value As String) As Boolean
            Return value = "1" OrElse value.Equals("true", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Sub AddColumnValues(ByVal ds As DataSet, ByVal table As String, ByVal column As String, ByVal values As List(Of String))
            If Not ds.Tables.Contains(table) OrElse Not ds.Tables(table).Columns.Contains(column) Then Exit Sub
            For Each row As DataRow In ds.Tables(table).Rows
                If Not row.IsNull(column) Then values.Add(row(column).ToString.Trim)
            Next
        End Sub

        ''' <summary>
        ''' The licensed application mode. Where the file names several, a stationary tester (6)
        ''' comes first, then a field tester (2); otherwise the first row.
        ''' </summary>
        Public ReadOnly Property AppMode As AppMode
            Get
                If _modes.Contains(6) Then Return CType(6, AppMode)
                If _modes.Contains(2) Then Return CType(2, AppMode)
                If _modes.Count > 0 Then Return CType(_modes(0), AppMode)
                Return AppMode.NONE
            End Get
        End Property

        ''' <summary>True when the licence file names the mode in its appmode table.</summary>
        Public Function AppModeIsAllowed(ByVal app_mode As AppMode) As Boolean
            Return _modes.Contains(CInt(app_mode))
        End Function

        ''' <summary>True when the licence locks the component (by name or number) out.</summary>
        Public Function checkLockoutComponent(ByRef component_name As String) As Boolean
            If component_name Is Nothing Then Return False
            Dim name = component_name.Trim
            Return _lockoutComponents.Exists(Function(x) String.Equals(x, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>True when the licence locks tests of the asset type (belmemex_as_type_id) out.</summary>
        Public Function checkLockoutAssetType(ByRef belmemex_as_type_id As String) As Boolean
            If belmemex_as_type_id Is Nothing Then Return False
            Return _lockoutAssetTypes.Contains(belmemex_as_type_id.Trim)
        End Function

        ''' <summary>True when the licence's EMAX row (emax table of its tech_component) names a modular tester (Modular 1).</summary>
        Public ReadOnly Property isModular As Boolean
            Get
                Return LicenseDataset IsNot Nothing AndAlso IsSet(FirstValue(LicenseDataset, "emax", "Modular"))
            End Get
        End Property

        ''' <summary>
        ''' True for an M-series tester, as the communication check decides it from the licence: the mce row's Modular
        ''' where the licence has one, else a modular EMAX that is not a hybrid (emax Modular 1, Hybrid 0).
        ''' </summary>
        Public ReadOnly Property isMSeries As Boolean
            Get
                If LicenseDataset Is Nothing Then Return False
                If LicenseDataset.Tables.Contains("mce") AndAlso LicenseDataset.Tables("mce").Columns.Contains("Modular") Then Return IsSet(FirstValue(LicenseDataset, "mce", "Modular"))
                Return isModular AndAlso Not IsSet(FirstValue(LicenseDataset, "emax", "Hybrid"))
            End Get
        End Property

    End Class

End Namespace
