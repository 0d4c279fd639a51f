Public Class ClientsXml

    ''' <summary>
    ''' Returns a BrateNoClients root with no Client entries, the same root element that
    ''' convertClientsToXml writes.
    ''' </summary>
    Public Shared Function Clients() As String

        Dim xml =
            <BrateNoClients>
                <%= "" %>
            </BrateNoClients>

        Return xml.ToString


    End Function
End Class
