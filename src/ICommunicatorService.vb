' Duplex contract: clients register, unregister and send notifications, and receive them back
' through IClientCallback.
Imports System.ServiceModel

<ServiceContract(Namespace:="http://services.zenrator-inc.net", CallbackContract:=GetType(IClientCallback))> _
Public Interface ICommunicatorService
   ''' <summary>
   ''' Registration is request-reply, so the caller blocks until the service returns or faults.
   ''' </summary>
   <OperationContract(IsOneWay:=False)> _
   Sub RegisterClient(ByVal value As String)

   <OperationContract(IsOneWay:=True)> _
   Sub UnregisterClient(ByVal value As String)

   <OperationContract(IsOneWay:=True)> _
   Sub Notify(ByVal notification As String)

End Interface
