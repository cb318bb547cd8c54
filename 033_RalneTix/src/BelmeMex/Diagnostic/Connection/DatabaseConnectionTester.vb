' Talks to SQL Server on behalf of the diagnostic, using a ConnectionToken's connection string.
' GatherDatabaseInformation runs one SELECT of SERVERPROPERTY values and copies the result into a
' one-row table named "DbServerInfo". On any exception it returns a one-row table with a
' "CouldNotConnect" message instead. ValidateConnection only opens and closes a connection. It
' turns a SqlException's Number into a DatabaseAccessStatus value.
Imports System.Data.SqlClient

Namespace BelmeMex.Diagnostic.Connection
Public Class DatabaseConnectionTester

    ''' <summary>
    ''' No return type is declared, so the result comes back as Object and callers must cast it to
    ''' DataTable.
    ''' </summary>
    Public Function GatherDatabaseInformation(ByVal sConnectToken As ConnectionToken)
        Dim sqlConnect As New SqlConnection()
        sqlConnect.ConnectionString = sConnectToken.GenerateConnectionString
        Dim sqlItemsToQuery() As String = {"BuildClrVersion", "Collation", "CollationID", "ComparisonStyle", _
                                            "ComputerNamePhysicalNetBIOS", "Edition", "EditionID", "EngineEdition", _
                                            "InstanceName", "IsClustered", "IsFullTextInstalled", "IsIntegratedSecurityOnly", _
                                            "IsSingleUser", "LCID", "LicenseType", "MachineName", "NumLicenses", _
                                            "ProcessID", "ProductVersion", "ProductLevel", "ResourceLastUpdateDateTime", _
                                            "ResourceVersion", "ServerName", "SqlCharSet", "SqlCharSetName", _
                                            "SqlSortOrder", "SqlSortOrderName", "FilestreamShareName", _
                                            "FilestreamConfiguredLevel", "FilestreamEffectiveLevel"}

        Dim sqlCmdTxt As String = "SELECT"
        For i = 0 To sqlItemsToQuery.Length - 1
            ' Each item adds a fragment such as " SERVERPROPERTY('buildclrversion') AS
            ' BuildClrVersion,". The lowercase name is the property argument, and the original
            ' spelling becomes the column alias.
            sqlCmdTxt &= String.Format(" SERVERPROPERTY('{0}') AS {1},", sqlItemsToQuery(i).ToLower, sqlItemsToQuery(i))
        Next
        ' Removes the comma left after the last column, so the SELECT list stays valid.
        sqlCmdTxt = sqlCmdTxt.Trim(","c)

        Try
            sqlConnect.Open()
            Dim sqlAdapter As New SqlDataAdapter(sqlCmdTxt, sqlConnect)
            Dim sqlDataset As New DataSet("newDataset")
            sqlAdapter.Fill(sqlDataset)
            sqlConnect.Close()

            sqlDataset.Tables(0).TableName = "DbServerInfo"

            ' The single result row is copied by position into a new table whose columns have no
            ' data type.
            Dim outputTable As New DataTable("DbServerInfo")
            For Each dColumn As DataColumn In sqlDataset.Tables(0).Columns
                outputTable.Columns.Add(New DataColumn(dColumn.ColumnName))
            Next

            Dim dSourceRow As DataRow = sqlDataset.Tables(0).Select()(0)
            Dim dDestRow As DataRow = outputTable.NewRow
            For i = 0 To dSourceRow.ItemArray.Length - 1
                dDestRow(i) = dSourceRow(i)
            Next

            outputTable.Rows.Add(dDestRow)
            Return outputTable
        Catch ex As Exception
            Dim tempDtable As New DataTable
            tempDtable.Columns.Add("CouldNotConnect")

            Dim tempDRow As DataRow = tempDtable.NewRow
            tempDRow("CouldNotConnect") = "Failed to connecto to the server with the information provided"
            tempDtable.Rows.Add(tempDRow)

            Return tempDtable
        End Try
    End Function

    Public Function ValidateConnection(ByVal sConnectToken As ConnectionToken) As DatabaseAccessStatus
        Try
            Dim sqlConnection As New SqlConnection
            sqlConnection.ConnectionString = sConnectToken.GenerateConnectionString
            sqlConnection.Open()
            sqlConnection.Close()
            Return DatabaseAccessStatus.LoginSuccessful
        Catch sqlEx As SqlException
            Dim dbStatus As DatabaseAccessStatus
            ' SqlException numbers not listed here leave dbStatus at its default value.
            Select Case sqlEx.Number
                Case 53 : dbStatus = DatabaseAccessStatus.NetworkAddressNotFound
                Case 4060 : dbStatus = DatabaseAccessStatus.InvalidDatabase
                Case 18452 : dbStatus = DatabaseAccessStatus.LoginFailedForTrustedConnection
                Case 18456 : dbStatus = DatabaseAccessStatus.LoginFailed
                Case 10054 : dbStatus = DatabaseAccessStatus.ConnectionRefused
                Case 2601 : dbStatus = DatabaseAccessStatus.SqlError
            End Select
            Return dbStatus
        Catch ex As Exception
            Return DatabaseAccessStatus.SqlError
        End Try
    End Function
End Class
End Namespace
