' Appends timestamped lines to MCELOG.txt in a given folder and rotates the file into up to nine
' numbered backups once it grows past 1,000,000 bytes. LogString opens the log through
' OpenLOGFile, writes a date line from LogDate before each string, and then closes the log with
' CloseLogFile. The module-level FileNum carries the open file number between these calls, so
' LogDate only writes when it is called between an open and a close. FileExist and CreateAFile use
' kernel32 calls directly. In practice mode nothing is written, but the log is still opened,
' created or rotated as needed.
Option Strict Off
Option Explicit On
Imports System.IO

Module ModLogFile
	
	
	''' <summary>
	''' The field order and fixed string sizes match the buffer that FindFirstFile fills.
	''' </summary>
	Public Structure WIN32_FIND_DATA
		Dim dwFileAttributes As Integer
		Dim ftCreationTime As FILETIME
		Dim ftLastAccessTime As FILETIME
		Dim ftLastWriteTime As FILETIME
		Dim nFileSizeHigh As Integer
		Dim nFileSizeLow As Integer
		Dim dwReserved0 As Integer
		Dim dwReserved1 As Integer
		<VBFixedString(MAX_PATH),System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> Public cFileName As String
		<VBFixedString(14),System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=14)> Public cAlternate As String
	End Structure
	
	Public Structure FILETIME
		Dim dwLowDateTime As Integer
		Dim dwHighDateTime As Integer
	End Structure
	' Windows API functions
	Declare Function CreateFile Lib "kernel32"  Alias "CreateFileA"(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByRef lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
	Declare Function CloseHandle Lib "kernel32"  (ByVal hObject As Integer) As Integer
	Declare Function FindFirstFile Lib "kernel32"  Alias "FindFirstFileA"(ByVal lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As Integer
	Declare Function FindClose Lib "kernel32"  (ByVal hFindFile As Integer) As Integer


	''' <summary>
	''' OpenLOGFile sets this file number, and LogDate, LogString and CloseLogFile use it.
	''' </summary>
	Dim FileNum As Short
	Const GENERIC_WRITE As Integer = &H40000000
	Const OPEN_EXISTING As Short = 3
	Const FILE_SHARE_READ As Short = 1
	Const FILE_SHARE_WRITE As Short = 2
	Const CREATE_NEW As Short = 1
	Const ATTR_HIDDEN As Short = 2
	Const MAX_PATH As Short = 260
	
	''' <summary>
	''' Errors such as having no open file are skipped by Resume Next, so a date line can be lost
	''' without any notice.
	''' </summary>
	Public Sub LogDate(Optional ByRef IsPractice As Boolean = False)
		On Error Resume Next
        If IsPractice = False Then
            Dim strDate As String
            strDate = Format(Now, "MM/dd/yyyy , HH:mm:ss") ' Get the date.
            Print(FileNum, strDate) ' Print to the log
        End If
	End Sub
	
	''' <summary>
	''' ArrayCount defaults to 1, so only strIn(0) is written unless a count is given; each element
	''' gets its own date line.
	''' </summary>
	Public Sub LogString(ByRef strIn() As String, ByRef FilePath As String, Optional ByRef ArrayCount As Short = 1, Optional ByRef IsPractice As Boolean = False)
		Dim LogErrMsg As String
		Dim Index As Short
		
		On Error Resume Next
		
		LogErrMsg = ""
		Index = 0
		
		Call OpenLOGFile(FilePath)
		Do While Index < ArrayCount
            If IsPractice = False Then
                LogDate(IsPractice)
                Print(FileNum, strIn(Index))
                If Err.Number > 0 Then LogErrMsg = ErrorToString
            End If
            Index = Index + 1
		Loop 
		Call CloseLogFile()
	End Sub
	
	''' <summary>
	''' Each line adds a CR LF pair, and 0 or an omitted argument means one pair; for example,
	''' lines=3 gives six characters. Because lines is passed ByRef, a caller's variable ends at 0.
	''' </summary>
	Public Function NEWLINE(Optional ByRef lines As Short = 0) As String
		If lines = 0 Then lines = 1
		
		NEWLINE = ""
		Do While lines > 0
			NEWLINE = NEWLINE & Chr(13) & Chr(10)
			lines = lines - 1
		Loop 
	End Function
	
	Public Sub OpenLOGFile(ByRef FilePath As String)
        On Error GoTo ErrHandler
        Dim LogFileSizeLimit As Integer
        Dim LogFilePath As String
        LogFilePath = Path.Combine(FilePath, "MCELOG.txt")
        If FileExist(LogFilePath) = False Then
            CreateAFile(LogFilePath)	 ' create a new file
        End If
        LogFileSizeLimit = CInt(FileLen(LogFilePath))
        ' The log is rotated before it is opened, so FileOpen in Append mode then creates and
        ' writes a fresh file.
        If LogFileSizeLimit > 1000000 Then
            LogBackup(FilePath)
        End If
        Dim PrevFileNum As Short
        ' The handler restores this saved number if the open fails.
        PrevFileNum = FileNum	 ' Preserve the old file number
        FileNum = FreeFile	 ' Get the next free file
        FileOpen(FileNum, LogFilePath, OpenMode.Append)   ' open the file for appending.
        Exit Sub

ErrHandler:
        ' Every error, including 55 (file already open), is handled the same way: the old file
        ' number is restored and execution continues after the failing statement.
        Select Case Err.Number
            Case 55 ' already open
            Case Else
        End Select
        FileNum = PrevFileNum	 ' Restore file number
        Resume Next
    End Sub

    ''' <summary>
    ''' Counting down from 9 frees each target before it is used. BK9 is deleted, each BK1 to BK8
    ''' moves up one number, and the live log becomes BK1. For example, with BK1 and BK2 present,
    ''' BK2 becomes BK3, BK1 becomes BK2 and the log becomes BK1.
    ''' </summary>
    Public Sub LogBackup(ByRef FilePath As String)
        Dim Counter As Short
        Dim SrcFile, DestFile As String

        Counter = 9
        Do
            SrcFile = Path.Combine(FilePath, "MCELOG.BK" & CStr(Counter))
            Dim ExistOrNot As String
            ExistOrNot = Dir(SrcFile)
            If Len(ExistOrNot) > 0 Then
                If Counter = 9 Then
                    Kill(SrcFile)
                Else
                    DestFile = Path.Combine(FilePath, "MCELOG.BK" & CStr(Counter + 1))
                    Rename(SrcFile, DestFile)
                End If
            End If
            Counter -= 1
        Loop Until Counter < 1

        DestFile = Path.Combine(FilePath, "MCELOG.BK1")
        SrcFile = Path.Combine(FilePath, "MCELOG.TXT")
        Rename(SrcFile, DestFile)

    End Sub

    Function FileExist(ByRef FileName As String) As Boolean
        FileExist = True
        Dim lpFileData As WIN32_FIND_DATA
        Dim FileHandle As Integer

        FileHandle = FindFirstFile(FileName, lpFileData)
        ' FindFirstFile returns -1 when nothing matches; any other value is a search handle that
        ' must be closed with FindClose.
        If FileHandle = -1 Then
            FileExist = False
        Else
            Call FindClose(FileHandle)
        End If
    End Function

    Public Sub CreateAFile(ByRef FileName As String)
        If FileExist(FileName) Then Exit Sub
        Dim FileHandle As Integer
        ' With CREATE_NEW an empty file is created only if none exists. The handle is closed at
        ' once because OpenLOGFile reopens the file itself.
        FileHandle = CreateFile(FileName, GENERIC_WRITE, FILE_SHARE_WRITE, 0, CREATE_NEW, 0, 0)
        Call CloseHandle(FileHandle)

    End Sub
	
	''' <summary>
	''' Any close error, such as having no file open, is suppressed and goes no further.
	''' </summary>
	Public Sub CloseLogFile()
		Dim ErrMsg As String
		On Error Resume Next
		ErrMsg = ""
        FileClose(FileNum) ' close the file
        If Err.Number > 0 Then
            ErrMsg = ErrorToString
        End If
	End Sub
End Module
