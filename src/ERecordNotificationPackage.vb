''' <summary>
''' Describes one eRecord change: its id and number, optional previous and current queue ids, and
''' the ids of related users. ToString writes a Package element with one Id child per user and an
''' empty element for a missing queue id, or returns the exception message if building fails.
''' </summary>
Public Class ERecordNotificationPackage
    Public Property Id As Int32
    Public Property Number As String
    Public Property PreviousQueueId As Nullable(Of Int32)
    Public Property CurrentQueueId As Nullable(Of Int32)
    Public Property RelatedUserIds As New List(Of Int32)

    Public Overrides Function ToString() As String
        Try
            Dim xml = _
                <Package>
                    <Id><%= Me.Id %></Id>
                    <Number><%= Me.Number %></Number>
                    <PreviousQueueId><%= Me.PreviousQueueId %></PreviousQueueId>
                    <CurrentQueueId><%= Me.CurrentQueueId %></CurrentQueueId>
                    <RelatedUserIds>
                        <%= From id In Me.RelatedUserIds Select <Id><%= id %></Id> %>
                    </RelatedUserIds>
                </Package>
            Return xml.ToString
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

End Class
