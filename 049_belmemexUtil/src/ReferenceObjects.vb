''' <summary>
''' It stands in the global namespace, where the C# parts name it without a using (the VB
''' parts find it there as well).
''' The references a component gets from the main program: the main window (UI), the data
''' layer (Pdo), the active selection, the licence, and the folder of the program. Other
''' components are reached by name through the main window.
''' </summary>
Public Class ReferenceObjects

    Public Property UI As Object
    Public Property Pdo As Object
    Public Property Location As String = ""
    Public Property isMSeries As Boolean

    Public Sub New()
    End Sub

    ''' <summary>The references of the main window ui_ref (as CreateReferenceObject gives them).</summary>
    Public Sub New(ByVal ui_ref As Object)
        Dim refs As ReferenceObjects = CreateReferenceObject(ui_ref)
        UI = refs.UI
        Pdo = refs.Pdo
        Location = refs.Location
        isMSeries = refs.isMSeries
    End Sub

    ''' <summary>References taken from the main window (its pdo, activeSelection, Licensing and folder).</summary>
    Public Shared Function CreateReferenceObject(ByVal ui_ref As Object) As ReferenceObjects
        Dim refs As New ReferenceObjects
        refs.UI = ui_ref
        If ui_ref Is Nothing Then Return refs
        Try
            refs.Pdo = ui_ref.getComponentRef("pdl")
        Catch ex As Exception
            Global.belmemex.util.Debug.WriteLine("CreateReferenceObject: no pdl: " & ex.Message)
        End Try
        Try
            refs.Location = ui_ref.getComponentAssemblyLocation("ui")
        Catch ex As Exception
            refs.Location = AppDomain.CurrentDomain.BaseDirectory
        End Try
        Try
            refs.isMSeries = ui_ref.isMSeries
        Catch ex As Exception
        End Try
        Return refs
    End Function


    Public ReadOnly Property ActiveSelection As Global.belmemex.util.selection.ActiveSelection
        Get
            If UI Is Nothing Then Return Nothing
            Return UI.activeSelection
        End Get
    End Property

    Public ReadOnly Property ActiveAsset As Global.belmemex.util.selection.Asset
        Get
            Dim current = ActiveSelection
            If current Is Nothing Then Return Nothing
            Return current.asset
        End Get
    End Property

    Public ReadOnly Property Licensing As Global.belmemex.util.Licensing
        Get
            If UI Is Nothing Then Return Nothing
            Return UI.Licensing
        End Get
    End Property

    ''' <summary>The "Report" component (the one the main program hands the others through setReportRef).</summary>
    Public ReadOnly Property Report As Object
        Get
            Return GetComponentRef("Report")
        End Get
    End Property

    Public ReadOnly Property AgentPreferences As Object
        Get
            If UI Is Nothing Then Return Nothing
            Return UI.AgentPreferences
        End Get
    End Property

    ''' <summary>The bus component ("AzureBus") when the main program has loaded one.</summary>
    Public ReadOnly Property AzureBus As Object
        Get
            If UI Is Nothing Then Return Nothing
            Try
                Return UI.getComponentRef("AzureBus")
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>The site code of the active selection.</summary>
    Public ReadOnly Property ActiveSiteCode As String
        Get
            Dim current = ActiveSelection
            If current Is Nothing Then Return ""
            Return current.site.site_code
        End Get
    End Property

    ''' <summary>The segment kinds FormAddSegment sets up (its setupType): a segment or a folder.</summary>
    Public Class SegmentTypeConstants
        Public Const standard_segment As Integer = 0
        Public Const folder As Integer = 1
    End Class

    ''' <summary>The loaded component of that name (through the main window); Nothing when there is none.</summary>
    Public Function GetComponentRef(ByVal component_name As String) As Object
        If UI Is Nothing Then Return Nothing
        Try
            Return UI.getComponentRef(component_name)
        Catch ex As Exception
            Global.belmemex.util.Debug.DisplayError(ex, "GetComponentRef " & component_name)
            Return Nothing
        End Try
    End Function

End Class
