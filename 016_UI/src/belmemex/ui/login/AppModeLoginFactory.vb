' Maps each application mode to one login strategy object. All of them are built once in the
' constructor, so GetMode hands back the same instance on every call for a given mode.
Imports belmemex.util

Namespace belmemex.ui.login
Public Class AppModeLoginFactory
    Private _loginModeHash As New Dictionary(Of AppMode, IAppModeLogin)


    Public Sub New()
        _loginModeHash.Add(AppMode.StandAlone, New StandAloneModeLogin())
        _loginModeHash.Add(AppMode.FieldTesterLocal, New FieldTesterLocalModeLogin())
        _loginModeHash.Add(AppMode.FieldTesterNetwork, New FieldTesterNetworkModeLogin())
        _loginModeHash.Add(AppMode.NetworkDesktop, New NetworkDesktopModeLogin())
        _loginModeHash.Add(AppMode.StationaryTester, New StationaryTesterModeLogin())
    End Sub

    Public Function GetMode(ByVal app_mode As AppMode) As IAppModeLogin
        If _loginModeHash.ContainsKey(app_mode) Then
            Return _loginModeHash.Item(app_mode)
        Else
            ' Any AppMode value not added in the constructor fails here with a general Exception
            ' rather than returning Nothing.
            Throw New Exception("That is not a valid login appMode")
        End If
    End Function

    Public Function Modes() As ICollection(Of IAppModeLogin)
        Return _loginModeHash.Values()
    End Function

End Class
End Namespace
