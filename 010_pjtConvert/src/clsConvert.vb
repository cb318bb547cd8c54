' Keeps the calling form, SQL connection and progress form for a conversion run, each set through
' a write-only setter, and adds two helpers: ErrFile names a timestamped log file and picks a file
' number, and pause waits without freezing the interface.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data.OleDb
Imports Scripting
Imports Microsoft.Win32
Imports UUIDNamespace
Imports System.Data.SqlClient
Imports Util

Partial Public Class clsconvert

    Private cf As Form
    Private _sqlConnection As SqlConnection
    Private _progressFormInstance As frmProgress
    Private _fillRefTbl As Boolean
    Private _dsAgents As DataSet
    Private _segmentUUIDReferceDT As New DataTable
    Private byteArray As Byte()

    Public Event FoundError As FoundErrorEventHandler

    Private Shared Administrator_Agent_UUID As String
    Private Shared Administrator_Org_Agent_Site As String

    Private Shared voltage As Integer

    Public WriteOnly Property CallingForm() As Object
        Set(ByVal Value As Object)
            cf = Value
        End Set
    End Property

    Public WriteOnly Property set_sqlConnection() As SqlConnection
        Set(ByVal value As SqlConnection)
            _sqlConnection = value
        End Set
    End Property

    Public Sub set_progressFormInstance(ByRef progressFormInstance As frmProgress)
        _progressFormInstance = progressFormInstance
    End Sub

    Public WriteOnly Property set_fillRefTbl() As Boolean
        Set(ByVal value As Boolean)
            _fillRefTbl = value
        End Set
    End Property

    Public Function ErrFile(ByRef strPath As String, ByRef strTime As String, ByRef return_file_path As String) As Short

        Try

            'Local Variable Declarations
            Dim FileNum As Short
            Dim mypath As String = ""


            ' Colons become dashes because Windows file names cannot hold them; a time of 10:30:15
            ' gives ConversionLog-10-30-15.txt.
            mypath = Path.Combine(strPath, "ConversionLog" & "-" & strTime.Replace(":", "-") & ".txt")
            return_file_path = mypath

            ' FreeFile only reports the next unused number and opens nothing, so the caller must
            ' open the file before asking again.
            FileNum = FreeFile() ' Gets the next file number. 

            Return FileNum

        Catch ex As Exception


        End Try


    End Function

    Public Sub pause(ByRef Msec As Short)

        'Local Variable Declarations
        Dim dt As Date

        ' Msec is a Short, so one call waits at most 32767 milliseconds.
        dt = Date.Now().AddMilliseconds(Msec)

        Do
            ' Pumping messages keeps forms repainting and responsive during the wait.
            Application.DoEvents()
        Loop While Date.Now() < dt

    End Sub

End Class
