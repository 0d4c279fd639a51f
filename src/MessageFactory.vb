''' <summary>
''' Maps a NotifyType to the class that carries it, falling back to BroadcastNotification for
''' unlisted types. It then sets Type on every container, so a BroadcastAddress request yields a
''' BroadcastNotification typed BroadcastAddress, not Broadcast.
''' </summary>
Public Class MessageFactory

    Public Shared Function GetContainer(ByVal type As NotifyType) As INotification
        Dim container As INotification = Nothing

        Select Case type
            Case NotifyType.BroadcastAddress, NotifyType.Broadcast
                container = New BroadcastNotification
            Case NotifyType.Documents
                container = New DocumentNotification(type)
            Case NotifyType.eRecording, NotifyType.eRecordingStatusChange
                container = New ERecordingNotification(type)
            Case NotifyType.Licensing
                container = New LicensingNotification(type)
            Case Else
                container = New BroadcastNotification(type)
        End Select

        container.Type = type
        Return container
    End Function


End Class
