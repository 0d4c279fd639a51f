''' <summary>
''' Explicit values keep each member's number fixed when members are added or reordered.
''' </summary>
Public Enum NotifyType
   Broadcast = 1
   BroadcastAddress = 2
   BroadcastHeartbeat = 3
   eRecording = 20
   eRecordingStatusChange = 21
   Licensing = 30
   Documents = 40
End Enum
