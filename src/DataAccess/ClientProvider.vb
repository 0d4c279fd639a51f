' Loads and saves the list of notification clients as XML. GetAllClients reads the XML from the
' options value under the connected-clients key, or from a passed holder's ClientsValue, and
' parses it into NotificationClient objects; StoreAllClients serialises the list and writes it
' back under the same key. Reading and writing share one layout, with Client elements holding
' EndpointAddress and MachineName children under a BrateNoClients root.
Imports System.ServiceModel
Imports PrireVia.DataAccess
Imports Utilities
Imports Utilities.Repository
Imports Utilities.Extensions.XMLExtensions

Namespace DataAccess
Public Class ClientProvider
    Inherits AClientProvider

#Region " Public "

    Public Overrides Function GetAllClients() As List(Of INotificationClient)
        Dim xml = Options.GetValueFromOptions(Keys.Services.ConnectedClientsKey)
        Return convertXmlToClients(xml)
    End Function

    Public Overrides Function GetAllClients(xmlClients As INotificationClientValues) As System.Collections.Generic.List(Of INotificationClient)
        Return convertXmlToClients(xmlClients.ClientsValue)
    End Function

    Public Overrides Sub StoreAllClients(clients As List(Of INotificationClient))
        Dim xml = convertClientsToXml(clients)
        Options.ChangeOptionsValue(xml, Keys.Services.ConnectedClientsKey)
    End Sub

#End Region

#Region " Private "

    Private Function convertXmlToClients(xmlData As String) As List(Of INotificationClient)
        Dim clientsXml = xmlData.ToQueryable

        Dim clientQuery = From client In clientsXml _
                          Select New With {.LastAccessed = client.@lastAccessed, _
                                           .EndpointAddress = client.<EndpointAddress>.Value, _
                                           .MachineName = client.<MachineName>.Value}

        Dim clients As New List(Of INotificationClient)

        For Each client In clientQuery
            ' Entries lacking an EndpointAddress child are dropped rather than passed to the
            ' EndpointAddress constructor; MachineName may remain Nothing.
            If client.EndpointAddress IsNot Nothing Then
                clients.Add(New NotificationClient With {.EndpointAddress = New EndpointAddress(client.EndpointAddress), .MachineName = client.MachineName})
            End If
        Next

        Return clients
    End Function

    Private Function convertClientsToXml(clients As List(Of INotificationClient)) As String
        ' Each client becomes one Client element stamped with the current time; an empty list
        ' yields a bare root with no children.
        Dim xml =
            <BrateNoClients>
                <%= From client In clients _
                    Select <Client lastVerified=<%= Date.Now %>>
                               <EndpointAddress><%= client.EndpointAddress %></EndpointAddress>
                               <MachineName><%= client.MachineName %></MachineName>
                           </Client>
                %>
            </BrateNoClients>

        Return xml.ToString
    End Function

#End Region

End Class
End Namespace
