Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' Walks every interface name the data layer's client code (032 src/PDL/belmemex/pdl) sends and
''' checks that the server side the program loads (bin/PDL.dll with bin/Req) answers it:
''' processGetObjectRequest names a PDS method or a clsPDSProcess handler (PDS.getObject);
''' getList names an entry of clsPDSProcess_getListFromDBLookup.XML whose query class, method and
''' level2_qrys.xml columns exist, or a clsPDSProcess handler (getListFromDBUsingLookupXML); a
''' DataSetName set before insertIntoDB / updateDB / removeFromDB names an element of InsertDef.xml /
''' UpdateDef.xml / DeleteDef.xml (clsPDSProcess.insertIntoDB / editDB / deleteFromDB); a direct
''' _PDS call names a public PDS method. PendingInterfaces.txt lists the names not answered yet: a
''' name missing from it fails, and so does a listed name that has come to be answered.
''' </summary>
<Collection("pdl")>
Public Class InterfaceDefinitionTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    Private Shared Function HasMethod(ByVal t As Type, ByVal name As String, ByVal flags As BindingFlags) As Boolean
        Return t.GetMethods(flags Or BindingFlags.Instance Or BindingFlags.Static).Any(Function(m) String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Function Load(ByVal file As String) As XmlDocument
        Dim doc As New XmlDocument
        doc.Load(file)
        Return doc
    End Function

    <Fact>
    Public Sub EveryInterfaceTheDataLayerSendsIsAnswered()
        Dim req As String = Path.Combine(_f.Root, "install", "UI", "Req")
        Dim pds As Type = _f.PdlAssembly.GetType("PDL.belmemex.pdl.PDS", True)
        Dim process As Type = _f.PdlAssembly.GetType("PDL.clsPDSProcess", True)
        Dim any_method As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic
        Dim lookup As XmlDocument = Load(Path.Combine(req, "clsPDSProcess_getListFromDBLookup.XML"))
        Dim level2 As XmlDocument = Load(Path.Combine(req, "level2_qrys.xml"))
        Dim write_defs As New Dictionary(Of String, XmlDocument) From {
            {"insertIntoDB", Load(Path.Combine(req, "InsertDef.xml"))},
            {"updateDB", Load(Path.Combine(req, "UpdateDef.xml"))},
            {"removeFromDB", Load(Path.Combine(req, "DeleteDef.xml"))}}

        Dim list_answered = Function(name As String) As Boolean
                                For Each entry As XmlElement In lookup.GetElementsByTagName("list")
                                    If Not String.Equals(entry.GetAttribute("interface_name"), name, StringComparison.OrdinalIgnoreCase) Then Continue For
                                    Dim class_name As String = entry.GetAttribute("class")
                                    If class_name = "" Then Return HasMethod(process, name, any_method)
                                    ' The lookup names the model queries clsDBModelQrys (clsPDSProcess.getListFromDBUsingLookupXML).
                                    If class_name = "clsDBModelQrys" Then class_name = "clsModelQrys"
                                    Dim query_class As Type = _f.PdlAssembly.GetType("PDL." & class_name)
                                    Dim method As String = entry.GetAttribute("method")
                                    Return query_class IsNot Nothing AndAlso HasMethod(query_class, method, any_method) AndAlso
                                           level2.DocumentElement.SelectSingleNode(method) IsNot Nothing
                                Next
                                Return HasMethod(process, name, any_method)
                            End Function

        Dim unanswered As New SortedSet(Of String)
        Dim sent As Integer = 0
        For Each file In Directory.GetFiles(Path.Combine(_f.Root, "032_PDL", "src", "PDL", "belmemex", "pdl"), "*.vb")
            Dim lines As String() = IO.File.ReadAllLines(file)
            For i As Integer = 0 To lines.Length - 1
                For Each m As Match In Regex.Matches(lines(i), "processGetObjectRequest\(\s*""(\w+)""")
                    sent += 1
                    Dim name As String = m.Groups(1).Value
                    If Not (HasMethod(pds, name, BindingFlags.Public) OrElse HasMethod(process, name, any_method)) Then unanswered.Add("getObject " & name)
                Next
                For Each m As Match In Regex.Matches(lines(i), "(?:\bgetList\(\s*|l_str_web_method_name As String = )""(\w+)""")
                    sent += 1
                    If Not list_answered(m.Groups(1).Value) Then unanswered.Add("getList " & m.Groups(1).Value)
                Next
                For Each m As Match In Regex.Matches(lines(i), "_PDS\.(\w+)\(")
                    sent += 1
                    If Not HasMethod(pds, m.Groups(1).Value, BindingFlags.Public) Then unanswered.Add("PDS " & m.Groups(1).Value)
                Next
                Dim set_name As Match = Regex.Match(lines(i), "DataSetName\s*=\s*""(\w+)""\s*($|')")
                If set_name.Success Then
                    ' The data set goes out with the next write call of the method. A name built at run
                    ' time ("update_" & table) is not a literal and is not walked.
                    For k As Integer = i To Math.Min(i + 60, lines.Length - 1)
                        Dim write As Match = Regex.Match(lines(k), "\b(insertIntoDB|updateDB|removeFromDB)\(")
                        If write.Success Then
                            sent += 1
                            Dim defs As XmlDocument = write_defs(write.Groups(1).Value)
                            If defs.DocumentElement.SelectSingleNode(set_name.Groups(1).Value) Is Nothing Then unanswered.Add(write.Groups(1).Value & " " & set_name.Groups(1).Value)
                            Exit For
                        End If
                    Next
                End If
            Next
        Next

        Assert.True(sent > 300)
        Dim pending As New SortedSet(Of String)(IO.File.ReadAllLines(Path.Combine(_f.Root, "tests", "032_PDL.Tests", "PendingInterfaces.txt")).Where(Function(l) l.Trim <> "" AndAlso Not l.StartsWith("#")))
        Dim newly_unanswered = unanswered.Except(pending).ToList
        Dim answered_now = pending.Except(unanswered).ToList
        Assert.True(newly_unanswered.Count = 0, "Unanswered:" & Environment.NewLine & String.Join(Environment.NewLine, newly_unanswered))
        Assert.True(answered_now.Count = 0, "Answered now, to be struck from PendingInterfaces.txt:" & Environment.NewLine & String.Join(Environment.NewLine, answered_now))
    End Sub
End Class
