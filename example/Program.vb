' The library's example: receives what the notification server relays, sends two notifications,
' runs a heartbeat, and keeps a client list. Start the server stand-in first (see README.md).
Imports System.ServiceModel
Imports PrireVia
Imports Utilities.OptionKeys

Module Program

    ''' <summary>
    ''' The duplex callback given to the proxy below. The server calls NotificationReceived with
    ''' each notification's text, and the text is handed on through
    ''' CallbackNotifier.NotificationReady.
    ''' </summary>
    Private Class Callback
        Implements IClientCallback

        Public Sub NotificationReceived(notification As String) Implements IClientCallback.NotificationReceived
            CallbackNotifier.NotificationReady(notification)
        End Sub
    End Class

    Private Class ClientValues
        Implements INotificationClientValues

        Public Property ClientsValue As String Implements INotificationClientValues.ClientsValue
    End Class

    Sub Main()
        Dim factory As New BroadcastFactory()
        Dim received As New Threading.CountdownEvent(2)
        CallbackNotifier.Notification =
            Sub(text)
                ' The text is turned back into a typed container. As the tests show, an eRecording
                ' type id gives an ERecordingNotification, and an unmapped id gives a
                ' BroadcastNotification.
                Dim notification = factory.ConvertToNotification(text)
                Console.WriteLine("Received {0}: {1}", notification.Type, notification.Message)
                If TypeOf notification Is ERecordingNotification Then
                    Dim eRecording As ERecordingNotification = notification
                    ' The package sent below has RelatedUserIds {3, 7}, so user 7 is in the list
                    ' and user 4 is not.
                    Console.WriteLine("  notify user 7: {0}, user 4: {1}", eRecording.ShouldBeNotified(7), eRecording.ShouldBeNotified(4))
                End If
                received.Signal()
            End Sub

        Dim address = AKeys(Of NotificationServiceValues).Instance().ServiceAddress
        ' "/Communicator" is the same path the server adds after this address
        ' (NotificationServer.CommunicatorPath) for its duplex endpoint.
        Dim proxy As New CommunicatorClientProxy(New Callback(), New EndpointAddress(address & "/Communicator"))
        ' The server keeps one callback per registered name. Registering again with the same name
        ' replaces the earlier callback.
        proxy.Register("example")

        Dim document = MessageFactory.GetContainer(NotifyType.Documents)
        document.Message = "Document 12 was signed"
        ' This sends to the server, which passes the text to every registered callback, including
        ' this program's.
        NotificationConnector.Notify(document)
        Dim record = MessageFactory.GetContainer(NotifyType.eRecording)
        record.Message = "eRecord ER-5 moved to queue 2"
        record.Data = New ERecordNotificationPackage With {.Id = 5, .Number = "ER-5", .CurrentQueueId = 2,
                                                          .RelatedUserIds = New List(Of Int32) From {3, 7}}
        NotificationConnector.Notify(record)
        ' The Boolean result is not checked, so after ten seconds the program goes on even if
        ' fewer than two notifications arrived.
        received.Wait(TimeSpan.FromSeconds(10))

        ' With a 300 ms interval and a one-second sleep, a few heartbeat pings are printed before
        ' StopInterval. The Using block then disposes the heartbeat.
        Using heartbeat As New NotificationHeartbeat(TimeSpan.FromMilliseconds(300))
            AddHandler heartbeat.HeartbeatReady,
                Sub(sender, e) Console.WriteLine("Heartbeat: {0}", CType(e, NotificationEventArgs).Notification.Message)
            heartbeat.BeginInterval()
            Threading.Thread.Sleep(1000)
            heartbeat.StopInterval()
        End Using

        Dim mapper As New ClientEndpointMapper(New ClientValues With {.ClientsValue = ClientsXml.Clients()})
        Dim desk1 As New NotificationClient With {.EndpointAddress = New EndpointAddress("net.tcp://desk-1/"), .MachineName = "DESK-1"}
        mapper.AddClient(desk1)
        mapper.AddClient(New NotificationClient With {.EndpointAddress = New EndpointAddress("net.tcp://desk-2/"), .MachineName = "DESK-2"})
        mapper.AddClient(New NotificationClient With {.EndpointAddress = New EndpointAddress("net.tcp://desk-3/"), .MachineName = "DESK-3"})
        ' Remove matches clients by address. Only DESK-2 and DESK-3 of the three clients added
        ' here remain.
        mapper.Remove(desk1)
        Repository.Clients.StoreAllClients(mapper.Clients.ToList())
        For Each client In Repository.Clients.GetAllClients()
            Console.WriteLine("Stored client {0} on {1}", client.EndpointAddress.Uri, client.MachineName)
        Next

        ' Unregistering makes the server drop this callback. Abort then closes the proxy's
        ' channel.
        proxy.Unregister("example")
        proxy.Abort()
    End Sub

End Module
