' Request notifications travel as XML in this code. A package class writes its request id, number,
' both queue ids and its related user ids into a "Package" element. A notification class keeps
' that XML as its Data and parses it back on demand into a cached package, which it uses to decide
' whether a given user id is among the related users. A keys class returns a fixed default port
' and heartbeat interval and passes through the server address and port key names held by
' ServiceKeys.Instance.
Imports System.Runtime.CompilerServices
Imports System.Xml.Linq
Imports Utilities
Imports Utilities.DataTypes
Imports Utilities.OptionKeys
Imports Utilities.DataTypes.DataValidation
Imports Utilities.Contracts

Public Class ERequestNotificationPackage

    ''' <summary>
    ''' The Id of the request
    ''' </summary>
    ''' <remarks>Primary key</remarks>
    Public Property Id As Integer

    ''' <summary>
    ''' The Number of the request
    ''' </summary>
    ''' <remarks>Primary key</remarks>
    Public Property Number As String

    ''' <summary>
    ''' The queue the request was moved from
    ''' </summary>
    ''' <remarks>NULLABLE</remarks>
    Public Property PreviousQueueId As Integer?

    ''' <summary>
    ''' The queue the request was moved into
    ''' </summary>
    ''' <remarks>NULLABLE</remarks>
    Public Property CurrentQueueId As Integer?

    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so ToString and the notification's user lookup
    ''' can enumerate it even when no ids were ever added.
    ''' </summary>
    Public Property RelatedUserIds As List(Of Integer) = New List(Of Integer)

    Public Overrides Function ToString() As String
        Try
            ' A queue id with no value gives an empty element such as <PreviousQueueId />, and
            ' ConvertData turns that empty text back into Nothing. Each related user id becomes
            ' its own <Id> child under RelatedUserIds.
            Dim xml = New XElement("Package",
                                   New XElement("Id", Id),
                                   New XElement("Number", Number),
                                   New XElement("PreviousQueueId", PreviousQueueId),
                                   New XElement("CurrentQueueId", CurrentQueueId),
                                   New XElement("RelatedUserIds",
                                                From id In RelatedUserIds
                                                Select New XElement("Id", id)))

            Return xml.ToString()

        Catch ex As Exception
            ' If building the XML fails, the caller gets the exception message in place of XML.
            Return ex.Message

        End Try

    End Function

End Class


Public Class ERequestNotification
    Implements INotification

    Private _message As String = String.Empty
    Private _data As Object = Nothing
    Private _type As NotifyType
    ''' <summary>
    ''' Filled by ShouldBeNotified or by the instance ConvertData after a successful parse. Setting
    ''' Data afterwards does not clear it, so later lookups keep using the package already parsed.
    ''' </summary>
    Private _eRequestNotificationPackage As ERequestNotificationPackage = Nothing

    Public Property Data As Object Implements INotification.Data
        Get
            Return _data
        End Get
        Set(value As Object)
            _data = value
        End Set
    End Property

    Public Property Message As String Implements INotification.Message
        Get
            Return _message
        End Get

        Set(value As String)
            _message = value
        End Set
    End Property

    Public Property Type As NotifyType Implements INotification.Type
        Get
            Return _type
        End Get
        Set(value As NotifyType)
            _type = value
        End Set
    End Property

    ''' <summary>
    ''' The package is parsed from Data only on first use, and parse exceptions reach the caller.
    ''' For example, if Data lists related ids 4 and 9, userId 9 gives FindIndex 1 and the result is
    ''' True, while userId 5 gives -1 and the result is False.
    ''' </summary>
    Public ReadOnly Property ShouldBeNotified(ByVal userId As Integer) As Boolean
        Get
            If _eRequestNotificationPackage Is Nothing Then
                _eRequestNotificationPackage = ConvertData()
            End If

            If _eRequestNotificationPackage.RelatedUserIds.FindIndex(Function(id) id = userId) > -1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Because the constructor is Friend, only code in the same assembly can create notifications.
    ''' </summary>
    Friend Sub New(ByVal type As NotifyType)
        Me.Type = type

    End Sub

    Public Overrides Function ToString() As String
        Return Me.ToXml().ToString()
    End Function

    ''' <summary>
    ''' Data is turned into a string and parsed as XML. DescendantsAndSelf yields the root element
    ''' first, so FirstOrDefault maps the Package root, and its direct children supply the fields.
    ''' When Data is Nothing, a new empty package is returned and is not cached.
    ''' </summary>
    Public Function ConvertData() As ERequestNotificationPackage
        If _data Is Nothing Then
            Return New ERequestNotificationPackage
        End If

        Try
            Dim obj = _data.ToString()

            Dim result As ERequestNotificationPackage =
                    (From dat In obj.ToXElement().DescendantsAndSelf()
                    Select New ERequestNotificationPackage With {
                        .Id = dat.<Id>.Value,
                        .Number = dat.<Number>.Value,
                        .PreviousQueueId = If(String.IsNullOrEmpty(dat.<PreviousQueueId>.Value), Nothing, CType(CInt(dat.<PreviousQueueId>.Value), Integer?)),
                        .CurrentQueueId = If(String.IsNullOrEmpty(dat.<CurrentQueueId>.Value), Nothing, CType(CInt(dat.<CurrentQueueId>.Value), Integer?)),
                        .RelatedUserIds = ToIntegerList(
                    (From id In dat.<RelatedUserIds>.Descendants()
                     Select id.Value).ToList)
                    }).FirstOrDefault

            If result IsNot Nothing Then
                _eRequestNotificationPackage = result
                Return result
            End If

        Catch ex As Exception
            ' Parse and number-format errors are rethrown unchanged, and the cache is left as it
            ' was.
            Throw

        End Try

        ' Reached only when the query yields no element.
        Return New ERequestNotificationPackage

    End Function

    ''' <summary>
    ''' Parses the given string the same way but does not read or fill any instance cache. It
    ''' declares no return type, so callers receive Object and must cast it to
    ''' ERequestNotificationPackage.
    ''' </summary>
    Public Shared Function ConvertData(ByVal notificationData As String)
        Try
            Dim result As ERequestNotificationPackage =
                    (From dat In notificationData.ToXElement().DescendantsAndSelf()
                    Select New ERequestNotificationPackage With {
                        .Id = dat.<Id>.Value,
                        .Number = dat.<Number>.Value,
                        .PreviousQueueId = If(String.IsNullOrEmpty(dat.<PreviousQueueId>.Value), Nothing, CType(CInt(dat.<PreviousQueueId>.Value), Integer?)),
                        .CurrentQueueId = If(String.IsNullOrEmpty(dat.<CurrentQueueId>.Value), Nothing, CType(CInt(dat.<CurrentQueueId>.Value), Integer?)),
                        .RelatedUserIds = ToIntegerList(
                    (From id In dat.<RelatedUserIds>.Descendants()
                     Select id.Value).ToList)
                    }).FirstOrDefault

            If result IsNot Nothing Then
                Return result
            End If

        Catch ex As Exception
            Throw

        End Try

        Return New ERequestNotificationPackage

    End Function

    ''' <summary>
    ''' Integer.Parse throws on empty or non-numeric text. For example, an empty &lt;Id/&gt; gives
    ''' "" and raises FormatException, and that exception then propagates out of ConvertData.
    ''' </summary>
    Private Shared Function ToIntegerList(ByVal xml As IEnumerable(Of String)) As List(Of Integer)
        Dim list = New List(Of Integer)

        For Each num In xml
            list.Add(Integer.Parse(num))
        Next

        Return list
    End Function
End Class




Namespace Services
Public Class ServiceDefaultKeys
    Inherits AKeys(Of ServiceDefaultKeys)
    Implements IServiceKeys

    Private Const DEFAULT_HEARTBEAT_INTERVAL = "2"
    Private Const DEFAULT_PORT = "8750"

    ''' <summary>
    ''' True unless a caller sets it otherwise.
    ''' </summary>
    Private _storeAddressWhenChanged As Boolean = True

    Public Overloads ReadOnly Property DefaultPort As String
        Get
            Return ServiceDefaultKeys.DEFAULT_PORT
        End Get
    End Property

    ''' <summary>
    ''' Returns the name of the key under which the address is stored, not the address itself.
    ''' </summary>
    Public ReadOnly Property ServerAddressKey As String Implements IServiceKeys.ServerAddressKey
        Get
            Return ServiceKeys.Instance.NotificationServerAddress
        End Get
    End Property

    Public ReadOnly Property ServerPortKey As String Implements IServiceKeys.ServerPortKey
        Get
            Return ServiceKeys.Instance.NotificationServerPort
        End Get
    End Property

    Public Overloads ReadOnly Property DefaultHeartbeatInterval As String
        Get
            Return ServiceDefaultKeys.DEFAULT_HEARTBEAT_INTERVAL
        End Get
    End Property

    Public Property StoreAddressWhenChanged As Boolean Implements IServiceKeys.StoreAddressWhenChanged
        Get
            Return _storeAddressWhenChanged
        End Get
        Set(value As Boolean)
            _storeAddressWhenChanged = value
        End Set
    End Property
End Class
End Namespace
