' Callback contract for pushing notification strings to clients; the server does not wait.
Imports System.ServiceModel

' The callback interface.
Public Interface IClientCallback

   <OperationContract(IsOneWay:=True)> _
   Sub NotificationReceived(ByVal notification As String)

End Interface
