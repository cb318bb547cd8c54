' Decides whether a ConnectionToken's settings are acceptable for this database, with different
' checks for SQL and Windows authentication. The checks only inspect the token's fields and never
' connect.
Namespace BelmeMex.Diagnostic.Connection
Public Class MCEGoldDatabase

    ''' <summary>
    ''' Shared across all instances, so constructing any instance resets it to "" for all of them.
    ''' </summary>
    Private Shared _serverTestMode As String

    Public Sub New()
        _serverTestMode = ""
    End Sub

    Public Function IsValidMCEGoldDatabase(ByVal sConnectToken As ConnectionToken) As Boolean
        If sConnectToken.IsSqlAuth Then
            Return IsValidMceGoldSqlConnection(sConnectToken)
        Else
            Return IsValidMceGoldWinsAuthConnection(sConnectToken)
        End If
    End Function

    Private Function IsValidMceGoldSqlConnection(ByVal sConnectToken As ConnectionToken) As Boolean
        Dim isValid As Boolean = True
        ' With the empty mode set by the constructor, the length checks below always apply. The
        ' non-short-circuit Or evaluates all three lengths, so Database, Login and Password must
        ' all be non-null.
        If Not (_serverTestMode.ToLower = "express edition" Or _serverTestMode.ToLower = "msde") Then
            If sConnectToken.Database.Length = 0 Or sConnectToken.Login.Length = 0 Or sConnectToken.Password.Length = 0 Then isValid = False
        End If
        Return isValid
    End Function

    Private Function IsValidMceGoldWinsAuthConnection(ByVal sConnectToken As ConnectionToken) As Boolean
        Dim isValid As Boolean = True
        ' The match ignores case, so "PC\MCEGOLD" skips the mask check. Both suffixes are needed
        ' because "mcegold_ee" does not end with "mcegold".
        If Not (sConnectToken.Server.Trim.ToLower.EndsWith("mcegold_ee") Or sConnectToken.Server.Trim.ToLower.EndsWith("mcegold")) Then
            If sConnectToken.Login = "********" And sConnectToken.Password = "********" Then isValid = False
        End If
        Return isValid
    End Function
End Class
End Namespace
