' Carries eRecording notifications whose Data holds a serialised ERecordNotificationPackage, and
' answers whether a given user should be notified. The default indexer parses Data once, on first
' use, into a cached package and looks the user id up among its RelatedUserIds. Parsing exists
' twice: the instance ConvertData reads this object's Data and caches the result, while the shared
' overload parses any string without touching instance state. Set Data before the indexer is first
' read, because later changes to Data are ignored once a package is cached.
Imports Utilities

Public Class ERecordingNotification
    Implements INotification

#Region " Properties "

    Private _message As String = String.Empty
    Public Property Message As String Implements INotification.Message
        Get
            Return _message
        End Get
        Set(value As String)
            _message = value
        End Set
    End Property

    Private _data As Object = Nothing
    Public Property Data As Object Implements INotification.Data
        Get
            Return _data
        End Get
        Set(value As Object)
            _data = value
        End Set
    End Property

    Private _type As NotifyType
    Public Property Type As NotifyType Implements INotification.Type
        Get
            Return _type
        End Get
        Set(value As NotifyType)
            _type = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until the indexer or the instance ConvertData first runs; the indexer also
    ''' caches the empty fallback package.
    ''' </summary>
    Private _eRecordNotificationPackage As ERecordNotificationPackage = Nothing

    ''' <summary>
    ''' Example: with Data holding RelatedUserIds 4 and 9, notification(9) returns True and
    ''' notification(5) returns False; when Data is Nothing, the empty fallback is cached and every
    ''' id returns False.
    ''' </summary>
    Default Public ReadOnly Property ShouldBeNotified(userId As Int32) As Boolean
        Get
            If _eRecordNotificationPackage Is Nothing Then
                _eRecordNotificationPackage = ConvertData()
            End If
            If _eRecordNotificationPackage.RelatedUserIds.FindIndex(Function(id) id = userId) > -1 Then
                Return True
            End If
            Return False
        End Get
    End Property

#End Region

#Region " Constructors "

    Friend Sub New(ByVal type As NotifyType)
        Me.Type = type
    End Sub

#End Region

#Region " Functions "

    Public Overrides Function ToString() As String
        Return Me.ToXml.ToString
    End Function

    ''' <summary>
    ''' Parses Data as XML into a package. FirstOrDefault builds only the root element's package, so
    ''' Id, Number, PreviousQueueId, CurrentQueueId and RelatedUserIds must be direct children of the
    ''' root; an empty queue id reads as Nothing. A missing element or a non-numeric value throws, and
    ''' the exception is rethrown unchanged.
    ''' </summary>
    Public Function ConvertData() As ERecordNotificationPackage
        ' With no Data, the empty package is returned but not cached here.
        If Me._data IsNot Nothing Then
            Try
                Dim data As String = Me._data.ToString
                Dim packages = From erec In data.ToXElement.DescendantsAndSelf _
                               Select New ERecordNotificationPackage() With _
                               { _
                                  .Id = CInt(erec.Element("Id").Value), _
                                  .Number = erec.Element("Number").Value, _
                                  .PreviousQueueId = If(String.IsNullOrEmpty(erec.Element("PreviousQueueId").Value), Nothing, CType(CInt(erec.Element("PreviousQueueId").Value), Int32?)), _
                                  .CurrentQueueId = If(String.IsNullOrEmpty(erec.Element("CurrentQueueId").Value), Nothing, CType(CInt(erec.Element("CurrentQueueId").Value), Int32?)), _
                                  .RelatedUserIds = ToIntegerList(From id In erec.Element("RelatedUserIds").Elements("Id") Select id.Value) _
                               }
                Dim package As ERecordNotificationPackage = packages.FirstOrDefault()
                If package IsNot Nothing Then
                    _eRecordNotificationPackage = package
                    Return package
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
        ' Reached when Data is Nothing; the result has Id 0, no queue ids and an empty
        ' RelatedUserIds list.
        Return New ERecordNotificationPackage()
    End Function

    ''' <summary>
    ''' Does the same parsing as the instance ConvertData but for any string, returning the package
    ''' typed as Object, so callers must cast; nothing is cached.
    ''' </summary>
    Public Shared Function ConvertData(notificationData As String) As Object
        Try
            Dim packages = From erec In notificationData.ToXElement.DescendantsAndSelf _
                           Select New ERecordNotificationPackage() With _
                           { _
                              .Id = CInt(erec.Element("Id").Value), _
                              .Number = erec.Element("Number").Value, _
                              .PreviousQueueId = If(String.IsNullOrEmpty(erec.Element("PreviousQueueId").Value), Nothing, CType(CInt(erec.Element("PreviousQueueId").Value), Int32?)), _
                              .CurrentQueueId = If(String.IsNullOrEmpty(erec.Element("CurrentQueueId").Value), Nothing, CType(CInt(erec.Element("CurrentQueueId").Value), Int32?)), _
                              .RelatedUserIds = ToIntegerList(From id In erec.Element("RelatedUserIds").Elements("Id") Select id.Value) _
                           }
            Dim package As ERecordNotificationPackage = packages.FirstOrDefault()
            If package IsNot Nothing Then
                Return package
            End If
        Catch ex As Exception
            Throw
        End Try
        Return New ERecordNotificationPackage()
    End Function

    ''' <summary>
    ''' Parses each string with Int32.Parse, so an empty, non-numeric or out-of-range id throws; an
    ''' empty sequence gives an empty list.
    ''' </summary>
    Private Shared Function ToIntegerList(xml As IEnumerable(Of String)) As List(Of Int32)
        Dim integers As New List(Of Int32)
        For Each number In xml
            integers.Add(Int32.Parse(number))
        Next
        Return integers
    End Function

#End Region

End Class
