''' <summary>
''' Holds a notification's message text, an arbitrary data object and its NotifyType in plain
''' backing fields, with message starting empty and data as Nothing. The parameterless constructor
''' presets the type to Broadcast, while the other accepts any type; both are Friend, so
''' MessageFactory creates instances. ToString returns the text of the ToXml extension's result.
''' </summary>
Public Class BroadcastNotification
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

#End Region

#Region " Constructors "

    Friend Sub New()
        Me.Type = NotifyType.Broadcast
    End Sub

    Friend Sub New(ByVal type As NotifyType)
        Me.Type = type
    End Sub

#End Region

#Region " Functions "

    Public Overrides Function ToString() As String
        Return Me.ToXml.ToString
    End Function

#End Region

End Class
