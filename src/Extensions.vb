' Helper extensions for strings and notification XML. ToXml writes a notification as a
' Notification element with message, type and data children, where type carries a numeric id
' attribute and the name as text. ToNotification reads that same shape back through
' MessageFactory, so the two form a round trip in which Data comes back as a string. The remaining
' members test for integers, hash text, and turn XML text into an XElement or XmlReader.
Imports System.Xml

Friend Module Extensions

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsInteger(ByVal value As String) As Boolean
        If String.IsNullOrEmpty(value) Then
            Return False
        End If
        Dim number As Integer = 0
        ' TryParse uses the Int32 range and the current culture, so "2147483647" gives True and
        ' "2147483648" gives False.
        Return Int32.TryParse(value, number)
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Hash(ByVal value As String) As String
        If Not String.IsNullOrEmpty(value) Then
            ' Step 1, calculate MD5 hash from input
            Dim md5 As System.Security.Cryptography.MD5 = _
             System.Security.Cryptography.MD5.Create()
            ' The bytes come from the system default encoding, so non-ASCII text can hash
            ' differently where that encoding differs.
            Dim inputBytes As Byte() = System.Text.Encoding.Default.GetBytes(value)
            Dim hashBytes As Byte() = md5.ComputeHash(inputBytes)

            ' Step 2, convert byte array to hex string
            Dim sb As New System.Text.StringBuilder()
            For Each b In hashBytes
                ' Each of the 16 MD5 bytes becomes two lowercase hex digits, giving a 32-character
                ' result, while null or empty input returns an empty string.
                sb.Append(b.ToString("x2"))
            Next
            Return sb.ToString()
        End If
        Return String.Empty
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToXml(ByVal notification As PrireVia.INotification) _
                                                                            As XElement
        Return _
            <Notification>
                <message><%= notification.Message %></message>
                <type id=<%= CInt(notification.Type) %>><%= notification.Type.ToString %></type>
                <data><%= If(notification.Data IsNot Nothing,
                                notification.Data.ToString, "") %></data>
            </Notification>
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToNotification(ByVal xmlElement As XElement) _
                                            As INotification
        Dim result As INotification = Nothing
        'Dig through the incoming xml for broadcast data
        If xmlElement IsNot Nothing Then
            ' DescendantsAndSelf yields the element itself first, so FirstOrDefault reads message,
            ' type and data as children of the element passed in.
            Dim query = (From xml In xmlElement.DescendantsAndSelf
                        Select New With {.Message = xml.<message>.Value, _
                                         .TypeId = xml.<type>.@id, _
                                         .TypeName = xml.<type>.Value, _
                                         .Data = xml.<data>.Value}).FirstOrDefault
            If query IsNot Nothing Then
                result = MessageFactory.GetContainer(CInt(query.TypeId))
                result.Message = query.Message
                result.Data = query.Data
                ' If the container chosen for the id reports Unknown, the raw id is stored as the
                ' type so the number is kept.
                If (result.Type = NotifyType.Unknown) Then
                    result.Type = CInt(query.TypeId)
                End If
            End If
        Else
            ' A Nothing element still yields a Broadcast notification with a fixed message rather
            ' than Nothing.
            result = MessageFactory.GetContainer(NotifyType.Broadcast)
            result.Message = "Unknown message from notification."
        End If
        Return result
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToXElement(ByVal xmlText As String) As XElement
        Dim memStream As New IO.MemoryStream(Text.Encoding.UTF8.GetBytes(xmlText))
        Dim xmlTextReader As XmlReader = XmlReader.Create(memStream)
        Return XElement.Load(xmlTextReader)
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToXmlReader(ByVal xmlString As Object) As System.Xml.XmlReader
        Dim result As System.Xml.XmlReader
        If Not String.IsNullOrEmpty(CStr(xmlString)) Then
            Try
                Dim memStream As New IO.MemoryStream(Text.Encoding.UTF8.GetBytes(xmlString.ToString))
                result = XmlReader.Create(memStream)
            Catch ex As Exception
                Throw
            End Try
        End If
        Return result
    End Function

End Module
