Imports System.Data.SqlClient
Imports System.Reflection
Imports SqlServerStandIn

''' <summary>
''' Starts the SQL Server stand-in (out/SqlServer/SqlServer.dll) on a free port, loads the schema
''' (010_pjtConvert/db/MCEGold.sql) into a new database, and loads the data layer as the main
''' program does (016 ComponentInitialization): Assembly.LoadFrom(install/UI/PDL.dll), CreateInstance of
''' PDL.belmemex.pdl.PDL, setLocation and inititializePDO with the program folder, then the
''' connection token the login would hand it.
''' </summary>
Public NotInheritable Class PdlFixture
    Implements IDisposable

    Public Const DatabaseName As String = "pdl_tests"
    Public ReadOnly Root As String
    Public ReadOnly Port As Integer
    Public ReadOnly PdlAssembly As Assembly
    Public ReadOnly Pdl As Object
    Private ReadOnly _server As New StandInFixture

    Public Sub New()
        Root = _server.Root
        Port = _server.Port
        _server.CreateDatabaseWithSchema(DatabaseName)

        Dim bin As String = Path.Combine(Root, "install", "UI")
        PdlAssembly = Assembly.LoadFrom(Path.Combine(bin, "PDL.dll"))
        Pdl = Activator.CreateInstance(PdlAssembly.GetType("PDL.belmemex.pdl.PDL"))
        Pdl.setLocation = bin
        Pdl.inititializePDO(, , , bin)
        ' What the login hands over: application mode and the SQL connection token.
        Pdl.inititializePDO(AppMode.NetworkDesktop, Nothing, Nothing, bin, NewToken())
    End Sub

    Public Function NewToken() As ConnectionToken
        Return New ConnectionToken(ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", DatabaseName,
                                   False, CStr(Port), "", ConnectionToken.security_mode.None, Nothing, Nothing, 0, 15)
    End Function

    ''' <summary>
    ''' A list the server side answers (clsPDSProcess.getListFromDBUsingLookupXML, as PDS.getList calls it) with the
    ''' program's Req folder and level 2 queries; row_count gets what the query returns.
    ''' </summary>
    Public Function ListFromDB(ByVal interface_name As String, ByVal params As String(,), ByRef row_count As String) As DataSet
        Return Process().getListFromDBUsingLookupXML(interface_name, NewToken().GetSqlAuthenticationConnectionString, params, Level2Queries(), row_count)
    End Function

    ''' <summary>The server side's query process (PDS's clsPDSProcess) over the program folder.</summary>
    Public Function Process() As Object
        Dim p As Object = Activator.CreateInstance(PdlAssembly.GetType("PDL.clsPDSProcess"))
        p.assemblyLocation = Path.Combine(Root, "install", "UI")
        Return p
    End Function

    Public Function Level2Queries() As Xml.XmlDocument
        Dim doc As New Xml.XmlDocument
        doc.Load(Path.Combine(Root, "install", "UI", "Req", "level2_qrys.xml"))
        Return doc
    End Function

    Public Function Connect(Optional ByVal database As String = DatabaseName) As SqlConnection
        Dim c As New SqlConnection(_server.ConnectionString(database))
        c.Open()
        Return c
    End Function

    Public Function Scalar(ByVal sql As String) As Object
        Using c = Connect(), cmd As New SqlCommand(sql, c)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Exec(ByVal sql As String)
        Using c = Connect(), cmd As New SqlCommand(sql, c)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
    End Sub
End Class

<CollectionDefinition("pdl")>
Public Class PdlCollection
    Implements ICollectionFixture(Of PdlFixture)
End Class
