' Reads an XML file into the caller's DataSet if the file exists; otherwise gives the caller a new
' empty DataSet, and rethrows any failure with a prefixed message.
Imports System.IO
Imports System.Windows.Forms
Imports Util

Public Class Utility

    ''' <summary>
    ''' Load multiple xml file
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <param name="ds"></param>
    ''' <remarks></remarks>
    Public Shared Sub LoadFile(ByVal filePath As String, ByRef ds As DataSet)
        Try
            If File.Exists(filePath) Then
                ds.ReadXml(filePath)
            Else
                ' ByRef makes this new DataSet replace the caller's own variable.
                ds = New DataSet()
            End If
        Catch ex As Exception
            Throw New Exception("Error occurred in MCIM: " & ex.Message)
        End Try
    End Sub
End Class
