' Collects facts about the client machine and session for a diagnostic report and checks whether a
' network connection is present. GatherInfo reads session details from Environment and looks up
' display and network values on SystemInformation through GetPropertyValue. GetPropertyValue finds
' each value by reflection, using the property name as a string. GatherInfo returns them as a
' table with a single row. IsConnectedToNetwork uses the same lookup.
Imports System.Reflection
Imports System.Windows.Forms

Namespace BelmeMex.Diagnostic.Connection
Public Class ClientSystemInfo

    Public Function IsConnectedToNetwork() As Boolean
        ' GetPropertyValue returns the Boolean's text ("True" or "False"), and CBool parses it
        ' back into a Boolean.
        Return CBool(GetPropertyValue("Network"))
    End Function

    Public Function GatherInfo() As DataTable
        ' Builds a one-row table whose column names match the property names read below. The
        ' columns are created without a data type.
        Dim dTable As New DataTable("ClientSystemInfo")

        dTable.Columns.Add(New DataColumn("CurrentDirectory"))
        dTable.Columns.Add(New DataColumn("MachineName"))
        dTable.Columns.Add(New DataColumn("OSVersion"))
        dTable.Columns.Add(New DataColumn("UserDomainName"))
        dTable.Columns.Add(New DataColumn("UserName"))
        dTable.Columns.Add(New DataColumn("Version"))
        dTable.Columns.Add(New DataColumn("PrimaryMonitorSize"))
        dTable.Columns.Add(New DataColumn("MonitorCount"))
        dTable.Columns.Add(New DataColumn("Network"))

        Dim dRow As DataRow = dTable.NewRow
        dRow("CurrentDirectory") = Environment.CurrentDirectory
        dRow("MachineName") = Environment.MachineName
        dRow("OSVersion") = Environment.OSVersion
        dRow("UserDomainName") = Environment.UserDomainName
        dRow("UserName") = Environment.UserName
        dRow("Version") = Environment.Version
        dRow("PrimaryMonitorSize") = GetPropertyValue("PrimaryMonitorSize")
        dRow("MonitorCount") = GetPropertyValue("MonitorCount")
        dRow("Network") = GetPropertyValue("Network")

        dTable.Rows.Add(dRow)

        Return dTable
    End Function

    ''' <summary>
    ''' In the SystemInformation branch, propName must match a public property name exactly, because
    ''' the comparison is case-sensitive. If no property matches, siPropInfo stays Nothing and the
    ''' GetValue call throws.
    ''' </summary>
    Private Function GetPropertyValue(ByVal propName As String) As String
        Dim propValue As String = ""

        If propName = "PowerStatus" Then
            Dim psType As Type = GetType(PowerStatus)
            Dim psPropInfoArray As PropertyInfo() = psType.GetProperties

            For i = 0 To psPropInfoArray.Length - 1
                propValue = "    PowerStatus." & psPropInfoArray(i).Name & " is: " & psPropInfoArray(i).GetValue(SystemInformation.PowerStatus, Nothing).ToString()
            Next
        Else
            Dim sysInfoType As Type = GetType(SystemInformation)
            Dim siPropInfoArray As PropertyInfo() = sysInfoType.GetProperties

            Dim siPropInfo As PropertyInfo = Nothing
            For i = 0 To siPropInfoArray.Length - 1
                If siPropInfoArray(i).Name = propName Then
                    siPropInfo = siPropInfoArray(i)
                    Exit For
                End If
            Next

            ' SystemInformation properties are Shared, so no instance or index arguments are
            ' passed.
            propValue = siPropInfo.GetValue(Nothing, Nothing).ToString()
        End If

        Return propValue
    End Function

End Class
End Namespace
