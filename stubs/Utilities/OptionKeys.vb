' Stand-in for the maker's Utilities library (OptionKeys): option key classes with one shared
' instance each, and the names of the notification server's option keys.
Namespace OptionKeys

    ''' <summary>
    ''' Instance() gives one shared T for each T, made on first use.
    ''' </summary>
    Public MustInherit Class AKeys(Of T As {Class, New})

        Private Shared ReadOnly _instance As New Lazy(Of T)(Function() New T())

        Public Shared Function Instance() As T
            Return _instance.Value
        End Function

    End Class

    Public Class ServiceKeys
        Inherits AKeys(Of ServiceKeys)

        Public ReadOnly Property NotificationServerAddress As String = "NotificationServerAddress"
        Public ReadOnly Property NotificationServerPort As String = "NotificationServerPort"
        Public ReadOnly Property ConnectedClientsKey As String = "ConnectedClients"

    End Class

End Namespace
