' Exposes one shared client provider, created on first access.
Imports PrireVia.DataAccess

Public Class Repository

#Region " Properties "


    Private Shared _clientsProvider As AClientProvider = Nothing
    Public Shared ReadOnly Property Clients As AClientProvider
        Get
            If _clientsProvider Is Nothing Then
                ' The setting must name a loadable type deriving from AClientProvider, otherwise
                ' creation or the cast throws.
                _clientsProvider = CType(Activator.CreateInstance(Type.GetType(My.Settings.ClientsProvider)), AClientProvider)
            End If
            Return _clientsProvider
        End Get
    End Property


#End Region

End Class
