''' <summary>
''' RegFileWriter source.xml target.reg program_folder
''' Reads the plain registry XML (tables globals, suite, assembly, startup), whose assembly rows
''' name ServiceLocation and InterfaceLocation relative to the program folder, and writes it encoded
''' the way the main program reads it (General.getEncodedXMLFile), with those locations made
''' "\folder\file" under the base directory the program computes at its start
''' (MainForm.VerifyPathsExistenceInRegFile): the program folder's parent, or the folder itself when
''' it is named ...bin. A row whose locations start with "\" is under that base directory already.
''' A source without registry tables is written as it is: the connection-settings file mcegold.dbc in
''' the Unicode layout DBCFile.SaveFile writes, utility\setup.isn (table AppInfo) in the layout
''' LocalDB reads (General.getEncodedXMLFile).
''' </summary>
Module RegFileWriter

    Function Main(ByVal args As String()) As Integer
        If args.Length = 4 AndAlso args(0) = "media" Then Return MediaPackage.Write(IO.Path.GetFullPath(args(1)).TrimEnd(IO.Path.DirectorySeparatorChar), args(2), args(3))
        If args.Length <> 3 Then
            Console.Error.WriteLine("usage: RegFileWriter source.xml target.reg program_folder")
            Return 2
        End If
        Dim program_folder As String = IO.Path.GetFullPath(args(2)).TrimEnd(IO.Path.DirectorySeparatorChar)
        Dim base_directory As String = program_folder.Substring(0, program_folder.LastIndexOf(IO.Path.DirectorySeparatorChar))
        Dim folder_under_base As String = program_folder.Substring(base_directory.Length).Replace(IO.Path.DirectorySeparatorChar, "\"c)

        Dim registry As New DataSet
        registry.ReadXml(args(0))
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(args(1))))
        If registry.Tables.Contains("AppInfo") Then Return If(belmemex.util.General.WriteEncodedXMLFile(registry.GetXml, args(1)), 0, 1)
        If Not registry.Tables.Contains("assembly") Then Return If(belmemex.util.General.WriteUnicodeEncodedXmlFile(registry.GetXml, args(1)), 0, 1)
        registry.Tables("globals").Rows(0)("basedir") = base_directory
        For Each row As DataRow In registry.Tables("assembly").Rows
            If row("ServiceLocation").ToString.StartsWith("\") Then Continue For
            row("ServiceLocation") = folder_under_base & "\" & row("ServiceLocation").ToString
            row("InterfaceLocation") = folder_under_base & "\" & row("InterfaceLocation").ToString
        Next
        belmemex.util.General.WriteEncodedXMLFile(registry.GetXml, args(1))
        Return 0
    End Function

End Module
