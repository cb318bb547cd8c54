Imports UI.belmemex.ui.login

Public Class LoginModeTests

    <Fact>
    Public Sub EachLoginMode_HasItsStrategy()
        Dim factory As New AppModeLoginFactory
        Dim expected As New Dictionary(Of Global.belmemex.util.AppMode, Type) From {
            {Global.belmemex.util.AppMode.StandAlone, GetType(StandAloneModeLogin)},
            {Global.belmemex.util.AppMode.FieldTesterLocal, GetType(FieldTesterLocalModeLogin)},
            {Global.belmemex.util.AppMode.FieldTesterNetwork, GetType(FieldTesterNetworkModeLogin)},
            {Global.belmemex.util.AppMode.NetworkDesktop, GetType(NetworkDesktopModeLogin)},
            {Global.belmemex.util.AppMode.StationaryTester, GetType(StationaryTesterModeLogin)}}
        For Each pair In expected
            Dim strategy As IAppModeLogin = factory.GetMode(pair.Key)
            Assert.IsType(pair.Value, strategy)
            Assert.Equal(pair.Key, strategy.AppMode)
        Next
        Assert.Equal(5, factory.Modes.Count)
        Assert.Throws(Of Exception)(Function() factory.GetMode(Global.belmemex.util.AppMode.AccountManager))
    End Sub

End Class
