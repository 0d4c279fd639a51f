Imports System.ServiceModel
Imports PrireVia
Imports Xunit

Public Class ClientTests

    Private Class ClientValues
        Implements INotificationClientValues

        Public Property ClientsValue As String Implements INotificationClientValues.ClientsValue
    End Class

    ''' <summary>
    ''' Builds a client from its endpoint address and machine name.
    ''' </summary>
    Private Shared Function client(address As String, machine As String) As INotificationClient
        Return New NotificationClient With {.EndpointAddress = New EndpointAddress(address), .MachineName = machine}
    End Function

    <Fact>
    Public Sub StoredClientsComeBackWithTheirAddressesAndMachineNames()
        ' The stored list comes back in the same order, with its addresses and machine names
        ' intact.
        Repository.Clients.StoreAllClients(New List(Of INotificationClient) From {
            client("net.tcp://desk-1/", "DESK-1"), client("net.tcp://desk-2/", "DESK-2")})
        Dim stored = Repository.Clients.GetAllClients()
        Assert.Equal({"net.tcp://desk-1/", "net.tcp://desk-2/"}, stored.Select(Function(c) c.EndpointAddress.Uri.ToString()))
        Assert.Equal({"DESK-1", "DESK-2"}, stored.Select(Function(c) c.MachineName))

        ' This overload reads clients from the XML it is given rather than from the store. One
        ' Client element with an address and a machine name gives exactly one client.
        Dim given = Repository.Clients.GetAllClients(New ClientValues With {.ClientsValue =
            <BrateNoClients><Client><EndpointAddress>net.tcp://desk-3/</EndpointAddress><MachineName>DESK-3</MachineName></Client></BrateNoClients>.ToString()})
        Assert.Equal("DESK-3", given.Single().MachineName)
        ' The clients XML from ClientsXml.Clients() gives no clients.
        Assert.Empty(Repository.Clients.GetAllClients(New ClientValues With {.ClientsValue = ClientsXml.Clients()}))
    End Sub

    <Fact>
    Public Sub ClientEndpointMapperHoldsEachAddressOnce()
        Dim mapper As New ClientEndpointMapper(New ClientValues With {.ClientsValue = ClientsXml.Clients()})
        Dim desk = client("net.tcp://desk-9/", "DESK-9")
        mapper.AddClient(desk)
        ' The address is already held, so this client is ignored and DESK-9 keeps its machine
        ' name.
        mapper.AddClient(client("net.tcp://desk-9/", "OTHER"))
        Assert.Equal("DESK-9", mapper.Clients.Single(Function(c) c.EndpointAddress.Uri = desk.EndpointAddress.Uri).MachineName)
        ' Removal goes by address. A client with the same address but machine name OTHER still
        ' removes DESK-9.
        mapper.Remove(client("net.tcp://desk-9/", "OTHER"))
        Assert.DoesNotContain(mapper.Clients, Function(c) c.EndpointAddress.Uri = desk.EndpointAddress.Uri)
    End Sub

End Class
