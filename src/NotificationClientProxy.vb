' Typed WCF client for INotifierService over a TCP binding from the utilities library.
Imports System.ServiceModel
Imports Utilities.Networking
Imports Utilities.Networking.ServiceBindings

Public Class NotificationClientProxy
   Inherits System.ServiceModel.ClientBase(Of INotifierService)

   Public Sub New(ByVal address As EndpointAddress)
      MyBase.New(TCPBindings(BindingValueType.Large), address)
   End Sub

   Public Sub Notify(ByVal notification As String)
      ' Goes straight to the channel, so communication failures reach the caller as exceptions.
      Channel.Notify(notification)
   End Sub
End Class
