''' <summary>
''' Holds a licensing notification's message text, data object and NotifyType in plain backing
''' fields, with message starting empty and data as Nothing. Its Friend constructor takes the type,
''' which MessageFactory passes for Licensing; ToString returns the text of the ToXml extension's
''' result.
''' </summary>
Public Class LicensingNotification
    Implements INotification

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

    Friend Sub New(ByVal type As NotifyType)
        Me.Type = type
    End Sub

#Region " Functions "

    Public Overrides Function ToString() As String
        Return Me.ToXml.ToString
    End Function

#End Region

End Class
