Imports System.ServiceModel

''' <summary>
''' Periodically raises HeartbeatReady carrying a heartbeat notification. The constructor builds the
''' default BroadcastHeartbeat message and a System.Timers timer whose Elapsed handler raises the
''' event. The timer stays stopped until BeginInterval is called, StopInterval pauses it, and
''' Dispose stops and releases it.
''' </summary>
Public Class NotificationHeartbeat : Implements IDisposable

    Private _heartbeatTimer As Timers.Timer
    Private _heartbeatTimeSpan As TimeSpan
    Private _defaultMessage As INotification
    Private _disposedValue As Boolean

    Public Event HeartbeatReady As EventHandler
    Public Property ReoccurrenceTime As TimeSpan
        Get
            Return Me._heartbeatTimeSpan
        End Get
        Private Set(value As TimeSpan)
            Me._heartbeatTimeSpan = value
        End Set
    End Property

    Public Property DefaultMessage As INotification
        Get
            Return _defaultMessage
        End Get
        Set(value As INotification)
            _defaultMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Each tick raises HeartbeatReady carrying DefaultMessage.
    ''' </summary>
    Public Sub New(interval As TimeSpan)
        Me.ReoccurrenceTime = interval
        Me.DefaultMessage = getMessage()
        ' System.Timers.Timer rejects an interval of zero or less with ArgumentException, and by
        ' default raises Elapsed repeatedly on thread-pool threads.
        _heartbeatTimer = New Timers.Timer(interval.TotalMilliseconds)
        AddHandler _heartbeatTimer.Elapsed,
            Sub(sender, e) RaiseEvent HeartbeatReady(Me, New NotificationEventArgs With {.Notification = Me.DefaultMessage})
    End Sub

    Public Sub BeginInterval()
        If _heartbeatTimer IsNot Nothing Then
            _heartbeatTimer.Start()
        End If
    End Sub

    Public Sub BeginInterval(time As TimeSpan)
        If _heartbeatTimer IsNot Nothing Then
            _heartbeatTimer.Stop()
            ' Stopping first restarts the countdown, so the next tick comes one full new interval
            ' after this call.
            _heartbeatTimer.Interval = time.TotalMilliseconds
            _heartbeatTimer.Start()
        End If
    End Sub

    Public Sub StopInterval()
        If _heartbeatTimer IsNot Nothing Then
            _heartbeatTimer.Stop()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private Function getMessage() As INotification
        Dim notification As New BroadcastNotification
        notification.Message = "BrateNo Server Notification sent a heartbeat ping "
        notification.Type = NotifyType.BroadcastHeartbeat
        notification.Data = String.Empty
        Return notification
    End Function

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag makes repeated Dispose calls do nothing further.
        If Not Me._disposedValue Then
            If disposing AndAlso _heartbeatTimer IsNot Nothing Then
                _heartbeatTimer.Stop()
                _heartbeatTimer.Dispose()
            End If
        End If
        Me._disposedValue = True
    End Sub

End Class
