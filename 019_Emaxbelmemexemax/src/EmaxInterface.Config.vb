''' <summary>
''' Which EMAX tests (Test) and data viewers (Data) the asset manager offers, by test_type_id, and the command
''' (methodInterface) each runs: Req\emaxComp.xml, read by loadConfigEmaxXml, as the test history and the asset
''' summary ask every technology component (component "1" reads its mceComp.xml alike).
''' </summary>
Partial Public Class EmaxInterface

    Private _configDS As New DataSet

    ''' <summary>Reads &lt;assemblyLocation&gt;\Req\emaxComp.xml (setLocation first); a failed read is reported and leaves nothing offered.</summary>
    Public Sub loadConfigEmaxXml()
        Dim strFile As String = System.IO.Path.Combine(assemblyLocation, "Req", "emaxComp.xml")
        Try
            _configDS = New DataSet
            _configDS.ReadXml(strFile)
        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("Please check the {0} file, this file cannot be Loaded.{1}The XML may not be properly formed...{1}Trying Location: {0}", strFile, Environment.NewLine), "emax", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>The charts and tables of EMAX tests a report template can show (Req\EmaxAvailableObjectsDef.xml, as component "1" reads its AvailableObjectsDef.XML); Nothing when it cannot be read.</summary>
    Public Function getAvailableObjectsDef() As DataSet
        Return General.getDatasetFromXMLFile(System.IO.Path.Combine(assemblyLocation, "Req"), "EmaxAvailableObjectsDef.xml")
    End Function

    Public Function isTestEnabled(ByVal test_id As String) As Boolean
        Return IsEnabled("Test", test_id)
    End Function

    Public Function isDataEnabled(ByVal test_id As String) As Boolean
        Return IsEnabled("Data", test_id)
    End Function

    Private Function IsEnabled(ByVal table_name As String, ByVal test_id As String) As Boolean
        Dim row As DataRow = ConfigRow(table_name, test_id)
        Return row IsNot Nothing AndAlso CStr(row("enabled")).ToLower = "true"
    End Function

    ''' <summary>The command of the test type in the table (Test or Data), lower-cased; Nothing where none is listed.</summary>
    Public Function getMethodName(ByVal table_name As String, ByVal test_id As String) As String
        Dim row As DataRow = ConfigRow(table_name, test_id)
        If row Is Nothing Then Return Nothing
        Return CStr(row("method")).ToLower
    End Function

    Private Function ConfigRow(ByVal table_name As String, ByVal test_id As String) As DataRow
        If Not _configDS.Tables.Contains(table_name) Then Return Nothing
        Dim rows As DataRow() = _configDS.Tables(table_name).Select("id = '" & Replace(test_id, "'", "''") & "'")
        If rows.Length = 0 Then Return Nothing
        Return rows(0)
    End Function
End Class
