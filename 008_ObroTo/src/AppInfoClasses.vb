''' <summary>
''' Reads a password, SQL version and language from the .dbc file beside an application's .dss file
''' and returns them in a dbcInfoClass.
''' </summary>
Public Class dbcInfoClass
    Public password, installationSqlVersion, installationLanuguage As String
End Class
Public Class DbcFileLoader
    Function loadDbcFile(ByVal appRegInfo As appInfoFromRegistry, ByVal appMode As Integer) As dbcInfoClass
        Dim dbfPath As String
        Dim insts As New updater.installations
        Dim retDbcInfo As New dbcInfoClass
        ' Replace changes every ".dss" in the path, not only the extension.
        dbfPath = appRegInfo.dssFilePath.Replace(".dss", ".dbc")

        retDbcInfo.password = getLocalPassword(dbfPath, appMode)
        retDbcInfo.installationSqlVersion = insts.getInstallationSQLVersionFromDBCFile(dbfPath)
        retDbcInfo.installationLanuguage = insts.getInstallationLanguageFromDBCFile(dbfPath)

        Return retDbcInfo

    End Function

    Private Function getLocalPassword(ByVal dbcFilePath As String, ByVal appMode As Integer) As String

        Dim localPassword As String = "<local-password>"
        Dim ind As New updater.installations
        Dim hostname As String = ""

        hostname = ind.getLocalPasswordFromDBCFile(dbcFilePath)
        ' An empty result means the file has no password. In that case, modes 1–3, 5 and 7 upward
        ' fetch a default keyed by this host's name. Zero, negative modes, 4 and 6 keep the
        ' initial value.
        If Not hostname = "" Then
            localPassword = hostname
        ElseIf appMode > 0 And Not (appMode = 4 Or appMode = 6) Then
            localPassword = ind.getMCEGoldEEDefaultPassword(Net.Dns.GetHostName & IO.Path.DirectorySeparatorChar & "MCEGold_EE")
        End If

        Return localPassword

    End Function

End Class
