' Stand-in for the maker's Utilities library (Networking): the TCP binding that the proxies use,
' without Windows security so that it works under Mono, and the typed duplex proxy base.
Imports System.ServiceModel
Imports System.ServiceModel.Channels

Namespace Networking

    Public Enum BindingValueType
        Large = 1
    End Enum

    Public NotInheritable Class ServiceBindings

        ''' <summary>
        ''' Large raises the message size quotas to their highest.
        ''' </summary>
        Public Shared Function TCPBindings(valueType As BindingValueType) As NetTcpBinding
            Dim binding As New NetTcpBinding(SecurityMode.None)
            If valueType = BindingValueType.Large Then
                binding.MaxReceivedMessageSize = Integer.MaxValue
                binding.MaxBufferSize = Integer.MaxValue
                binding.ReaderQuotas.MaxStringContentLength = Integer.MaxValue
                binding.ReaderQuotas.MaxArrayLength = Integer.MaxValue
            End If
            Return binding
        End Function

    End Class

End Namespace

Namespace Networking.ServiceModelEx

    ''' <summary>
    ''' A duplex proxy whose callback instance is typed as C.
    ''' </summary>
    Public MustInherit Class DuplexClientBase(Of T As Class, C)
        Inherits System.ServiceModel.DuplexClientBase(Of T)

        Protected Sub New(callback As C, binding As Binding, address As EndpointAddress)
            MyBase.New(New InstanceContext(callback), binding, address)
        End Sub

    End Class

End Namespace
