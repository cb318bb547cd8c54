Imports System.IO
Imports System.IO.Compression

''' <summary>
''' RegFileWriter media program_folder media_folder setup.isn.xml
''' Writes the installation media's update files from the build's own output, encoded where the installer reads them
''' encoded (General.WriteEncodedXMLFile, the layout updater.encoder.getEncodedXMLFile reads): the component package
''' &lt;name&gt;\&lt;folder&gt;.zip of the program folder (entries &lt;folder&gt;/&lt;path&gt;, symbolic links left out), its
''' index &lt;name&gt;\index.isn (table component: name, reference), setup.isn (the plain source with the package as a
''' component without registry rows, non_reg_comps, and its files and folders: each file with its folder, the build's
''' version and its time, overwritten on update but the connection and registry files, which stay the installation's)
''' and dep.rif (table reg_file_selection: install_mode, file; no registry file to merge for any mode).
''' </summary>
Module MediaPackage

    Function Write(ByVal program_folder As String, ByVal media_folder As String, ByVal isn_source As String) As Integer
        Dim isn As New DataSet
        isn.ReadXml(isn_source)
        Dim app_info = isn.Tables("AppInfo").Rows(0)
        Dim component = Path.GetFileName(program_folder.TrimEnd(Path.DirectorySeparatorChar))
        Dim package_folder = Path.Combine(media_folder, app_info("name").ToString)
        Directory.CreateDirectory(package_folder)
        If Not isn.Tables.Contains("files") Then isn.Tables.Add("files")
        Dim files = isn.Tables("files")
        Dim columns = {"component", "path", "name", "type", "overwrite", "encoded", "file_version", "assembly_version", "modified_date"}
        For i = 0 To columns.Length - 1
            If Not files.Columns.Contains(columns(i)) Then files.Columns.Add(columns(i))
            files.Columns(columns(i)).SetOrdinal(i)
        Next
        Dim folders = isn.Tables.Add("folders")
        folders.Columns.Add("folderPath")
        isn.Tables.Add("non_reg_comps").Columns.Add("component_name")
        isn.Tables("non_reg_comps").Rows.Add(component)

        Dim package = Path.Combine(package_folder, component & ".zip")
        File.Delete(package)
        Using zip = ZipFile.Open(package, ZipArchiveMode.Create)
            Dim pending As New Queue(Of String)({program_folder})
            Do While pending.Count > 0
                Dim folder = pending.Dequeue()
                Dim folder_path = (component & folder.Substring(program_folder.Length)).Replace(Path.DirectorySeparatorChar, "\"c)
                folders.Rows.Add(folder_path)
                For Each file_path In Directory.GetFiles(folder).Where(Function(f) (File.GetAttributes(f) And FileAttributes.ReparsePoint) = 0)
                    Dim name = Path.GetFileName(file_path)
                    Try
                        zip.CreateEntryFromFile(file_path, folder_path.Replace("\"c, "/"c) & "/" & name)
                    Catch ex As IOException
                        Continue For ' being written by another part's build: the solution's build writes the media again after it
                    End Try
                    Dim keep = name.EndsWith(".dbc") OrElse name.EndsWith(".reg")
                    files.Rows.Add(component, folder_path, name, "file", If(keep, "0", "1"), "false", app_info("version"), app_info("version"),
                                   File.GetLastWriteTimeUtc(file_path).ToString("s"))
                Next
                For Each child In Directory.GetDirectories(folder).Where(Function(d) (New DirectoryInfo(d).Attributes And FileAttributes.ReparsePoint) = 0)
                    pending.Enqueue(child)
                Next
            Loop
        End Using

        Dim index As New DataSet("index")
        index.Tables.Add("component").Columns.AddRange({New DataColumn("name"), New DataColumn("reference")})
        index.Tables("component").Rows.Add(component, component & ".zip")
        Dim dep As New DataSet("dep")
        dep.Tables.Add("reg_file_selection").Columns.AddRange({New DataColumn("install_mode"), New DataColumn("file")})
        Dim dep_text As New StringWriter
        dep.WriteXml(dep_text, XmlWriteMode.WriteSchema)
        Dim written = belmemex.util.General.WriteEncodedXMLFile(isn.GetXml, Path.Combine(media_folder, "setup.isn")) AndAlso
                      belmemex.util.General.WriteEncodedXMLFile(index.GetXml, Path.Combine(package_folder, "index.isn")) AndAlso
                      belmemex.util.General.WriteEncodedXMLFile(dep_text.ToString, Path.Combine(media_folder, "dep.rif"))
        Return If(written, 0, 1)
    End Function

End Module
