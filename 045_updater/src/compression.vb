' Packs folder trees and single files into zip archives with SharpZipLib and extracts them again,
' while keeping a WinForms UI responsive through Application.DoEvents. ZipAll walks a folder tree
' recursively. It reads each file whole, computes its CRC-32 and writes it through one
' ZipOutputStream, which the outermost call creates, passes to nested calls and alone finishes and
' closes. The optional progress bar, status label and parent form are late-bound objects. The
' form's pause and cancel members are polled between items, and messages are pumped while the work
' is paused. On extraction, each entry's path is resolved and checked with IsInsideFolder before
' anything is written, so entries that resolve outside the destination produce no file.
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Checksum
Imports System.IO


Public Class compression

    ''' <summary>
    ''' Adds every file under SourceFolder, recursing into its subfolders, with entry names relative
    ''' to rootPath, which stays the same in every nested call. When zipOutputStream is Nothing,
    ''' this call creates DestFile and owns the stream; otherwise it writes into the caller's stream
    ''' and leaves it open. A file whose full path contains exceptionFile, ignoring case, is left
    ''' out.
    ''' </summary>
    Shared Sub ZipAll(ByVal SourceFolder As String, ByVal DestFile As String, ByVal rootPath As String, Optional ByRef zipOutputStream As ICSharpCode.SharpZipLib.Zip.ZipOutputStream = Nothing, Optional ByRef progressBar As Object = Nothing, Optional ByRef statusLabel As Object = Nothing, Optional ByVal exceptionFile As String = Nothing, Optional ByRef parentForm As Object = Nothing, Optional ByVal createSubFolder As Boolean = False)
        Dim diP As New System.IO.DirectoryInfo(SourceFolder)
        Dim files As System.IO.FileInfo()
        Dim dirs As System.IO.DirectoryInfo()
        Dim crc As New Crc32
        Dim do_include_file As Boolean
        Dim s As ZipOutputStream
        Dim maxStatusLabelTextLength As Integer = 60
        Dim statusLabelText As String = ""

        files = diP.GetFiles
        dirs = diP.GetDirectories

        'Check to see if ZipOutputSteam is not provided
        If zipOutputStream Is Nothing Then

            ' Both branches leave an empty file: FileMode.Create truncates an existing one, and
            ' File.Create makes a new one.
            If File.Exists(DestFile) Then
                s = New ZipOutputStream(System.IO.File.Open(DestFile, FileMode.Create))
            Else
                s = New ZipOutputStream(System.IO.File.Create(DestFile))
            End If
            ' Level 9 is SharpZipLib's strongest compression. It is set only on a stream this call
            ' creates, so nested calls inherit the outer setting.
            s.SetLevel(9)
        Else
            ' Nested calls take this branch, so all entries of the tree end up in the one shared
            ' archive.
            s = zipOutputStream
        End If


        Dim fi As FileInfo
        Dim di As DirectoryInfo
        do_include_file = True
        For Each fi In files
            ' Any exception for a single file, such as a locked file or a path that does not start
            ' with rootPath, is caught and swallowed at the end of this Try. That file is skipped
            ' and the loop moves on to the next.
            Try
                'Pause operation if parentForm.pause = true
                If parentForm IsNot Nothing Then
                    ' Cancel is read only while paused, and DoEvents lets the form process its
                    ' button clicks meanwhile. On cancel, the stream is finished and closed only
                    ' if this call created it, because nested calls share the outer stream.
                    If parentForm.pause Then
                        While parentForm.pause
                            Application.DoEvents()
                            If parentForm.cancel Then
                                If zipOutputStream Is Nothing Then
                                    'If ZipoutputStream was not given, then close the stream.
                                    s.Finish()
                                    s.Close()
                                End If
                                Exit Sub
                            End If
                        End While
                    End If
                End If
                Dim entryName As String

                'The zip entry includes the entire path of the file
                'That includes the file name.
                'So if we are adding a file from c:\a\b.txt, the full path will be
                'c:\a\b.txt. We don't want that to be the path (including drive letter)
                'in the zip file. So we will take off the leading \ and the drive letter.
                entryName = fi.FullName.Remove(0, rootPath.Length + 1)
                If createSubFolder Then
                    ' Also drops the first folder level, so sub\a.txt becomes a.txt. A name
                    ' without a separator gives IndexOf -1, so 0 characters are removed.
                    entryName = entryName.Remove(0, entryName.IndexOf("\") + 1)
                End If
                Application.DoEvents()

                If exceptionFile Is Nothing Then
                    do_include_file = True
                Else
                    ' This is a substring test on the full path. An exceptionFile of settings.ini
                    ' therefore also excludes C:\x\mysettings.ini.
                    If fi.FullName.ToLower.Contains(exceptionFile.ToLower) Then
                        do_include_file = False
                    Else
                        do_include_file = True
                    End If
                End If

                Dim buffer As Byte()
                Dim entry As ZipEntry

                If do_include_file Then
                    Dim fs As FileStream = File.OpenRead(fi.FullName)
                    Try
                    ' The whole file is held in memory. An empty file gives a zero-length buffer
                    ' and an empty entry.
                    ReDim buffer(fs.Length - 1)

                    If statusLabel IsNot Nothing Then
                        Dim displayStatus As String = fi.FullName.Replace("/", "\\")
                        If displayStatus.LastIndexOf("\") = displayStatus.Length - 1 Then
                            displayStatus = displayStatus.Remove(displayStatus.Length - 2, 2)
                        End If
                        If displayStatus.Length > maxStatusLabelTextLength Then
                            ' Keeps only the tail of a long path. For an 80-character path, 80 -
                            ' 60 + 5 = 25 characters are removed, leaving 55. The next steps cut
                            ' that back to start at a separator and prefix "...".
                            statusLabelText = displayStatus.Remove(0, displayStatus.Length - maxStatusLabelTextLength + 5)
                            Dim firstSeparatorIndex As Integer = statusLabelText.IndexOf("\")
                            ' Math.Max covers a tail with no separator, where IndexOf returns -1
                            ' and nothing is removed.
                            statusLabelText = statusLabelText.Remove(0, Math.Max(firstSeparatorIndex, 0))
                            statusLabelText = "..." & statusLabelText
                        Else
                            statusLabelText = displayStatus
                        End If
                        ' Collapses the doubled separators produced from forward slashes above,
                        ' for display only.
                        statusLabel.text = "Zipping File: " & statusLabelText.Replace("\\", "\")
                        Application.DoEvents()
                    End If
                    ' The data is read and the entry's size recorded while the stream is still
                    ' open; the Finally then closes the file even if these steps throw.
                    fs.Read(buffer, 0, buffer.Length)
                    entry = New ZipEntry(entryName)
                    entry.DateTime = DateTime.Now
                    entry.Size = fs.Length
                    Finally
                    fs.Close()
                    End Try
                    Application.DoEvents()
                    ' The CRC is reset for each file and computed over the full buffer, so it is
                    ' on the entry before PutNextEntry writes the entry header.
                    crc.Reset()
                    crc.Update(buffer)

                    entry.Crc = crc.Value
                    s.PutNextEntry(entry)
                    Application.DoEvents()

                    s.Write(buffer, 0, buffer.Length)
                    Application.DoEvents()

                    If progressBar IsNot Nothing Then
                        ' Advances one step per file actually written. Files excluded by
                        ' exceptionFile or skipped by an exception do not advance it, so a maximum
                        ' set to the total file count may never be reached.
                        progressBar.Value += 1
                    End If
                End If


                'Pause operation if parentForm.pause = true
                If parentForm IsNot Nothing Then
                    ' The same pause check runs after each file, so a pause takes effect before
                    ' the next file is opened.
                    If parentForm.pause Then
                        While parentForm.pause
                            Application.DoEvents()
                            If parentForm.cancel Then
                                If zipOutputStream Is Nothing Then
                                    'If ZipoutputStream was not given, then close the stream.
                                    s.Finish()
                                    s.Close()
                                End If
                                Exit Sub
                            End If
                        End While
                    End If
                End If
            Catch ex As Exception

            End Try
        Next
        ' Subfolders are handled only after all files of the current folder, giving a depth-first
        ' walk.
        If dirs.Length > 0 Then
            For Each di In dirs
                'Pause operation if parentForm.pause = True
                If parentForm IsNot Nothing Then
                    If parentForm.pause Then
                        While parentForm.pause
                            Application.DoEvents()
                            If parentForm.cancel Then
                                If zipOutputStream Is Nothing Then
                                    'If ZipoutputStream was not given, then close the stream.
                                    s.Finish()
                                    s.Close()
                                End If
                                Exit Sub
                            End If
                        End While
                    End If
                End If
                Application.DoEvents()
                Try
                    ' Passes s rather than zipOutputStream, so the nested call sees a provided
                    ' stream and never closes it.
                    ZipAll(di.FullName, DestFile, rootPath, s, progressBar, statusLabel, exceptionFile, parentForm, createSubFolder)
                Catch When zipOutputStream Is Nothing
                    Try
                        s.Finish()
                    Finally
                        s.Close()
                    End Try
                    Throw
                End Try
                ' Checked again after the whole subtree has been zipped, so a pause requested
                ' during it is honoured before the next subfolder starts.
                If parentForm IsNot Nothing Then
                    If parentForm.pause Then
                        While parentForm.pause
                            Application.DoEvents()
                            If parentForm.cancel Then
                                If zipOutputStream Is Nothing Then
                                    'If ZipoutputStream was not given, then close the stream.
                                    s.Finish()
                                    s.Close()
                                End If
                                Exit Sub
                            End If
                        End While
                    End If
                End If
            Next
        End If
        If statusLabel IsNot Nothing Then
            ' Every nested call also reaches this line, so the label shows Complete after each
            ' subfolder and not only at the very end.
            statusLabel.text = "Zipping File: Complete"
            Application.DoEvents()
        End If
        'Check to see if ZipOutputSteam is not provided
        If zipOutputStream Is Nothing Then
            ' Finishing writes the zip's central directory; the archive is unreadable without it.
            s.Finish()
            s.Close()
        End If

    End Sub

    ''' <summary>
    ''' Writes one existing file as a single entry, named by its bare file name with no folder part.
    ''' destFolder is used as the archive file path itself. A missing source file writes nothing
    ''' and, when no stream is given, creates no archive. Errors inside are swallowed, and a stream
    ''' this call created is still finished and closed below.
    ''' </summary>
    Shared Sub ZipAFile(ByVal sourceFile As String, ByVal destFolder As String, Optional ByRef zipOutputStream As ICSharpCode.SharpZipLib.Zip.ZipOutputStream = Nothing, Optional ByRef progressBar As Object = Nothing, Optional ByRef statusLabel As Object = Nothing, Optional ByRef parentForm As Object = Nothing)
        Dim crc As New Crc32
        Dim s As ZipOutputStream = Nothing
        Dim maxStatusLabelTextLength As Integer = 60
        Dim statusLabelText As String = ""

        Dim fi As New FileInfo(sourceFile)
        Dim do_include_file As Boolean = True
        If fi.Exists Then
            Try
                'Check to see if ZipOutputSteam is not provided
                If zipOutputStream Is Nothing Then
                    ' File.Create overwrites any existing archive at that path.
                    s = New ZipOutputStream(System.IO.File.Create(destFolder))
                    s.SetLevel(9)
                Else
                    s = zipOutputStream
                End If

                'Pause operation if parentForm.pause = true
                If parentForm IsNot Nothing Then
                    If parentForm.pause Then
                        While parentForm.pause
                            Application.DoEvents()
                            If parentForm.cancel Then
                                If zipOutputStream Is Nothing Then
                                    'If ZipoutputStream was not given, then close the stream.
                                    s.Finish()
                                    s.Close()
                                End If
                                Exit Sub
                            End If
                        End While
                    End If
                End If
                Application.DoEvents()

                Dim buffer As Byte()
                Dim entry As ZipEntry

                Dim fs As FileStream = File.OpenRead(fi.FullName)
                Try
                ReDim buffer(fs.Length - 1)

                If statusLabel IsNot Nothing Then
                    Dim displayStatus As String = fi.FullName.Replace("/", "\\")
                    If displayStatus.LastIndexOf("\") = displayStatus.Length - 1 Then
                        displayStatus = displayStatus.Remove(displayStatus.Length - 2, 2)
                    End If
                    If displayStatus.Length > maxStatusLabelTextLength Then
                        ' Same tail truncation as in ZipAll: a path over 60 characters keeps its
                        ' last 55, starts at a separator and gets a "..." prefix.
                        statusLabelText = displayStatus.Remove(0, displayStatus.Length - maxStatusLabelTextLength + 5)
                        Dim firstSeparatorIndex As Integer = statusLabelText.IndexOf("\")
                        statusLabelText = statusLabelText.Remove(0, Math.Max(firstSeparatorIndex, 0))
                        statusLabelText = "..." & statusLabelText
                    Else
                        statusLabelText = displayStatus
                    End If
                    statusLabel.text = "Zipping File: " & statusLabelText.Replace("\\", "\")
                    Application.DoEvents()
                End If
                fs.Read(buffer, 0, buffer.Length)
                ' Only the bare name is kept, so C:\a\b\log.txt becomes the entry log.txt.
                entry = New ZipEntry(fi.Name)
                entry.DateTime = DateTime.Now
                entry.Size = fs.Length
                Finally
                fs.Close()
                End Try
                Application.DoEvents()
                crc.Reset()
                crc.Update(buffer)

                entry.Crc = crc.Value
                s.PutNextEntry(entry)
                Application.DoEvents()

                s.Write(buffer, 0, buffer.Length)
                Application.DoEvents()

                If progressBar IsNot Nothing Then
                    progressBar.Value += 1
                End If


                'Pause operation if parentForm.pause = true
                If parentForm IsNot Nothing Then
                    If parentForm.pause Then
                        While parentForm.pause
                            Application.DoEvents()
                            If parentForm.cancel Then
                                If zipOutputStream Is Nothing Then
                                    'If ZipoutputStream was not given, then close the stream.
                                    s.Finish()
                                    s.Close()
                                End If
                                ' Exiting here skips the Complete status below, but a stream this
                                ' call owns has already been closed.
                                Exit Sub
                            End If
                        End While
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        If statusLabel IsNot Nothing Then
            statusLabel.text = "Zipping File: Complete"
            Application.DoEvents()
        End If
        'Check to see if ZipOutputStream is not provided
        If zipOutputStream Is Nothing AndAlso s IsNot Nothing Then
            s.Finish()
            s.Close()
        End If
    End Sub

    'Extract everything in a ZipFile
    Shared Sub UnzipAll(ByVal Source As String, ByVal DestFolder As String, Optional ByRef progressBar As Object = Nothing, Optional ByRef statusLabel As Object = Nothing, Optional ByRef parentForm As Object = Nothing)
        ' The archive is opened on a read stream of Source and closed in the Finally, so early
        ' exits on cancel and exceptions both release it.
        Dim zipArchive As ZipFile = Nothing
        Try
            zipArchive = New ZipFile(File.OpenRead(Source))


            Dim numberOfFiles As Integer = zipArchive.Size
            Dim maxStatusLength As Integer = 60
            Dim statusFile = ""

            Dim BufferSize As Integer = 4096

            If Not Directory.Exists(DestFolder) Then
                Directory.CreateDirectory(DestFolder)
            End If

            For Each entry As ZipEntry In zipArchive

                ' Zip names use / as separator and are converted before Path.Combine. For example,
                ' C:\out with the entry docs/a.txt gives C:\out\docs\a.txt.
                Dim desPath As String = Path.Combine(DestFolder, entry.Name.Replace("/", Path.DirectorySeparatorChar.ToString))
                ' An entry such as ../x.txt resolves outside DestFolder. It is skipped without
                ' writing anything, and the progress bar and status label are left unchanged.
                If Not IsInsideFolder(DestFolder, desPath) Then
                    Continue For
                End If

                Dim desDir As String
                If entry.IsFile Then
                    ' Parent folders are created on demand, because an archive need not contain
                    ' separate directory entries.
                    desDir = Path.GetDirectoryName(desPath)
                    If Not Directory.Exists(desDir) Then
                        Directory.CreateDirectory(desDir)
                    End If
                    ' Any existing file is overwritten. Data is copied in 4096-byte chunks until
                    ' Read returns 0.
                    Using fo As FileStream = File.Create(desPath)
                        Using bytestream As Stream = zipArchive.GetInputStream(entry) ' Assign an input to the entry
                            Dim dataRead As Integer
                            Dim bytes As Byte() = New Byte(BufferSize - 1) {}
                            ' and loop through it until the entry is done reading
                            Do
                                dataRead = bytestream.Read(bytes, 0, bytes.Length)
                                If dataRead > 0 Then
                                    fo.Write(bytes, 0, dataRead)
                                End If
                            Loop While dataRead > 0
                        End Using
                    End Using
                ElseIf entry.IsDirectory Then
                    desDir = desPath
                    If Not Directory.Exists(desDir) Then
                        Directory.CreateDirectory(desDir)
                    End If
                End If

                ' Both file entries and directory entries count as one step each.
                If progressBar IsNot Nothing Then
                    progressBar.Value += 1
                End If
                If statusLabel IsNot Nothing Then
                    statusFile = desPath
                    If statusFile.Length > maxStatusLength Then
                        ' A 100-character path keeps its last 55 characters, from Substring(100 -
                        ' 60 + 5 = 45), after the "..." prefix.
                        statusFile = "..." & statusFile.Substring(statusFile.Length - maxStatusLength + 5)
                    End If
                    statusLabel.Text = "Copying files to: " & statusFile.Replace("\\", "\")
                End If

                ' Unlike zipping, cancel is also checked after every entry even when not paused.
                ' Exiting leaves the files already extracted in place.
                If parentForm IsNot Nothing Then

                    'Pause operation if parentForm.pause = true
                    While parentForm.pause
                        Application.DoEvents()
                        If parentForm.cancel Then
                            Exit Sub
                        End If
                    End While

                    If parentForm.cancel Then
                        Exit Sub
                    End If
                End If

                Application.DoEvents()
            Next

            If statusLabel IsNot Nothing Then
                statusLabel.Text = "Copying files: Complete"
            End If
            zipArchive.Close()

        Catch ex As Exception
            ' Rethrows with the original stack trace, and the Finally still closes the archive.
            Throw
        Finally
            If zipArchive IsNot Nothing Then
                zipArchive.Close()
            End If
        End Try
    End Sub

    'extract one file from the zip file
    Shared Sub unzipAFile(ByVal Source As String, ByVal fileName As String, ByVal DestFolder As String)
        ' Extracts the first entry whose name matches fileName, ignoring case and treating / and \
        ' alike, into DestFolder under its archive path. Nothing is written if no entry matches or
        ' if the match would resolve outside DestFolder.
        Dim entryToUnzip As ZipEntry = Nothing
        Dim zipArchive As New ZipFile(File.OpenRead(Source))
        Try
        Dim numberOfFiles As Integer = zipArchive.Size
        Dim maxStatusLength As Integer = 60
        Dim statusFile = ""

        If Not Directory.Exists(DestFolder) Then
            Directory.CreateDirectory(DestFolder)
        End If
        Dim i, j As Integer
        ' For each index i, a new ZipInputStream is opened and advanced i times. Finding the 10th
        ' entry of 10 therefore takes 1 + 2 + ... + 10 = 55 GetNextEntry calls.
        For i = 1 To numberOfFiles
            Application.DoEvents()
            Dim localZipStream As New ZipInputStream(System.IO.File.OpenRead(Source))
            Try
                For j = 1 To i
                    entryToUnzip = localZipStream.GetNextEntry
                Next
                If entryToUnzip.Name.Replace("/", "\").ToLower = fileName.Replace("/", "\").ToLower Then
                    ' Exit For ends the whole search, so a matching name that escapes DestFolder
                    ' produces no file at all.
                    If Not IsInsideFolder(DestFolder, Path.Combine(DestFolder, entryToUnzip.Name.Replace("/", "\"))) Then
                        Exit For
                    End If
                    Dim destinationFile As String = CreateCorrectDestinationDirectoryAndFilename(DestFolder, entryToUnzip.Name.Replace("/", "\"))
                    ' localZipStream is positioned at the matched entry's data, which UnzipFile
                    ' reads before the Finally disposes the stream.
                    UnzipFile(destinationFile, entryToUnzip, localZipStream)
                    Exit For
                End If

            Finally
                If localZipStream IsNot Nothing Then
                    CType(localZipStream, System.IDisposable).Dispose()
                End If
            End Try
            Application.DoEvents()
        Next
        Finally
        zipArchive.Close()
        End Try
    End Sub

    Private Shared Function IsInsideFolder(ByVal baseFolder As String, ByVal target As String) As Boolean
        Try
            ' An empty or Nothing baseFolder is treated as the current directory.
            Dim basePath As String = Path.GetFullPath(If(String.IsNullOrEmpty(baseFolder), ".", baseFolder))
            ' The trailing separator keeps a sibling folder from matching. With base C:\out, the
            ' path C:\output\x fails because it does not start with C:\out\. The comparison
            ' ignores case.
            If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString) Then
                basePath &= Path.DirectorySeparatorChar
            End If
            ' GetFullPath resolves .. segments, so C:\out\..\x becomes C:\x and fails the prefix
            ' test.
            Dim fullTarget As String = Path.GetFullPath(target)
            Return fullTarget.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' Invalid path characters or any other error make the target count as outside the
            ' folder.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the full destination file path and makes sure its parent folder exists.
    ''' DirectoryInfo is used only to find that parent; the path itself need not exist yet.
    ''' </summary>
    Private Shared Function CreateCorrectDestinationDirectoryAndFilename(ByVal destinationDir As String, ByVal fileName As String) As String
        Dim destination As String = Path.Combine(destinationDir, fileName)
        If destination.LastIndexOf("\") = destination.Length - 1 Then
            destination = destination.Remove(destination.Length - 2, 2)
        End If
        Dim di As New DirectoryInfo(destination)
        If Directory.Exists(di.Parent.FullName) = False Then
            Directory.CreateDirectory(di.Parent.FullName)
        End If
        Return destination
    End Function

    ''' <summary>
    ''' destinationFolder is the output file path. Exactly entry.Size bytes are copied, one ReadByte
    ''' and one WriteByte each, so inputStream must already be positioned at the start of this
    ''' entry's data.
    ''' </summary>
    Private Shared Sub UnzipFile(ByVal destinationFolder As String, ByRef entry As ZipEntry, ByRef inputStream As ZipInputStream)
        Using outputFileStreamHandle As FileStream = File.Create(destinationFolder)
            Dim count As Long = entry.Size
            Dim k As Long
            For k = 1 To count
                Dim buffer As Byte = CByte(inputStream.ReadByte)
                outputFileStreamHandle.WriteByte(buffer)
            Next k
        End Using
    End Sub

End Class
