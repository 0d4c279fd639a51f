' One-way contract for registering and unregistering clients by a string value, so callers never
' wait for either call.
Imports System.ServiceModel

<ServiceContract(Namespace:="http://services.zenrator-inc.net")> _
Public Interface INotifierServer

   <OperationContract(IsOneWay:=True)> _
   Sub RegisterClient(ByVal value As String)

   <OperationContract(IsOneWay:=True)> _
   Sub UnregisterClient(ByVal value As String)

End Interface
