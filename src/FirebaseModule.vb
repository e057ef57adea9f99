Imports System.Net.Http
Imports Firebase.Database

Public Module FirebaseModule
    Private Const SECURITY_DB_URL As String = "https://security-db.example/"
    Private Const INVOICES_DB_URL As String = "https://invoices-db.example/"


    'paste master secret here
    Private Const MASTER_SECRET As String = "YOUR_DATABASE_SECRET"

    'Cached Clients
    Private _securityClient As FirebaseClient
    Private _invoiceClient As FirebaseClient

    ''' <summary>
    ''' Module-level, so one value is shared across the whole application.
    ''' </summary>
    Public currentLoggedInUser As UserInfo


    'This method retrieves the client so we don't have to redefine it every time
    Public Function GetSecurityClient() As FirebaseClient
        If _securityClient Is Nothing Then
            _securityClient = CreateSimpleClient(SECURITY_DB_URL)
        End If
        Return _securityClient
    End Function


    ' This method retrieves the client so we don't have to redefine it every time
    Public Function GetInvoiceClient() As FirebaseClient
        If _invoiceClient Is Nothing Then
            _invoiceClient = CreateSimpleClient(INVOICES_DB_URL)
        End If
        Return _invoiceClient
    End Function

    Private Function CreateSimpleClient(dbUrl As String) As FirebaseClient
        Try
            ' Every request takes its auth token from this factory, which always hands back the
            ' same constant.
            Return New FirebaseClient(dbUrl,
                New FirebaseOptions With {
                    .AuthTokenAsyncFactory = Async Function() MASTER_SECRET
                }
            )
        Catch ex As Exception
            ' On failure this returns Nothing, so the cached field stays empty and the next Get
            ' call retries; callers must handle Nothing.
            MsgBox("CRITICAL ERROR: Could not connect to " & dbUrl & vbCrLf & ex.Message,
                MsgBoxStyle.OkOnly)
            Return Nothing
        End Try
    End Function


End Module
