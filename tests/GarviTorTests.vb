Imports garviTor
Imports Xunit

Public Class GarviTorTests
    <Fact>
    Public Sub MessageManagerSendRaisesSendMessageWithTextAndType()
        Dim got As MessageEventArgs = Nothing
        Dim handler As MessageManager.SendMessageEventHandler = Sub(s, e) got = e
        AddHandler MessageManager.SendMessage, handler
        Try
            ' The asserts run after the handler is removed, so they rely on Send raising
            ' SendMessage before it returns.
            MessageManager.Send(Me, New MessageEventArgs("x", MessageEventArgs.EMessageType.Warning))
        Finally
            RemoveHandler MessageManager.SendMessage, handler
        End Try
        Assert.Equal("x", got.Message)
        Assert.Equal(MessageEventArgs.EMessageType.Warning, got.MessageType)
    End Sub
End Class
