' Describes a client by WCF endpoint address, which ClientEndpointMapper compares for duplicates.
Imports System.ServiceModel

Public Interface INotificationClient
   Property EndpointAddress() As EndpointAddress
   Property MachineName As String
End Interface
