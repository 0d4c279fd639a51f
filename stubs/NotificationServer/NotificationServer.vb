' Stand-in for the notification server, which is not to be had here. It hosts the endpoint that
' NotificationConnector sends to and the duplex endpoint that CommunicatorClientProxy registers
' with, and hands each notification it receives to every registered client's callback.
Imports System.ServiceModel
Imports PrireVia
Imports Utilities.Networking
Imports Utilities.OptionKeys

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class NotificationServer
    Implements INotifierService, ICommunicatorService

    ''' <summary>
    ''' The duplex endpoint's path, after the service address.
    ''' </summary>
    Public Const CommunicatorPath As String = "/Communicator"

    Private ReadOnly _clients As New Dictionary(Of String, IClientCallback)

    Public Shared Sub Main()
        Dim address = AKeys(Of NotificationServiceValues).Instance().ServiceAddress
        Start(address)
        Console.WriteLine("Notification server stand-in listening at {0} and {0}{1}", address, CommunicatorPath)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Shared Function Start(address As String) As ServiceHost
        Dim host As New ServiceHost(New NotificationServer())
        Dim binding = ServiceBindings.TCPBindings(BindingValueType.Large)
        host.AddServiceEndpoint(GetType(INotifierService), binding, address)
        host.AddServiceEndpoint(GetType(ICommunicatorService), binding, address & CommunicatorPath)
        host.Open()
        Return host
    End Function

    Public Sub RegisterClient(name As String) Implements ICommunicatorService.RegisterClient
        SyncLock _clients
            _clients(name) = OperationContext.Current.GetCallbackChannel(Of IClientCallback)()
        End SyncLock
        Console.WriteLine("Registered {0}", name)
    End Sub

    Public Sub UnregisterClient(name As String) Implements ICommunicatorService.UnregisterClient
        SyncLock _clients
            _clients.Remove(name)
        End SyncLock
        Console.WriteLine("Unregistered {0}", name)
    End Sub

    Public Sub Notify(notification As String) Implements INotifierService.Notify, ICommunicatorService.Notify
        Console.WriteLine("Received {0}", notification)
        Dim callbacks As IClientCallback()
        SyncLock _clients
            callbacks = _clients.Values.ToArray()
        End SyncLock
        For Each callback In callbacks
            callback.NotificationReceived(notification)
        Next
    End Sub

End Class
