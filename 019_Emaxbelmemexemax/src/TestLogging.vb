' Starts and stops test logging on a late-bound Online object, with settings read from
' Req/emaxcfg.xml under the given assembly location. StartTest reads the log switch and log limit
' from that file, trims the log folder, sets a timeout, starts logging and then turns device
' control on. FinishTest ends logging and turns device control off, so the two calls are meant to
' be used as a pair. Failures are reported to the user and the method returns False.
Imports System.IO
Imports belmemex.util.MultiLang

Public Class TestLogging
    Public Shared Function StartTest(ByRef Online As Object, ByVal assemblyLocation As String, ByVal logName As String, ByVal HardwareType As Integer, ByVal supportsExtendedLog As Boolean) As Boolean
        Try
            Online.TestLogOn = GetTestLogOn(assemblyLocation)
            Dim logLimit = GetTestLogLimit(assemblyLocation)
            ' The log folder is trimmed before the new log is started; the limit is 0 when the
            ' config value cannot be read.
            Global.belmemex.util.FilesControl.limitFolder(Path.Combine(assemblyLocation, "log"), logLimit)
            Online.DevconTimeout = 12000
            Dim result As Boolean = False
            ' The extended StartLogging overload gets four extra empty strings after the log name.
            If supportsExtendedLog Then
                result = Online.StartLogging(Path.Combine(assemblyLocation, "log" & Path.DirectorySeparatorChar), logName, "", "", "", "")
            Else
                result = Online.StartLogging(Path.Combine(assemblyLocation, "log" & Path.DirectorySeparatorChar), logName)
            End If
            ' Device control is switched on even when StartLogging returned False.
            Online.DeviceControlOn = True
            Return result
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.ProgramError(Translate("Start Test Function FAILED!"), Translate("EMAX Hardware"))
            Return False
        End Try
    End Function
    Public Shared Function FinishTest(ByRef Online As Object, ByVal assemblyLocation As String) As Boolean
        Try
            Dim result As Boolean = Online.FinishLogging
            ' Device control is switched off after FinishLogging returns; if FinishLogging throws,
            ' it stays on.
            Online.DeviceControlOn = False
            Return result
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.ProgramError(Translate("Finish Test Function FAILED!"), Translate("EMAX Hardware"))
            Return False
        End Try
    End Function
    Public Shared Function GetTestLogOn(ByVal assemblyLocation As String) As Boolean
        Try
            Dim emaxDs As New DataSet()
            emaxDs.ReadXml(Path.Combine(assemblyLocation, "Req", "emaxcfg.xml"))
            ' Select("") returns every row, but only the first row is used; a missing file, table
            ' or row throws and ends in the catch.
            Dim rows() As DataRow = emaxDs.Tables("EMax_Hardware").Select("")
            Dim result As Boolean = rows(0)("TestLogOn")
            Return result
        Catch ex As Exception
            InformUser.ProgramError("Invalid value", "Get Test Log On")
            Return False
        End Try
    End Function
    Public Shared Function GetTestLogLimit(ByVal assemblyLocation As String) As Integer
        Try
            Dim emaxDs As New DataSet()
            emaxDs.ReadXml(Path.Combine(assemblyLocation, "Req", "emaxcfg.xml"))
            Dim rows() As DataRow = emaxDs.Tables("EMax_Hardware").Select("")
            ' The field is converted to Integer late-bound, so a non-numeric value lands in the
            ' catch and gives 0.
            Dim result As Integer = rows(0)("TestLogLimit")
            Return result
        Catch ex As Exception
            InformUser.ProgramError("Invalid value", "Get Test Log On")
            Return 0
        End Try
    End Function
End Class
