Imports PrireVia
Imports Xunit

Public Class NotificationTests

    ''' <summary>
    ''' Several types share a container: both broadcast variants and the heartbeat map to
    ''' BroadcastNotification, and both eRecording types map to ERecordingNotification.
    ''' </summary>
    <Theory>
    <InlineData(NotifyType.Broadcast, GetType(BroadcastNotification))>
    <InlineData(NotifyType.BroadcastAddress, GetType(BroadcastNotification))>
    <InlineData(NotifyType.Documents, GetType(DocumentNotification))>
    <InlineData(NotifyType.eRecording, GetType(ERecordingNotification))>
    <InlineData(NotifyType.eRecordingStatusChange, GetType(ERecordingNotification))>
    <InlineData(NotifyType.Licensing, GetType(LicensingNotification))>
    <InlineData(NotifyType.BroadcastHeartbeat, GetType(BroadcastNotification))>
    Public Sub GetContainerGivesTheMappedContainerAsNotificationXml(type As NotifyType, container As Type)
        Dim notification = MessageFactory.GetContainer(type)
        Assert.IsType(container, notification)
        Assert.Equal(type, notification.Type)
        ' ToString gives XML whose root element is named NotificationKeys.Notification. Its type
        ' element's id attribute holds the enum value as a number, for example Documents written
        ' as CInt(NotifyType.Documents).
        Dim xml = XElement.Parse(notification.ToString())
        Assert.Equal(NotificationKeys.Notification, xml.Name.LocalName)
        Assert.Equal(CInt(type).ToString(), xml.<type>.@id)
    End Sub

    <Fact>
    Public Sub BroadcastFactoryGivesTheSentNotificationBack()
        Dim factory As New BroadcastFactory()
        Dim xml = factory.CreateXmlNotification("Document 12 was signed", NotifyType.Documents, "12")
        ' The string and XElement overloads must give the same container, message and data.
        For Each received In {factory.ConvertToNotification(xml.ToString()), factory.ConvertToNotification(xml)}
            Assert.IsType(Of DocumentNotification)(received)
            Assert.Equal("Document 12 was signed", received.Message)
            Assert.Equal("12", received.Data)
        Next
        Dim lookup = factory.ConvertToLookup(xml)
        ' The lookup is keyed Message, Type and Data. Type holds the enum name, here "Documents",
        ' not the number.
        Assert.Equal({"Document 12 was signed", "Documents", "12"}, {lookup("Message"), lookup("Type"), lookup("Data")})

        ' Type id 99 matches no mapping. The factory falls back to BroadcastNotification and keeps
        ' 99 as the Type.
        Dim unmapped = factory.ConvertToNotification(<Notification><message/><type id="99"/><data/></Notification>)
        Assert.IsType(Of BroadcastNotification)(unmapped)
        Assert.Equal(99, CInt(unmapped.Type))
    End Sub

    <Fact>
    Public Sub ERequestConvertDataReadsBackThePackage()
        Dim package As New ERequestNotificationPackage With {.Id = 4, .Number = "RQ-4", .CurrentQueueId = 9,
                                                             .RelatedUserIds = New List(Of Integer) From {2, 5}}
        ' In this round trip, PreviousQueueId was never set, so it reads back as Nothing. The list
        ' {2, 5} keeps its order.
        Dim read As ERequestNotificationPackage = ERequestNotification.ConvertData(package.ToString())
        Assert.Equal(4, read.Id)
        Assert.Equal("RQ-4", read.Number)
        Assert.Null(read.PreviousQueueId)
        Assert.Equal(9, read.CurrentQueueId)
        Assert.Equal({2, 5}, read.RelatedUserIds)
    End Sub

    <Fact>
    Public Sub ERecordingContainerTellsWhoIsToBeNotified()
        Dim package As New ERecordNotificationPackage With {.Id = 5, .Number = "ER-5", .CurrentQueueId = 2,
                                                            .RelatedUserIds = New List(Of Int32) From {3, 7}}
        Dim record As ERecordingNotification = MessageFactory.GetContainer(NotifyType.eRecording)
        record.Data = package
        ' The default indexer asks whether a user is to be notified. 7 is in RelatedUserIds {3,
        ' 7}, while 4 is not.
        Assert.True(record(7))
        Assert.False(record(4))

        Dim read As ERecordNotificationPackage = ERecordingNotification.ConvertData(package.ToString())
        Assert.Equal(5, read.Id)
        Assert.Equal("ER-5", read.Number)
        Assert.Null(read.PreviousQueueId)
        Assert.Equal(2, read.CurrentQueueId)

        Dim empty As ERecordingNotification = MessageFactory.GetContainer(NotifyType.eRecording)
        ' A container whose Data was never set notifies no user.
        Assert.False(empty(7))
    End Sub

    <Fact>
    Public Sub ServiceAddressIsBuiltFromTheStoredOptions()
        ' Expects the address built from the options on this machine: host localhost, port 8737.
        Assert.Equal("net.tcp://localhost:8737", New NotificationServiceValues().ServiceAddress)
    End Sub

    <Fact>
    Public Sub HeartbeatRaisesPingsUntilStopped()
        ' Pings are raised away from the test thread, so a BlockingCollection lets the test wait
        ' for them with a timeout.
        Dim pings As New Concurrent.BlockingCollection(Of INotification)
        Using heartbeat As New NotificationHeartbeat(TimeSpan.FromMilliseconds(50))
            AddHandler heartbeat.HeartbeatReady, Sub(sender, e) pings.Add(CType(e, NotificationEventArgs).Notification)
            heartbeat.BeginInterval()
            Dim ping As INotification = Nothing
            Assert.True(pings.TryTake(ping, 5000))
            Assert.Equal(NotifyType.BroadcastHeartbeat, ping.Type)

            heartbeat.StopInterval()
            ' The 200 ms sleep lets any tick already under way land. The loop then drains what
            ' arrived, so the last assertion sees only pings raised after StopInterval, with 500
            ' ms spanning ten 50 ms intervals.
            Threading.Thread.Sleep(200)
            While pings.TryTake(ping)
            End While
            Assert.False(pings.TryTake(ping, 500))
        End Using
    End Sub

End Class
