' Supplies default service settings through the AKeys singleton base. It provides a fixed default
' port string and a heartbeat interval string. The server address and port key names come from the
' ServiceKeys instance. A writable flag for storing a changed address starts as True.
Imports Utilities.OptionKeys
Imports Utilities.Contracts

Public Class ServiceDefaultKeys
   Inherits AKeys(Of ServiceDefaultKeys)
   Implements IServiceKeys

   Private _storeAddressWhenChanged As Boolean = True

   Public ReadOnly Property DefaultPort() As String
      Get
         Return "8737"
      End Get
   End Property
   Public ReadOnly Property ServerAddressKey() As String Implements IServiceKeys.ServerAddressKey
      Get
         ' Read from the ServiceKeys instance on each access rather than cached here.
         Return AKeys(Of ServiceKeys).Instance().NotificationServerAddress
      End Get
   End Property
   Public ReadOnly Property ServerPortKey() As String Implements IServiceKeys.ServerPortKey
      Get
         Return AKeys(Of ServiceKeys).Instance().NotificationServerPort
      End Get
   End Property

   Public ReadOnly Property DefaultHeartbeatInterval() As String
      Get
         Return "2"
      End Get
   End Property

   Public Property StoreAddressWhenChanged() As Boolean Implements IServiceKeys.StoreAddressWhenChanged
      Get
         Return Me._storeAddressWhenChanged
      End Get
      Set(ByVal value As Boolean)
         Me._storeAddressWhenChanged = value
      End Set
   End Property

End Class
