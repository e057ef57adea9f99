' Stand-in for the FirebaseDatabase.net client (not served by NuGet here): only the members that
' WeldeRix calls, speaking the Firebase Realtime Database REST protocol over HttpClient.
' FIREBASE_DATABASE_EMULATOR_HOST=host:port sends every database's requests to http://host:port.
Imports System.Net.Http
Imports System.Threading.Tasks
Imports Firebase.Database.Query

Namespace Firebase.Database

    Public Class FirebaseOptions
        Public Property AuthTokenAsyncFactory As Func(Of Task(Of String))
    End Class

    Public Class FirebaseObject(Of T)
        Public Sub New(key As String, obj As T)
            Me.Key = key
            Me.Object = obj
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property [Object] As T
    End Class

    Public Class FirebaseClient
        Friend Shared ReadOnly Http As New HttpClient()
        Friend ReadOnly BaseUrl As String
        Friend ReadOnly Options As FirebaseOptions

        Public Sub New(baseUrl As String)
            Me.New(baseUrl, New FirebaseOptions())
        End Sub

        Public Sub New(baseUrl As String, options As FirebaseOptions)
            Dim emulatorHost = Environment.GetEnvironmentVariable("FIREBASE_DATABASE_EMULATOR_HOST")
            Dim url As New Uri(baseUrl)
            If Not String.IsNullOrEmpty(emulatorHost) Then url = New Uri(New Uri("http://" & emulatorHost), url.AbsolutePath)
            Me.BaseUrl = url.AbsoluteUri.TrimEnd("/"c)
            Me.Options = options
        End Sub

        Public Function Child(resourceName As String) As ChildQuery
            Return New ChildQuery(Me, resourceName)
        End Function
    End Class

End Namespace
