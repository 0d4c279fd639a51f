''' <summary>
''' Categories for INotification.Type, numbered in separate groups: 0–3, 20–21, 30 and 40.
''' </summary>
Public Enum NotifyType
   Unknown = 0
   Broadcast = 1
   BroadcastAddress = 2
   BroadcastHeartbeat = 3
   eRecording = 20
   eRecordingStatusChange = 21
   Licensing = 30
   Documents = 40
End Enum
