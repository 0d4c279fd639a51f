' Keeps one process-wide list of notification clients, loaded from the repository by whichever
' constructor runs first, and lets callers add or remove entries keyed by endpoint address. Later
' instances reuse that list, so the values passed to the second constructor only matter if it is
' the first one called. Add and remove lock on the shared list.
Imports System.ServiceModel

Public Class ClientEndpointMapper

   ''' <summary>
   ''' Shared by all instances, so every mapper sees the same clients.
   ''' </summary>
   Private Shared _clients As List(Of INotificationClient)
   Public ReadOnly Property Clients() As IEnumerable(Of INotificationClient)
      Get
         Return _clients
      End Get
   End Property

   Public Sub New()
      If _clients Is Nothing Then
         _clients = Repository.Clients.GetAllClients()
      End If
   End Sub

   Public Sub New(ByVal clientValue As INotificationClientValues)
      If _clients Is Nothing Then
         _clients = Repository.Clients.GetAllClients(clientValue)
      End If
   End Sub

   ''' <summary>
   ''' Searches to see if the client is already in the list.  If so, it is not added.
   ''' </summary>
   ''' <param name="clientToAdd"></param>
   ''' <remarks></remarks>
   Public Sub AddClient(ByVal clientToAdd As INotificationClient)
      SyncLock _clients
         ' A client counts as a duplicate only by endpoint address equality.
         Dim foundClient = _clients.Find(Function(c) c.EndpointAddress = clientToAdd.EndpointAddress)
         If foundClient Is Nothing Then
            _clients.Add(clientToAdd)
         End If
      End SyncLock
   End Sub

   Public Sub Remove(ByVal client As INotificationClient)
      SyncLock _clients
         ' Removes every entry with a matching address.
         _clients.RemoveAll(Function(c) c.EndpointAddress = client.EndpointAddress)
      End SyncLock
   End Sub

End Class
