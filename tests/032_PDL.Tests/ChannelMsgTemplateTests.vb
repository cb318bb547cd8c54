''' <summary>
''' The channel message template (getChannelMsgTemplate) through the loaded data layer over the
''' stand-in: the message rows with the channel message rows a channel message is written into.
''' </summary>
<Collection("pdl")>
Public Class ChannelMsgTemplateTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub ChannelMsgTemplate_HoldsTheMessageAndChannelMessageTables()
        Dim template As DataSet = _f.Pdl.getChannelMsgTemplate()

        Assert.NotNull(template)
        Assert.True(template.Tables.Contains("q_belmemex_msg_tmp"))
        Assert.True(template.Tables.Contains("q_belmemex_channel_msg_tmp"))
    End Sub
End Class
