''' <summary>
''' Holds the shared "Notification" name string as a constant.
''' </summary>
Public Module NotificationKeys
    Public Const Notification As String = "Notification"
End Module
