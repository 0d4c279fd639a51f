' Builds and parses XML notifications. Outgoing: MessageFactory picks a container by NotifyType,
' the container is filled with message and data, and the ToXml extension serializes it. Incoming:
' text or an XElement is turned back into an INotification through ToNotification, and can be
' flattened into a string-keyed dictionary.
Imports System.IO
Imports System.Xml

Public Class BroadcastFactory

    Private Function CreateXmlNotification(notification As INotification) As XElement
        Return notification.ToXml
    End Function

    Public Function CreateXmlNotification(ByVal message As String, _
                                          type As NotifyType, _
                                          data As Object) As XElement
        Dim notification = MessageFactory.GetContainer(type)
        notification.Message = message
        notification.Data = data
        Return CreateXmlNotification(notification)
    End Function

    Public Function ConvertToNotification(ByVal data As Object) As INotification
        ' The object's ToString text is encoded as UTF-8 and parsed, so text that is not
        ' well-formed XML makes XElement.Load throw.
        Dim memStream As New IO.MemoryStream(Text.Encoding.UTF8.GetBytes(data.ToString))
        Dim xmlTextReader As XmlReader = XmlReader.Create(memStream)
        Return ConvertToNotification(XElement.Load(xmlTextReader))
    End Function

    Public Function ConvertToNotification(ByVal xmlMessage As XElement) As INotification
        Return xmlMessage.ToNotification
    End Function

    Public Function ConvertToLookup(ByVal xmlMessage As XElement) As Dictionary(Of String, Object)
        Dim notificationInfo = xmlMessage.ToNotification
        Dim result As New Dictionary(Of String, Object)

        ' The keys are fixed: "Message", "Type" holding the enum name, and "Data".
        result.Add("Message", notificationInfo.Message)
        result.Add("Type", notificationInfo.Type.ToString)
        result.Add("Data", notificationInfo.Data)

        Return result
    End Function
End Class
