''' <summary>
''' Keeps one shared multicast callback for ready notification messages; assigning Notification adds
''' the new delegate to those already combined instead of replacing them.
''' </summary>
Public Class CallbackNotifier

    Public Delegate Sub NotificationIsReady(ByVal notificationMessage As String)
    Public Shared NotificationReady As NotificationIsReady = Nothing

    Public Shared Property Notification As NotificationIsReady
        Get
            Return NotificationReady
        End Get
        Set(value As NotificationIsReady)
            NotificationReady = CType([Delegate].Combine(NotificationReady, value), NotificationIsReady)
        End Set
    End Property

End Class
