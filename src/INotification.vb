''' <summary>
''' Shape of a notification: message text, a NotifyType category and arbitrary attached data.
''' </summary>
Public Interface INotification
   Property Message() As String
   Property Type() As NotifyType
   Property Data() As Object
End Interface
