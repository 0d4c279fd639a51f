' One-way contract that NotificationClientProxy calls to send a notification string.
Imports System.ServiceModel

<ServiceContract(Namespace:="http://services.zenrator-inc.net")> _
Public Interface INotifierService

   <OperationContract(IsOneWay:=True)> _
   Sub Notify(ByVal notification As String)

End Interface
