''' <summary>
''' Plays the main program for the tester components: reads the registry file install/UI/Req/mcegold.reg as the main program's
''' ComponentInitialization does (decoded with belmemex.util.General), loads each named component with Assembly.LoadFrom +
''' CreateInstance, and hands it setUiRef(Me), setpdoRef, setReportRef and setLocation. Its members are those of the main
''' window that the tester components read and set (isPractice, isMSeries, serialid, znumber, testerfound, Licensing,
''' activeSelection, getComponentRef).
''' </summary>
Public Class TesterProgram
    Public Shared ReadOnly ProgramBin As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(TesterProgram).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "UI"))

    Private ReadOnly _components As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _locations As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public isPractice As Boolean
    Public isMSeries As Boolean
    Public serialid As String = ""
    Public znumber As Integer = -1
    Public testerfound As Boolean
    Public Licensing As New LicenceInfo
    Public activeSelection As New Selection

    Public Class LicenceInfo
        Public SerialNumber As String = "5150"
    End Class

    Public Class Selection
        Public initialLogFileName As String = ""
        Public test As New TestInfo
        Public asset As New AssetInfo
        Public site As New SiteInfo
    End Class

    Public Class TestInfo
        Public test_type_id As Integer = 2
    End Class

    Public Class AssetInfo
        Public name As String = "Motor 7"
        Public asset_location As String = "Pump house"
        Public asset_UUID As String = "0b7d3c1e-5a2f-4f4e-9d7a-2c1e8f0a6b11"
        Public asset_org_site As String = "Site 1"
    End Class

    Public Class SiteInfo
        Public site_name As String = "Site 1"
        Public site_code As String = "S1"
    End Class

    ''' <summary>Loads the named components from their registry rows, in the registry's order.</summary>
    Public Sub New(isMSeries As Boolean, ParamArray componentNames As String())
        Me.isMSeries = isMSeries
        Dim registry As New DataSet
        ' A program an earlier test started may still be writing the registry file: it is read again for a few seconds.
        For attempt As Integer = 1 To 50
            registry = New DataSet
            If belmemex.util.General.getEncodedXMLFile(Path.Combine(ProgramBin, "Req", "mcegold.reg"), registry) Then Exit For
            If attempt = 50 Then Throw New InvalidOperationException("install/UI/Req/mcegold.reg cannot be read")
            Threading.Thread.Sleep(100)
        Next
        For Each row As DataRow In registry.Tables("assembly").Rows
            Dim name As String = row("ComponentName").ToString()
            If Not componentNames.Contains(name) Then Continue For
            ' ServiceLocation is "\UI\<file>" under the base folder, the registry's basedir (as REGFile joins them).
            Dim file As String = registry.Tables("globals").Rows(0)("basedir").ToString() & row("ServiceLocation").ToString().Replace("\"c, Path.DirectorySeparatorChar)
            Dim asm As Reflection.Assembly
            Try
                asm = Reflection.Assembly.LoadFrom(file)
            Catch ex As Exception
                Throw New InvalidOperationException("Cannot load " & file, ex)
            End Try
            _components.Add(name, Activator.CreateInstance(asm.GetType(row("ClassName").ToString(), True)))
            _locations.Add(name, Path.GetDirectoryName(file))
        Next
        For Each name In componentNames
            If Not _components.ContainsKey(name) Then Throw New InvalidOperationException(name & " has no row in the registry")
        Next
        For Each component In _components.Values
            component.setUiRef(Me)
            component.setpdoRef(Nothing)
            component.setReportRef = Nothing
            component.setLocation = ProgramBin
        Next
    End Sub

    Public Function getComponentRef(name As String) As Object
        Dim component As Object = Nothing
        _components.TryGetValue(name, component)
        Return component
    End Function

    ''' <summary>The folder of a loaded component's assembly; Nothing for a name not loaded.</summary>
    Public Function getComponentAssemblyLocation(name As String) As String
        Dim location As String = Nothing
        _locations.TryGetValue(name, location)
        Return location
    End Function

    ''' <summary>Runs action with the simulated tester's settings changed by edit (a copy of install/UI/Req/McTesterStandIn.xml
    ''' named by MCI_TESTER_STANDIN, the setting the stand-in reads).</summary>
    Public Shared Sub WithTesterSettings(edit As Func(Of String, String), action As Action)
        Dim file As String = Path.Combine(Path.GetTempPath(), "McTesterStandIn-" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(file, edit(IO.File.ReadAllText(Path.Combine(ProgramBin, "Req", "McTesterStandIn.xml"))))
        Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", file)
        Try
            action()
        Finally
            Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", Nothing)
        End Try
    End Sub
End Class
