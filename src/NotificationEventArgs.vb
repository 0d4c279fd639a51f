''' <summary>
''' Event arguments carrying one notification through a public field.
''' </summary>
Public Class NotificationEventArgs
    Inherits EventArgs

    Public Notification As INotification

End Class
