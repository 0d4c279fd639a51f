Imports Utilities.Repository
Imports Utilities.OptionKeys

''' <summary>
''' Holds the notification service's port, address and heartbeat values, building the address from
''' stored options on first read.
''' </summary>
Public Class NotificationServiceValues
   Inherits AKeys(Of NotificationServiceValues)

   Private Const DefaultPortIfNull As String = ""
   ''' <summary>
   ''' Format template where {0} takes the server address and {1} the port.
   ''' </summary>
   Private _baseAddress As String = "net.tcp://{0}:{1}"
   Private _serviceAddress As String = String.Empty
   Private _defaultPort As String = String.Empty

   Public Property DefaultPort() As String
      Get
         ' Empty or Nothing values fall back to DefaultPortIfNull, in both the getter and the
         ' setter.
         If String.IsNullOrEmpty(Me._defaultPort) Then
            Me._defaultPort = DefaultPortIfNull
         End If
         Return Me._defaultPort
      End Get
      Set(ByVal value As String)
         If String.IsNullOrEmpty(value) Then
            Me._defaultPort = DefaultPortIfNull
         Else
            Me._defaultPort = value
         End If
      End Set
   End Property
   Public Property ServiceAddress() As String
      Get
         Return getServerAddress(_serviceAddress)
      End Get
      Set(ByVal value As String)
         ' Setting a non-empty address bypasses the options lookup.
         Me._serviceAddress = value
      End Set
   End Property

   Private _defaultHeartbeatInterval As String = "2"
   ''' <summary>
   ''' Kept as text and stored without any validation.
   ''' </summary>
   Public Property DefaultHeartbeatInterval() As String
      Get
         Return _defaultHeartbeatInterval
      End Get
      Set(ByVal value As String)
         _defaultHeartbeatInterval = value
      End Set
   End Property

   Private Function getServerAddress(serviceAddress As String) As String
      ' The options are read only while the cached address is empty, so later reads return the
      ' same string.
      If String.IsNullOrEmpty(Me._serviceAddress) Then
         ' Reading ServiceAddress also overwrites DefaultPort with the stored port option.
         Me._defaultPort = GetValueFromOptions(ServiceDefaultKeys.Instance().ServerPortKey)
         Me._serviceAddress = GetValueFromOptions(ServiceDefaultKeys.Instance().ServerAddressKey)
         Me._serviceAddress = String.Format(Me._baseAddress, Me._serviceAddress, Me._defaultPort)
      End If
      Return Me._serviceAddress
   End Function
End Class
