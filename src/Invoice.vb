' Holds one invoice record as settable properties; only Amount is numeric, the rest are text.
Imports System.Xml.Serialization

Public Class Invoice
    'The data keys
    Property Key As String
    Property InvoiceNumber As String
    Property ClientName As String
    Property Amount As Decimal
    Property DateCreated As String
    Property Status As String
End Class
