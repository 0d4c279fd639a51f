' Stand-in for the maker's Utilities library (Repository): the option store. Every value is kept
' under its key in one XML file, Options.xml, in the folder of the running program, so it lasts
' from one run to the next.
Imports System.IO

Namespace Repository

    Public Module Options

        Private ReadOnly _storeLock As New Object

        Private ReadOnly Property StorePath As String
            Get
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Options.xml")
            End Get
        End Property

        ''' <summary>
        ''' A key that was never stored gives an empty string.
        ''' </summary>
        Public Function GetValueFromOptions(key As String) As String
            SyncLock _storeLock
                Dim stored = findOption(loadStore(), key)
                Return If(stored Is Nothing, String.Empty, stored.Value)
            End SyncLock
        End Function

        Public Sub ChangeOptionsValue(value As String, key As String)
            SyncLock _storeLock
                Dim store = loadStore()
                Dim stored = findOption(store, key)
                If stored Is Nothing Then
                    store.Add(<Option key=<%= key %>><%= value %></Option>)
                Else
                    stored.Value = value
                End If
                store.Save(StorePath)
            End SyncLock
        End Sub

        Private Function loadStore() As XElement
            If File.Exists(StorePath) Then
                Return XElement.Load(StorePath)
            End If
            Return <Options/>
        End Function

        Private Function findOption(store As XElement, key As String) As XElement
            Return store.<Option>.FirstOrDefault(Function(o) o.@key = key)
        End Function

    End Module

    Public NotInheritable Class Keys

        Public Shared ReadOnly Property Services As OptionKeys.ServiceKeys
            Get
                Return OptionKeys.ServiceKeys.Instance()
            End Get
        End Property

    End Class

End Namespace
