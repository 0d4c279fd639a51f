' Plain implementation of INotificationClient holding an endpoint address and a machine name.
Imports System.ServiceModel

Public Class NotificationClient
   Implements INotificationClient

   Public Property EndpointAddress() As EndpointAddress Implements INotificationClient.EndpointAddress
   Public Property MachineName() As String Implements INotificationClient.MachineName

   Sub New()
      ' MachineName starts empty rather than Nothing; EndpointAddress stays Nothing until set.
      _machineName = String.Empty
   End Sub
End Class
