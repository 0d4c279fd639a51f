''' <summary>
''' Contract exposing one read-write string property, ClientListKey.
''' </summary>
Public Interface INotificationClientKeys
   Property ClientListKey As String
End Interface
