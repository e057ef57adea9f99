''' <summary>
''' Plain container for one invoice's number, client, contact name, email and mobile, status, line
''' items and grand total; nothing here computes or validates them, and RemoteItems stays Nothing
''' until assigned.
''' </summary>
Public Class FinalInvoiceData
    Public Property RemoteInvNum As String
    Public Property RemoteClient As String
    Public Property RemoteAtt As String
    Public Property RemoteAttEmail As String
    Public Property RemoteAttMobile As String
    Public Property RemoteStatus As String
    Public Property RemoteItems As List(Of InvoiceItem)
    Public Property RemoteGrandTotal As Decimal
End Class
