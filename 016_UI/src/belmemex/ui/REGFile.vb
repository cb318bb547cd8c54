' Turns the registry dataset, with its globals, assembly and suite tables, into the list of
' components to load, resolving each assembly path against a base directory. The globals table's
' first row supplies the default base directory, and assembly rows may override it.
Imports System.IO
Imports System.Xml.XPath
Imports BelteDor
Imports belmemex.util

Namespace belmemex.ui


Public Class RegFile
    Private _registryDS As DataSet


    Public Sub New(ByVal registryDataset As DataSet)
        _registryDS = registryDataset
    End Sub

    Public Function GetComponentsList() As List(Of ComponentAttributes)
        Dim componentArrayList As New List(Of ComponentAttributes)

        Try

            ' A missing base directory throws here but is caught below, so the caller gets an
            ' empty list rather than an exception.
            If Not DirectoryExists() Then
                Throw New IO.DirectoryNotFoundException(MultiLang.TranslateFormat("Please check the application directory. The base directory may not be correct.{0} Attempted to find in location: {1}", Environment.NewLine, Me.BaseDirectory))
            End If
            Dim basedir As String = Me.BaseDirectory
            Dim hasBaseDir As Boolean = False
            'make backwards compatible
            If _registryDS.Tables("assembly").Columns.Contains("basedir") Then hasBaseDir = True
            For Each dr As DataRow In _registryDS.Tables("assembly").Rows
                basedir = Me.BaseDirectory
                Try
                    If hasBaseDir = True Then
                        ' An empty per-row basedir falls back to the global one; a DBNull value
                        ' fails the comparison and reaches the same fallback in the catch.
                        If dr.Item("basedir") = "" Then
                            basedir = _registryDS.Tables("globals").Rows(0).Item("basedir")
                        Else
                            basedir = CType(dr.Item("basedir"), String)
                        End If
                    End If
                Catch ex As Exception
                    Debug.DisplayError(ex, "")
                    basedir = _registryDS.Tables("globals").Rows(0).Item("basedir")
                End Try

                'this is maintain backwards compatibility from the older version of MPS2 that stored the entire path
                If Not ((dr.Item("ServiceLocation").ToString).StartsWith("\")) Then basedir = ""

                Dim newComp As New ComponentAttributes()
                newComp.ServiceLocation = basedir & dr.Item("ServiceLocation")
                newComp.InterfaceLocation = basedir & dr.Item("InterfaceLocation")
                newComp.ClassName = dr.Item("ClassName")
                newComp.ComponentName = dr.Item("ComponentName")
                newComp.Order = dr.Item("Order")
                componentArrayList.Add(newComp)
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
        Return componentArrayList
    End Function

    Public Function DirectoryExists() As Boolean
        Dim tstFile As New System.IO.FileInfo(BaseDirectory)

        ' The directory FileInfo reports as containing the path is checked, so for "C:\MCE" it is
        ' C:\ that must exist.
        If (tstFile.Directory.Exists()) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property BaseDirectory() As String
        Get
            Dim ds As DataSet = _registryDS
            Return CType(ds.Tables("globals").Rows(0).Item("basedir"), String)
        End Get
    End Property

    Public ReadOnly Property SuiteName() As String
        Get
            Return _registryDS.Tables("suite").Rows(0).Item("name")
        End Get
    End Property

End Class
End Namespace
