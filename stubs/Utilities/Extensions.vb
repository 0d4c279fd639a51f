' Stand-in for the maker's Utilities library (Extensions): the XML and exception extensions
' that the library calls.
Imports System.Runtime.CompilerServices

Namespace Extensions

    Public Module XMLExtensions

        ''' <summary>
        ''' The record elements under the document's root. Empty text gives none.
        ''' </summary>
        <Extension()>
        Public Function ToQueryable(xmlText As String) As IQueryable(Of XElement)
            If String.IsNullOrEmpty(xmlText) Then
                Return Enumerable.Empty(Of XElement)().AsQueryable()
            End If
            Return XElement.Parse(xmlText).Elements().AsQueryable()
        End Function

    End Module

    Public Module ExceptionExtensions

        <Extension()>
        Public Sub AddData(exception As Exception, key As String, value As Object)
            exception.Data(key) = value
        End Sub

    End Module

End Namespace
