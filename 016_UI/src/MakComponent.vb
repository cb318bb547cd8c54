Imports System.IO
Imports belmemex.util
Public Class MakComponent
    Private _componentAccessDS As New DataSet
    Private _cdfFileLocation As String

    Public Sub New(ByVal cdfFileLocation As String)
        _cdfFileLocation = cdfFileLocation
        LoadComponentsFromCDFFile()
    End Sub

    Public Overloads Function checkComponentAccess(ByVal componentNumber As Short, _
                    Optional ByVal showMessage As Boolean = False) As Boolean
        ' componentNumber is joined into the filter as text, so 7 gives the filter id = '7'.
        Return checkComponentAccessByQuery("id = '" & componentNumber & "'", showMessage)
    End Function

    Public Overloads Function checkComponentAccessByName(ByVal componentName As String, _
                                Optional ByVal showMessage As Boolean = False) As Boolean
        Return checkComponentAccessByQuery("name = '" & componentName & "'", showMessage)
    End Function

    Private Overloads Function checkComponentAccessByQuery(ByVal query As String, _
                            Optional ByVal showMessage As Boolean = False) As Boolean
        Try
            ' Tables(0) requires the loaded file to have produced at least one table. When several
            ' rows share an id or name, only the first is used.
            Dim rows As DataRow() = _componentAccessDS.Tables(0).Select(query)
            Dim row As DataRow = Nothing
            Debug.WriteLine("Checking mak comp: " & query)
            If rows.Length > 0 Then
                row = rows(0)
                Debug.WriteLine("mak comp: " & query & " Exists in table")
            End If

            If Not row Is Nothing Then
                ' The value is compared with 1 through late binding, so any other value, including
                ' 0, counts as disabled.
                If row("enable") = 1 Then
                    Return True 'The module is enabled
                Else
                    'The module is disabled
                    If showMessage Then
                        InformUser.Info(MultiLang.TranslateFormat("The {0} module is not accessible under the current Module Activation Key.", row("name")), MultiLang.Translate("Inaccessible Module"))
                    End If
                    Return False
                End If
            Else
                ' An unknown component counts as inaccessible and shows no message, even when
                ' showMessage is True.
                Return False
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            ' Any failure, such as a missing table or an invalid filter, shows this dialog
            ' whatever showMessage says and returns False.
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to load this module.") + _
                      vbCrLf + _
                    MultiLang.Translate("Please contact BelmeMex Tech Support."), _
                  MultiLang.Translate("Error Loading Module"), _
                  MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Public Sub LoadComponentsFromCDFFile()
        Dim cdfFilePath As String = System.IO.Path.Combine(_cdfFileLocation, "Req", "MCEGold.cdf")
        'First ensure that the file exists
        If Not File.Exists(cdfFilePath) Then
            MessageBox.Show(MultiLang.TranslateFormat("Error 1337: Missing required file.{0}Please run a Repair using the MCEGold Installation cd.", Environment.NewLine), _
                    MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End
        End If
        Try
            Dim tempStream As New MemoryStream()
            ' The stream is read into the DataSet only when getEncodedXMLFile returns True.
            ' Otherwise the process ends below.
            If (General.getEncodedXMLFile(cdfFilePath, tempStream)) Then
                _componentAccessDS.ReadXml(tempStream)
                tempStream.Close()
            Else
                MessageBox.Show(MultiLang.TranslateFormat("Error 1337-C: Incompatible file format.{0}Please run a Repair using the MCEGold Installation cd.", Environment.NewLine), _
                        MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.TranslateFormat("Error 1337-Ex: {0}", ex.Message), _
                            MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End
        End Try
    End Sub
    Public Function isFeatureComponent(ByVal componentName As String) As Boolean
        ' Returns True for any row with that name, whether it is enabled or not.
        Dim rows As DataRow() = _componentAccessDS.Tables(0).Select("name ='" & componentName & "'")
        If rows.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub EnableAllComponents()
        For Each row As DataRow In _componentAccessDS.Tables(0).Rows
            row("enable") = 1
        Next
        ' AcceptChanges makes the new values the rows' original values, so the DataSet reports no
        ' pending changes afterwards.
        _componentAccessDS.AcceptChanges()
    End Sub
    Public Sub EnableComponent(ByVal componentId As Integer)
        ' An id with no matching row is ignored, but AcceptChanges still runs.
        Dim rows As DataRow() = _componentAccessDS.Tables(0).Select(String.Format("id='{0}'", componentId))
        If rows.Length > 0 Then
            Dim row As DataRow = rows(0)
            row("enable") = 1
        End If
        _componentAccessDS.AcceptChanges()
    End Sub

    Public ReadOnly Property ComponentAccessDataset() As DataSet
        Get
            Return _componentAccessDS
        End Get
    End Property
End Class
