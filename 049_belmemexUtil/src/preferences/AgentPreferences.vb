' Builds one DataSet from five typed tables and seeds default preference rows. Each table class
' inherits TypedTable, which makes the DataTable create its own row class, so the named accessors
' can return typed rows with typed properties. The constructor adds the five empty tables under
' fixed names, and the accessor properties find them again by those names. InitializeData is meant
' to run after construction or loading: it adds one default row to the System, TimezoneSelection
' and SearchOptions tables only when that table is empty. EnergyProfile and
' EmaxAutoTestResultsFormLayout are never seeded. No table declares a primary key or relation, so
' duplicate rows are not rejected.
Namespace belmemex.util

    ''' <summary>
    ''' The signed-in agent's preferences as a typed dataset (tables System, TimezoneSelection,
    ''' SearchOptions, EnergyProfile, EmaxAutoTestResultsFormLayout). The main window keeps it in the
    ''' agent's profile (data layer getAgentProfile / data_value as its XML) or, stand-alone, in
    ''' UserPreferences.spf beside the program.
    ''' </summary>
    <Serializable()>
    Public Class AgentPreferences
        Inherits DataSet

        ''' <summary>
        ''' These two values are plain properties, not tables or columns, so the dataset's WriteXml
        ''' and ReadXml do not carry them; they start as "" rather than Nothing.
        ''' </summary>
        Public Property AgentUUID As String = ""
        Public Property AgentOrgSite As String = ""

        ''' <summary>
        ''' The names passed to each table constructor must match the strings the accessor
        ''' properties look up. Adding a second table with an existing name would throw
        ''' DuplicateNameException.
        ''' </summary>
        Public Sub New()
            DataSetName = "AgentPreferences"
            Tables.Add(New SystemDataTable)
            Tables.Add(New TimezoneSelectionDataTable)
            Tables.Add(New SearchOptionsDataTable)
            Tables.Add(New EnergyProfileDataTable)
            Tables.Add(New EmaxAutoTestResultsFormLayoutDataTable)
        End Sub

        ''' <summary>
        ''' The cast works because the constructor put a SystemDataTable under this name. If a table
        ''' of another type held the name, CType would throw InvalidCastException; if no table has
        ''' the name, the lookup yields Nothing and so does this property.
        ''' </summary>
        Public ReadOnly Property System As SystemDataTable
            Get
                Return CType(Tables("System"), SystemDataTable)
            End Get
        End Property

        Public ReadOnly Property TimezoneSelection As TimezoneSelectionDataTable
            Get
                Return CType(Tables("TimezoneSelection"), TimezoneSelectionDataTable)
            End Get
        End Property

        Public ReadOnly Property SearchOptions As SearchOptionsDataTable
            Get
                Return CType(Tables("SearchOptions"), SearchOptionsDataTable)
            End Get
        End Property

        Public ReadOnly Property EnergyProfile As EnergyProfileDataTable
            Get
                Return CType(Tables("EnergyProfile"), EnergyProfileDataTable)
            End Get
        End Property

        Public ReadOnly Property EmaxAutoTestResultsFormLayout As EmaxAutoTestResultsFormLayoutDataTable
            Get
                Return CType(Tables("EmaxAutoTestResultsFormLayout"), EmaxAutoTestResultsFormLayoutDataTable)
            End Get
        End Property

        ''' <summary>The first rows of a new set of preferences: system time zone and formats, this machine's zone.</summary>
        Public Sub InitializeData()
            ' Each block runs only when its table is empty, so calling this after loading saved
            ' preferences keeps the loaded rows and only fills the gaps. A second call adds
            ' nothing.
            If System.Rows.Count = 0 Then
                Dim row = System.NewSystemRow
                row.isSystemTimeZone = True
                row.UserDefinedTimeZone = ""
                row.isSystemDateTimeFormat = True
                ' The culture's patterns are copied at this moment, so the saved value stays fixed
                ' even if the culture changes later. On en-US, for example, this stores "M/d/yyyy"
                ' and the next line stores "h:mm:ss tt".
                row.UserDefinedDateFormat = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
                row.UserDefinedTimeFormat = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
                ' The default save folder is the current user's Documents path as resolved on this
                ' machine.
                row.DefaultSaveLocation = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                System.Rows.Add(row)
            End If
            If TimezoneSelection.Rows.Count = 0 Then
                ' Takes a snapshot of the machine's local zone; later changes to the machine's
                ' zone do not update the stored row.
                Dim zone = TimeZoneInfo.Local
                Dim row = TimezoneSelection.NewTimezoneSelectionRow
                row.Id = zone.Id
                row.DaylightName = zone.DaylightName
                row.DisplayName = zone.DisplayName
                row.BaseUtcOffset = zone.BaseUtcOffset
                row.StandardName = zone.StandardName
                row.SupportsDaylightSavingTime = zone.SupportsDaylightSavingTime
                TimezoneSelection.Rows.Add(row)
            End If
            If SearchOptions.Rows.Count = 0 Then
                Dim row = SearchOptions.NewSearchOptionsRow
                ' LimitResults False means the stored limit of 100 is kept but not applied,
                ' matching the column defaults.
                row.LimitResults = False
                row.ResultLimit = 100
                SearchOptions.Rows.Add(row)
            End If
        End Sub

        ''' <summary>A table whose rows are of the row type TRow.</summary>
        Public MustInherit Class TypedTable(Of TRow As DataRow)
            Inherits DataTable

            ''' <summary>
            ''' TypedTable is abstract and generic; TRow must be a DataRow subclass with a
            ''' constructor taking a DataRowBuilder, or NewRowFromBuilder fails at run time with
            ''' MissingMethodException.
            ''' </summary>
            Protected Sub New(table_name As String)
                MyBase.New(table_name)
            End Sub

            ''' <summary>
            ''' Any index outside 0 to Count - 1 throws from Rows. The cast holds because
            ''' NewRowFromBuilder makes every row in this table a TRow.
            ''' </summary>
            Default Public Overloads ReadOnly Property Item(index As Integer) As TRow
                Get
                    Return CType(Rows(index), TRow)
                End Get
            End Property

            ''' <summary>
            ''' Rows.Count includes rows marked Deleted until AcceptChanges, and reading fields of
            ''' such a row throws DeletedRowInaccessibleException.
            ''' </summary>
            Public ReadOnly Property Count As Integer
                Get
                    Return Rows.Count
                End Get
            End Property

            ''' <summary>
            ''' DataTable uses this type when it needs the row class, for example for typed row
            ''' arrays.
            ''' </summary>
            Protected Overrides Function GetRowType() As Type
                Return GetType(TRow)
            End Function

            ''' <summary>
            ''' DataTable calls this for NewRow and also when rows arrive by ReadXml, Merge or
            ''' ImportRow. NonPublic is in the binding flags because every row class here has a
            ''' Protected Friend constructor.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return CType(Activator.CreateInstance(GetType(TRow), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance, Nothing, New Object() {builder}, Nothing), DataRow)
            End Function

            ''' <summary>
            ''' Clone and Copy call this to make an empty table of the same class. Activator needs a
            ''' public parameterless constructor, which each concrete table here has; Me.GetType is
            ''' always concrete because TypedTable cannot be created itself.
            ''' </summary>
            Protected Overrides Function CreateInstance() As DataTable
                Return CType(Activator.CreateInstance(Me.GetType), DataTable)
            End Function
        End Class

        Public Class SystemDataTable
            Inherits TypedTable(Of SystemRow)
            Public Sub New()
                MyBase.New("System")
                ' With these defaults, a row from NewSystemRow reads True or "" instead of DBNull
                ' even before any field is set.
                Columns.Add("isSystemTimeZone", GetType(Boolean)).DefaultValue = True
                Columns.Add("UserDefinedTimeZone", GetType(String)).DefaultValue = ""
                Columns.Add("isSystemDateTimeFormat", GetType(Boolean)).DefaultValue = True
                Columns.Add("UserDefinedDateFormat", GetType(String)).DefaultValue = ""
                Columns.Add("UserDefinedTimeFormat", GetType(String)).DefaultValue = ""
                Columns.Add("DefaultSaveLocation", GetType(String)).DefaultValue = ""
            End Sub
            ''' <summary>
            ''' NewRow returns a detached row; it joins the table only after Rows.Add, as
            ''' InitializeData does.
            ''' </summary>
            Public Function NewSystemRow() As SystemRow
                Return CType(NewRow(), SystemRow)
            End Function
        End Class

        Public Class SystemRow
            Inherits DataRow
            Protected Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public Property isSystemTimeZone As Boolean
                Get
                    ' CBool throws InvalidCastException if the column holds DBNull. The default
                    ' prevents that for new rows, but assigning DBNull.Value directly would make
                    ' this getter throw.
                    Return CBool(Me("isSystemTimeZone"))
                End Get
                Set(value As Boolean)
                    Me("isSystemTimeZone") = value
                End Set
            End Property
            Public Property UserDefinedTimeZone As String
                Get
                    ' The string getters use ToString, so DBNull reads as "" instead of throwing,
                    ' unlike the Boolean, Integer, Double and TimeSpan getters.
                    Return Me("UserDefinedTimeZone").ToString
                End Get
                Set(value As String)
                    Me("UserDefinedTimeZone") = value
                End Set
            End Property
            Public Property isSystemDateTimeFormat As Boolean
                Get
                    Return CBool(Me("isSystemDateTimeFormat"))
                End Get
                Set(value As Boolean)
                    Me("isSystemDateTimeFormat") = value
                End Set
            End Property
            Public Property UserDefinedDateFormat As String
                Get
                    Return Me("UserDefinedDateFormat").ToString
                End Get
                Set(value As String)
                    Me("UserDefinedDateFormat") = value
                End Set
            End Property
            Public Property UserDefinedTimeFormat As String
                Get
                    Return Me("UserDefinedTimeFormat").ToString
                End Get
                Set(value As String)
                    Me("UserDefinedTimeFormat") = value
                End Set
            End Property
            Public Property DefaultSaveLocation As String
                Get
                    Return Me("DefaultSaveLocation").ToString
                End Get
                Set(value As String)
                    Me("DefaultSaveLocation") = value
                End Set
            End Property
        End Class

        Public Class TimezoneSelectionDataTable
            Inherits TypedTable(Of TimezoneSelectionRow)
            Public Sub New()
                MyBase.New("TimezoneSelection")
                ' These columns have no defaults, so every field of a new row is DBNull until set.
                ' The string properties then read "", while BaseUtcOffset and
                ' SupportsDaylightSavingTime throw.
                Columns.Add("Id", GetType(String))
                Columns.Add("DaylightName", GetType(String))
                Columns.Add("DisplayName", GetType(String))
                Columns.Add("BaseUtcOffset", GetType(TimeSpan))
                Columns.Add("StandardName", GetType(String))
                Columns.Add("SupportsDaylightSavingTime", GetType(Boolean))
            End Sub
            Public Function NewTimezoneSelectionRow() As TimezoneSelectionRow
                Return CType(NewRow(), TimezoneSelectionRow)
            End Function
        End Class

        Public Class TimezoneSelectionRow
            Inherits DataRow
            Protected Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public Property Id As String
                Get
                    Return Me("Id").ToString
                End Get
                Set(value As String)
                    Me("Id") = value
                End Set
            End Property
            Public Property DaylightName As String
                Get
                    Return Me("DaylightName").ToString
                End Get
                Set(value As String)
                    Me("DaylightName") = value
                End Set
            End Property
            Public Property DisplayName As String
                Get
                    Return Me("DisplayName").ToString
                End Get
                Set(value As String)
                    Me("DisplayName") = value
                End Set
            End Property
            Public Property BaseUtcOffset As TimeSpan
                Get
                    ' CType to TimeSpan throws on DBNull, so this getter fails on a row whose
                    ' offset was never assigned.
                    Return CType(Me("BaseUtcOffset"), TimeSpan)
                End Get
                Set(value As TimeSpan)
                    Me("BaseUtcOffset") = value
                End Set
            End Property
            Public Property StandardName As String
                Get
                    Return Me("StandardName").ToString
                End Get
                Set(value As String)
                    Me("StandardName") = value
                End Set
            End Property
            Public Property SupportsDaylightSavingTime As Boolean
                Get
                    Return CBool(Me("SupportsDaylightSavingTime"))
                End Get
                Set(value As Boolean)
                    Me("SupportsDaylightSavingTime") = value
                End Set
            End Property
        End Class

        Public Class SearchOptionsDataTable
            Inherits TypedTable(Of SearchOptionsRow)
            Public Sub New()
                MyBase.New("SearchOptions")
                ' The defaults match the values InitializeData writes, so a row made through
                ' NewSearchOptionsRow starts with the limit off and set to 100.
                Columns.Add("LimitResults", GetType(Boolean)).DefaultValue = False
                Columns.Add("ResultLimit", GetType(Integer)).DefaultValue = 100
            End Sub
            Public Function NewSearchOptionsRow() As SearchOptionsRow
                Return CType(NewRow(), SearchOptionsRow)
            End Function
        End Class

        Public Class SearchOptionsRow
            Inherits DataRow
            Protected Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public Property LimitResults As Boolean
                Get
                    Return CBool(Me("LimitResults"))
                End Get
                Set(value As Boolean)
                    Me("LimitResults") = value
                End Set
            End Property
            Public Property ResultLimit As Integer
                Get
                    ' Any Integer is accepted and stored as given, including 0 or negative values;
                    ' nothing in this class clamps the limit.
                    Return CInt(Me("ResultLimit"))
                End Get
                Set(value As Integer)
                    Me("ResultLimit") = value
                End Set
            End Property
        End Class

        Public Class EnergyProfileDataTable
            Inherits TypedTable(Of EnergyProfileRow)
            Public Sub New()
                ' There is no NewEnergyProfileRow helper; NewRow() cast to EnergyProfileRow still
                ' works because NewRowFromBuilder creates that class.
                MyBase.New("EnergyProfile")
                ' AssetTypeStatus has no default, so it reads "" on a new row until it is set.
                Columns.Add("AssetTypeStatus", GetType(String))
                For Each name In {"HoursPerDay", "AdditionalMinutes", "DaysPerYear", "EnergyPrice", "MonthlyDemand", "PeakDemandMonths"}
                    ' All six numeric columns start at 0.0, so the Double getters can read a new
                    ' row without hitting DBNull.
                    Columns.Add(name, GetType(Double)).DefaultValue = 0.0
                Next
            End Sub
        End Class

        Public Class EnergyProfileRow
            Inherits DataRow
            Protected Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public Property AssetTypeStatus As String
                Get
                    Return Me("AssetTypeStatus").ToString
                End Get
                Set(value As String)
                    Me("AssetTypeStatus") = value
                End Set
            End Property
            Public Property HoursPerDay As Double
                Get
                    Return CDbl(Me("HoursPerDay"))
                End Get
                Set(value As Double)
                    Me("HoursPerDay") = value
                End Set
            End Property
            Public Property AdditionalMinutes As Double
                Get
                    Return CDbl(Me("AdditionalMinutes"))
                End Get
                Set(value As Double)
                    Me("AdditionalMinutes") = value
                End Set
            End Property
            Public Property DaysPerYear As Double
                Get
                    Return CDbl(Me("DaysPerYear"))
                End Get
                Set(value As Double)
                    Me("DaysPerYear") = value
                End Set
            End Property
            Public Property EnergyPrice As Double
                Get
                    Return CDbl(Me("EnergyPrice"))
                End Get
                Set(value As Double)
                    Me("EnergyPrice") = value
                End Set
            End Property
            Public Property MonthlyDemand As Double
                Get
                    Return CDbl(Me("MonthlyDemand"))
                End Get
                Set(value As Double)
                    Me("MonthlyDemand") = value
                End Set
            End Property
            Public Property PeakDemandMonths As Double
                Get
                    Return CDbl(Me("PeakDemandMonths"))
                End Get
                Set(value As Double)
                    Me("PeakDemandMonths") = value
                End Set
            End Property
        End Class

        Public Class EmaxAutoTestResultsFormLayoutDataTable
            Inherits TypedTable(Of EmaxAutoTestResultsFormLayoutRow)
            Public Sub New()
                MyBase.New("EmaxAutoTestResultsFormLayout")
                ' The column is named "interface" in lower case; the row property for it is
                ' _Interface, because Interface is a Visual Basic keyword.
                For Each name In {"Name", "TestDisplayName", "FullTitle", "ShortTitle", "interface", "ButtonName"}
                    Columns.Add(name, GetType(String)).DefaultValue = ""
                Next
                For Each name In {"TestTypeId", "ReportTypeId", "Rank", "Mode"}
                    ' The Integer columns default to 0, so every field of a new layout row reads a
                    ' value. Rank values are not checked for uniqueness or order here.
                    Columns.Add(name, GetType(Integer)).DefaultValue = 0
                Next
            End Sub
            ''' <summary>
            ''' Like the other New…Row helpers, this returns a detached row that must be added to
            ''' Rows to be kept.
            ''' </summary>
            Public Function NewEmaxAutoTestResultsFormLayoutRow() As EmaxAutoTestResultsFormLayoutRow
                Return CType(NewRow(), EmaxAutoTestResultsFormLayoutRow)
            End Function
        End Class

        Public Class EmaxAutoTestResultsFormLayoutRow
            Inherits DataRow
            Protected Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public Property Name As String
                Get
                    Return Me("Name").ToString
                End Get
                Set(value As String)
                    Me("Name") = value
                End Set
            End Property
            Public Property TestDisplayName As String
                Get
                    Return Me("TestDisplayName").ToString
                End Get
                Set(value As String)
                    Me("TestDisplayName") = value
                End Set
            End Property
            Public Property FullTitle As String
                Get
                    Return Me("FullTitle").ToString
                End Get
                Set(value As String)
                    Me("FullTitle") = value
                End Set
            End Property
            Public Property ShortTitle As String
                Get
                    Return Me("ShortTitle").ToString
                End Get
                Set(value As String)
                    Me("ShortTitle") = value
                End Set
            End Property
            ''' <summary>
            ''' The property name and the column string differ. Renaming the column means changing
            ''' the string in both accessors and in the table constructor.
            ''' </summary>
            Public Property _Interface As String
                Get
                    Return Me("interface").ToString
                End Get
                Set(value As String)
                    Me("interface") = value
                End Set
            End Property
            Public Property ButtonName As String
                Get
                    Return Me("ButtonName").ToString
                End Get
                Set(value As String)
                    Me("ButtonName") = value
                End Set
            End Property
            Public Property TestTypeId As Integer
                Get
                    ' CInt throws on DBNull but not on a new row, because of the column default of
                    ' 0.
                    Return CInt(Me("TestTypeId"))
                End Get
                Set(value As Integer)
                    Me("TestTypeId") = value
                End Set
            End Property
            Public Property ReportTypeId As Integer
                Get
                    Return CInt(Me("ReportTypeId"))
                End Get
                Set(value As Integer)
                    Me("ReportTypeId") = value
                End Set
            End Property
            Public Property Rank As Integer
                Get
                    Return CInt(Me("Rank"))
                End Get
                Set(value As Integer)
                    Me("Rank") = value
                End Set
            End Property
            Public Property Mode As Integer
                Get
                    Return CInt(Me("Mode"))
                End Get
                Set(value As Integer)
                    Me("Mode") = value
                End Set
            End Property
        End Class

    End Class

End Namespace
