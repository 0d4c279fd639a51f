' Abstract contract that subclasses fill in to load notification clients, either from a given
' INotificationClientValues or without input, and to store a whole client list.
Namespace DataAccess

    Public MustInherit Class AClientProvider

        Public MustOverride Function GetAllClients(ByVal xmlClients As INotificationClientValues) As List(Of INotificationClient)
        Public MustOverride Function GetAllClients() As List(Of INotificationClient)
        Public MustOverride Sub StoreAllClients(ByVal clients As List(Of INotificationClient))

    End Class

End Namespace
