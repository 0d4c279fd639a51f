''' <summary>
''' Contract with one string property; ClientEndpointMapper passes it when loading clients.
''' </summary>
Public Interface INotificationClientValues
   Property ClientsValue As String
End Interface
