Imports System.ServiceModel
Imports Utilities.Networking
Imports Utilities.Networking.ServiceBindings
Imports Utilities.Networking.ServiceModelEx

''' <summary>
''' Duplex proxy: the callback instance receives the NotificationReceived calls that the service
''' sends over the same TCP channel.
''' </summary>
Public Class CommunicatorClientProxy
   Inherits DuplexClientBase(Of ICommunicatorService, IClientCallback)

   ' Public constructor.
   Public Sub New(ByVal callbackInstance As IClientCallback, ByVal address As EndpointAddress)
      MyBase.New(callbackInstance, TCPBindings(BindingValueType.Large), address)
   End Sub

   ' Wrapper for the WCF proxy's operation.
   Public Sub Register(ByVal name As String)
      ' Waits for the service's reply, since RegisterClient is not one-way.
      MyBase.Channel.RegisterClient(name)
   End Sub

   ' Wrapper for the WCF proxy's operation.
   Public Sub Unregister(ByVal name As String)
      MyBase.Channel.UnregisterClient(name)
   End Sub

   ' Wrapper for the WCF proxy's operation.
   Public Sub Notify(ByVal notification As String)
      MyBase.Channel.Notify(notification)
   End Sub

End Class
