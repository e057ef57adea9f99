' Part of the FirebaseDatabase.net stand-in: a database path and the REST calls made on it.
Imports System.Net.Http
Imports System.Text
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Firebase.Database.Query

    Public Class ChildQuery
        Private Const PushChars As String = "-0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ_abcdefghijklmnopqrstuvwxyz"
        Private Shared ReadOnly Random As New Random()
        Private ReadOnly client As FirebaseClient
        Private ReadOnly path As String

        Friend Sub New(client As FirebaseClient, path As String)
            Me.client = client
            Me.path = path.Trim("/"c)
        End Sub

        Public Function Child(resourceName As String) As ChildQuery
            Return New ChildQuery(client, path & "/" & resourceName)
        End Function

        Public Async Function OnceAsJsonAsync() As Task(Of String)
            Return Await SendAsync(HttpMethod.Get, Nothing)
        End Function

        Public Async Function OnceSingleAsync(Of T)() As Task(Of T)
            Return JsonConvert.DeserializeObject(Of T)(Await OnceAsJsonAsync())
        End Function

        ''' <summary>The children of this node, each with its key; an empty list when the node is missing.</summary>
        Public Async Function OnceAsync(Of T)() As Task(Of IReadOnlyCollection(Of FirebaseObject(Of T)))
            Dim node = JToken.Parse(Await OnceAsJsonAsync())
            Dim items As New List(Of FirebaseObject(Of T))
            If node.Type = JTokenType.Object Then
                For Each p As JProperty In DirectCast(node, JObject).Properties()
                    items.Add(New FirebaseObject(Of T)(p.Name, p.Value.ToObject(Of T)()))
                Next
            End If
            Return items
        End Function

        Public Async Function PutAsync(data As Object) As Task
            Await SendAsync(HttpMethod.Put, JsonConvert.SerializeObject(data))
        End Function

        ''' <summary>Stores data under a new time-ordered push key made here, and returns it with that key.</summary>
        Public Async Function PostAsync(Of T)(data As T, Optional generateKeyOffline As Boolean = True) As Task(Of FirebaseObject(Of T))
            ' The generateKeyOffline argument is ignored here. The key is always made locally and
            ' the data PUT under it. FirebaseDatabase.net instead POSTs when the argument is False
            ' and takes the key the server returns.
            Dim key = NewPushKey()
            Await Child(key).PutAsync(data)
            Return New FirebaseObject(Of T)(key, data)
        End Function

        Public Async Function DeleteAsync() As Task
            Await SendAsync(HttpMethod.Delete, Nothing)
        End Function

        Private Async Function SendAsync(method As HttpMethod, json As String) As Task(Of String)
            Dim url = client.BaseUrl & "/" & path & ".json"
            If client.Options.AuthTokenAsyncFactory IsNot Nothing Then
                url &= "?auth=" & Uri.EscapeDataString(Await client.Options.AuthTokenAsyncFactory()())
            End If
            Using request As New HttpRequestMessage(method, url)
                If json IsNot Nothing Then request.Content = New StringContent(json, Encoding.UTF8, "application/json")
                Using response = Await FirebaseClient.Http.SendAsync(request)
                    Dim body = Await response.Content.ReadAsStringAsync()
                    If Not response.IsSuccessStatusCode Then
                        ' A failed request raises HttpRequestException carrying the status and
                        ' body. FirebaseDatabase.net raises its own FirebaseException instead.
                        Throw New HttpRequestException($"{CInt(response.StatusCode)} {response.ReasonPhrase}: {body}")
                    End If
                    Return body
                End Using
            End Using
        End Function

        ''' <summary>8 characters of the time in milliseconds, then 12 random ones, so keys sort by creation.</summary>
        Private Shared Function NewPushKey() As String
            Dim key As New StringBuilder()
            Dim time = DateTimeOffset.UtcNow.ToUnixTimeMilliseconds()
            For i = 1 To 8
                key.Insert(0, PushChars(CInt(time Mod 64)))
                time \= 64
            Next
            SyncLock Random
                For i = 1 To 12
                    key.Append(PushChars(Random.Next(64)))
                Next
            End SyncLock
            Return key.ToString()
        End Function
    End Class

End Namespace
