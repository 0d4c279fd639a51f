Imports System.ServiceModel
Imports PrireVia
Imports Utilities.OptionKeys
Imports Xunit

''' <summary>
''' One server host is started for all tests in ServerTests and aborted when the class's tests are
''' done.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    Public ReadOnly Address As String = AKeys(Of NotificationServiceValues).Instance().ServiceAddress
    ''' <summary>
    ''' Fields are initialized in declaration order, so Address is set before Start uses it.
    ''' </summary>
    Private ReadOnly _host As ServiceHost = NotificationServer.NotificationServer.Start(Address)

    Public Sub Dispose() Implements IDisposable.Dispose
        _host.Abort()
    End Sub
End Class

Public Class ServerTests
    Implements IClassFixture(Of ServerFixture)

    Private ReadOnly _server As ServerFixture

    Public Sub New(server As ServerFixture)
        _server = server
    End Sub

    Private Class Callback
        Implements IClientCallback

        ''' <summary>
        ''' Callbacks arrive on a thread other than the test's, so a BlockingCollection lets the
        ''' test wait for each one with a timeout.
        ''' </summary>
        Public ReadOnly Received As New Concurrent.BlockingCollection(Of String)

        Public Sub NotificationReceived(notification As String) Implements IClientCallback.NotificationReceived
            Received.Add(notification)
        End Sub
    End Class

    <Fact>
    Public Sub NotifyReachesRegisteredCallbacksUntilUnregistered()
        Dim callback As New Callback()
        Dim proxy As New CommunicatorClientProxy(callback, New EndpointAddress(_server.Address & NotificationServer.NotificationServer.CommunicatorPath))
        proxy.Register("tests")
        Dim notification = MessageFactory.GetContainer(NotifyType.Documents)
        Dim text As String = Nothing
        Dim openConnections = OpenConnectionsToTheServer()

        notification.Message = "sent to the stored address"
        NotificationConnector.Notify(notification)
        Assert.True(callback.Received.TryTake(text, 10000))
        Assert.Equal(notification.ToString(), text)

        notification.Message = "sent with an empty address"
        ' An empty address still reaches the server at its stored address.
        NotificationConnector.Notify(notification, "")
        Assert.True(callback.Received.TryTake(text, 10000))
        Assert.Equal(notification.ToString(), text)

        proxy.Unregister("tests")
        ' The pause gives the server time to drop the callback before the next Notify.
        Threading.Thread.Sleep(500)
        NotificationConnector.Notify(notification)
        Assert.False(callback.Received.TryTake(text, 1000))
        ' The proxy's own connection stays open throughout, so it counts the same both times.
        Assert.Equal(openConnections, OpenConnectionsToTheServer())
        proxy.Abort()
    End Sub

    Private Function OpenConnectionsToTheServer() As Integer
        Dim port = New Uri(_server.Address).Port
        Return Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpConnections().Count(
            Function(c) c.RemoteEndPoint.Port = port AndAlso c.State = Net.NetworkInformation.TcpState.Established)
    End Function

    <Fact>
    Public Sub NotifyWhereNothingListensThrowsWithItsLocation()
        Dim failure = Assert.ThrowsAny(Of Exception)(
            Sub() NotificationConnector.Notify(MessageFactory.GetContainer(NotifyType.Broadcast), "net.tcp://localhost:1/"))
        Assert.Equal("NotificationPluginClient.Notify(string)", failure.Data("Method Location"))
    End Sub

End Class
