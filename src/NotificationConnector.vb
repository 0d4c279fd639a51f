' Sends one notification to a notifier service over WCF. The shared overloads create a connector,
' resolve the address and pass the notification's ToString text to the instance Notify. That
' method builds a NotificationClientProxy for the address and calls it, and Dispose then closes
' that proxy.
Imports System.ServiceModel
Imports Utilities, Utilities.OptionKeys, Utilities.Extensions.ExceptionExtensions

Public Class NotificationConnector
   Implements IDisposable

   Private proxyClient As NotificationClientProxy
   Public Shared Sub Notify(ByVal notification As INotification)
      Notify(notification, AKeys(Of NotificationServiceValues).Instance().ServiceAddress)
   End Sub
   Public Shared Sub Notify(ByVal notification As INotification, ByVal serviceAddress As String)
      Dim npc = New NotificationConnector()
      ' In VB both an empty string and Nothing compare equal to "", so either one falls back to
      ' the configured address.
      If serviceAddress = "" Then serviceAddress = AKeys(Of NotificationServiceValues).Instance().ServiceAddress
      npc.Notify(notification.ToString(), serviceAddress)
      npc.Dispose()
   End Sub

   Public Sub Notify(ByVal notification As String, ByVal serviceAddress As String)
      Try
         Me.proxyClient = New NotificationClientProxy(
            New EndpointAddress(New Uri(serviceAddress),
                                New AddressHeader() {}
                                )
                              )
         Me.proxyClient.Notify(notification)

      Catch ex As Exception
         ' Adds a location entry to the exception's data before rethrowing it.
         ex.AddData("Method Location", "NotificationPluginClient.Notify(string)")
         Throw ex
      End Try

   End Sub

   ' Flag to detect redundant calls
   Private disposedValue As Boolean

   Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      System.GC.SuppressFinalize(Me)
   End Sub

   ' IDisposable
   Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      ' Once this flag is set, later Dispose calls do nothing.
      If Not Me.disposedValue Then
         If disposing AndAlso Me.proxyClient IsNot Nothing Then

            Me.proxyClient.Close()

         End If
      End If
      Me.disposedValue = True
   End Sub

End Class
